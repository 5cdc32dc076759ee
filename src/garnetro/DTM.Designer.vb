Namespace garnetro
Partial Class DTM
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DTM))
        Me.TextBox = New System.Windows.Forms.TextBox()
        Me.TextFN = New System.Windows.Forms.TextBox()
        Me.Bt_New = New System.Windows.Forms.Button()
        Me.Bt_Htm = New System.Windows.Forms.Button()
        Me.Bt_UTF8 = New System.Windows.Forms.Button()
        Me.Web = New System.Windows.Forms.WebBrowser()
        Me.Bt_SJIS = New System.Windows.Forms.Button()
        Me.FileList = New System.Windows.Forms.ListBox()
        Me.Menu2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.複製MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.移動MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.別窓MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモ帳で開くMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモコピーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ファイル実行MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.フォルダを開くMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモリンクMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.日時変更MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.サブフォルダMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.BOX00 = New System.Windows.Forms.Button()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.新規メモMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar1 = New System.Windows.Forms.ToolStripSeparator()
        Me.メモ非表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.整列停止MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモ設定MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu4 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.メモフォントMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.URL表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.URL0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.URL1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.URL2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.URL3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.上限MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.上限0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.上限1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.上限2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.上限3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.下限MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.下限0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.下限1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.下限2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.下限3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CropMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PinchZoomMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.強制整列MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.BarC1 = New System.Windows.Forms.ToolStripSeparator()
        Me.パレット初期化MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.再配色MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.画像付MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.対象外MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.白文字MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.メモ切替MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar2 = New System.Windows.Forms.ToolStripSeparator()
        Me.シャミタイマーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar3 = New System.Windows.Forms.ToolStripSeparator()
        Me.水平線MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.垂直線MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.線の非表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar4 = New System.Windows.Forms.ToolStripSeparator()
        Me.エディタMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.電卓MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ペイントMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.その他MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar5 = New System.Windows.Forms.ToolStripSeparator()
        Me.コントロールMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.自動起動ON = New System.Windows.Forms.ToolStripMenuItem()
        Me.透明化MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sleep抑制MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.MouseEventMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.KeyEventMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.タスクバー透明化MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceEffectMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseOLEDMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar7 = New System.Windows.Forms.ToolStripSeparator()
        Me.エクスプローラーMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.PC管理MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.タスクMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.デバイスMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ディスクMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.電源MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.電源詳細MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.DOSMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.WinDMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar8 = New System.Windows.Forms.ToolStripSeparator()
        Me.スリープMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.シャットダウンMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ロックMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ログアウトMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar9 = New System.Windows.Forms.ToolStripSeparator()
        Me.HELPMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Ver情報MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bar6 = New System.Windows.Forms.ToolStripSeparator()
        Me.自動起動OFF = New System.Windows.Forms.ToolStripMenuItem()
        Me.終了MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.フォントMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.TAB幅MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.TAB2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TAB4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TAB6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TAB8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.背景色MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.BarB1 = New System.Windows.Forms.ToolStripSeparator()
        Me.フルパス表示MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.折返MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.鍵保持MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Htm検索MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.拡張子MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.WMPMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.BarB2 = New System.Windows.Forms.ToolStripSeparator()
        Me.背景色初期化MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.BarB3 = New System.Windows.Forms.ToolStripSeparator()
        Me.見出しMI = New System.Windows.Forms.ToolStripMenuItem()
        Me.文字色MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.太字MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.下線MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.打消線MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.BarB4 = New System.Windows.Forms.ToolStripSeparator()
        Me.画像挿入MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.表挿入MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.リスト挿入MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.区切線挿入MI = New System.Windows.Forms.ToolStripMenuItem()
        Me.Bt_設定 = New System.Windows.Forms.Button()
        Me.Bt_Save = New System.Windows.Forms.Button()
        Me.Bt_DEL = New System.Windows.Forms.Button()
        Me.Bt_Rew = New System.Windows.Forms.Button()
        Me.Bt_RO = New System.Windows.Forms.Button()
        Me.Bt_Sort = New System.Windows.Forms.Button()
        Me.MojiCodeBox = New System.Windows.Forms.ComboBox()
        Me.Bt_EUC = New System.Windows.Forms.Button()
        Me.Bt_Left = New System.Windows.Forms.Button()
        Me.Bt_Right = New System.Windows.Forms.Button()
        Me.Bt_Find = New System.Windows.Forms.Button()
        Me.FindBox = New System.Windows.Forms.TextBox()
        Me.Bt_Next = New System.Windows.Forms.Button()
        Me.Bt_JIS = New System.Windows.Forms.Button()
        Me.Bt_Prev = New System.Windows.Forms.Button()
        Me.ResumeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TrackBar = New System.Windows.Forms.TrackBar()
        Me.FitCheck = New System.Windows.Forms.CheckBox()
        Me.Bt_ぁ = New System.Windows.Forms.Button()
        Me.Bt_あ = New System.Windows.Forms.Button()
        Me.EventTimer = New System.Windows.Forms.Timer(Me.components)
        Me.NumTAB = New System.Windows.Forms.NumericUpDown()
        Me.Menu2.SuspendLayout()
        Me.Menu1.SuspendLayout()
        Me.Menu4.SuspendLayout()
        Me.Menu3.SuspendLayout()
        CType(Me.TrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumTAB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox
        '
        Me.TextBox.AcceptsTab = True
        Me.TextBox.AllowDrop = True
        Me.TextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox.BackColor = System.Drawing.Color.Ivory
        Me.TextBox.Font = New System.Drawing.Font("メイリオ", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox.Location = New System.Drawing.Point(210, 85)
        Me.TextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.TextBox.MaxLength = 0
        Me.TextBox.Multiline = True
        Me.TextBox.Name = "TextBox"
        Me.TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox.Size = New System.Drawing.Size(570, 438)
        Me.TextBox.TabIndex = 34
        Me.TextBox.TabStop = False
        '
        'TextFN
        '
        Me.TextFN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextFN.BackColor = System.Drawing.Color.OldLace
        Me.TextFN.Font = New System.Drawing.Font("Meiryo UI", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextFN.Location = New System.Drawing.Point(210, 63)
        Me.TextFN.Margin = New System.Windows.Forms.Padding(0)
        Me.TextFN.Name = "TextFN"
        Me.TextFN.Size = New System.Drawing.Size(570, 25)
        Me.TextFN.TabIndex = 33
        Me.TextFN.TabStop = False
        '
        'Bt_New
        '
        Me.Bt_New.BackColor = System.Drawing.Color.MintCream
        Me.Bt_New.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_New.Location = New System.Drawing.Point(0, 36)
        Me.Bt_New.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_New.Name = "Bt_New"
        Me.Bt_New.Size = New System.Drawing.Size(60, 27)
        Me.Bt_New.TabIndex = 11
        Me.Bt_New.Text = "New"
        Me.Bt_New.UseVisualStyleBackColor = False
        '
        'Bt_Htm
        '
        Me.Bt_Htm.BackColor = System.Drawing.Color.LightYellow
        Me.Bt_Htm.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_Htm.Location = New System.Drawing.Point(480, 36)
        Me.Bt_Htm.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Htm.Name = "Bt_Htm"
        Me.Bt_Htm.Size = New System.Drawing.Size(60, 27)
        Me.Bt_Htm.TabIndex = 20
        Me.Bt_Htm.Text = "HTML"
        Me.Bt_Htm.UseVisualStyleBackColor = False
        '
        'Bt_UTF8
        '
        Me.Bt_UTF8.BackColor = System.Drawing.Color.LightYellow
        Me.Bt_UTF8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bt_UTF8.Location = New System.Drawing.Point(240, 36)
        Me.Bt_UTF8.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_UTF8.Name = "Bt_UTF8"
        Me.Bt_UTF8.Size = New System.Drawing.Size(60, 27)
        Me.Bt_UTF8.TabIndex = 16
        Me.Bt_UTF8.Text = "Unicode"
        Me.Bt_UTF8.UseVisualStyleBackColor = False
        '
        'Web
        '
        Me.Web.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Web.Location = New System.Drawing.Point(210, 63)
        Me.Web.Margin = New System.Windows.Forms.Padding(0)
        Me.Web.MinimumSize = New System.Drawing.Size(23, 27)
        Me.Web.Name = "Web"
        Me.Web.ScriptErrorsSuppressed = True
        Me.Web.Size = New System.Drawing.Size(570, 460)
        Me.Web.TabIndex = 44
        Me.Web.TabStop = False
        '
        'Bt_SJIS
        '
        Me.Bt_SJIS.BackColor = System.Drawing.Color.LightYellow
        Me.Bt_SJIS.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_SJIS.Location = New System.Drawing.Point(360, 36)
        Me.Bt_SJIS.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_SJIS.Name = "Bt_SJIS"
        Me.Bt_SJIS.Size = New System.Drawing.Size(60, 27)
        Me.Bt_SJIS.TabIndex = 18
        Me.Bt_SJIS.Text = "S-JIS"
        Me.Bt_SJIS.UseVisualStyleBackColor = False
        '
        'FileList
        '
        Me.FileList.AllowDrop = True
        Me.FileList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FileList.BackColor = System.Drawing.Color.Ivory
        Me.FileList.ContextMenuStrip = Me.Menu2
        Me.FileList.FormattingEnabled = True
        Me.FileList.HorizontalScrollbar = True
        Me.FileList.IntegralHeight = False
        Me.FileList.ItemHeight = 15
        Me.FileList.Location = New System.Drawing.Point(0, 63)
        Me.FileList.Margin = New System.Windows.Forms.Padding(0)
        Me.FileList.Name = "FileList"
        Me.FileList.Size = New System.Drawing.Size(210, 460)
        Me.FileList.TabIndex = 32
        Me.FileList.TabStop = False
        '
        'Menu2
        '
        Me.Menu2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.複製MI, Me.移動MI, Me.別窓MI, Me.メモ帳で開くMI, Me.メモコピーMI, Me.ファイル実行MI, Me.フォルダを開くMI, Me.メモリンクMI, Me.日時変更MI, Me.サブフォルダMI})
        Me.Menu2.Name = "ContextMenuStrip2"
        Me.Menu2.Size = New System.Drawing.Size(170, 224)
        '
        '複製MI
        '
        Me.複製MI.Name = "複製MI"
        Me.複製MI.Size = New System.Drawing.Size(169, 22)
        Me.複製MI.Text = "複製"
        '
        '移動MI
        '
        Me.移動MI.Name = "移動MI"
        Me.移動MI.Size = New System.Drawing.Size(169, 22)
        Me.移動MI.Text = "移動"
        '
        '別窓MI
        '
        Me.別窓MI.Name = "別窓MI"
        Me.別窓MI.Size = New System.Drawing.Size(169, 22)
        Me.別窓MI.Text = "別窓で表示"
        '
        'メモ帳で開くMI
        '
        Me.メモ帳で開くMI.Name = "メモ帳で開くMI"
        Me.メモ帳で開くMI.Size = New System.Drawing.Size(169, 22)
        Me.メモ帳で開くMI.Text = "メモ帳で開く"
        '
        'メモコピーMI
        '
        Me.メモコピーMI.Image = CType(resources.GetObject("メモコピーMI.Image"), System.Drawing.Image)
        Me.メモコピーMI.Name = "メモコピーMI"
        Me.メモコピーMI.Size = New System.Drawing.Size(169, 22)
        Me.メモコピーMI.Text = "クリップボードへコピー"
        '
        'ファイル実行MI
        '
        Me.ファイル実行MI.Name = "ファイル実行MI"
        Me.ファイル実行MI.Size = New System.Drawing.Size(169, 22)
        Me.ファイル実行MI.Text = "ファイルを実行"
        '
        'フォルダを開くMI
        '
        Me.フォルダを開くMI.Name = "フォルダを開くMI"
        Me.フォルダを開くMI.Size = New System.Drawing.Size(169, 22)
        Me.フォルダを開くMI.Text = "フォルダを開く"
        '
        'メモリンクMI
        '
        Me.メモリンクMI.Name = "メモリンクMI"
        Me.メモリンクMI.Size = New System.Drawing.Size(169, 22)
        Me.メモリンクMI.Text = "リンクをコピー"
        '
        '日時変更MI
        '
        Me.日時変更MI.Name = "日時変更MI"
        Me.日時変更MI.Size = New System.Drawing.Size(169, 22)
        Me.日時変更MI.Text = "タイムスタンプ変更"
        '
        'サブフォルダMI
        '
        Me.サブフォルダMI.Image = CType(resources.GetObject("サブフォルダMI.Image"), System.Drawing.Image)
        Me.サブフォルダMI.Name = "サブフォルダMI"
        Me.サブフォルダMI.Size = New System.Drawing.Size(169, 22)
        Me.サブフォルダMI.Text = "サブフォルダを表示"
        '
        'BOX00
        '
        Me.BOX00.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BOX00.Font = New System.Drawing.Font("Meiryo UI", 8.0!)
        Me.BOX00.Location = New System.Drawing.Point(0, 0)
        Me.BOX00.Margin = New System.Windows.Forms.Padding(0)
        Me.BOX00.Name = "BOX00"
        Me.BOX00.Size = New System.Drawing.Size(60, 36)
        Me.BOX00.TabIndex = 0
        Me.BOX00.Text = "BOX 00"
        Me.BOX00.UseMnemonic = False
        Me.BOX00.UseVisualStyleBackColor = False
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.Menu1
        Me.NotifyIcon.Text = "付箋紙"
        Me.NotifyIcon.Visible = True
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新規メモMI, Me.Bar1, Me.メモ非表示MI, Me.整列停止MI, Me.メモ設定MI, Me.再配色MI, Me.メモ切替MI, Me.Bar2, Me.シャミタイマーMI, Me.Bar3, Me.水平線MI, Me.垂直線MI, Me.線の非表示MI, Me.Bar4, Me.エディタMI, Me.電卓MI, Me.ペイントMI, Me.その他MI, Me.Bar5, Me.コントロールMI, Me.Bar6, Me.自動起動OFF, Me.終了MI})
        Me.Menu1.Name = "ContextMenuStrip1"
        Me.Menu1.Size = New System.Drawing.Size(161, 414)
        '
        '新規メモMI
        '
        Me.新規メモMI.Name = "新規メモMI"
        Me.新規メモMI.Size = New System.Drawing.Size(160, 22)
        Me.新規メモMI.Text = "新規作成"
        '
        'Bar1
        '
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(157, 6)
        '
        'メモ非表示MI
        '
        Me.メモ非表示MI.Name = "メモ非表示MI"
        Me.メモ非表示MI.Size = New System.Drawing.Size(160, 22)
        Me.メモ非表示MI.Text = "非表示"
        '
        '整列停止MI
        '
        Me.整列停止MI.Name = "整列停止MI"
        Me.整列停止MI.Size = New System.Drawing.Size(160, 22)
        Me.整列停止MI.Text = "整列の停止"
        '
        'メモ設定MI
        '
        Me.メモ設定MI.DropDown = Me.Menu4
        Me.メモ設定MI.Name = "メモ設定MI"
        Me.メモ設定MI.Size = New System.Drawing.Size(160, 22)
        Me.メモ設定MI.Text = "設定"
        '
        'Menu4
        '
        Me.Menu4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.メモフォントMI, Me.URL表示MI, Me.上限MI, Me.下限MI, Me.PinchZoomMI, Me.CropMI, Me.強制整列MI, Me.BarC1, Me.パレット初期化MI})
        Me.Menu4.Name = "Menu4"
        Me.Menu4.Size = New System.Drawing.Size(146, 186)
        '
        'メモフォントMI
        '
        Me.メモフォントMI.Name = "メモフォントMI"
        Me.メモフォントMI.Size = New System.Drawing.Size(145, 22)
        Me.メモフォントMI.Text = "フォント(付箋)"
        '
        'URL表示MI
        '
        Me.URL表示MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.URL0, Me.URL1, Me.URL2, Me.URL3})
        Me.URL表示MI.Name = "URL表示MI"
        Me.URL表示MI.Size = New System.Drawing.Size(145, 22)
        Me.URL表示MI.Text = "URL表示"
        '
        'URL0
        '
        Me.URL0.Name = "URL0"
        Me.URL0.Size = New System.Drawing.Size(110, 22)
        Me.URL0.Text = "０階層"
        '
        'URL1
        '
        Me.URL1.Name = "URL1"
        Me.URL1.Size = New System.Drawing.Size(110, 22)
        Me.URL1.Text = "１階層"
        '
        'URL2
        '
        Me.URL2.Name = "URL2"
        Me.URL2.Size = New System.Drawing.Size(110, 22)
        Me.URL2.Text = "２階層"
        '
        'URL3
        '
        Me.URL3.Name = "URL3"
        Me.URL3.Size = New System.Drawing.Size(110, 22)
        Me.URL3.Text = "３階層"
        '
        '上限MI
        '
        Me.上限MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.上限0, Me.上限1, Me.上限2, Me.上限3})
        Me.上限MI.Name = "上限MI"
        Me.上限MI.Size = New System.Drawing.Size(145, 22)
        Me.上限MI.Text = "上限制限"
        '
        '上限0
        '
        Me.上限0.Name = "上限0"
        Me.上限0.Size = New System.Drawing.Size(98, 22)
        Me.上限0.Text = "全列"
        '
        '上限1
        '
        Me.上限1.Name = "上限1"
        Me.上限1.Size = New System.Drawing.Size(98, 22)
        Me.上限1.Text = "１列"
        '
        '上限2
        '
        Me.上限2.Name = "上限2"
        Me.上限2.Size = New System.Drawing.Size(98, 22)
        Me.上限2.Text = "２列"
        '
        '上限3
        '
        Me.上限3.Name = "上限3"
        Me.上限3.Size = New System.Drawing.Size(98, 22)
        Me.上限3.Text = "３列"
        '
        '下限MI
        '
        Me.下限MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.下限0, Me.下限1, Me.下限2, Me.下限3})
        Me.下限MI.Name = "下限MI"
        Me.下限MI.Size = New System.Drawing.Size(145, 22)
        Me.下限MI.Text = "下限制限"
        '
        '下限0
        '
        Me.下限0.Name = "下限0"
        Me.下限0.Size = New System.Drawing.Size(98, 22)
        Me.下限0.Text = "全列"
        '
        '下限1
        '
        Me.下限1.Name = "下限1"
        Me.下限1.Size = New System.Drawing.Size(98, 22)
        Me.下限1.Text = "１列"
        '
        '下限2
        '
        Me.下限2.Name = "下限2"
        Me.下限2.Size = New System.Drawing.Size(98, 22)
        Me.下限2.Text = "２列"
        '
        '下限3
        '
        Me.下限3.Name = "下限3"
        Me.下限3.Size = New System.Drawing.Size(98, 22)
        Me.下限3.Text = "３列"
        '
        'CropMI
        '
        Me.CropMI.CheckOnClick = True
        Me.CropMI.Name = "CropMI"
        Me.CropMI.Size = New System.Drawing.Size(145, 22)
        Me.CropMI.Text = "画像のクロップ"
        '
        'PinchZoomMI
        '
        Me.PinchZoomMI.CheckOnClick = True
        Me.PinchZoomMI.Name = "PinchZoomMI"
        Me.PinchZoomMI.Size = New System.Drawing.Size(145, 22)
        Me.PinchZoomMI.Text = "ピンチズーム"
        '
        '強制整列MI
        '
        Me.強制整列MI.Name = "強制整列MI"
        Me.強制整列MI.Size = New System.Drawing.Size(145, 22)
        Me.強制整列MI.Text = "強制整列"
        '
        'BarC1
        '
        Me.BarC1.Name = "BarC1"
        Me.BarC1.Size = New System.Drawing.Size(142, 6)
        '
        'パレット初期化MI
        '
        Me.パレット初期化MI.Name = "パレット初期化MI"
        Me.パレット初期化MI.Size = New System.Drawing.Size(145, 22)
        Me.パレット初期化MI.Text = "パレット初期化"
        '
        '再配色MI
        '
        Me.再配色MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.画像付MI, Me.対象外MI, Me.白文字MI})
        Me.再配色MI.Name = "再配色MI"
        Me.再配色MI.Size = New System.Drawing.Size(160, 22)
        Me.再配色MI.Text = "再配色"
        '
        '画像付MI
        '
        Me.画像付MI.CheckOnClick = True
        Me.画像付MI.Name = "画像付MI"
        Me.画像付MI.Size = New System.Drawing.Size(134, 22)
        Me.画像付MI.Text = "画像付"
        '
        '対象外MI
        '
        Me.対象外MI.CheckOnClick = True
        Me.対象外MI.Name = "対象外MI"
        Me.対象外MI.Size = New System.Drawing.Size(134, 22)
        Me.対象外MI.Text = "整列対象外"
        '
        '白文字MI
        '
        Me.白文字MI.CheckOnClick = True
        Me.白文字MI.Name = "白文字MI"
        Me.白文字MI.Size = New System.Drawing.Size(134, 22)
        Me.白文字MI.Text = "白文字"
        '
        'メモ切替MI
        '
        Me.メモ切替MI.Name = "メモ切替MI"
        Me.メモ切替MI.Size = New System.Drawing.Size(160, 22)
        Me.メモ切替MI.Text = "メモ切替"
        '
        'Bar2
        '
        Me.Bar2.Name = "Bar2"
        Me.Bar2.Size = New System.Drawing.Size(157, 6)
        '
        'シャミタイマーMI
        '
        Me.シャミタイマーMI.Image = CType(resources.GetObject("シャミタイマーMI.Image"), System.Drawing.Image)
        Me.シャミタイマーMI.Name = "シャミタイマーMI"
        Me.シャミタイマーMI.Size = New System.Drawing.Size(160, 22)
        Me.シャミタイマーMI.Text = "シャミタイマー"
        '
        'Bar3
        '
        Me.Bar3.Name = "Bar3"
        Me.Bar3.Size = New System.Drawing.Size(157, 6)
        '
        '水平線MI
        '
        Me.水平線MI.Name = "水平線MI"
        Me.水平線MI.Size = New System.Drawing.Size(160, 22)
        Me.水平線MI.Text = "水平線の追加"
        '
        '垂直線MI
        '
        Me.垂直線MI.Name = "垂直線MI"
        Me.垂直線MI.Size = New System.Drawing.Size(160, 22)
        Me.垂直線MI.Text = "垂直線の追加"
        '
        '線の非表示MI
        '
        Me.線の非表示MI.Name = "線の非表示MI"
        Me.線の非表示MI.Size = New System.Drawing.Size(160, 22)
        Me.線の非表示MI.Text = "線の非表示"
        '
        'Bar4
        '
        Me.Bar4.Name = "Bar4"
        Me.Bar4.Size = New System.Drawing.Size(157, 6)
        '
        'エディタMI
        '
        Me.エディタMI.Image = CType(resources.GetObject("エディタMI.Image"), System.Drawing.Image)
        Me.エディタMI.Name = "エディタMI"
        Me.エディタMI.Size = New System.Drawing.Size(160, 22)
        Me.エディタMI.Text = "メモ帳(notepad)"
        '
        '電卓MI
        '
        Me.電卓MI.Image = CType(resources.GetObject("電卓MI.Image"), System.Drawing.Image)
        Me.電卓MI.Name = "電卓MI"
        Me.電卓MI.Size = New System.Drawing.Size(160, 22)
        Me.電卓MI.Text = "電卓(calc)"
        '
        'ペイントMI
        '
        Me.ペイントMI.Image = CType(resources.GetObject("ペイントMI.Image"), System.Drawing.Image)
        Me.ペイントMI.Name = "ペイントMI"
        Me.ペイントMI.Size = New System.Drawing.Size(160, 22)
        Me.ペイントMI.Text = "ペイント(mspaint)"
        '
        'その他MI
        '
        Me.その他MI.Name = "その他MI"
        Me.その他MI.Size = New System.Drawing.Size(160, 22)
        Me.その他MI.Text = "その他"
        '
        'Bar5
        '
        Me.Bar5.Name = "Bar5"
        Me.Bar5.Size = New System.Drawing.Size(157, 6)
        '
        'コントロールMI
        '
        Me.コントロールMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.自動起動ON, Me.透明化MI, Me.Sleep抑制MI, Me.タスクバー透明化MI, Me.Bar7, Me.エクスプローラーMI, Me.PC管理MI, Me.DOSMI, Me.WinDMI, Me.Bar8, Me.スリープMI, Me.ロックMI, Me.Bar9, Me.HELPMI, Me.Ver情報MI})
        Me.コントロールMI.Name = "コントロールMI"
        Me.コントロールMI.Size = New System.Drawing.Size(160, 22)
        Me.コントロールMI.Text = "コントロールパネル"
        '
        '自動起動ON
        '
        Me.自動起動ON.Name = "自動起動ON"
        Me.自動起動ON.Size = New System.Drawing.Size(167, 22)
        Me.自動起動ON.Text = "自動起動"
        '
        '透明化MI
        '
        Me.透明化MI.Name = "透明化MI"
        Me.透明化MI.Size = New System.Drawing.Size(167, 22)
        Me.透明化MI.Text = "半透明化"
        '
        'Sleep抑制MI
        '
        Me.Sleep抑制MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MouseEventMI, Me.KeyEventMI})
        Me.Sleep抑制MI.Name = "Sleep抑制MI"
        Me.Sleep抑制MI.Size = New System.Drawing.Size(167, 22)
        Me.Sleep抑制MI.Text = "イベント入力"
        '
        'MouseEventMI
        '
        Me.MouseEventMI.CheckOnClick = True
        Me.MouseEventMI.Name = "MouseEventMI"
        Me.MouseEventMI.Size = New System.Drawing.Size(139, 22)
        Me.MouseEventMI.Text = "MouseEvent"
        '
        'KeyEventMI
        '
        Me.KeyEventMI.CheckOnClick = True
        Me.KeyEventMI.Name = "KeyEventMI"
        Me.KeyEventMI.Size = New System.Drawing.Size(139, 22)
        Me.KeyEventMI.Text = "KeyEvent"
        '
        'タスクバー透明化MI
        '
        Me.タスクバー透明化MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ForceEffectMI, Me.UseOLEDMI})
        Me.タスクバー透明化MI.Name = "タスクバー透明化MI"
        Me.タスクバー透明化MI.Size = New System.Drawing.Size(167, 22)
        Me.タスクバー透明化MI.Text = "タスクバー透明化"
        '
        'ForceEffectMI
        '
        Me.ForceEffectMI.Name = "ForceEffectMI"
        Me.ForceEffectMI.Size = New System.Drawing.Size(164, 22)
        Me.ForceEffectMI.Text = "ForceEffectMode"
        '
        'UseOLEDMI
        '
        Me.UseOLEDMI.Name = "UseOLEDMI"
        Me.UseOLEDMI.Size = New System.Drawing.Size(164, 22)
        Me.UseOLEDMI.Text = "UseOLEDTaskbar"
        '
        'Bar7
        '
        Me.Bar7.Name = "Bar7"
        Me.Bar7.Size = New System.Drawing.Size(164, 6)
        '
        'エクスプローラーMI
        '
        Me.エクスプローラーMI.Name = "エクスプローラーMI"
        Me.エクスプローラーMI.Size = New System.Drawing.Size(167, 22)
        Me.エクスプローラーMI.Text = "エクスプローラー"
        '
        'PC管理MI
        '
        Me.PC管理MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.タスクMI, Me.デバイスMI, Me.ディスクMI, Me.電源MI, Me.電源詳細MI})
        Me.PC管理MI.Name = "PC管理MI"
        Me.PC管理MI.Size = New System.Drawing.Size(167, 22)
        Me.PC管理MI.Text = "コンピューターの管理"
        '
        'タスクMI
        '
        Me.タスクMI.Name = "タスクMI"
        Me.タスクMI.Size = New System.Drawing.Size(164, 22)
        Me.タスクMI.Text = "タスクマネージャー"
        '
        'デバイスMI
        '
        Me.デバイスMI.Name = "デバイスMI"
        Me.デバイスMI.Size = New System.Drawing.Size(164, 22)
        Me.デバイスMI.Text = "デバイスマネージャー"
        '
        'ディスクMI
        '
        Me.ディスクMI.Name = "ディスクMI"
        Me.ディスクMI.Size = New System.Drawing.Size(164, 22)
        Me.ディスクMI.Text = "ディスク管理"
        '
        '電源MI
        '
        Me.電源MI.Image = CType(resources.GetObject("電源MI.Image"), System.Drawing.Image)
        Me.電源MI.Name = "電源MI"
        Me.電源MI.Size = New System.Drawing.Size(164, 22)
        Me.電源MI.Text = "電源オプション"
        '
        '電源詳細MI
        '
        Me.電源詳細MI.Name = "電源詳細MI"
        Me.電源詳細MI.Size = New System.Drawing.Size(164, 22)
        Me.電源詳細MI.Text = "電源管理詳細"
        '
        'DOSMI
        '
        Me.DOSMI.Name = "DOSMI"
        Me.DOSMI.Size = New System.Drawing.Size(167, 22)
        Me.DOSMI.Text = "MS-DOS"
        '
        'WinDMI
        '
        Me.WinDMI.Name = "WinDMI"
        Me.WinDMI.Size = New System.Drawing.Size(167, 22)
        Me.WinDMI.Text = "デスクトップの表示"
        '
        'Bar8
        '
        Me.Bar8.Name = "Bar8"
        Me.Bar8.Size = New System.Drawing.Size(164, 6)
        '
        'スリープMI
        '
        Me.スリープMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.シャットダウンMI})
        Me.スリープMI.Name = "スリープMI"
        Me.スリープMI.Size = New System.Drawing.Size(167, 22)
        Me.スリープMI.Text = "スリープ"
        '
        'シャットダウンMI
        '
        Me.シャットダウンMI.Name = "シャットダウンMI"
        Me.シャットダウンMI.Size = New System.Drawing.Size(135, 22)
        Me.シャットダウンMI.Text = "シャットダウン"
        '
        'ロックMI
        '
        Me.ロックMI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ログアウトMI})
        Me.ロックMI.Name = "ロックMI"
        Me.ロックMI.Size = New System.Drawing.Size(167, 22)
        Me.ロックMI.Text = "ロック"
        '
        'ログアウトMI
        '
        Me.ログアウトMI.Name = "ログアウトMI"
        Me.ログアウトMI.Size = New System.Drawing.Size(118, 22)
        Me.ログアウトMI.Text = "ログアウト"
        '
        'Bar9
        '
        Me.Bar9.Name = "Bar9"
        Me.Bar9.Size = New System.Drawing.Size(164, 6)
        '
        'HELPMI
        '
        Me.HELPMI.Name = "HELPMI"
        Me.HELPMI.Size = New System.Drawing.Size(167, 22)
        Me.HELPMI.Text = "簡易ヘルプ"
        '
        'Ver情報MI
        '
        Me.Ver情報MI.Name = "Ver情報MI"
        Me.Ver情報MI.Size = New System.Drawing.Size(167, 22)
        Me.Ver情報MI.Text = "バージョン情報"
        '
        'Bar6
        '
        Me.Bar6.Name = "Bar6"
        Me.Bar6.Size = New System.Drawing.Size(157, 6)
        '
        '自動起動OFF
        '
        Me.自動起動OFF.Name = "自動起動OFF"
        Me.自動起動OFF.Size = New System.Drawing.Size(160, 22)
        Me.自動起動OFF.Text = "自動起動"
        '
        '終了MI
        '
        Me.終了MI.Image = CType(resources.GetObject("終了MI.Image"), System.Drawing.Image)
        Me.終了MI.Name = "終了MI"
        Me.終了MI.Size = New System.Drawing.Size(160, 22)
        Me.終了MI.Text = "終了"
        '
        'Menu3
        '
        Me.Menu3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.フォントMI, Me.TAB幅MI, Me.背景色MI, Me.BarB1, Me.フルパス表示MI, Me.折返MI, Me.鍵保持MI, Me.Htm検索MI, Me.拡張子MI, Me.WMPMI, Me.BarB2, Me.背景色初期化MI, Me.BarB3, Me.見出しMI, Me.文字色MI, Me.太字MI, Me.下線MI, Me.打消線MI, Me.BarB4, Me.画像挿入MI, Me.表挿入MI, Me.リスト挿入MI, Me.区切線挿入MI})
        Me.Menu3.Name = "Menu3"
        Me.Menu3.Size = New System.Drawing.Size(153, 446)
        '
        'フォントMI
        '
        Me.フォントMI.Name = "フォントMI"
        Me.フォントMI.Size = New System.Drawing.Size(152, 22)
        Me.フォントMI.Text = "フォント(メモ帳)"
        '
        'TAB幅MI
        '
        Me.TAB幅MI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TAB2, Me.TAB4, Me.TAB6, Me.TAB8})
        Me.TAB幅MI.Name = "TAB幅MI"
        Me.TAB幅MI.Size = New System.Drawing.Size(152, 22)
        Me.TAB幅MI.Text = "TAB幅"
        '
        'TAB2
        '
        Me.TAB2.Name = "TAB2"
        Me.TAB2.Size = New System.Drawing.Size(80, 22)
        Me.TAB2.Text = "2"
        '
        'TAB4
        '
        Me.TAB4.Name = "TAB4"
        Me.TAB4.Size = New System.Drawing.Size(80, 22)
        Me.TAB4.Text = "4"
        '
        'TAB6
        '
        Me.TAB6.Name = "TAB6"
        Me.TAB6.Size = New System.Drawing.Size(80, 22)
        Me.TAB6.Text = "6"
        '
        'TAB8
        '
        Me.TAB8.Name = "TAB8"
        Me.TAB8.Size = New System.Drawing.Size(80, 22)
        Me.TAB8.Text = "8"
        '
        '背景色MI
        '
        Me.背景色MI.Name = "背景色MI"
        Me.背景色MI.Size = New System.Drawing.Size(152, 22)
        Me.背景色MI.Text = "背景色"
        '
        'BarB1
        '
        Me.BarB1.Name = "BarB1"
        Me.BarB1.Size = New System.Drawing.Size(149, 6)
        '
        'フルパス表示MI
        '
        Me.フルパス表示MI.Name = "フルパス表示MI"
        Me.フルパス表示MI.Size = New System.Drawing.Size(152, 22)
        Me.フルパス表示MI.Text = "フルパス表示"
        '
        '折返MI
        '
        Me.折返MI.Name = "折返MI"
        Me.折返MI.Size = New System.Drawing.Size(152, 22)
        Me.折返MI.Text = "折り返しの停止"
        '
        '鍵保持MI
        '
        Me.鍵保持MI.CheckOnClick = True
        Me.鍵保持MI.Name = "鍵保持MI"
        Me.鍵保持MI.Size = New System.Drawing.Size(152, 22)
        Me.鍵保持MI.Text = "鍵を保持"
        '
        'Htm検索MI
        '
        Me.Htm検索MI.CheckOnClick = True
        Me.Htm検索MI.Name = "Htm検索MI"
        Me.Htm検索MI.Size = New System.Drawing.Size(152, 22)
        Me.Htm検索MI.Text = "HTMLで検索"
        '
        '拡張子MI
        '
        Me.拡張子MI.CheckOnClick = True
        Me.拡張子MI.Name = "拡張子MI"
        Me.拡張子MI.Size = New System.Drawing.Size(152, 22)
        Me.拡張子MI.Text = "拡張子の付与"
        '
        'WMPMI
        '
        Me.WMPMI.CheckOnClick = True
        Me.WMPMI.Name = "WMPMI"
        Me.WMPMI.Size = New System.Drawing.Size(152, 22)
        Me.WMPMI.Text = "WMPを優先"
        '
        'BarB2
        '
        Me.BarB2.Name = "BarB2"
        Me.BarB2.Size = New System.Drawing.Size(149, 6)
        '
        '背景色初期化MI
        '
        Me.背景色初期化MI.Name = "背景色初期化MI"
        Me.背景色初期化MI.Size = New System.Drawing.Size(152, 22)
        Me.背景色初期化MI.Text = "パレット初期化"
        '
        'BarB3
        '
        Me.BarB3.Name = "BarB3"
        Me.BarB3.Size = New System.Drawing.Size(149, 6)
        '
        '見出しMI
        '
        Me.見出しMI.Name = "見出しMI"
        Me.見出しMI.Size = New System.Drawing.Size(152, 22)
        Me.見出しMI.Text = "見出し <Hn>"
        '
        '文字色MI
        '
        Me.文字色MI.Name = "文字色MI"
        Me.文字色MI.Size = New System.Drawing.Size(152, 22)
        Me.文字色MI.Text = "色 <COLOR>"
        '
        '太字MI
        '
        Me.太字MI.Name = "太字MI"
        Me.太字MI.Size = New System.Drawing.Size(152, 22)
        Me.太字MI.Text = "太字 <B>"
        '
        '下線MI
        '
        Me.下線MI.Name = "下線MI"
        Me.下線MI.Size = New System.Drawing.Size(152, 22)
        Me.下線MI.Text = "下線 <U>"
        '
        '打消線MI
        '
        Me.打消線MI.Name = "打消線MI"
        Me.打消線MI.Size = New System.Drawing.Size(152, 22)
        Me.打消線MI.Text = "打ち消し線 <S>"
        '
        'BarB4
        '
        Me.BarB4.Name = "BarB4"
        Me.BarB4.Size = New System.Drawing.Size(149, 6)
        '
        '画像挿入MI
        '
        Me.画像挿入MI.Name = "画像挿入MI"
        Me.画像挿入MI.Size = New System.Drawing.Size(152, 22)
        Me.画像挿入MI.Text = "AV画像の挿入"
        '
        '表挿入MI
        '
        Me.表挿入MI.Name = "表挿入MI"
        Me.表挿入MI.Size = New System.Drawing.Size(152, 22)
        Me.表挿入MI.Text = "表の挿入"
        '
        'リスト挿入MI
        '
        Me.リスト挿入MI.Name = "リスト挿入MI"
        Me.リスト挿入MI.Size = New System.Drawing.Size(152, 22)
        Me.リスト挿入MI.Text = "リストの挿入"
        '
        '区切線挿入MI
        '
        Me.区切線挿入MI.Name = "区切線挿入MI"
        Me.区切線挿入MI.Size = New System.Drawing.Size(152, 22)
        Me.区切線挿入MI.Text = "区切り線の挿入"
        '
        'Bt_設定
        '
        Me.Bt_設定.BackColor = System.Drawing.Color.Azure
        Me.Bt_設定.ContextMenuStrip = Me.Menu3
        Me.Bt_設定.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_設定.Location = New System.Drawing.Point(960, 36)
        Me.Bt_設定.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_設定.Name = "Bt_設定"
        Me.Bt_設定.Size = New System.Drawing.Size(60, 27)
        Me.Bt_設定.TabIndex = 29
        Me.Bt_設定.Text = "設定"
        Me.Bt_設定.UseVisualStyleBackColor = False
        '
        'Bt_Save
        '
        Me.Bt_Save.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.Bt_Save.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_Save.Location = New System.Drawing.Point(600, 36)
        Me.Bt_Save.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Save.Name = "Bt_Save"
        Me.Bt_Save.Size = New System.Drawing.Size(60, 27)
        Me.Bt_Save.TabIndex = 22
        Me.Bt_Save.Text = "Save ➡"
        Me.Bt_Save.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Bt_Save.UseVisualStyleBackColor = False
        '
        'Bt_DEL
        '
        Me.Bt_DEL.BackColor = System.Drawing.Color.DodgerBlue
        Me.Bt_DEL.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_DEL.ForeColor = System.Drawing.Color.White
        Me.Bt_DEL.Location = New System.Drawing.Point(120, 36)
        Me.Bt_DEL.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_DEL.Name = "Bt_DEL"
        Me.Bt_DEL.Size = New System.Drawing.Size(60, 27)
        Me.Bt_DEL.TabIndex = 13
        Me.Bt_DEL.Text = "DEL"
        Me.Bt_DEL.UseVisualStyleBackColor = False
        '
        'Bt_Rew
        '
        Me.Bt_Rew.Font = New System.Drawing.Font("Webdings", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Bt_Rew.Location = New System.Drawing.Point(750, 36)
        Me.Bt_Rew.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Rew.Name = "Bt_Rew"
        Me.Bt_Rew.Size = New System.Drawing.Size(30, 27)
        Me.Bt_Rew.TabIndex = 24
        Me.Bt_Rew.Text = "9"
        Me.Bt_Rew.UseVisualStyleBackColor = False
        '
        'Bt_RO
        '
        Me.Bt_RO.BackColor = System.Drawing.Color.LightCyan
        Me.Bt_RO.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_RO.Location = New System.Drawing.Point(540, 36)
        Me.Bt_RO.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_RO.Name = "Bt_RO"
        Me.Bt_RO.Size = New System.Drawing.Size(60, 27)
        Me.Bt_RO.TabIndex = 21
        Me.Bt_RO.Text = "Edit"
        Me.Bt_RO.UseVisualStyleBackColor = False
        '
        'Bt_Sort
        '
        Me.Bt_Sort.BackColor = System.Drawing.Color.MintCream
        Me.Bt_Sort.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_Sort.Location = New System.Drawing.Point(60, 36)
        Me.Bt_Sort.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Sort.Name = "Bt_Sort"
        Me.Bt_Sort.Size = New System.Drawing.Size(60, 27)
        Me.Bt_Sort.TabIndex = 12
        Me.Bt_Sort.Text = "DATE"
        Me.Bt_Sort.UseVisualStyleBackColor = False
        '
        'MojiCodeBox
        '
        Me.MojiCodeBox.Font = New System.Drawing.Font("Meiryo UI", 10.0!)
        Me.MojiCodeBox.FormattingEnabled = True
        Me.MojiCodeBox.Items.AddRange(New Object() {"UTF-8", "JIS", "Shift-JIS", "EUC-JP", "UTF-7", "UTF-8N", "UTF-16", "UTF-16BE", "UTF-32", "UTF-32BE"})
        Me.MojiCodeBox.Location = New System.Drawing.Point(661, 37)
        Me.MojiCodeBox.Margin = New System.Windows.Forms.Padding(0)
        Me.MojiCodeBox.Name = "MojiCodeBox"
        Me.MojiCodeBox.Size = New System.Drawing.Size(88, 25)
        Me.MojiCodeBox.TabIndex = 23
        '
        'Bt_EUC
        '
        Me.Bt_EUC.BackColor = System.Drawing.Color.LightYellow
        Me.Bt_EUC.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_EUC.Location = New System.Drawing.Point(420, 36)
        Me.Bt_EUC.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_EUC.Name = "Bt_EUC"
        Me.Bt_EUC.Size = New System.Drawing.Size(60, 27)
        Me.Bt_EUC.TabIndex = 19
        Me.Bt_EUC.Text = "EUC"
        Me.Bt_EUC.UseVisualStyleBackColor = False
        '
        'Bt_Left
        '
        Me.Bt_Left.BackColor = System.Drawing.Color.MintCream
        Me.Bt_Left.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bt_Left.ForeColor = System.Drawing.Color.Black
        Me.Bt_Left.Location = New System.Drawing.Point(180, 36)
        Me.Bt_Left.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Left.Name = "Bt_Left"
        Me.Bt_Left.Size = New System.Drawing.Size(30, 27)
        Me.Bt_Left.TabIndex = 14
        Me.Bt_Left.Text = "◀"
        Me.Bt_Left.UseVisualStyleBackColor = False
        '
        'Bt_Right
        '
        Me.Bt_Right.BackColor = System.Drawing.Color.MintCream
        Me.Bt_Right.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bt_Right.ForeColor = System.Drawing.Color.Black
        Me.Bt_Right.Location = New System.Drawing.Point(210, 36)
        Me.Bt_Right.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Right.Name = "Bt_Right"
        Me.Bt_Right.Size = New System.Drawing.Size(30, 27)
        Me.Bt_Right.TabIndex = 15
        Me.Bt_Right.Text = "▶"
        Me.Bt_Right.UseVisualStyleBackColor = False
        '
        'Bt_Find
        '
        Me.Bt_Find.BackColor = System.Drawing.Color.PaleTurquoise
        Me.Bt_Find.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Bt_Find.Location = New System.Drawing.Point(930, 36)
        Me.Bt_Find.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Find.Name = "Bt_Find"
        Me.Bt_Find.Size = New System.Drawing.Size(30, 27)
        Me.Bt_Find.TabIndex = 28
        Me.Bt_Find.UseVisualStyleBackColor = False
        '
        'FindBox
        '
        Me.FindBox.Font = New System.Drawing.Font("Meiryo UI", 10.5!)
        Me.FindBox.Location = New System.Drawing.Point(781, 37)
        Me.FindBox.Margin = New System.Windows.Forms.Padding(0)
        Me.FindBox.Name = "FindBox"
        Me.FindBox.Size = New System.Drawing.Size(148, 25)
        Me.FindBox.TabIndex = 27
        '
        'Bt_Next
        '
        Me.Bt_Next.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_Next.BackColor = System.Drawing.Color.Snow
        Me.Bt_Next.Font = New System.Drawing.Font("Meiryo UI", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_Next.Location = New System.Drawing.Point(720, 36)
        Me.Bt_Next.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Next.Name = "Bt_Next"
        Me.Bt_Next.Size = New System.Drawing.Size(60, 27)
        Me.Bt_Next.TabIndex = 52
        Me.Bt_Next.Text = "メモ切替▶"
        Me.Bt_Next.UseVisualStyleBackColor = False
        '
        'Bt_JIS
        '
        Me.Bt_JIS.BackColor = System.Drawing.Color.LightYellow
        Me.Bt_JIS.Font = New System.Drawing.Font("Meiryo UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_JIS.Location = New System.Drawing.Point(300, 36)
        Me.Bt_JIS.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_JIS.Name = "Bt_JIS"
        Me.Bt_JIS.Size = New System.Drawing.Size(60, 27)
        Me.Bt_JIS.TabIndex = 17
        Me.Bt_JIS.Text = "JIS"
        Me.Bt_JIS.UseVisualStyleBackColor = False
        '
        'Bt_Prev
        '
        Me.Bt_Prev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_Prev.BackColor = System.Drawing.Color.Snow
        Me.Bt_Prev.Font = New System.Drawing.Font("Meiryo UI", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_Prev.Location = New System.Drawing.Point(660, 36)
        Me.Bt_Prev.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_Prev.Name = "Bt_Prev"
        Me.Bt_Prev.Size = New System.Drawing.Size(60, 27)
        Me.Bt_Prev.TabIndex = 51
        Me.Bt_Prev.Text = "◀メモ切替"
        Me.Bt_Prev.UseVisualStyleBackColor = False
        '
        'ResumeTimer
        '
        Me.ResumeTimer.Interval = 1000
        '
        'TrackBar
        '
        Me.TrackBar.AutoSize = False
        Me.TrackBar.LargeChange = 1
        Me.TrackBar.Location = New System.Drawing.Point(600, 36)
        Me.TrackBar.Margin = New System.Windows.Forms.Padding(0)
        Me.TrackBar.Maximum = 20
        Me.TrackBar.Name = "TrackBar"
        Me.TrackBar.Size = New System.Drawing.Size(120, 27)
        Me.TrackBar.TabIndex = 25
        Me.TrackBar.TickFrequency = 2
        Me.TrackBar.Value = 10
        '
        'FitCheck
        '
        Me.FitCheck.Checked = True
        Me.FitCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FitCheck.Font = New System.Drawing.Font("Meiryo UI", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FitCheck.Location = New System.Drawing.Point(720, 36)
        Me.FitCheck.Margin = New System.Windows.Forms.Padding(0)
        Me.FitCheck.Name = "FitCheck"
        Me.FitCheck.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.FitCheck.Size = New System.Drawing.Size(60, 27)
        Me.FitCheck.TabIndex = 26
        Me.FitCheck.Text = "画像Fit"
        Me.FitCheck.UseMnemonic = False
        Me.FitCheck.UseVisualStyleBackColor = True
        '
        'Bt_ぁ
        '
        Me.Bt_ぁ.BackColor = System.Drawing.Color.Azure
        Me.Bt_ぁ.Font = New System.Drawing.Font("游明朝 Demibold", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_ぁ.ForeColor = System.Drawing.Color.Black
        Me.Bt_ぁ.Location = New System.Drawing.Point(1020, 36)
        Me.Bt_ぁ.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_ぁ.Name = "Bt_ぁ"
        Me.Bt_ぁ.Size = New System.Drawing.Size(30, 27)
        Me.Bt_ぁ.TabIndex = 31
        Me.Bt_ぁ.Text = "ぁ"
        Me.Bt_ぁ.UseVisualStyleBackColor = False
        '
        'Bt_あ
        '
        Me.Bt_あ.BackColor = System.Drawing.Color.Azure
        Me.Bt_あ.Font = New System.Drawing.Font("游明朝 Demibold", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Bt_あ.ForeColor = System.Drawing.Color.Black
        Me.Bt_あ.Location = New System.Drawing.Point(1050, 36)
        Me.Bt_あ.Margin = New System.Windows.Forms.Padding(0)
        Me.Bt_あ.Name = "Bt_あ"
        Me.Bt_あ.Size = New System.Drawing.Size(30, 27)
        Me.Bt_あ.TabIndex = 30
        Me.Bt_あ.Text = "あ"
        Me.Bt_あ.UseVisualStyleBackColor = False
        '
        'EventTimer
        '
        Me.EventTimer.Interval = 3000
        '
        'NumTAB
        '
        Me.NumTAB.Cursor = System.Windows.Forms.Cursors.Default
        Me.NumTAB.DecimalPlaces = 2
        Me.NumTAB.Font = New System.Drawing.Font("Georgia", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumTAB.ForeColor = System.Drawing.SystemColors.GrayText
        Me.NumTAB.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.NumTAB.Location = New System.Drawing.Point(1081, 37)
        Me.NumTAB.Name = "NumTAB"
        Me.NumTAB.Size = New System.Drawing.Size(58, 25)
        Me.NumTAB.TabIndex = 64
        Me.NumTAB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumTAB.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'DTM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.ClientSize = New System.Drawing.Size(780, 523)
        Me.Controls.Add(Me.Bt_あ)
        Me.Controls.Add(Me.Bt_ぁ)
        Me.Controls.Add(Me.FitCheck)
        Me.Controls.Add(Me.TrackBar)
        Me.Controls.Add(Me.Bt_JIS)
        Me.Controls.Add(Me.Bt_UTF8)
        Me.Controls.Add(Me.Bt_SJIS)
        Me.Controls.Add(Me.Bt_EUC)
        Me.Controls.Add(Me.Bt_Htm)
        Me.Controls.Add(Me.Bt_RO)
        Me.Controls.Add(Me.Bt_Save)
        Me.Controls.Add(Me.MojiCodeBox)
        Me.Controls.Add(Me.Bt_Rew)
        Me.Controls.Add(Me.Bt_Find)
        Me.Controls.Add(Me.FindBox)
        Me.Controls.Add(Me.Bt_設定)
        Me.Controls.Add(Me.BOX00)
        Me.Controls.Add(Me.FileList)
        Me.Controls.Add(Me.TextFN)
        Me.Controls.Add(Me.TextBox)
        Me.Controls.Add(Me.Web)
        Me.Controls.Add(Me.Bt_New)
        Me.Controls.Add(Me.Bt_DEL)
        Me.Controls.Add(Me.Bt_Sort)
        Me.Controls.Add(Me.Bt_Left)
        Me.Controls.Add(Me.Bt_Right)
        Me.Controls.Add(Me.Bt_Next)
        Me.Controls.Add(Me.Bt_Prev)
        Me.Controls.Add(Me.NumTAB)
        Me.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "DTM"
        Me.Opacity = 0.25R
        Me.Menu2.ResumeLayout(False)
        Me.Menu1.ResumeLayout(False)
        Me.Menu4.ResumeLayout(False)
        Me.Menu3.ResumeLayout(False)
        CType(Me.TrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumTAB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
