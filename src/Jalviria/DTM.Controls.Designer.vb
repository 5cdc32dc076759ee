Namespace Jalviria
Partial Class DTM
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFN As System.Windows.Forms.TextBox
    Friend WithEvents Bt_New As Button
    Friend WithEvents Bt_Html As Button
    Friend WithEvents Bt_UTF As Button
    Friend WithEvents WebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents Bt_SJIS As Button
    Friend WithEvents FileListBox As ListBox
    Friend WithEvents BOX00 As Button
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents Bt_Font As Button
    Friend WithEvents Bt_Save As Button
    Friend WithEvents Bt_DEL As Button
    Friend WithEvents Bt_ReLoad As Button
    Friend WithEvents Bt_RO As Button
    Friend WithEvents Menu1 As ContextMenuStrip
    Friend WithEvents 終了MI As ToolStripMenuItem
    Friend WithEvents Menu2 As ContextMenuStrip
    Friend WithEvents 移動MI As ToolStripMenuItem
    Friend WithEvents Bt_Sort As Button
    Friend WithEvents 新規メモMI As ToolStripMenuItem
    Friend WithEvents Border2 As ToolStripSeparator
    Friend WithEvents MojiCode As ComboBox
    Friend WithEvents Bt_EUC As Button
    Friend WithEvents Bt_Left As Button
    Friend WithEvents Bt_Right As Button
    Friend WithEvents Border3 As ToolStripSeparator
    Friend WithEvents Border1 As ToolStripSeparator
    Friend WithEvents Bt_Search As Button
    Friend WithEvents TextBoxFind As System.Windows.Forms.TextBox
    Friend WithEvents メモ切替MI As ToolStripMenuItem
    Friend WithEvents メモ設定MI As ToolStripMenuItem
    Friend WithEvents Bt_Next As Button
    Friend WithEvents Bt_JIS As Button
    Friend WithEvents 整列停止MI As ToolStripMenuItem
    Friend WithEvents エディタMI As ToolStripMenuItem
    Friend WithEvents ファイル実行MI As ToolStripMenuItem
    Friend WithEvents メモ帳で開くMI As ToolStripMenuItem
    Friend WithEvents メモ非表示MI As ToolStripMenuItem
    Friend WithEvents 電卓MI As ToolStripMenuItem
    Friend WithEvents Border6 As ToolStripSeparator
    Friend WithEvents シャミタイマーMI As ToolStripMenuItem
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents コピーMI As ToolStripMenuItem
    Friend WithEvents メモ帳設定MI As ToolStripMenuItem
End Class
End Namespace
