' Builds and saves the main form's setup and box state. It puts icons on the context menus and
' builds the launch menu from a text file, caching the icons in a file checked by MD5. It runs the
' startup sequence when the form is first shown and writes garnetro.config when the form shuts
' down. The xBox array is the shared state: Init_xBox fills it with defaults, the box button
' handlers select, rename, reset or re-key its entries, and SaveConfig writes it out. DTM_Shown
' attaches system event handlers, which DeadEnd detaches before it saves the config and the memos.
Imports Microsoft.Win32
Imports System.Threading
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions


Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

#Region "--- Local Variable etc."

#Region "--- Set Contextmenu Icons"

    ''' <summary>
    ''' Gives each menu item an image, either a ready image from xIcon or one loaded by SetIcon with
    ''' an index or a file path. Several items copy another item's image, so the order matters: the
    ''' copying line must run after the line that sets the source image.
    ''' </summary>
    Private Sub SetContextMenuIcon()

        新規メモMI.Image = xIcon.新規
        ' The editor item only gets an icon from the editor executable when the editor is not
        ' notepad.exe. Otherwise it keeps whatever image it already had. A negative SetIcon result
        ' replaces the image with the NoFile image.
        If xEditor.ToLower <> "notepad.exe" Then _
            If SetIcon(エディタMI.Image, xEditor) < 0 Then _
                エディタMI.Image = xIcon.NoFile 'エディタMI
        SetIcon(コントロールMI.Image, 21)
        Ver情報MI.Image = xIcon.情報
        強制整列MI.Image = xIcon.整列
        SetIcon(メモフォントMI.Image, 38) 'フォント
        再配色MI.Image = xIcon.再配色
        水平線MI.Image = xIcon.水平線
        垂直線MI.Image = xIcon.垂直線
        複製MI.Image = xIcon.複製 : 移動MI.Image = xIcon.次へ
        別窓MI.Image = xIcon.別窓
        SetIcon(ファイル実行MI.Image, 137)
        'ランチメニュー
        メモ帳で開くMI.Image = エディタMI.Image
        SetIcon(フォルダを開くMI.Image, -203)
        ' On xOSver 10 or later, the three items get different SetIcon indices. On older versions,
        ' the memo-link item reuses the memo-copy item's image instead.
        If xOSver >= 10 Then
            SetIcon(メモ切替MI.Image, -296)
            SetIcon(メモリンクMI.Image, -241)
            SetIcon(DOSMI.Image, -262)
        Else
            SetIcon(メモ切替MI.Image, 238)
            メモリンクMI.Image = メモコピーMI.Image
            SetIcon(DOSMI.Image, 2)
        End If
        エクスプローラーMI.Image = フォルダを開くMI.Image
        SetIcon(HELPMI.Image, 23)
        SetIcon(日時変更MI.Image, 20)
        背景色MI.Image = xIcon.背景色
        背景色初期化MI.Image = xIcon.再配色
        フォントMI.Image = メモフォントMI.Image
        パレット初期化MI.Image = xIcon.再配色
        SetIcon(WinDMI.Image, 34)
        SetIcon(スリープMI.Image, -96)
        SetIcon(ログアウトMI.Image, 176)
        SetIcon(PC管理MI.Image, 15)
        SetIcon(タスクMI.Image, -144)
        SetIcon(ロックMI.Image, 47)
        シャットダウンMI.Image = xIcon.Pow
        電源詳細MI.Image = 電源MI.Image
        SetIcon(デバイスMI.Image, 163)
        SetIcon(ディスクMI.Image, -37)
        'リンクメニュー
        画像挿入MI.Image = xIcon.URL
        表挿入MI.Image = xIcon.URL
        文字色MI.Image = xIcon.URL
        太字MI.Image = xIcon.URL
        下線MI.Image = xIcon.URL
        打消線MI.Image = xIcon.URL
        リスト挿入MI.Image = xIcon.URL
        見出しMI.Image = xIcon.URL
        区切線挿入MI.Image = xIcon.URL
        SetIcon(Bt_Find.BackgroundImage, 22)
        ' The find button's image is mirrored horizontally after loading, and the change is made
        ' in place on its BackgroundImage.
        Bt_Find.BackgroundImage.RotateFlip(RotateFlipType.RotateNoneFlipX)
    End Sub

#End Region '================================================================================================================

#Region "--- Read Launch menu"

    ''' <summary>
    ''' Builds the launch submenu from ランチメニュー.txt, one line at a time. A line starting with ' is a
    ''' comment. "--&gt;name" opens a folder submenu and "--&lt;" closes it. A line with no comma,
    ''' or with a comma in first place, is a separator, unless it starts with ICON. "text,command"
    ''' adds a runnable item. If the file is missing, the whole submenu is disabled.
    ''' </summary>
    Private Sub SetLaunch()

        Dim conf As String = xMyPath & "\ランチメニュー.txt"
        If Not File.Exists(conf) Then '設定ファイルが無ければ
            その他MI.Enabled = False : Return
        End If
        ' The cache file holds the 16-byte MD5 of the menu file, then one block per .exe entry: an
        ' Int32 length followed by that many image bytes, in the order the entries appear.
        Dim Lcache As String = xMyPath & "\LaunchIcon.Cache"
        Dim UseCache As Boolean = False
        Dim MItext As String
        ' LcMI is a stack of item collections, and m indexes the collection that new items go
        ' into. For example, after "-->Tools", m is 1 and items land in the Tools submenu until
        ' "--<" sets m back to 0.
        Dim LcMI(0) As ToolStripItemCollection : Dim m As Integer = 0
        'Launch Menu 変数初期化
        その他MI.DropDown = New ContextMenuStrip(components) With {.Name = "Launch"}
        LcMI(0) = その他MI.DropDownItems
        'ハッシュハリュー作成
        Dim md5 As New MD5CryptoServiceProvider()
        Dim data As Byte() = IO.File.ReadAllBytes(conf)
        Dim hash() As Byte = md5.ComputeHash(data)
        'キャッシュ確認
        If File.Exists(Lcache) Then
            UseCache = True
            ' The cache is discarded if the menu file was written after it. It is also discarded
            ' if its stored hash differs from the current content. Only a matching hash makes it
            ' safe to read the image blocks back in the same order.
            If File.GetLastWriteTime(conf) > File.GetLastWriteTime(Lcache) Then
                UseCache = False
            Else
                Using cache As New FileStream(Lcache, FileMode.Open)
                    Dim chash(15) As Byte
                    cache.Read(chash, 0, &H10)
                    If Not hash.SequenceEqual(chash) Then
                        UseCache = False
                    End If
                End Using
            End If
        End If
        '文字コードを自動的に判定する
        Dim Encode As Encoding
        Using ms As New MemoryStream(data, False)
            Using sr As New StreamReader(ms)
                ' The default StreamReader decodes the bytes as UTF-8 and puts U+FFFD in place of
                ' invalid sequences. If that character shows up, the file is read as code page 932
                ' (Shift-JIS); otherwise it is read as UTF-8.
                If sr.ReadToEnd.Contains("�") Then Encode = Encoding.GetEncoding(932) Else Encode = Encoding.UTF8
            End Using
        End Using
        'ファイル読み込み
        Using ms As New MemoryStream(data, False)
            Using sr As New StreamReader(ms, Encode)
                ' When the cache is not used, FileMode.Create truncates the file, and it is
                ' rewritten from scratch: the hash first, then image blocks as .exe entries are
                ' met.
                Using fs As New FileStream(Lcache, If(UseCache, FileMode.Open, FileMode.Create))
                    Using bw As New BinaryWriter(fs), br As New BinaryReader(fs)
                        If UseCache Then
                            fs.Seek(&H10, SeekOrigin.Begin)
                        Else
                            fs.Write(hash, 0, hash.Length)
                        End If
                        Dim i = 0
                        Do While Not (sr.EndOfStream)
                            MItext = sr.ReadLine
                            MItext = MItext.Replace(vbCrLf, "")    '改行を削除３
                            If MItext.StartsWith("'") Then  'コメント行
                                Continue Do
                            ElseIf MItext.StartsWith("-->") Then 'フォルダ
                                ' A folder entry also takes a slot in MIRun, so the counter i
                                ' advances for both folders and items. The item name "MIRun" & (i
                                ' + 1) and xRun(i) share the same index.
                                ReDim Preserve MIRun(i)
                                MIRun(i) = New ToolStripMenuItem With {.Name = "MIRun" & (i + 1), .Text = MItext.Substring(3)}
                                LcMI(m).Add(MIRun(i))
                                MIRun(i).DropDown = New ContextMenuStrip(components) With {.Name = "Launch" & i.ToString}
                                m += 1
                                ReDim Preserve LcMI(m)
                                LcMI(m) = MIRun(i).DropDownItems
                                i += 1
                            ElseIf MItext.StartsWith("--<") Then
                                ' Closing at the top level is ignored, so an unmatched "--<"
                                ' cannot push m below zero. The stale collection stays in LcMI
                                ' until the next "-->" overwrites that slot.
                                If m > 0 Then m -= 1
                            ElseIf MItext.IndexOf(",") < 1 Then '1つのみの値
                                ' An empty line also gives IndexOf = -1, so blank lines become
                                ' separators.
                                If Not MItext.StartsWith("ICON") Then LcMI(m).Add("-") 'セパレーター
                            Else
                                ReDim Preserve MIRun(i)
                                MIRun(i) = New ToolStripMenuItem With {.Name = "MIRun" & (i + 1), .Text = MItext.Substring(0, MItext.IndexOf(","))}
                                LcMI(m).Add(MIRun(i))
                                AddHandler MIRun(i).Click, AddressOf MIRun_Click
                                ReDim Preserve xRun(i)
                                ' The command text is everything after the first comma, so later
                                ' commas stay part of the command.
                                xRun(i) = MItext.Substring(MItext.IndexOf(",") + 1)
                                Dim fn As String = xRun(i)
                                ' When arguments follow the executable, only the path up to ".exe"
                                ' is used for the icon. For example, "C:\Tools\app.exe -v" gives j
                                ' = 11, and Substring(0, 15) returns "C:\Tools\app.exe".
                                Dim j As Integer = fn.IndexOf(".exe ", StringComparison.OrdinalIgnoreCase) 'スペースが含まれる場合
                                If j >= 0 Then fn = fn.Substring(0, j + 4)
                                If fn.Contains(".exe") Then '実行ファイル
                                    If UseCache Then
                                        ' Reads the next image block from the cache. This stays in
                                        ' step only because the .exe entries appear in the same
                                        ' order as when the cache was written.
                                        Dim cLen As Integer = br.ReadInt32
                                        Dim imageS(cLen - 1) As Byte
                                        fs.Read(imageS, 0, cLen)
                                        MIRun(i).Image = ByteArrayToImage(imageS)
                                    Else
                                        'Iconの取得
                                        Select Case SetIcon(MIRun(i).Image, fn)
                                            ' A zero result from SetIcon shows the NoIcon image
                                            ' and a negative one shows NoFile. A positive result
                                            ' keeps the extracted image. In every case, the final
                                            ' image is what gets cached.
                                            Case 0 : MIRun(i).Image = xIcon.NoIcon
                                            Case < 0 : MIRun(i).Image = xIcon.NoFile
                                        End Select
                                        Dim imageS() As Byte = ImageToByteArray(MIRun(i).Image)
                                        bw.Write(imageS.Length)
                                        fs.Write(imageS, 0, imageS.Length)
                                    End If
                                ElseIf Regex.IsMatch(fn, "..:..:..:..:..:..") Then  'Wakeコマンド
                                    MIRun(i).Image = xIcon.Pow
                                ElseIf fn.Contains("://") Then  'URL
                                    MIRun(i).Image = xIcon.URL
                                ElseIf fn.EndsWith("\") Then 'Folder
                                    MIRun(i).Image = xIcon.NFOL
                                Else 'File
                                    MIRun(i).Image = xIcon.FILE
                                End If
                                i += 1
                            End If
                        Loop
                    End Using
                End Using
            End Using
        End Using
    End Sub

#End Region '================================================================================================================

#Region "--- Convert between Image and byte[]"

    'Imageをバイト配列に変換
    Private Function ImageToByteArray(ByVal img As Image) As Byte()
        ' ImageConverter turns the image into a byte array, and ByteArrayToImage uses the same
        ' converter to turn the cached bytes back into an image.
        Dim imgConv = New ImageConverter()
        Return CType(imgConv.ConvertTo(img, GetType(Byte())), Byte())
    End Function

    'バイト配列をImageに変換
    Private Function ByteArrayToImage(ByVal b As Byte()) As Image
        Dim imgConv = New ImageConverter()
        Return CType(imgConv.ConvertFrom(b), Image)
    End Function

#End Region '================================================================================================================

#Region "--- Initiarize xBox Val"

    ''' <summary>
    ''' Resets every box slot to the xBoxIni defaults and names it with a two-digit number. For
    ''' example, i = 0 gives "BOX 01" and i = 9 gives "BOX 10".
    ''' </summary>
    Private Sub Init_xBox()
        For i = 0 To BOXAMAX - 1
            xBox(i) = xBoxIni
            xBox(i).Name = "BOX " & (i + 1).ToString("00")
        Next
    End Sub

#End Region '================================================================================================================

#Region "--- Procedure of this program starting"

    ''' <summary>
    ''' The form is hidden and moved 15360 pixels up while it starts, and the wait of xLDWait ms
    ''' comes before the tray icon appears. The value returned by TB_Transparent_1st is kept in
    ''' xTBreg and handed back to TB_Transparent_Set later.
    ''' </summary>
    Private Sub DTM_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Visible = False
        Location = New Point(Location.X, Location.Y - 15360)
        Thread.Sleep(xLDWait)
        NotifyIcon.Visible = True

        xTBreg = TB_Transparent_1st() 'Window透過化
        xTime = DateTime.Now

        ' If the configured memo folder is missing, the user is told. The code then falls back to
        ' the program folder and plane 0.
        If Not Directory.Exists(xMemo.DirPath + "\") Then
            MsgBox("garnetro.configで指定された付箋Dirが存在しません！")
            If Not Directory.Exists(xMemo.DirPath + "\") Then
                xMemo.DirPath = xMyPath : xMemo.Plane = 0
            End If
        End If

        MemoSet_ReadDisp() 'Load memo set environment

        ' Opens each memo flagged TopMost and Hide that is not already shown.
        For i As Integer = 0 To xMemo.Max - 1 'TopMost Memo Show
            If xMemoAtr(i).TopMost AndAlso xMemoAtr(i).Hide AndAlso Not xMemoAtr(i).ShowFlg Then MemoOpened(i)
        Next

        SetContextMenuIcon()  'Set Context Menu Icon

        Dim TimeN As TimeSpan = Date.Now - xTime
        ' Pads the fade so that startup plus the fade takes about one second. For example, 300 ms
        ' of work gives 700 ms, while 1200 ms gives -200, which is clamped to 0.
        Dim msec As Integer = CInt(1000 - TimeN.TotalMilliseconds)
        If msec < 0 Then msec = 0

        TB_Transparent_Set(xTBreg, msec) : Thread.Sleep(1000)

        If xTransparency.Used Then Opacity = xTransparency.Form Else Opacity = 1

        'Get ready for EndingForm and DisplayChanged
        AddHandler SystemEvents.DisplaySettingsChanged, AddressOf Me.DisplayChanged
        ' These handlers are attached last, once startup is done. SystemEvents holds static
        ' references, so DeadEnd must detach both handlers.
        AddHandler SystemEvents.SessionEnding, AddressOf Me.Form_Ending

    End Sub

    Private Sub Form_Ending(sender As Object, e As SessionEndingEventArgs)
        DeadEnd(False)
    End Sub

    ''' <summary>
    ''' Runs on session end (usr = False) and is passed on to MemoSave. The steps go in order:
    ''' detach the system events, check the text box for changes, write the config, save memos,
    ''' release the watcher, and finally dispose the tray icon so it leaves the notification area.
    ''' </summary>
    Private Sub DeadEnd(ByVal usr As Boolean)
        'write configuration file
        RemoveHandler SystemEvents.DisplaySettingsChanged, AddressOf Me.DisplayChanged
        RemoveHandler SystemEvents.SessionEnding, AddressOf Me.Form_Ending
        CheckTextBoxChanged()
        SaveConfig()
        MemoSave(usr)
        ReleaseWatcher()
        NotifyIcon.Dispose()
    End Sub

#End Region '================================================================================================================

#Region "--- Write Config file"

    ''' <summary>
    ''' Writes garnetro.config as header lines paired with data lines. The data lines hold: the
    ''' version, then the default font, color, background color, tab and style, joined by ;. Next
    ''' come the 16 palette colors, then the global settings, then one line per box up to the last
    ''' box that has a path.
    ''' </summary>
    Private Sub SaveConfig()
        'Configファイル書き込み
        Dim Configfile = xMyPath + "\garnetro.config"
        Const ver = "3"
        Dim s1 = ver & ",フォント；色；背景色；TAB(x4)；FontStyle ⏎ 作成した色" + vbCrLf
        Dim fontstr = New FontConverter().ConvertToString(xBoxIni.Font)
        Dim forestr = New ColorConverter().ConvertToString(xBoxIni.Color)
        Dim backstr = New ColorConverter().ConvertToString(xBoxIni.BgColor)
        s1 &= fontstr + ";" + forestr + ";" + backstr + ";" + xBoxIni.Tab.ToString + ";" + CInt(xBoxIni.OrgStyle).ToString + vbCrLf
        For i As Integer = 0 To 14
            s1 &= xBGColor(i) & ","
        Next
        s1 &= xBGColor(15) & vbCrLf
        s1 &= "個数，境界，フルパス，エディタ，付箋Dir[/#/Wait]，画像Fit，再配色Opt，URL階層，透明化，" +
            "透明度，上側制限，下側，Sleep抑制，HTML検索，拡張子，WMP，Crop" + vbCrLf
        ' Trailing boxes with no path are dropped. For example, with paths only up to index 7, n
        ' is 8. If no box has a path, n is 0 and no box lines are written.
        Dim n = BOXAMAX
        For i As Integer = BOXAMAX - 1 To 0 Step -1
            If xBox(i).Path <> "" Then Exit For
            n -= 1
        Next
        s1 += n.ToString & ","
        ' The boundary code is taken from where TextBox sits compared with BOX(3), Bt_Right or
        ' BOX(5). Any other position is written as "4".
        If TextBox.Location.X = BOX(3).Location.X Then   'Boxの境界
            s1 += "3,"
        ElseIf TextBox.Location.X = Bt_Right.Location.X Then
            s1 += "3.5,"
        ElseIf TextBox.Location.X = BOX(5).Location.X Then
            s1 += "5,"
        Else
            s1 += "4,"
        End If
        Dim s As String
        Dim s2 As String       'ユーザーイベント.Sleep/Hide非対象 before WaitForInterrupt
        ' When xHideSleep is set, the Sleep field is written empty. Otherwise it holds two digits,
        ' one each for the mouse and key event options.
        If xHideSleep = True Then
            s = ""
        Else
            If MouseEventMI.Checked Then s = "1" Else s = "0"      'MouseEvent 有無
            If KeyEventMI.Checked Then s += "1" Else s += "0"      'KeyEvent 有無
        End If
        If 画像付MI.Checked Then s2 = "1" Else s2 = "0"         '画像付メモの取扱
        If 対象外MI.Checked Then s2 += "1" Else s2 += "0"       '対象外メモの取扱
        If 白文字MI.Checked Then s2 += "1" Else s2 += "0"       '白文字の取扱
        s1 += xFullPathTitle & "," + xEditor & "," + xMemo.DirPathCfg & "," +
            FitCheck.Checked.ToString & "," + s2 & "," + xMemo.URILen.ToString & "," +
            xTransparency.Used.ToString & "," + xTransparency.Form.ToString & "," +
            xMemo.MarginT.ToString & "," + xMemo.MarginB.ToString & "," + s & "," +
             Htm検索MI.Checked.ToString & "," + 拡張子MI.Checked.ToString & "," +
            WMPMI.Checked.ToString & "," + CropMI.Checked.ToString
        s1 += vbCrLf & "表示名，ソート順，フォルダパス，フォント；色；背景色；TAB(x4)；FontStyle" + vbCrLf
        Dim basestr = New FontConverter().ConvertToString(xBoxIni.Font)
        For i As Integer = 0 To n - 1
            s = xBox(i).Name
            If xBox(i).Path = "" Then
                s1 += s
            Else
                ' Backslashes are doubled before line breaks are written as \r\n. This keeps a
                ' literal "\r\n" in a name apart from a real line break.
                s = s.Replace("\", "\\")
                s = s.Replace(vbCrLf, "\r\n")
                s1 += s + "," + xBox(i).Sort.ToString & "," & xBox(i).TopDir
                Dim fstr = New FontConverter().ConvertToString(xBox(i).Font)
                Dim fsty As Boolean
                ' Each style part is left empty when it matches the defaults. For example, a box
                ' that differs only in text color writes ",;Red;;", and one that matches on all
                ' four parts writes nothing after TopDir.
                If fstr = basestr Then
                    s2 = ";" : fsty = False
                Else
                    s2 = fstr + ";" : fsty = True
                End If
                If xBox(i).Color = xBoxIni.Color Then
                    s2 += ";"
                Else
                    s2 += New ColorConverter().ConvertToString(xBox(i).Color) + ";"
                End If
                If xBox(i).BgColor = xBoxIni.BgColor Then
                    s2 += ";"
                Else
                    s2 += New ColorConverter().ConvertToString(xBox(i).BgColor) + ";"
                End If
                If xBox(i).Tab <> xBoxIni.Tab Then _
                    s2 += xBox(i).Tab.ToString
                If s2 <> ";;;" Then
                    s1 += "," + s2
                    ' The style number is only appended when the font itself differs from the
                    ' default.
                    If fsty Then
                        s1 += ";" & CInt(xBox(i).OrgStyle).ToString
                    End If
                End If
            End If
            s1 += vbCrLf
        Next
        ' An IOException is reported, and the settings stay unsaved.
        Try
            Using sw As New StreamWriter(Configfile)
                sw.Write(s1)
            End Using
        Catch ex As IO.IOException
            MsgBox("ファイルが使用中のため設定を保存できませんでした。")
        End Try
    End Sub

#End Region '================================================================================================================

#Region "--- BoxXX Button events Click process"

    'BOXa:項目LISTをセット
    Private Sub BOX00_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles BOX00.MouseDown
        If x検索中 Then Exit Sub

        ' The box index comes from the button name. For example, "BOX05" gives 5 - 1 = 4.
        Dim i As Integer = Integer.Parse(CType(sender, Button).Name.Replace("BOX", "")) - 1
        Cursor.Current = Windows.Forms.Cursors.WaitCursor
        BoxXX_Click(i, CInt(e.Button)) '#After Init or IniKey#

        Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' The left-click branch saves the current box's file and caret, asks for a path or key if
    ''' needed, then switches to box i and restores its selection. The right-click branch offers a
    ''' reset (Yes) or a rename (No), with No as the default button.
    ''' </summary>
    Private Sub BoxXX_Click(ByVal i As Integer, ByVal click As Integer)
        '左クリック 1048576=LeftClick BoxSelect, 2097152=RightClick BoxInit, 4194304=ButtonClick
        If click = &H100000 Then '1048576 'Left Click-----------------------------------------------------------------
            Dim nboxNum = xBoxNum : Dim sindex As Integer = FileList.SelectedIndex
            Dim filepn As String = ""
            If sindex >= 0 Then filepn = FileList.Items(sindex).ToString  'ファイル
            Dim sameFile As Boolean = False                         ' 同一ファイル？
            If xBoxNum >= 0 Then   'BOX選択中
                If sindex >= 0 Then   'ファイル選択中
                    xBox(xBoxNum).LastFin = filepn                  'ファイル名記憶
                    ' With no target memo, the file is treated as the same one and the position is
                    ' reset to 0, so reselecting it does not restore an old caret.
                    If xTarget.File = "" Then                       ' 付箋未選択の場合
                        sameFile = True                             ' 同一扱い
                        xBox(xBoxNum).LastPos = 0                   ' 位置は先頭とする
                    Else                                            ' それ以外
                        xBox(xBoxNum).LastPos = TextBox.SelectionStart '位置記憶
                    End If
                Else
                    xBox(xBoxNum).LastFin = ""                      ' 付箋未選択
                    xBox(xBoxNum).LastPos = 0                       ' 位置は先頭とする
                End If
            End If
            If xBox(i).Path = "" Then                    'Path未定義？
                BoxPathSelect(i)                     'フォルダ選択Dialog
                If xBox(i).Path = "" Then Exit Sub   'やっぱやめるのキャンセル
                BOX(i).Text = xBox(i).Name          'BoxName
            End If
            If xBox(i).Crypt Then
                If xBox(i).Key = "" Then
                    'Input key or select to change
                    Using f4 = New Form4
                        xBox(i).Key = f4.ShowDialog
                    End Using
                    If xBox(i).Key = "" Then Exit Sub
                    ' The key dialog can return the old key with a "{Change Password}" prefix. In
                    ' that case, the prefix is stripped to get the old key, the user is asked for
                    ' the new one, and every file is re-encrypted.
                    If xBox(i).Key.StartsWith("{Change Password}") Then
                        xBox(i).Key = xBox(i).Key.Replace("{Change Password}", "")
                        Dim NewPasw As String
                        Using f4 = New Form4
                            f4.Text = "New Password" : f4.Bt_Change.Enabled = False
                            f4.CB鍵.Visible = False
                            f4.Label.Text = "新しい暗号鍵を入力してください" + vbLf + vbLf +
                                "念のためデータフォルダをバックアップして実行願います。" + vbLf +
                                "処理が完了するまで操作せずにお待ちください。"
                            NewPasw = f4.ShowDialog
                        End Using
                        If NewPasw = "" Then Exit Sub
                        ' KeyChange reads Me.xBoxNum, so it must point at box i first. The new key
                        ' is stored only after KeyChange has decrypted every file with the old
                        ' one.
                        xBoxNum = i
                        KeyChange(NewPasw)
                        xBox(xBoxNum).Key = NewPasw
                    End If
                End If
            End If '#Crypt_Key#

            xBoxNum = i 'Data Folder

            xBox(i).SetFont = False

            ' The stored tab is divided by 4 for the spinner. For example, a tab of 8 shows as 2.
            NumTAB.Value = CDec(xBox(i).Tab) / 4     'TAB Size
            FileList.ForeColor = xBox(i).Color : FileList.BackColor = xBox(i).BgColor
            BoxFileListDisp() : ListBoxFontSize(i)
            If xBoxNum >= 0 Then
                ' Reopening the same box reselects the memo that was open. Switching to another
                ' box reselects that box's last memo and scrolls to its saved position.
                If xBoxNum = nboxNum Then '同一ディレクトリ選択？
                    If sindex >= 0 Then    '選択中の付箋あり再選択
                        SetMemoFont(xBoxNum)
                        If sameFile Then
                            FileListReselect(filepn, False)
                        Else
                            FileListReselect(filepn, True)
                        End If
                    End If
                ElseIf xBox(xBoxNum).LastFin <> "" Then '他のディレクトリ選択
                    FileListReselect(xBox(xBoxNum).LastFin, False) '該当付箋再選択
                    SetLastPos(xBox(xBoxNum).LastPos)              '保存されている位置にスクロール
                End If
                サブフォルダMI.Enabled = DispSubDir()
                ' Boxes with subfolders are marked with the LavenderBlush color.
                If サブフォルダMI.Enabled Then xBox(xBoxNum).OnColor = Color.LavenderBlush
                SetSortBtnTxt()
            End If
            ButtonBoxBackColor()
        ElseIf click = &H200000 Then '2097152 'Right Click-----------------------------------------------------------------
            If xBox(i).Path <> "" Then  'Path min MultiPath
                Dim mess = "BOX " & (i + 1).ToString("00")
                Dim dres As DialogResult = MessageBox.Show(mess + " [" + xBox(i).Name.Replace(vbCrLf, " ") +
                    "] を初期化しますか？" + vbLf +
                    " (ファイルは削除されません)" + vbLf + xBox(i).Path, "BOXの初期化", MessageBoxButtons.YesNoCancel,
                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                If dres = DialogResult.Yes Then
                    ' Reset restores the defaults and the numbered name but leaves files in place.
                    ' If the reset box was the active one, nothing stays selected.
                    xBox(i) = xBoxIni : xBox(i).Name = mess
                    BOX(i).ForeColor = Color.Black
                    If i = xBoxNum Then
                        xBoxNum = -1 : BoxFileListDisp() : ButtonBoxBackColor()
                    End If
                ElseIf dres = DialogResult.No Then
                    Dim newName = InputBox(vbLf + "BOX名を設定します。" + vbLf + "変更する場合は新しいBOX名を入力してください。" +
                    vbLf + vbLf + " (改行は\r\n)", "BOX名の設定", xBox(i).Name.Replace(vbCrLf, "\r\n"))
                    ' An empty answer, or a cancelled InputBox, keeps the old name. In the new
                    ' name, \r\n becomes a real line break.
                    If newName <> "" Then xBox(i).Name = newName.Replace("\r\n", vbCrLf)
                End If
            End If
            BOX(i).Text = xBox(i).Name  'BoxName
        End If

    End Sub

    Private Sub ScrollNowPos()  '再選択データの位置記憶
        SetLastPos(TextBox.SelectionStart)
    End Sub

    ''' <summary>
    ''' Scrolls so that the line at pos sits roughly mid-screen. It moves a temporary caret down by
    ''' up to half a screen of lines, scrolls there, then puts the caret back at pos. For example, a
    ''' height of 400 with a 16 px font gives CInt(12.5) = 12, so 13 lines are stepped.
    ''' </summary>
    Private Sub SetLastPos(ByVal pos As Integer)
        Dim oldp As Integer = pos
        If oldp > TextBox.Text.Length Then oldp = TextBox.Text.Length
        For i As Integer = 0 To CInt(TextBox.Height / TextBox.Font.Height / 2)
            Dim tmp As Integer = TextBox.Text.IndexOf(vbLf, oldp)
            If tmp < 0 Then Exit For
            oldp = tmp + 1
        Next
        TextBox.SelectionStart = oldp : TextBox.ScrollToCaret()
        TextBox.SelectionStart = pos : TextBox.Select()
    End Sub

#End Region '================================================================================================================

#Region "--- Procedures for Font Size"

    ''' <summary>
    ''' The list font is set smaller than the box font by a factor that depends on its size. Above
    ''' 16 pt it is 0.75, so 20 becomes 15. From 11 to 16 pt it is 0.8125, so 12 becomes 9.75. Below
    ''' 11 pt it is 0.875, so 10 becomes 8.75.
    ''' </summary>
    Private Sub ListBoxFontSize(ByVal i As Integer)
        If i < 0 Then Exit Sub
        Dim pts As Single = xBox(i).Font.SizeInPoints
        If pts > 16 Then
            pts *= 0.75F
        ElseIf pts >= 11 Then
            pts *= 0.8125F
        Else
            pts *= 0.875F
        End If
        xReselecting = True : Dim fsty As FontStyle
        ' Only italic and underline carry over; bold and strikeout are dropped from the list font.
        fsty = xBox(i).Font.Style And (FontStyle.Italic Or FontStyle.Underline)
        FileList.Font = New Drawing.Font(FileList.Font.Name, pts, fsty)
        ' xReselecting stays True until WaitForInterrupt(0) returns.
        WaitForInterrupt(0) : xReselecting = False
    End Sub

#End Region '================================================================================================================

#Region "--- Secured Edit"
    'Reset Key change
    Private Sub KeyChange(ByVal newKey As String)
        ' The local copy shadows the field, so the whole loop works on the box chosen before it
        ' started.
        Dim xBoxNum = Me.xBoxNum : Dim oldKey As String = xBox(xBoxNum).Key
        Dim s1, s2 As String, t2 As DateTime
        Dim conut As Integer = 0
        BoxFileListDisp()
        For i As Integer = 0 To FileList.Items.Count - 1
            s1 = xBox(xBoxNum).Path & "\" & FileList.Items(i)
            xBox(xBoxNum).Key = oldKey : FileList.SelectedIndex = i : WaitForInterrupt(0)
            Try
                Using sr As New StreamReader((s1), Encoding.UTF8)
                    s2 = DecryptString(sr.ReadToEnd, oldKey)
                End Using
                ' A file is rewritten only when xResult shows that decryption worked. Its last
                ' write time is put back afterwards, so re-keying does not change the file's date.
                If xResult Then
                    t2 = File.GetLastWriteTime(s1)
                    Using sw As New StreamWriter(s1, False, Encoding.UTF8)
                        sw.Write(EncryptString(s2, newKey))
                    End Using
                    File.SetLastWriteTime(s1, t2)
                    conut += 1
                End If
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' A failing file, a read-only one too, is reported, and the loop continues with the
                ' next one.
                MessageBox.Show("ファイルの更新に失敗しました！" + vbLf + s1, "Write Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next
        ' Afterwards no memo is targeted or selected. The count includes only the files that were
        ' rewritten.
        xTarget.File = "" : NoTargetFileDisp() : FileList.SelectedIndex = -1
        MessageBox.Show(conut.ToString & "個のファイルを更新しました！", "処理完了", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region '================================================================================================================

#End Region

End Class
End Namespace
