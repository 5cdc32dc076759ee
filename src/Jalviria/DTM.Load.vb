' Start-up handling for the DTM form. DTM_Load sets default box settings, then reads
' garnetro.config to restore the window layout, per-box names, paths, fonts and colours, and menu
' flags, and writes a .BAK copy of that file. It then calls Memo.Load and SetLaunch. SetLaunch
' builds a nested launch menu from a text file and uses SetLaunchIcon to pick each item's icon.
' Init_xBox and SetBoxFont_NonUse fill the shared xBox array from the xBoxIni template, and
' SetMemoFont and SetTAB apply one box's style to the editor controls.
Namespace Jalviria
Partial Public Class DTM
    Inherits Form

    ''' <summary>
    ''' Reads the config in a fixed line order: version, default style, optional palette, general
    ''' settings, a skipped line, then one line per box. Any missing or unparsable required field
    ''' throws out of Load.
    ''' </summary>
    Private Sub DTM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '  Init_
        '   (DTM_Load)
        NotifyIcon.Visible = False

        'OSのバージョン取得 10:Win10 11:Win11
        Dim ver = My.Computer.Info.OSVersion.Split(".")
        ' Takes the major number from the OS version string. For example, "10.0.22631" gives 10,
        ' and the check below raises it to 11 because build 22631 is 22000 or more.
        xOSver = Integer.Parse(ver(0))
        If Integer.Parse(ver(2)) >= 22000 Then xOSver = 11

        'BOX1~BOXの生成
        Call MakeBoxButton()

        ' The control shows the tab width divided by 4, so a stored Tab of 32 appears as 8.
        Nud_TAB.Minimum = 0.25D
        Nud_TAB.Maximum = 32

        ' Trimming the trailing backslash lets every path below be built as SPath & "\name"
        ' without a doubled separator.
        Dim SPath = My.Application.Info.DirectoryPath.TrimEnd("\"c)
        Dim FPPath = SPath & "\FrontPage.html"
        ' The page is created only when absent. If the folder is not writable, the program tells
        ' the user and ends. Any other write error is swallowed and navigation still goes ahead.
        If IO.File.Exists(FPPath) = False Then
            Try
                Using sw As New IO.StreamWriter(FPPath, False, System.Text.Encoding.UTF8)
                    sw.Write("<HTML><BODY BGCOLOR=""#0078D7"" TEXT=""#FFFFFF"">⛐Cyclic</BODY></HTML>")
                End Using
            Catch ex As UnauthorizedAccessException
                MsgBox("書き込み可能なフォルダで実行してください。")
                End
            Catch ex As Exception
            End Try
        End If
        WebBrowser.Navigate(SPath & "\FrontPage.html")

        Dim inpath = SPath & "\garnetro.config"

        Memo.xMemo.DirPath = SPath

        If xOSver >= 10 Then
            TextBox.Font = CType(New FontConverter().ConvertFromString("Yu Gothic Medium, 11.25pt"), Font)
            ' These two menu checks mirror the registry values whenever they are non-zero.
            If My.Computer.Registry.GetValue(xRegForce, "ForceEffectMode", Nothing) <> 0 Then
                ForceEffectMI.Checked = True
            End If
            If My.Computer.Registry.GetValue(xRegUseOLED, "UseOLEDTaskbarTransparency", Nothing) <> 0 Then
                UseOLEDMI.Checked = True
            End If
        Else
            タスクバー透明化MI.Enabled = False
        End If
        ' Both registry-backed options stay usable only for an administrator on OS major 10 or
        ' later. In every other case they are disabled, even if they were checked above.
        If IsAdministrator() = False OrElse xOSver < 10 Then
            ForceEffectMI.Enabled = False
            UseOLEDMI.Enabled = False
        End If

        '設定の初期値(再定義)
        xBoxIni.Name = ""
        xBoxIni.Path = ""
        xBoxIni.TopDir = ""
        xBoxIni.Sort = 1
        xBoxIni.Crypt = False
        xBoxIni.Key = ""
        xBoxIni.SetFont = False
        xBoxIni.UseFont = False
        xBoxIni.Font = TextBox.Font
        xBoxIni.Color = TextBox.ForeColor
        xBoxIni.BgColor = TextBox.BackColor
        xBoxIni.Tab = 32
        xBoxIni.LastFin = ""
        xBoxIni.LastPos = 0
        xBoxIni.OnColor = Color.MistyRose

        ' This fills all BOXAMAX entries from the template before the config is read, so boxes
        ' missing from the file keep default names such as "BOX 01".
        Call Init_xBox()

        Memo.xMemo.URILen = 0

        Memo.xTransparency.Used = False
        Memo.xTransparency.Form = 0.96875
        Memo.xMemo.MarginT = 2
        Memo.xMemo.MarginB = 1

        xHideSleep = True   '通常状態はスリープの抑制を可能にする。

        'フォームの幅をBOX横幅の規定値にする。
        Me.Width += BOX(0).Width * 5

        ' With no config file, the defaults above stay in force and none of the restored layout
        ' applies.
        If IO.File.Exists(inpath) Then

            Using sr As New IO.StreamReader(inpath)

                '共通設定
                Dim d = sr.ReadLine.Replace(vbCrLf, "").Split(",")
                ' hd is the file's format version. Only versions 3 and up carry the two-flag field
                ' d(6).
                Dim hd = Integer.Parse(d(0))
                ' Style fields are separated by semicolons because a font string itself contains a
                ' comma.
                d = sr.ReadLine.Replace(vbCrLf, "").Split(";")
                xBoxIni.Font = CType(New FontConverter().ConvertFromString(d(0)), Font)
                xBoxIni.Color = CType(New ColorConverter().ConvertFromString(d(1)), Color)
                xBoxIni.BgColor = CType(New ColorConverter().ConvertFromString(d(2)), Color)
                'TABのサイズ(3文字相当)
                If d.Count > 3 Then
                    xBoxIni.Tab = Integer.Parse(d(3))
                    ' An out-of-range tab width falls back to 32 rather than being clamped to the
                    ' nearest limit.
                    If xBoxIni.Tab < TABMIN OrElse xBoxIni.Tab > TABMAX Then xBoxIni.Tab = 32
                    Nud_TAB.Value = xBoxIni.Tab / 4D
                End If

                'BOXの背景色
                d = sr.ReadLine.Replace(vbCrLf, "").Split(",")
                ' A 16-value line is the box palette, and the line after it is discarded. Any
                ' other field count means this line itself is dropped. Either way, exactly one
                ' line sits before the general settings.
                If d.Count = 16 Then
                    For i = 0 To 15
                        xBGColor(i) = Integer.Parse(d(i))
                    Next
                    sr.ReadLine()
                End If

                'スリープ抑制は含まない
                d = sr.ReadLine.Replace(vbCrLf, "").Split(",")
                Dim c1 = Integer.Parse(d(0))

                ' If the file lists more boxes than the array holds, the array grows and is
                ' re-initialised. It now copies the template, whose style was just loaded from the
                ' file.
                If c1 > BOXAMAX Then
                    ReDim xBox(c1 - 1)
                    BOXAMAX = c1
                    Init_xBox()
                End If

                '折り畳み状態
                If d(1) = "3" Then
                    ' Fold state 3, 4 or 5 widens or reshapes the form. The base heights are
                    ' scaled by xScale. Any other value leaves the default size.
                    LeftFold()
                    Me.Height = CInt(612 * xScale)
                ElseIf d(1) = "4" Then
                    Me.Width += BOX(0).Width * 2
                    Me.Height = CInt(646 * xScale)
                ElseIf d(1) = "5" Then
                    RightOpen()
                    Me.Width += BOX(0).Width * 4
                    Me.Height = CInt(680 * xScale)
                End If

                ' The list box is stretched to cover both the filename box and the text box area.
                FileListBox.Height = TextBox.Height + (TextBox.Location.Y - TextBoxFN.Location.Y)

                xFullPathTitle = Boolean.Parse(d(2))
                xEditor = d(3)
                If d(4) <> "" Then
                    Memo.xMemo.DirPathCfg = d(4)
                    ' d(4) has the form "folder/plane/seconds". For example, "D:/2/5" sets Plane
                    ' to 2 and xLDWait to 5000, and the folder becomes "D:\".
                    Dim dd = d(4).Split("/")
                    If dd.Count > 1 AndAlso dd(1) <> "" Then Memo.xMemo.Plane = Integer.Parse(dd(1))
                    If dd.Count > 2 Then xLDWait = Integer.Parse(dd(2)) * 1000
                    dd(0) = dd(0).TrimEnd("\"c)
                    If dd(0) <> "" Then
                        ' A bare drive such as "D:" gets a backslash appended so that it names the
                        ' drive root.
                        If dd(0).Contains(":") AndAlso dd(0).Contains("\") = False Then dd(0) = dd(0) & "\"
                        Memo.xMemo.DirPath = dd(0)
                    End If
                End If
                FitCheck.Checked = Boolean.Parse(d(5))
                'データ画像を読み込む
                If hd >= 3 Then
                    If d(6)(0) = "1" Then 画像付MI.Checked = True
                    If d(6)(1) = "1" Then 対象外MI.Checked = True
                End If

                ' The fields from here on are optional. Each one is read only when the line is
                ' long enough, which lets older, shorter config lines still load.
                If d.Count > 7 Then : Memo.xMemo.URILen = Integer.Parse(d(7)) : End If

                If d.Count > 8 Then
                    Memo.xTransparency.Used = Boolean.Parse(d(8))
                    透明化MI.Checked = Memo.xTransparency.Used
                    Memo.xTransparency.Form = Double.Parse(d(9))
                    If Memo.xTransparency.Used Then Me.Opacity = Memo.xTransparency.Form
                End If

                If d.Count > 10 Then
                    Memo.xMemo.MarginT = Integer.Parse(d(10))
                    ' Newer lines have 13 or more fields, so d(11) is MarginB and the sleep flags
                    ' sit in d(12), which is moved into d(11). Shorter lines keep the sleep flags
                    ' in d(11) and reuse MarginT for MarginB.
                    If d.Count > 12 Then
                        Memo.xMemo.MarginB = Integer.Parse(d(11))
                        d(11) = d(12)
                    Else
                        Memo.xMemo.MarginB = Memo.xMemo.MarginT
                    End If
                End If

                'イベントによるスリープ抑制(互換性 d(12))
                If d.Count > 11 AndAlso d(11) <> "" Then
                    xHideSleep = False
                    If d(11).Count >= 2 Then
                        If d(11)(0) = "1" Then MouseEventMI.Checked = True
                        If d(11)(1) = "1" Then KeyEventMI.Checked = True
                    End If
                End If

                'HTML検索の拡張子判断
                If d.Count > 13 Then Html検索MI.Checked = Boolean.Parse(d(13)) : xHtmlSearch = Html検索MI.Checked

                If d.Count > 14 Then 拡張子MI.Checked = Boolean.Parse(d(14))

                '各BOXの設定
                sr.ReadLine()
                For i = 0 To c1 - 1
                    ' Box lines have the form "name,sort,path[,font;color;bgcolor;tab]". In names,
                    ' \r\n and \\ are stored escaped and are turned back here.
                    d = sr.ReadLine.Replace(vbCrLf, "").Split(",")
                    d(0) = d(0).Replace("\r\n", vbCrLf)
                    d(0) = d(0).Replace("\\", "\")

                    xBox(i).Name = d(0)
                    ' A line with only a name keeps the sort and path that Init_xBox copied from
                    ' the template.
                    If d.Count > 2 Then
                        xBox(i).Sort = Integer.Parse(d(1))
                        xBox(i).Path = d(2)
                        xBox(i).TopDir = xBox(i).Path
                    End If

                    If d.Count > 3 Then
                        xBox(i).UseFont = True
                        ' Everything after the path is rejoined with commas, because the font
                        ' string's own comma split it, and is then re-split on semicolons. An
                        ' empty part inherits the template value.
                        d = String.Join(",", d, 3, d.Count - 3).Split(";")
                        If d(0) = "" Then
                            xBox(i).Font = xBoxIni.Font
                        Else
                            xBox(i).Font = CType(New FontConverter().ConvertFromString(d(0)), Font)
                        End If
                        If d(1) = "" Then
                            xBox(i).Color = xBoxIni.Color
                        Else
                            xBox(i).Color = CType(New ColorConverter().ConvertFromString(d(1)), Color)
                        End If
                        If d(2) = "" Then
                            xBox(i).BgColor = xBoxIni.BgColor
                        Else
                            xBox(i).BgColor = CType(New ColorConverter().ConvertFromString(d(2)), Color)
                        End If

                        If d(3) = "" Then
                            xBox(i).Tab = xBoxIni.Tab
                        Else
                            xBox(i).Tab = Integer.Parse(d(3))
                            ' A bad per-box tab width falls back to the template's width, not to
                            ' 32.
                            If xBox(i).Tab < TABMIN OrElse xBox(i).Tab > TABMAX Then xBox(i).Tab = xBoxIni.Tab
                        End If
                    End If

                    ' Only the first BOX_MAX entries have buttons. A path ending in ".key" marks
                    ' the box as encrypted with an empty key and shows its button in blue.
                    If i < BOX_MAX Then
                        BOX(i).Text = xBox(i).Name 'ボタンにboxの名前を表示
                        If xBox(i).Path.EndsWith(".key") Then
                            xBox(i).Crypt = True
                            xBox(i).Key = ""
                            BOX(i).ForeColor = Color.Blue
                        End If
                    End If
                Next
                ' Boxes without their own style get the template style here. This covers boxes
                ' that were initialised before the template font was loaded from the file.
                Call SetBoxFont_NonUse()
            End Using
        End If

        ' The sleep menu is removed unless the config supplied a sleep field.
        If xHideSleep Then コントロールMI.DropDownItems.Remove(Sleep抑制MI)


        xReadOnly = False
        ' -1 means no box is selected, and SetMemoFont treats that as a no-op.
        xBoxNum = -1
        xTarget.File = ""
        Call TargetFileDisplay()
        xReselecting = False
        xInSearch = False

        ' An empty editor setting defaults to Notepad. Any other editor relabels the two menu
        ' items.
        If xEditor = "" Then xEditor = "notepad.exe"
        If xEditor.ToLower <> "notepad.exe" Then
            エディタMI.Text = "エディタの起動"
            メモ帳で開くMI.Text = "エディタで開く"
        End If

        If xFullPathTitle = True Then
            フルパス表示MI.Checked = True
        Else
            フルパス表示MI.Checked = False
        End If
        折返しMI.Checked = Not TextBox.WordWrap

        '自動起動レジストリあれば、ON
        If My.Computer.Registry.GetValue(xRegAutoRun, "garnetro", Nothing) <> Nothing Then
            自動起動ON.Checked = True
            ' Only the matching autorun item is kept: ON when the registry value exists, OFF
            ' otherwise.
            Menu1.Items.Remove(自動起動OFF)
        Else
            コントロールMI.DropDownItems.Remove(自動起動ON)
        End If

        xAutoAdjustDisable = False
        整列停止MI.Checked = False

        メモ非表示MI.Checked = False

        'バックアップを作成
        inpath = SPath & "\garnetro.config"
        If IO.File.Exists(inpath) Then
            ' The backup is taken after parsing and overwrites any earlier .BAK file.
            IO.File.Copy(inpath, inpath & ".BAK", True)
        End If

        'シャミメモのアイコンを変更
        inpath = SPath & "\garnetro.ico"
        If IO.File.Exists(inpath) Then Me.Icon = New Icon(inpath)
        NotifyIcon.Icon = Me.Icon

        'Wav
        If IO.File.Exists(SPath & "\garnetro.wav") Then xTWav = True


        '２回の入力間のミリ秒　システムのダブルクリック間隔を超えない値とする
        xDoubleClickTime = CType(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Mouse", "DoubleClickSpeed", Nothing), UInteger)
        ' A missing value becomes 400 ms. Values above 400 are cut by 20%, so 500 becomes 400 and
        ' 1000 becomes 800. Values from 1 to 400 are used as read.
        If xDoubleClickTime = 0 Then
            xDoubleClickTime = 400
        ElseIf xDoubleClickTime > 400 Then
            xDoubleClickTime *= 0.8
        End If

        Call Memo.Load()

        Call SetLaunch()
    End Sub

    ''' <summary>
    ''' Applies box i's font, colours and tab width to the editor controls, then refreshes the
    ''' title. A negative index changes nothing.
    ''' </summary>
    Private Sub SetMemoFont(ByVal i As Integer)
        '  SetMemoFont
        '   (DTM_Load/BOX00_Click)

        If i >= 0 Then
            TextBox.Font = xBox(i).Font
            TextBox.ForeColor = xBox(i).Color
            TextBox.BackColor = xBox(i).BgColor
            TextBoxFN.ForeColor = xBox(i).Color
            ' An Ivory background gets an OldLace filename box, so the two areas stay
            ' distinguishable.
            If xBox(i).BgColor = Color.Ivory Then
                TextBoxFN.BackColor = Color.OldLace
            Else
                TextBoxFN.BackColor = xBox(i).BgColor
            End If
            FileListBox.ForeColor = xBox(i).Color
            FileListBox.BackColor = xBox(i).BgColor

            SetTAB(xBox(i).Tab)

            Bt_UP.BackColor = Color.Azure
            Bt_DOWN.BackColor = Color.Azure

            TitleDisp()
        End If
    End Sub

    ''' <summary>
    ''' Copies the template font, colours and tab width into every box whose UseFont is False. Boxes
    ''' with their own style keep it.
    ''' </summary>
    Private Sub SetBoxFont_NonUse()
        For i = 0 To BOXAMAX - 1
            If xBox(i).UseFont = False Then
                xBox(i).Font = xBoxIni.Font
                xBox(i).Color = xBoxIni.Color
                xBox(i).BgColor = xBoxIni.BgColor
                xBox(i).Tab = xBoxIni.Tab
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks whether the current Windows identity is in the built-in Administrators role.
    ''' </summary>
    Public Shared Function IsAdministrator() As Boolean
        Dim myID = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim myPrincipal As New System.Security.Principal.WindowsPrincipal(myID)

        Return myPrincipal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Sends one tab stop to the text box, so every tab uses width t in dialog units. Four units
    ''' equal one average character, so 32 gives 8 characters.
    ''' </summary>
    Private Sub SetTAB(ByVal t As Integer)
        'TABサイズ変更
        '1(Fix)  0x0001
        'WM_SETTABSTOPS = 203
        SendMessage(TextBox.Handle, 203, 1, New Integer() {t})
    End Sub

    Private Sub SetContextMenuIcon()
        '  SetContextMenuIcon
        '   (DTM_Load)

        新規メモMI.Image = Memo.xIcon.新規
        ' The editor icon comes from the configured editor. A negative result from SetIcon swaps
        ' in the NoFile image.
        If xEditor.ToLower <> "notepad.exe" Then
            '   登録エディタのアイコンを設定
            If Memo.SetIcon(エディタMI.Image, xEditor) < 0 Then
                エディタMI.Image = Memo.xIcon.NoFile
            End If
        End If
        Memo.SetIcon(コントロールMI.Image, 21)

        'メモ切り替え(1803 Win10)
        Ver情報MI.Image = Memo.xIcon.情報
        ' If the first icon index does not give a positive result, the second index is tried
        ' instead.
        If Memo.SetIcon(メモ切替MI.Image, -296) <= 0 Then
            '水道管の窓アイコン
            Memo.SetIcon(メモ切替MI.Image, 238)
        End If

        強制整列MI.Image = Memo.xIcon.整列
        再配色MI.Image = Memo.xIcon.再配色
        水平線追加MI.Image = Memo.xIcon.水平線
        垂直線追加MI.Image = Memo.xIcon.垂直線
        複製MI.Image = Memo.xIcon.複製
        移動MI.Image = Memo.xIcon.次へ

        ''アプリケーションのアイコンを設定
        Memo.SetIcon(ファイル実行MI.Image, 137)
        メモ帳で開くMI.Image = エディタMI.Image
        コピーMI.Image = Memo.xIcon.Copy

        ' Folder and memo-link icons use different indices on OS major 10 and up. Older systems
        ' reuse the Copy image for the memo link.
        If xOSver >= 10 Then

            Memo.SetIcon(フォルダを開くMI.Image, -203)
            Memo.SetIcon(メモリンクMI.Image, -241)
            Memo.SetIcon(フォルダMI.Image, 300)

        Else

            'Win7用メモリンク表示に変更で設定
            Memo.SetIcon(フォルダを開くMI.Image, -202)
            Memo.SetIcon(フォルダMI.Image, 297)
            メモリンクMI.Image = Memo.xIcon.Copy
        End If
        エクスプローラーMI.Image = フォルダを開くMI.Image

        Memo.SetIcon(HELPMI.Image, 23)
        Memo.SetIcon(日時変更MI.Image, 20)
        背景色MI.Image = Memo.xIcon.背景色
        フォントMI.Image = Memo.xIcon.Font
        Memo.SetIcon(WinD_MI.Image, 34)

        Memo.SetIcon(Bt_Search.BackgroundImage, 22)
        ' The search button's image is mirrored horizontally after loading.
        Bt_Search.BackgroundImage.RotateFlip(RotateFlipType.RotateNoneFlipX)

    End Sub

    '  SetLaunch
    '   (DTM_Load)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    'ランチメニュー作成
    '    ※[その他(O)]は、配列のサブメニューをもたない
    Private Sub SetLaunch()
        ' Line format: a leading "'" marks a comment, "-->Title" opens a submenu, and "--<" closes
        ' it. "ICON=OFF" and "ICON=ON" switch icon lookup. A line whose first comma is missing or
        ' at the very start adds a separator. Anything else is "label,command".
        Dim Cfg = My.Application.Info.DirectoryPath & "\ランチメニュー.txt"
        Dim ss As String
        ' Acts as a stack of target collections indexed by depth. Closing a submenu only lowers
        ' depth, and the next opening overwrites that slot.
        Dim writeCollection(0) As ToolStripItemCollection
        Dim depth As Integer = 0

        その他MI.DropDown = New ContextMenuStrip(components) With {.Name = "Launch"}
        writeCollection(0) = その他MI.DropDownItems

        Dim Ico = True
        If IO.File.Exists(Cfg) Then
            Using sr As New IO.StreamReader(Cfg)
                Dim c = 0
                Do While sr.EndOfStream = False
                    ss = sr.ReadLine.Replace(vbCrLf, "")
                    If ss.StartsWith("'") Then
                        'コメント(何もしない)
                    ElseIf ss.StartsWith("-->") Then
                        ' Submenus and commands share the counter c. xRun is grown only for
                        ' commands, so a submenu's slot stays unset. For example, "-->Tools", then
                        ' "Calc,calc.exe" gives MIRun(0) as the submenu and xRun(1) as "calc.exe".
                        ReDim Preserve MIRun(c)
                        MIRun(c) = New ToolStripMenuItem With {
                            .Name = "MIRun" & c + 1,
                            .Text = ss.Substring(3)}
                        writeCollection(depth).Add(MIRun(c))
                        MIRun(c).DropDown = New ContextMenuStrip(components) With {.Name = "Launch" & c.ToString}
                        depth += 1
                        ReDim Preserve writeCollection(depth)
                        writeCollection(depth) = MIRun(c).DropDownItems
                        c += 1
                    ElseIf ss.StartsWith("--<") Then
                        ' An extra closing line at the top level is ignored instead of going below
                        ' zero.
                        If depth > 0 Then depth -= 1
                    ElseIf ss.IndexOf(",") < 1 Then
                        If ss.StartsWith("ICON=OFF") Then
                            Ico = False
                            'Memo.SetIcon()メソッドを使わない
                        ElseIf ss.StartsWith("ICON=ON") Then
                            Ico = True
                            'Memo.SetIcon()メソッドを使う
                        Else
                            writeCollection(depth).Add("-")
                        End If
                    Else
                        'メインコード
                        ReDim Preserve MIRun(c)
                        MIRun(c) = New ToolStripMenuItem With {
                            .Name = "MIRun" & c + 1,
                            .Text = ss.Substring(0, ss.IndexOf(","))}
                        writeCollection(depth).Add(MIRun(c))
                        ' Only command items get the click handler. Their index c links MIRun(c)
                        ' to xRun(c).
                        AddHandler MIRun(c).Click, AddressOf MIRun_Click
                        ReDim Preserve xRun(c)
                        xRun(c) = ss.Substring(ss.IndexOf(",") + 1)
                        Call SetLaunchIcon(c, Ico)
                        c += 1
                    End If
                Loop
            End Using
        Else
            その他MI.Enabled = False
        End If

    End Sub

    '  SetLaunchIcon
    '   (SetLaunch/MIその他_Click)
    Private Sub SetLaunchIcon(ByVal i As Integer, ByVal ico As Boolean)
        Dim s As String
        Dim c As Integer
        s = xRun(i)
        ' Cuts any arguments after ".exe ". For example, "C:\app.EXE -a" becomes "C:\app.EXE"
        ' before the icon lookup.
        c = s.IndexOf(".exe " _
                      , System.StringComparison.OrdinalIgnoreCase)
        If c >= 0 Then
            'exeに引数がある場合
            s = s.Substring(0, c + 4)
        End If

        If s.IndexOf(".exe", System.StringComparison.OrdinalIgnoreCase) >= 0 Then
            ' With icons on, a SetIcon result of 0 shows NoIcon and a negative result shows
            ' NoFile. With icons off, every executable gets the generic EXE image.
            If ico Then
                c = Memo.SetIcon(MIRun(i).Image, s)
                If c = 0 Then
                    MIRun(i).Image = Memo.xIcon.NoIcon
                ElseIf c < 0 Then
                    MIRun(i).Image = Memo.xIcon.NoFile
                End If
            Else
                MIRun(i).Image = Memo.xIcon.EXE
            End If
        Else
            ' The colon pattern is tested before the URL check, so a command matching both gets
            ' the WOL image.
            If System.Text.RegularExpressions.Regex.IsMatch(s, "..:..:..:..:..:..") Then
                ''   MACADRESS
                MIRun(i).Image = Memo.xIcon.WOL
            ElseIf s.Contains("://") Then
                '   URL
                MIRun(i).Image = Memo.xIcon.URL
            ElseIf s.EndsWith("\") Then
                ' A trailing backslash is treated as a folder. Anything else that is not an
                ' executable gets the generic file image.
                MIRun(i).Image = Memo.xIcon.NFOL
            Else
                MIRun(i).Image = Memo.xIcon.FILE
            End If
        End If
    End Sub

    Private Sub Init_xBox()
        '  Init_xBox
        '   (DTM_Load)
        For i = 0 To BOXAMAX - 1
            ' Every entry starts from the template and is then named by its 1-based number with
            ' two digits, so index 0 becomes "BOX 01" and index 11 becomes "BOX 12".
            xBox(i) = xBoxIni
            xBox(i).Name = "BOX " & (i + 1).ToString("00")
        Next
    End Sub

End Class
End Namespace
