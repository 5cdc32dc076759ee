Namespace garnetro
Partial Class DTM
    Inherits System.Windows.Forms.Form

    Friend WithEvents BOX00 As Button
    Friend WithEvents Bar1 As ToolStripSeparator
    Friend WithEvents Bar2 As ToolStripSeparator
    Friend WithEvents Bar3 As ToolStripSeparator
    Friend WithEvents Bar6 As ToolStripSeparator
    Friend WithEvents Bt_DEL As Button
    Friend WithEvents Bt_EUC As Button
    Friend WithEvents Bt_Find As Button
    Friend WithEvents Bt_Htm As Button
    Friend WithEvents Bt_JIS As Button
    Friend WithEvents Bt_Left As Button
    Friend WithEvents Bt_New As Button
    Friend WithEvents Bt_Next As Button
    Friend WithEvents Bt_Prev As Button
    Friend WithEvents Bt_RO As Button
    Friend WithEvents Bt_Rew As Button
    Friend WithEvents Bt_Right As Button
    Friend WithEvents Bt_SJIS As Button
    Friend WithEvents Bt_Save As Button
    Friend WithEvents Bt_Sort As Button
    Friend WithEvents Bt_UTF8 As Button
    Friend WithEvents Bt_設定 As Button
    Friend WithEvents エディタMI As ToolStripMenuItem
    Friend WithEvents ファイル実行MI As ToolStripMenuItem
    Friend WithEvents メモコピーMI As ToolStripMenuItem
    Friend WithEvents メモ切替MI As ToolStripMenuItem
    Friend WithEvents メモ設定MI As ToolStripMenuItem
    Friend WithEvents メモ帳で開くMI As ToolStripMenuItem
    Friend WithEvents メモ非表示MI As ToolStripMenuItem
    Friend WithEvents 移動MI As ToolStripMenuItem
    Friend WithEvents 終了MI As ToolStripMenuItem
    Friend WithEvents 新規メモMI As ToolStripMenuItem
    Friend WithEvents 整列停止MI As ToolStripMenuItem
    Friend WithEvents 電卓MI As ToolStripMenuItem
    Friend WithEvents シャミタイマーMI As ToolStripMenuItem
    Friend WithEvents FileList As ListBox
    Friend WithEvents FindBox As System.Windows.Forms.TextBox
    Friend WithEvents Menu1 As ContextMenuStrip
    Friend WithEvents Menu2 As ContextMenuStrip
    Friend WithEvents MojiCodeBox As ComboBox
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TextFN As System.Windows.Forms.TextBox
    Friend WithEvents Web As WebBrowser
End Class
End Namespace
