Namespace garnetro
Partial Class DTM
    Inherits System.Windows.Forms.Form

    Friend WithEvents URL2 As ToolStripMenuItem
    Friend WithEvents URL3 As ToolStripMenuItem
    Friend WithEvents 上限MI As ToolStripMenuItem
    Friend WithEvents 上限0 As ToolStripMenuItem
    Friend WithEvents 上限1 As ToolStripMenuItem
    Friend WithEvents 上限2 As ToolStripMenuItem
    Friend WithEvents 上限3 As ToolStripMenuItem
    Friend WithEvents 下限MI As ToolStripMenuItem
    Friend WithEvents 下限0 As ToolStripMenuItem
    Friend WithEvents 下限1 As ToolStripMenuItem
    Friend WithEvents 下限2 As ToolStripMenuItem
    Friend WithEvents 下限3 As ToolStripMenuItem
    Friend WithEvents WinDMI As ToolStripMenuItem
    Friend WithEvents TAB幅MI As ToolStripMenuItem
    Friend WithEvents TAB2 As ToolStripMenuItem
    Friend WithEvents TAB4 As ToolStripMenuItem
    Friend WithEvents TAB6 As ToolStripMenuItem
    Friend WithEvents TAB8 As ToolStripMenuItem
    Friend WithEvents Bar8 As ToolStripSeparator
    Friend WithEvents Htm検索MI As ToolStripMenuItem
    Friend WithEvents サブフォルダMI As ToolStripMenuItem
    Friend WithEvents BarB1 As ToolStripSeparator
    Friend WithEvents 拡張子MI As ToolStripMenuItem
    Friend WithEvents メモフォントMI As ToolStripMenuItem
    Friend WithEvents 背景色初期化MI As ToolStripMenuItem
    Friend WithEvents BarC1 As ToolStripSeparator
    Friend WithEvents パレット初期化MI As ToolStripMenuItem
    Friend WithEvents BarB2 As ToolStripSeparator
    Friend WithEvents 別窓MI As ToolStripMenuItem
    Friend WithEvents スリープMI As ToolStripMenuItem
    Friend WithEvents Bar9 As ToolStripSeparator
    Friend WithEvents ロックMI As ToolStripMenuItem
    Friend WithEvents DOSMI As ToolStripMenuItem
    Friend WithEvents 電源MI As ToolStripMenuItem
    Friend WithEvents ログアウトMI As ToolStripMenuItem
    Friend WithEvents シャットダウンMI As ToolStripMenuItem
    Friend WithEvents 電源詳細MI As ToolStripMenuItem
    Friend WithEvents デバイスMI As ToolStripMenuItem
    Friend WithEvents ディスクMI As ToolStripMenuItem
    Friend WithEvents タスクMI As ToolStripMenuItem
    Friend WithEvents BarB3 As ToolStripSeparator
    Friend WithEvents 文字色MI As ToolStripMenuItem
    Friend WithEvents 太字MI As ToolStripMenuItem
    Friend WithEvents 下線MI As ToolStripMenuItem
    Friend WithEvents 打消線MI As ToolStripMenuItem
    Friend WithEvents 画像挿入MI As ToolStripMenuItem
    Friend WithEvents 表挿入MI As ToolStripMenuItem
    Friend WithEvents リスト挿入MI As ToolStripMenuItem
End Class
End Namespace
