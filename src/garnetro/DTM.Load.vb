' Runs the form's startup: it chooses the data folder, reads garnetro.config into the default box
' settings (xBoxIni) and the per-box array (xBox), sizes and lays out the controls, and reads or
' writes a few registry values. DTM_Load does the work in a fixed order, because later steps
' depend on earlier ones: defaults are set before the config overrides them, boxes without their
' own font copy the final defaults, and the window height depends on menu state read from the
' config. The helper methods build the file watchers, apply a size preset and push one box's font,
' colors and tab width onto the memo controls.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security
Imports System.Security.Permissions
Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the form's Load event. Any exception while parsing the config is not caught here, so
    ''' the steps after parsing, including the backup copy, do not run in that case.
    ''' </summary>
    Private Sub DTM_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.NotifyIcon.Visible = False
        Me.Location = New Point(Me.Location.X, Me.Location.Y + 15360)

        ' OSVersion is split on dots and the first field is the major version. A build field of
        ' 22000 or more is reported as 11, so "10.0.22631.0" gives xOSver = 11 and "10.0.19045.0"
        ' stays 10.
        Dim mv() As String = My.Computer.Info.OSVersion.Split(".")
        xOSver = Integer.Parse(mv(0))
        If Integer.Parse(mv(2)) >= 22000 Then
            xOSver = 11
        End If
        Dim mr As String = "HKEY_CURRENT_USER\SOFTWARE\Microsoft\"
        Dim mr2 As String = mr & "Windows\CurrentVersion\"
        Dim mf As String = mr & "Internet Explorer\Main\FeatureControl\"
        Me.xRegAutoRun = mr2 & "Run"
        Me.xRegTaskBar = mr2 & "Themes\Personalize"
        Me.xRegUseOLED = mr2 & "Explorer\Advanced"
        Me.xRegForce = mr & "Windows\Dwm"
        Me.xRegIE = mf & "FEATURE_BROWSER_EMULATION"
        Me.xRegGPU = mf & "FEATURE_GPU_RENDERING"

        InitBgColor()

        MakeBoxButton()

        ' NumTAB shows the tab width in characters, which is a quarter of the stored xBoxIni.Tab,
        ' so its range of 2 to 32 covers stored values of 8 to 128.
        Me.BOX(0).Select()
        NumTAB.Minimum = 2D
        NumTAB.Maximum = 32
        Dim z As Size
        z = Me.ロックMI.Size
        Me.ロックMI.AutoSize = False
        ' Automatic sizing is turned off so that the scaled sizes stay in effect. For example, a
        ' menu item 256 pixels wide becomes 169 pixels; the Sleep item then takes the same width.
        Me.ロックMI.Size = New Size(z.Width * 0.66015625F, z.Height)
        z = Me.ロックMI.DropDown.Size
        Me.ロックMI.DropDown.AutoSize = False
        Me.ロックMI.DropDown.Size = New Size(z.Width * 0.8125F, z.Height)
        Me.スリープMI.AutoSize = False
        Me.スリープMI.Size = Me.ロックMI.Size
        z = Me.スリープMI.DropDown.Size
        Me.スリープMI.DropDown.AutoSize = False
        Me.スリープMI.DropDown.Size = New Size(z.Width * 0.828125F, z.Height)

        xMyDoc = Environment.GetFolderPath(Environment.SpecialFolder.Personal).TrimEnd("\")
        Dim MyExePath As String = My.Application.Info.DirectoryPath.TrimEnd("\")
        Dim MyDocPath As String = xMyDoc & "\garnetro"

        xMyPath = ""
        ' A folder given as the first command-line argument takes priority. If that folder does
        ' not exist, a message is shown and xMyPath is cleared, so the program falls back to the
        ' rules below.
        If Environment.GetCommandLineArgs.Count > 1 Then
            xMyPath = Environment.GetCommandLineArgs(1).TrimEnd("\")
            If Not (Directory.Exists(xMyPath)) Then
                MsgBox("指定されたデータフォルダが存在しません！" & vbLf & xMyPath)
                If Not (Directory.Exists(xMyPath)) Then
                    xMyPath = ""
                End If
            End If
        End If

        If xMyPath = "" Then
            ' A file named garnetro or garnetro.config beside the program makes the program folder the
            ' data folder. Otherwise the Documents folder is used.
            If File.Exists(MyExePath & "\garnetro") OrElse File.Exists(MyExePath & "\garnetro.config") Then
                xMyPath = MyExePath
            Else
                xMyPath = MyDocPath
            End If
        End If

        ' The memo folder starts out as the data folder. Field 4 of the config's settings line can
        ' override it later.
        xMemo.DirPath = xMyPath

        Dim FP As String = xMyPath & "\FrontPage.html"
        ' A blank front page is created on first run, along with the data folder if needed. If
        ' writing is denied, the program shows a message and ends at once. Any other failure only
        ' shows a mark and continues to Navigate.
        If Not (File.Exists(FP)) Then
            Try
                If Not (Directory.Exists(xMyPath)) Then
                    Directory.CreateDirectory(xMyPath)
                End If
                Using sw As New StreamWriter(FP, False, Encoding.UTF8)
                    sw.Write("<HTML><BODY BGCOLOR=""#0078D7"" TEXT=""#FFFFFF"">⛐Cyclic</BODY></HTML>")
                End Using
            Catch ee As System.UnauthorizedAccessException
                MsgBox("データフォルダに書き込めません！") : End
            Catch ex As Exception
                MsgBox("✕")
            End Try
        End If
        Me.Web.Navigate(FP)

        ' On Windows 10 and later the memo font and the bold original style become the defaults.
        ' The two taskbar options are checked when their registry values are above zero, and they
        ' are disabled for users who are not administrators. Older systems disable the whole
        ' transparency menu instead.
        If Me.xOSver >= 10 Then

            TextBox.Font = New System.Drawing.FontConverter().ConvertFromString("游ゴシック Medium, 12pt")
            Me.xBoxIni.OrgStyle = FontStyle.Bold

            If My.Computer.Registry.GetValue(Me.xRegForce, "ForceEffectMode", Nothing) > 0 Then
                Me.ForceEffectMI.Checked = True
            End If

            If My.Computer.Registry.GetValue(Me.xRegUseOLED, "UseOLEDTaskbarTransparency", Nothing) > 0 Then
                Me.UseOLEDMI.Checked = True
            End If

            If Not (IsAdministrator()) Then
                Me.ForceEffectMI.Enabled = False
                Me.UseOLEDMI.Enabled = False
            End If
        Else
            Me.タスクバー透明化MI.Enabled = False
            Me.xBoxIni.OrgStyle = FontStyle.Regular
        End If

        ' These are the defaults for every box. Config values read below override them, and
        ' SetBoxFont_NonUse copies them into the boxes that have no font settings of their own.
        Me.xBoxIni.Name = ""
        Me.xBoxIni.Path = ""
        Me.xBoxIni.TopDir = ""
        Me.xBoxIni.Sort = 1
        Me.xBoxIni.Crypt = False
        Me.xBoxIni.Key = ""

        Me.xBoxIni.SetFont = False
        Me.xBoxIni.UseFont = False

        Me.xBoxIni.Font = Me.TextBox.Font
        Me.xBoxIni.Color = Me.TextBox.ForeColor
        Me.xBoxIni.BgColor = Me.TextBox.BackColor
        Me.xBoxIni.Tab = 32
        Me.xBoxIni.LastFin = ""
        Me.xBoxIni.LastPos = 0
        Me.xBoxIni.OnColor = Color.MistyRose
        Me.xBoxIni.FontMargin = New Point(-1, -1)

        ' Init_xBox runs only after xBoxIni is complete. It runs again further down if the config
        ' asks for more boxes than the array holds.
        Init_xBox()

        Me.xMemo.URILen = 0

        Me.xTransparency.Used = False
        Me.xTransparency.Form = 0.96875
        Me.xMemo.MarginT = 2
        Me.xMemo.MarginB = 1

        Me.xHideSleep = True
        Me.Width += Me.BOX(0).Width * 5

        Dim ConfigPath As String
        ConfigPath = xMyPath & "\garnetro.config"

        Dim n As Integer
        If File.Exists(ConfigPath) Then
            Using CF As New StreamReader(ConfigPath)
                Dim s() As String

                s = CF.ReadLine.Replace(vbCrLf, "").Split(",")
                n = Integer.Parse(s(0))

                s = CF.ReadLine.Replace(vbCrLf, "").Split(";")
                Me.xBoxIni.Font = New System.Drawing.FontConverter().ConvertFromString(s(0))
                Me.xBoxIni.Color = New System.Drawing.ColorConverter().ConvertFromString(s(1))
                Me.xBoxIni.BgColor = New System.Drawing.ColorConverter().ConvertFromString(s(2))
                Me.FileList.BackColor = Me.xBoxIni.BgColor

                ' A tab value outside TABMIN..TABMAX falls back to 32. NumTAB then shows the value
                ' divided by 4, so 32 appears as 8.
                Me.xBoxIni.Tab = Integer.Parse(s(3))
                If Me.xBoxIni.Tab < TABMIN OrElse Me.xBoxIni.Tab > TABMAX Then
                    Me.xBoxIni.Tab = 32
                End If
                Me.NumTAB.Value = CDec(Me.xBoxIni.Tab) / 4

                ' An empty style field is derived from the font text, so a font string containing
                ' "Medium" or "Bold" gives Bold and anything else gives Regular.
                If s(4) <> "" Then
                    Me.xBoxIni.OrgStyle = Integer.Parse(s(4))
                Else
                    If s(0).Contains("Medium") OrElse s(0).Contains("Bold") Then
                        Me.xBoxIni.OrgStyle = FontStyle.Bold
                    Else
                        Me.xBoxIni.OrgStyle = FontStyle.Regular
                    End If
                End If

                s = CF.ReadLine.Replace(vbCrLf, "").Split(",")
                For i As Integer = 0 To 15
                    Me.xBGColor(i) = Integer.Parse(s(i))
                Next

                CF.ReadLine()
                s = CF.ReadLine.Replace(vbCrLf, "").Split(",")
                n = Integer.Parse(s(0))
                ' A count larger than the current capacity resizes xBox to exactly n entries.
                ' BOXAMAX is raised to n and Init_xBox runs again; a smaller count leaves the
                ' array as it is.
                If n > Me.BOXAMAX Then
                    ReDim Me.xBox(n - 1)
                    Me.BOXAMAX = n
                    Init_xBox()
                End If

                Me.xFullPathTitle = Boolean.Parse(s(2))
                Me.xEditor = s(3)

                ' Field 4 has the form "folder/plane/wait", where the wait is given in seconds.
                ' For example, "D:\memo/2/3" sets DirPath to D:\memo, Plane to 2 and xLDWait to
                ' 3000. An empty folder part keeps the data folder as DirPath.
                If s(4) <> "" Then
                    Me.xMemo.DirPathCfg = s(4)
                    Dim aa() As String = s(4).Split("/")

                    If aa.Count > 1 AndAlso aa(1) <> "" Then
                        Me.xMemo.Plane = Integer.Parse(aa(1))
                    End If
                    If aa.Count > 2 Then
                        Me.xLDWait = Integer.Parse(aa(2)) * 1000
                    End If

                    aa(0) = aa(0).TrimEnd("\")

                    If aa(0) <> "" Then
                        Me.xMemo.DirPath = aa(0)
                    End If

                End If

                Me.FitCheck.Checked = Boolean.Parse(s(5))
                ' Field 6 is a string of digit flags: the first character sets 画像付MI, the second
                ' sets 対象外MI, and an optional third sets 白文字MI. For example, "101" checks the
                ' first and third. The field needs at least two characters.
                If s(6)(0) = "1" Then
                    Me.画像付MI.Checked = True
                End If
                If s(6)(1) = "1" Then
                    Me.対象外MI.Checked = True
                End If
                If s(6).Count > 2 AndAlso s(6)(2) = "1" Then
                    Me.白文字MI.Checked = True
                End If

                Me.xMemo.URILen = Integer.Parse(s(7))

                Me.xTransparency.Used = Boolean.Parse(s(8))
                Me.透明化MI.Checked = Me.xTransparency.Used
                Me.xTransparency.Form = Double.Parse(s(9))
                Me.xMemo.MarginT = Integer.Parse(s(10))
                Me.xMemo.MarginB = Integer.Parse(s(11))

                ' A non-empty field 12 keeps the Sleep抑制MI item in the menu, since xHideSleep
                ' stays True only when the field is empty. Its first two characters check the
                ' mouse and key event items.
                If s(12) <> "" Then
                    Me.xHideSleep = False
                    If s(12).Count >= 2 Then
                        If s(12)(0) = "1" Then
                            Me.MouseEventMI.Checked = True
                        End If
                        If s(12)(1) = "1" Then
                            Me.KeyEventMI.Checked = True
                        End If
                    End If
                End If

                Me.Htm検索MI.Checked = Boolean.Parse(s(13))
                Me.拡張子MI.Checked = Boolean.Parse(s(14))
                ' Fields 15 and 16 are optional, so shorter settings lines still load.
                If s.Count > 15 Then
                    Me.WMPMI.Checked = Boolean.Parse(s(15))
                End If
                If s.Count > 16 Then
                    Me.CropMI.Checked = Boolean.Parse(s(16))
                End If
                ' The size preset is applied only after WMPMI has been read, because Set1stSize
                ' adds extra height when that item is checked.
                Set1stSize(s(1))

                CF.ReadLine()

                ' Each box line starts with name,sort,path. In the name, a literal \r\n becomes a
                ' real line break and a doubled backslash becomes a single one. The start folder
                ' (TopDir) is set to the path.
                For i As Integer = 0 To n - 1

                    s = CF.ReadLine.Replace(vbCrLf, "").Split(",")
                    s(0) = s(0).Replace("\r\n", vbCrLf)
                    s(0) = s(0).Replace("\\", "\")
                    Me.xBox(i).Name = s(0)
                    If s.Count > 2 Then
                        Me.xBox(i).Sort = Integer.Parse(s(1))
                        Me.xBox(i).Path = s(2)
                        Me.xBox(i).TopDir = Me.xBox(i).Path
                    End If

                    If s.Count > 3 Then
                        Me.xBox(i).UseFont = True
                        ' Font strings contain commas, so fields 3 onward are joined again and
                        ' then split on semicolons into font;color;background;tab;style. An empty
                        ' part falls back to the value in xBoxIni.
                        s = String.Join(",", s, 3, s.Count - 3).Split(";")
                        If s(0) = "" Then
                            Me.xBox(i).Font = Me.xBoxIni.Font
                            Me.xBox(i).OrgStyle = Me.xBoxIni.OrgStyle
                        Else
                            Me.xBox(i).Font = New System.Drawing.FontConverter().ConvertFromString(s(0))
                            If s.Count > 4 Then
                                Me.xBox(i).OrgStyle = Integer.Parse(s(4))
                            Else
                                If s(0).Contains("Medium") OrElse s(0).Contains("Bold") Then
                                    Me.xBox(i).OrgStyle = FontStyle.Bold
                                Else
                                    Me.xBox(i).OrgStyle = FontStyle.Regular
                                End If
                            End If
                        End If

                        If s(1) = "" Then
                            Me.xBox(i).Color = Me.xBoxIni.Color
                        Else
                            Me.xBox(i).Color = New System.Drawing.ColorConverter().ConvertFromString(s(1))
                        End If

                        If s(2) = "" Then
                            Me.xBox(i).BgColor = Me.xBoxIni.BgColor
                        Else
                            Me.xBox(i).BgColor = New System.Drawing.ColorConverter().ConvertFromString(s(2))
                        End If
                        If s(3) = "" Then
                            Me.xBox(i).Tab = Me.xBoxIni.Tab
                        Else
                            Me.xBox(i).Tab = Integer.Parse(s(3))
                            If Me.xBox(i).Tab < TABMIN OrElse Me.xBox(i).Tab > TABMAX Then
                                Me.xBox(i).Tab = Me.xBoxIni.Tab
                            End If
                        End If
                    End If

                    ' Only the first BOX_MAX entries have buttons. A path ending in ".key" marks a
                    ' box as encrypted: its key is cleared and its button text turns blue.
                    If i < Me.BOX_MAX Then
                        Me.BOX(i).Text = Me.xBox(i).Name
                        If Me.xBox(i).Path.EndsWith(".key") Then
                            Me.xBox(i).Crypt = True
                            Me.xBox(i).Key = ""
                            Me.BOX(i).ForeColor = Color.Blue
                        End If
                    End If
                Next
                ' Boxes whose line had no font part, including any beyond the count in the config,
                ' take the final defaults read from the config.
                SetBoxFont_NonUse()
            End Using
        Else
            Set1stSize("4")
        End If
        Dim j As Integer
        ' The file list fills the space left of the memo text box, while the file name field, text
        ' box and browser fill the space to its right. j is a one-pixel gap scaled by xScale.
        Me.FileList.Height = (Me.ClientSize.Height - Me.FileList.Location.Y)
        Me.FileList.Width = Me.TextBox.Location.X
        Me.Web.Height = (Me.ClientSize.Height - Me.FileList.Location.Y)
        j = (Me.ClientSize.Width - Me.TextBox.Location.X)
        Me.TextFN.Width = j
        Me.TextBox.Width = j
        Me.Web.Width = j

        j = 1 * Me.xScale
        Me.FindBox.Width = (Me.Bt_Find.Location.X - Me.FindBox.Location.X - j)
        Me.MojiCodeBox.Width = (Me.Bt_Rew.Location.X - Me.MojiCodeBox.Location.X - j)
        Me.NumTAB.Width = (Me.Bt_ぁ.Location.X + Me.Bt_New.Width * 2 - Me.NumTAB.Location.X - j)
        ' n now holds a vertical offset equal to a quarter of the height difference, rounded down.
        ' For example, a 32-pixel button and a 24-pixel combo box give floor(8/4) = 2, which
        ' centers the smaller controls in the toolbar row.
        n = Math.Floor((Me.Bt_New.Height - Me.MojiCodeBox.Height) / 4)
        Me.MojiCodeBox.Location = New Point(Me.MojiCodeBox.Location.X, Me.MojiCodeBox.Location.Y + n)
        Me.FindBox.Location = New Point(Me.FindBox.Location.X, Me.FindBox.Location.Y + n)
        Me.NumTAB.Location = New Point(Me.NumTAB.Location.X, Me.NumTAB.Location.Y + n)
        Me.TrackBar.Location = New Point(Me.TrackBar.Location.X, Me.TrackBar.Location.Y + n)

        If Me.xHideSleep Then
            Me.コントロールMI.DropDownItems.Remove(Me.Sleep抑制MI)
        End If

        Me.xReadOnly = False
        Me.xBoxNum = -1
        Me.xTarget.File = ""
        TargetFileDisplay()

        Me.xReselecting = False
        Me.xInSearch = False

        If Me.xEditor = "" Then
            Me.xEditor = "notepad.exe"
        End If
        If Me.xEditor.ToLower <> "notepad.exe" Then
            Me.エディタMI.Text = "エディタの起動"
            Me.メモ帳で開くMI.Text = "エディタで開く"
        End If
        If Me.xFullPathTitle Then
            Me.フルパス表示MI.Checked = True
        Else
            Me.フルパス表示MI.Checked = False
        End If
        Me.折返MI.Checked = Not (Me.TextBox.WordWrap)

        ' Only one of the two auto-start items is kept: ON when the Run value exists, otherwise
        ' OFF.
        If My.Computer.Registry.GetValue(Me.xRegAutoRun, "garnetro", Nothing) <> Nothing Then
            Me.自動起動ON.Checked = True
            Me.Menu1.Items.Remove(Me.自動起動OFF)
        Else
            Me.コントロールMI.DropDownItems.Remove(Me.自動起動ON)
        End If
        ' The browser feature values are written only when the emulation entry for garnetro.exe is
        ' missing, so they are set once per user.
        If My.Computer.Registry.GetValue(Me.xRegIE, "garnetro.exe", Nothing) = Nothing Then
            My.Computer.Registry.SetValue(Me.xRegIE, "garnetro.exe", 10000, Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue(Me.xRegGPU, "garnetro.exe", 1, Microsoft.Win32.RegistryValueKind.DWord)
        End If

        Me.xStopAlign = False
        Me.整列停止MI.Checked = False

        Me.メモ非表示MI.Checked = False

        Dim iFN As String

        ' The config is copied to garnetro.config.BAK only after it has parsed without error, and
        ' any earlier backup is overwritten.
        iFN = xMyPath & "\garnetro.config"
        If File.Exists(iFN) Then
            File.Copy(iFN, iFN & ".BAK", True)
        End If

        iFN = xMyPath & "\garnetro.ico"
        If File.Exists(iFN) Then
            Me.Icon = New Icon(iFN)
        End If
        Me.NotifyIcon.Icon = Me.Icon

        ' xTSS holds 61 two-digit labels with a trailing space, from "00 " to "60 ".
        For i As Integer = 0 To 60
            xTSS(i) = i.ToString("00") & " "
        Next
        If File.Exists(xMyPath & "\garnetro.wav") Then
            xTWav = True
        End If

        ' The system double-click time is read in milliseconds. A missing or zero value becomes
        ' 400, and values above 400 are scaled by 0.8, so 500 becomes 400.
        xDoubleClickTime = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Control Panel\Mouse", "DoubleClickSpeed", Nothing)
        If xDoubleClickTime = 0 Then
            xDoubleClickTime = 400UI
        ElseIf xDoubleClickTime > 400 Then
            xDoubleClickTime *= 0.8
        End If

        InitFileWatcher()
        InitFileListWatcher()

        MemoLoad()
        SetLaunch()

    End Sub

    ''' <summary>
    ''' The watcher reports content writes only, and SynchronizingObject = Me raises its events on
    ''' the form's thread. No path is set here and raising is not enabled, so no events arrive until
    ''' both are set.
    ''' </summary>
    Private Sub InitFileWatcher()
        xWatchDir.Watcher = New FileSystemWatcher With {
            .IncludeSubdirectories = False,
            .NotifyFilter = NotifyFilters.LastWrite,
            .SynchronizingObject = Me
        }
        xWatchDir.LastCall = Date.Now
        xWatchDir.Busy = False
        AddHandler xWatchDir.Watcher.Changed, AddressOf ExFileChanged
    End Sub

    ''' <summary>
    ''' This watcher reports files being created, deleted and renamed. It reports no content
    ''' changes, so it does not overlap with the watcher above.
    ''' </summary>
    Private Sub InitFileListWatcher()
        xWatchFLB.Watcher = New FileSystemWatcher With {
            .IncludeSubdirectories = False,
            .NotifyFilter = NotifyFilters.FileName,
            .SynchronizingObject = Me
        }
        xWatchFLB.LastCall = Date.Now
        xWatchFLB.Busy = False
        AddHandler xWatchFLB.Watcher.Created, AddressOf ExFileListCreated
        AddHandler xWatchFLB.Watcher.Deleted, AddressOf ExFileListDeleted
        AddHandler xWatchFLB.Watcher.Renamed, AddressOf ExFileListRenamed
    End Sub

    ''' <summary>
    ''' Applies a size preset. "3" folds the left side; "4" and "5" run RightOpen once or twice and
    ''' widen the form by two or four box widths; any other value adds one box width. Each preset
    ''' sets a scaled height, and 46 pixels more are added when WMPMI is checked.
    ''' </summary>
    Private Sub Set1stSize(ByVal sizeType As String)
        Select Case sizeType
            Case "3"
                LeftFold()
                Me.Height = 612 * Me.xScale
            Case "4"
                RightOpen()
                Me.Width += Me.BOX(0).Width * 2
                Me.Height = 646 * Me.xScale
            Case "5"
                RightOpen() : RightOpen()
                Me.Width += Me.BOX(0).Width * 4
                Me.Height = 679 * Me.xScale
            Case Else
                Me.Width += Me.BOX(0).Width
                Me.Height = 629 * Me.xScale
        End Select
        If Me.WMPMI.Checked Then
            Me.Height += 46
        End If
    End Sub

    ''' <summary>
    ''' Applies box i's font, colors and tab width to the memo area, and does nothing when i is
    ''' negative. The header font is 0.875 times the memo size and bold, so a 12pt memo gives a
    ''' 10.5pt header. The header background is the box background shifted to hue −21, saturation +8
    ''' and value −2.
    ''' </summary>
    Private Sub SetMemoFont(ByVal i As Integer)
        If i >= 0 Then
            Me.TextBox.Font = Me.xBox(i).Font
            Me.TextBox.ForeColor = Me.xBox(i).Color
            Me.TextBox.BackColor = Me.xBox(i).BgColor

            Me.TextFN.Font = New Font(Me.TextFN.Font.Name, Me.TextBox.Font.SizeInPoints * 0.875F, Me.TextBox.Font.Style Or FontStyle.Bold)
            Me.TextFN.ForeColor = Me.xBox(i).Color

            Dim hsv As ColorHSV = RGBtoHSV(Me.xBox(i).BgColor)
            Me.TextFN.BackColor = HSVtoRGB(hsv.H - 21, hsv.S + 8, hsv.V - 2)

            Me.FileList.ForeColor = Me.xBox(i).Color
            Me.FileList.BackColor = Me.xBox(i).BgColor

            ' The text box sits one pixel under the bottom edge of the header and fills the rest
            ' of the client height.
            Me.TextBox.Location = New Point(Me.TextBox.Location.X, Me.TextFN.Location.Y + Me.TextFN.Height - 1)
            Me.TextBox.Height = Me.ClientSize.Height - Me.TextBox.Location.Y

            SetTAB(Me.TextBox, Me.xBox(i).Tab)

            Me.Bt_あ.BackColor = Color.Azure
            Me.Bt_ぁ.BackColor = Color.Azure

            TitleDisp()
        End If
    End Sub

    ''' <summary>
    ''' Boxes flagged UseFont keep their own settings. All other boxes up to BOXAMAX get every
    ''' visual field from xBoxIni.
    ''' </summary>
    Private Sub SetBoxFont_NonUse()
        For i As Integer = 0 To BOXAMAX - 1
            If Not (Me.xBox(i).UseFont) Then
                Me.xBox(i).Font = Me.xBoxIni.Font
                Me.xBox(i).Color = Me.xBoxIni.Color
                Me.xBox(i).BgColor = Me.xBoxIni.BgColor
                Me.xBox(i).Tab = Me.xBoxIni.Tab
                Me.xBox(i).OrgStyle = Me.xBoxIni.OrgStyle
            End If
        Next
    End Sub

    Public Shared Function IsAdministrator() As Boolean
        '現在のWindowsユーザーを表すWindowsIdentityを取得
        Dim wi As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()

        'WindowsPrincipalオブジェクトを作成
        Dim wp As New System.Security.Principal.WindowsPrincipal(wi)

        '管理者か調べる
        Return wp.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Sends EM_SETTABSTOPS with a count of one, which gives uniform tab stops of t dialog units.
    ''' Four units make one average character width, so 32 gives tabs eight characters wide.
    ''' </summary>
    Private Sub SetTAB(ByVal tBox As TextBox, ByVal t As Integer)
        SendMessage(tBox.Handle, &HCB, 1, {t})
    End Sub

End Class
End Namespace
