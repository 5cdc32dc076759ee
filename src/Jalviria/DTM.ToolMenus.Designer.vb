Namespace Jalviria
Partial Class DTM
    Inherits System.Windows.Forms.Form

    Friend WithEvents Bt_Prev As System.Windows.Forms.Button
    Friend WithEvents ペイントMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Border4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 複製MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResumeTimer As System.Windows.Forms.Timer
    Friend WithEvents フォルダを開くMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents 再配色MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FitCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Bt_DOWN As System.Windows.Forms.Button
    Friend WithEvents Bt_UP As System.Windows.Forms.Button
    Friend WithEvents 垂直線追加MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 水平線追加MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 線の非表示MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Border5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Border7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents コントロールMI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 日時変更MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents その他MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EventTimer As System.Windows.Forms.Timer
    Friend WithEvents 透明化MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents タスクバー透明化MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Sleep抑制MI As ToolStripMenuItem
    Friend WithEvents MouseEventMI As ToolStripMenuItem
    Friend WithEvents KeyEventMI As ToolStripMenuItem
    Friend WithEvents PC管理MI As ToolStripMenuItem
    Friend WithEvents BorderA1 As ToolStripSeparator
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
    Friend WithEvents Nud_TAB As NumericUpDown
    Friend WithEvents Menu3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 背景色MI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents フルパス表示MI As ToolStripMenuItem
    Friend WithEvents 折返しMI As ToolStripMenuItem
    Friend WithEvents 鍵保持MI As ToolStripMenuItem
    Friend WithEvents フォントMI As ToolStripMenuItem
    Friend WithEvents Menu4 As ContextMenuStrip
    Friend WithEvents 強制整列MI As ToolStripMenuItem
    Friend WithEvents URL表示MI As ToolStripMenuItem
    Friend WithEvents URL0 As ToolStripMenuItem
End Class
End Namespace
