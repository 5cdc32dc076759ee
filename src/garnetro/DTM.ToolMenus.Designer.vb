Namespace garnetro
Partial Class DTM
    Inherits System.Windows.Forms.Form

    Friend WithEvents ペイントMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Bar4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 複製MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResumeTimer As System.Windows.Forms.Timer
    Friend WithEvents フォルダを開くMI As ToolStripMenuItem
    Friend WithEvents TrackBar As TrackBar
    Friend WithEvents 再配色MI As ToolStripMenuItem
    Friend WithEvents FitCheck As CheckBox
    Friend WithEvents Bt_ぁ As Button
    Friend WithEvents Bt_あ As Button
    Friend WithEvents 垂直線MI As ToolStripMenuItem
    Friend WithEvents 水平線MI As ToolStripMenuItem
    Friend WithEvents 線の非表示MI As ToolStripMenuItem
    Friend WithEvents Bar5 As ToolStripSeparator
    Friend WithEvents コントロールMI As ToolStripMenuItem
    Friend WithEvents 日時変更MI As ToolStripMenuItem
    Friend WithEvents その他MI As ToolStripMenuItem
    Friend WithEvents EventTimer As Timer
    Friend WithEvents 透明化MI As ToolStripMenuItem
    Friend WithEvents タスクバー透明化MI As ToolStripMenuItem
    Friend WithEvents Sleep抑制MI As ToolStripMenuItem
    Friend WithEvents MouseEventMI As ToolStripMenuItem
    Friend WithEvents KeyEventMI As ToolStripMenuItem
    Friend WithEvents PC管理MI As ToolStripMenuItem
    Friend WithEvents Bar7 As ToolStripSeparator
    Friend WithEvents エクスプローラーMI As ToolStripMenuItem
    Friend WithEvents HELPMI As ToolStripMenuItem
    Friend WithEvents ForceEffectMI As ToolStripMenuItem
    Friend WithEvents UseOLEDMI As ToolStripMenuItem
    Friend WithEvents 画像付MI As ToolStripMenuItem
    Friend WithEvents 対象外MI As ToolStripMenuItem
    Friend WithEvents メモリンクMI As ToolStripMenuItem
    Friend WithEvents 自動起動ON As ToolStripMenuItem
    Friend WithEvents Ver情報MI As ToolStripMenuItem
    Friend WithEvents 自動起動OFF As ToolStripMenuItem
    Friend WithEvents NumTAB As NumericUpDown
    Friend WithEvents Menu3 As ContextMenuStrip
    Friend WithEvents 背景色MI As ToolStripMenuItem
    Friend WithEvents フルパス表示MI As ToolStripMenuItem
    Friend WithEvents 折返MI As ToolStripMenuItem
    Friend WithEvents 鍵保持MI As ToolStripMenuItem
    Friend WithEvents フォントMI As ToolStripMenuItem
    Friend WithEvents Menu4 As ContextMenuStrip
    Friend WithEvents 強制整列MI As ToolStripMenuItem
    Friend WithEvents URL表示MI As ToolStripMenuItem
    Friend WithEvents URL0 As ToolStripMenuItem
    Friend WithEvents URL1 As ToolStripMenuItem
End Class
End Namespace
