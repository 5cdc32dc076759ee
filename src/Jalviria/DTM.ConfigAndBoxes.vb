' Manages the note-box buttons of the main form: startup, shutdown, the configuration file, the
' folder bound to each box, the file list of the selected box, and switching the edited file. Box
' state lives in the shared xBox array indexed by box number, with xBoxNum marking the selected
' box (-1 for none) and xTarget describing the file being edited; most handlers here read or
' update these. A left click on a box stores the outgoing box's last file and caret, binds a
' folder if needed, rebuilds the list through BoxFileListDisp and reselects a file, whose
' selection handler fills xTarget and loads it. SaveConfig runs when a box gets a folder and again
' from DeadEnd.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Jalviria
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    'garnetro variables

    Private Sub DTM_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        BOX(0).Focus()      '初期時点でFormにフォーカスしない
        Me.Visible = False  'この時点で見えなくても一応非表示にする
        Threading.Thread.Sleep(xLDWait)
        NotifyIcon.Visible = True   'Sleepした後に表示する
        ' TB_Transparent_1st returns the configured transparency, kept in xTBreg so it can be
        ' restored at the end of this handler; xTime marks the start for that timing.
        xTBreg = TB_Transparent_1st()   '透明度を100%にする（設定値を返す）
        xTime = Now

        ' When the configured note directory is missing, the application's own folder is used
        ' instead and Plane is reset to 0, so the memo loading below has a directory to read.
        If Directory.Exists(xMemo.DirPath) = False Then
            MsgBox("garnetro.configで指定された付箋Dirが存在しません！")
            If Directory.Exists(xMemo.DirPath) = False Then
                xMemo.DirPath = My.Application.Info.DirectoryPath
                xMemo.Plane = 0
            End If
        End If

        Call MemoSet_ReadDisp()

        ' After MemoSet_ReadDisp has filled xMemoAtr, only memos flagged Top and Hide that are not
        ' already shown are opened.
        For i = 0 To xMemo.Max - 1
            If xMemoAtr(i).Top AndAlso xMemoAtr(i).Hide AndAlso
               xMemoAtr(i).ShowFlg = False Then
                Call MemoOpened(i)
            End If
        Next

        ' Backs up the data file garnetro in the note directory, then garnetro1, garnetro2 and so
        ' on, each to the same name plus .BAK, overwriting older backups; numbering stops at the
        ' first missing number, so a file after a gap is not copied.
        Dim BACKUP As String
        BACKUP = xMemo.DirPath & "\garnetro"
        If File.Exists(BACKUP) Then
            File.Copy(BACKUP, BACKUP & ".BAK", True)
        End If
        Dim n As Integer
        n = 1
        Do While File.Exists(BACKUP & n.ToString)
            File.Copy(BACKUP & n.ToString, BACKUP & n.ToString & ".BAK", True)
            n = n + 1
        Loop

        MeasuringCheckbox()
        Call SetContextMenuIcon()

        Dim ms As Integer
        ' Transparency is restored over whatever remains of one second since xTime: if startup
        ' took 300 ms the restore gets 700 ms, and anything slower than a second is clamped to 0.
        ms = CInt(1000 - (Now - xTime).TotalMilliseconds)
        If ms < 0 Then ms = 0
        Call TB_Transparent_Set(xTBreg, ms)     '透明度を戻す

        'form1以外にもシステムリソースを利用している時
        AddHandler Microsoft.Win32.SystemEvents.DisplaySettingsChanged, AddressOf DisplayChanged
        ' SystemEvents are static, so these handlers keep the form referenced until DeadEnd
        ' removes them; SessionEnding sends logoff into DeadEnd with False.
        AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf Form_Ending

    End Sub

    Private Sub Form_Ending(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        'ログオフ
        DeadEnd(False)
    End Sub

    ''' <summary>
    ''' Shutdown order: handlers are detached first so no display or session event re-enters while
    ''' saving, CheckTextBoxChanged runs before both saves, and the watcher is stopped with forced
    ''' True so it is released whatever file it follows. The usr flag is only passed on to Save.
    ''' </summary>
    Private Sub DeadEnd(usr As Boolean)
        'End And Release System Resources
        RemoveHandler Microsoft.Win32.SystemEvents.DisplaySettingsChanged, AddressOf DisplayChanged
        RemoveHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf Form_Ending

        Call CheckTextBoxChanged()
        Call SaveConfig()
        Call Save(usr)
        Call AbortWatcher(True)
        NotifyIcon.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole config text in memory, then writes it to garnetro.config beside the
    ''' executable; only IOException is caught. Rows: header, default font;color;background;tab, the
    ''' 16 custom colours, header, one line of general options, header, then one line per box up to
    ''' the last bound box.
    ''' </summary>
    Private Sub SaveConfig()
        'garnetro.config保存
        Dim path As String, s As String
        path = My.Application.Info.DirectoryPath & "\garnetro.config"
        s = "3,フォント；色；背景色；TAB(x4)；作成した色" & vbCrLf
        Dim strFont As String, strColor As String, strBgColor As String
        Dim strMouse As String, strOther As String, strName As String
        Dim FontCVT As New FontConverter
        strFont = FontCVT.ConvertToString(xBoxIni.Font)
        Dim ColorCVT As New ColorConverter
        strColor = ColorCVT.ConvertToString(xBoxIni.Color)
        strBgColor = ColorCVT.ConvertToString(xBoxIni.BgColor)
        s = s & strFont & ";" & strColor & ";" & strBgColor &
            ";" & xBoxIni.Tab & ";" & vbCrLf
        ' The 16 custom colours xBGColor(0) to xBGColor(15) share one comma-separated line, the
        ' last without a trailing comma.
        For i = 0 To 14
            s = s & xBGColor(i) & ","
        Next
        s = s & xBGColor(15) & vbCrLf
        s = s & "個数，境界，フルパス，エディタ，付箋Dir[/#/Wait]，画像Fit，再配色Opt，URL表示階層，" &
                "透明化，透明度，上側制限数，下側，Sleep抑制Opt，HTML検索，拡張子" & vbCrLf
        ' w ends one past the last box with a path: the loop walks down from the end and stops at
        ' the first bound box, so trailing empty boxes are not written. If only boxes 0 and 2 are
        ' bound, w is 3 and box 1 is written as just its name; with no bound box w is 0.
        Dim w As Integer
        w = BOXAMAX
        For i = BOXAMAX - 1 To 0 Step -1
            If xBox(i).Path <> "" Then Exit For
            w = w - 1
        Next
        s = s & w & ","
        ' The boundary field records which box column the TextBox's left edge lines up with: 3 or
        ' 5 when it matches BOX(3) or BOX(5), and 4 for any other position.
        If TextBox.Location.X = BOX(3).Location.X Then
            s = s & "3,"
        ElseIf TextBox.Location.X = BOX(5).Location.X Then
            s = s & "5,"
        Else
            s = s & "4,"
        End If
        ' strMouse is empty when xHideSleep is set, otherwise two digits for the mouse and key
        ' menu states, e.g. mouse checked and key unchecked gives 10; strOther below is built the
        ' same way from 画像付MI and 対象外MI.
        If xHideSleep Then
            strMouse = ""
        Else
            If MouseEventMI.Checked Then
                strMouse = "1"
            Else
                strMouse = "0"
            End If
            If KeyEventMI.Checked Then
                strMouse &= "1"
            Else
                strMouse &= "0"
            End If
        End If
        If 画像付MI.Checked Then
            strOther = "1"
        Else
            strOther = "0"
        End If
        If 対象外MI.Checked Then
            strOther &= "1"
        Else
            strOther &= "0"
        End If
        ' Booleans concatenate as True or False. xMemo.DirPathCfg is written rather than DirPath,
        ' so the fallback folder chosen at startup does not replace the configured note directory.
        s = s & xFullPathTitle & "," & xEditor & "," & xMemo.DirPathCfg & "," &
                FitCheck.Checked & "," & strOther & "," & xMemo.URILen & "," & xTransparency.Used &
                "," & xTransparency.Form & "," & xMemo.MarginT & "," & xMemo.MarginB & "," & strMouse &
                "," & Html検索MI.Checked & "," & 拡張子MI.Checked
        s = s & vbCrLf & "表示名，ソート順，フォルダパス，フォント；色；背景色；TAB(x4)" & vbCrLf
        Dim OrgFont As String
        ' Same default font string as strFont, compared against each box's font to decide whether
        ' to store it.
        OrgFont = FontCVT.ConvertToString(xBoxIni.Font)

        For i = 0 To w - 1
            strName = xBox(i).Name '表示名取り出し
            ' Unbound boxes write only their name, without the escaping applied to bound boxes.
            If xBox(i).Path = "" Then
                s = s & strName   '内容が無い場合
            Else
                ' Backslashes are doubled before line breaks become the two-character \r\n, so the
                ' escape inserted for a line break is not itself doubled and a literal backslash
                ' stays distinguishable from it.
                strName = strName.Replace("\", "\\") 'バックスラッシュ禁止
                strName = strName.Replace(vbCrLf, "\r\n") '改行２Byte禁止
                s = s & strName & "," & xBox(i).Sort &
                    "," & xBox(i).TopDir   'ファイル 表示名，ソート順，フォルダパス
                '個性
                Dim bf As String
                ' Per-box style is font;color;background;tab, each field empty when it equals the
                ' xBoxIni default and the tab appended only when it differs; if all match the
                ' result is ;;; and the field is omitted. A box differing only in tab 8 writes
                ' ;;;8.
                bf = FontCVT.ConvertToString(xBox(i).Font)
                If bf = OrgFont Then
                    strOther = ";"
                Else
                    strOther = bf & ";"
                End If
                If xBox(i).Color = xBoxIni.Color Then
                    strOther &= ";"
                Else
                    strOther &= ColorCVT.ConvertToString(xBox(i).Color) & ";"
                End If
                If xBox(i).BgColor = xBoxIni.BgColor Then
                    strOther &= ";"
                Else
                    strOther &= ColorCVT.ConvertToString(xBox(i).BgColor) & ";"
                End If
                If xBox(i).Tab <> xBoxIni.Tab Then strOther &= xBox(i).Tab
                If strOther <> ";;;" Then
                    s = s & "," & strOther
                End If
            End If
            s = s & vbCrLf
        Next

        Try
            Using sw As StreamWriter = New StreamWriter(path)   'コンフィグファイル
                sw.Write(s)
            End Using
        Catch ex As IOException
            MsgBox("ファイルが使用中のため設定を保存できませんでした。")
        End Try

    End Sub

    ''' <summary>
    ''' The box index is the number after BOX in the button's name minus one, e.g. a button named
    ''' BOX07 maps to index 6.
    ''' </summary>
    Private Sub BOX00_Click(sender As Object, e As MouseEventArgs) Handles BOX00.MouseDown
        Dim BOXn As Integer
        BOXn = Integer.Parse(CType(sender, Button).Name.Replace("BOX", "")) - 1
        Call BoxXX_Click(BOXn, e.Button)
    End Sub

    ''' <summary>
    ''' click holds the MouseButtons value of the press: left selects the box, binding a folder and
    ''' asking for a key first if needed; right offers reset or rename of a bound box.
    ''' </summary>
    Private Sub BoxXX_Click(i As Integer, click As Integer)
        If click = MouseButtons.Left Then       'Left Button
            'なんらかのBOXを左クリックすればimemoが何も選択していない状態でも処理が実行される
            Dim OldN As Integer
            ' Before switching, the outgoing box stores its selected file in LastFin and its caret
            ' in LastPos; with no loaded file (xTarget.File empty) 0 is stored and NoTarget
            ' records this for reselection.
            OldN = xBoxNum          '前に押していた番号

            Dim OldIdx As Integer
            Dim OldFile As String
            OldIdx = FileListBox.SelectedIndex
            OldFile = ""
            If OldIdx >= 0 Then OldFile = CType(FileListBox.Items(OldIdx), String)
            Dim NoTarget As Boolean
            NoTarget = False
            If xBoxNum >= 0 Then
                If OldIdx >= 0 Then
                    xBox(xBoxNum).LastFin = OldFile
                    If xTarget.File = "" Then
                        NoTarget = True
                        xBox(xBoxNum).LastPos = 0
                    Else
                        xBox(xBoxNum).LastPos = TextBox.SelectionStart
                    End If
                Else
                    xBox(xBoxNum).LastFin = ""
                    xBox(xBoxNum).LastPos = 0
                End If
            End If

            ' An unbound box first asks for a folder; cancelling leaves Path empty and the click
            ' ends without selecting this box.
            If xBox(i).Path = "" Then       '初回時
                Call BoxPathSelect(i)
                If xBox(i).Path = "" Then Exit Sub
                BOX(i).Text = xBox(i).Name
            End If

            ' An encrypted box with an empty Key, as left by BoxPathSelect, asks for one; an empty
            ' dialog result aborts the click.
            If xBox(i).Crypt AndAlso xBox(i).Key = "" Then
                '鍵付boxでkeyが空（初回）ならkey入力
                Using password As New Form4()
                    password.Label.Text = "暗号鍵を入力してください" & vbLf & vbLf & "よく確認してからOKボタンを押してください！"
                    xBox(i).Key = password.ShowDialog()
                End Using
                If xBox(i).Key = "" Then
                    Exit Sub
                ElseIf xBox(i).Key.StartsWith("{Change Password}") Then
                    xBox(i).Key = xBox(i).Key.Replace("{Change Password}", "")
                    Dim newKey As String
                    Using newPassword As New Form4()
                        newPassword.Text = "New Password"
                        newPassword.Bt_Change.Enabled = False
                        newPassword.Label.Text = "新しい暗号鍵を入力してください" & vbLf & vbLf &
                                                   "念のためデータフォルダをバックアップしてから実行願います。" & vbLf &
                                                   "処理が完了するまで操作せずにお待ちください。"
                        newKey = newPassword.ShowDialog()
                    End Using
                    If newKey = "" Then Exit Sub
                    xBoxNum = i
                    Call KeyChange(newKey)
                    xBox(xBoxNum).Key = newKey
                End If
            End If

            xBoxNum = i
            xBox(i).SetFont = False 'クリックされたが気にしない
            'TAB選択
            Nud_TAB.Value = CDec(xBox(i).Tab) / 4D
            FileListBox.ForeColor = xBox(i).Color
            FileListBox.BackColor = xBox(i).BgColor

            Call BoxFileListDisp()

            Call ListBoxFontSize(i)

            If xBoxNum >= 0 Then
                ' Clicking the already selected box reapplies the memo font and reselects the file
                ' that was open; when no file was loaded the reselect is called with False.
                If xBoxNum = OldN Then
                    'BOX再クリック時
                    If OldIdx >= 0 Then
                        SetMemoFont(xBoxNum)      'フォント設定
                        If NoTarget Then
                            Call FileListReselect(OldFile, False)   '同じファイルは選択されないはず
                        Else
                            Call FileListReselect(OldFile, True)  '再選択(OldFile)
                        End If
                    End If
                Else
                    If xBox(xBoxNum).LastFin <> "" Then
                        Call FileListReselect(xBox(xBoxNum).LastFin, False)
                        'LastPos にScrollToCaretは効かないらしい・・・
                        Dim p As Integer
                        ' Switching boxes reopens the last file, puts the caret up to ten line
                        ' breaks past LastPos and scrolls there, then moves the caret back, so the
                        ' remembered line shows with lines below it. srch starts at 1 and the loop
                        ' exits once it passes 10 or the text ends.
                        Dim srch As Integer
                        srch = 1
                        p = xBox(xBoxNum).LastPos
                        Do
                            Dim i2 As Integer
                            i2 = TextBox.Text.IndexOf(vbLf, p)
                            If i2 < 0 Then Exit Do
                            '次の改行に行けるか
                            p = i2 + 1
                            srch = srch + 1
                            If srch > 10 Then Exit Do
                        Loop
                        TextBox.SelectionStart = p
                        TextBox.ScrollToCaret()
                        'この後の処理でAdjustScrollRangeが実行されスクロール関係設定完了
                        TextBox.SelectionStart = xBox(xBoxNum).LastPos
                    End If
                End If

                'フォルダ表示判定
                フォルダMI.Enabled = DispSubDir()
                If フォルダMI.Enabled Then xBox(xBoxNum).OnColor = Color.LavenderBlush

                Call SetSortBtnTxt()
            End If

            Call ButtonBoxBackColor()

        ElseIf click = MouseButtons.Right Then    'Right Button
            ' Only bound boxes react: Yes resets the entry to xBoxIni named BOX nn (files stay on
            ' disk) and deselects it if selected, No opens a rename prompt where \r\n stands for a
            ' line break, Cancel changes nothing.
            If xBox(i).Path <> "" Then
                Dim msg As String
                msg = "BOX " & (i + 1).ToString("00")
                Dim MsgBoxReturn As DialogResult
                MsgBoxReturn = MessageBox.Show(msg & " [" & xBox(i).Name.Replace(vbCrLf, " ") & "]" &
                               " を初期化しますか？" & vbLf & " (ファイルは削除されません)" & vbLf & xBox(i).Path,
                               "BOXの初期化", MessageBoxButtons.YesNoCancel,
                               MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                If MsgBoxReturn = DialogResult.Yes Then
                    xBox(i) = xBoxIni
                    xBox(i).Name = msg
                    BOX(i).ForeColor = Color.Black
                    If i = xBoxNum Then
                        xBoxNum = -1
                        Call BoxFileListDisp()
                        Call ButtonBoxBackColor()
                    End If
                ElseIf MsgBoxReturn = DialogResult.No Then
                    Dim n As String
                    n = InputBox(vbLf & "BOX名を設定します。" & vbLf &
                                 "変更する場合は新しいBOX名を入力してください。" &
                                 vbLf & vbLf & " (改行は\r\n)",
                                 "BOX名の設定", xBox(i).Name.Replace(vbCrLf, "\r\n"))
                    If n <> "" Then
                        xBox(i).Name = n.Replace("\r\n", vbCrLf)
                    End If
                End If
            End If
            ' The caption is refreshed in every right-click case, including Cancel and unbound
            ' boxes.
            BOX(i).Text = xBox(i).Name
        End If
    End Sub

    ''' <summary>
    ''' Caps the list font size in steps: above 15 pt gives 11.25, above 13 gives 10.5, 12 to 13
    ''' gives 9.75, above 9 gives 9, and 9 or less keeps the box size; a 14 pt box lists at 10.5.
    ''' The font is replaced only when the size changes; a negative index does nothing.
    ''' </summary>
    Private Sub ListBoxFontSize(i As Integer)
        If i >= 0 Then
            Dim x As Single
            x = xBox(i).Font.SizeInPoints
            If x > 15 Then
                x = 11.25
            ElseIf x > 13 Then
                x = 10.5
            ElseIf x >= 12 Then
                x = 9.75
            ElseIf x > 9 Then
                x = 9
            End If
            If x <> FileListBox.Font.SizeInPoints Then
                FileListBox.Font = New Font(FileListBox.Font.FontFamily, x, FontStyle.Regular)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-encrypts each file of the selected box from OldKey to newKey. Each file is selected in
    ''' turn and WaitForInterrupt(0) runs before reading, with Key reset to OldKey every pass. A
    ''' file is rewritten only when xResult is True after DecryptString, and its last-write time is
    ''' restored so date sorting is unchanged; write failures are reported and the loop continues.
    ''' </summary>
    Private Sub KeyChange(newKey As String)
        Dim n As Integer, OldKey As String
        Dim fn As Integer
        Dim strTextData As String, DateData As DateTime
        n = xBoxNum : OldKey = xBox(n).Key
        fn = 0
        Call BoxFileListDisp()
        For f = 0 To FileListBox.Items.Count - 1
            Dim Path As String
            Path = xBox(n).Path & "\" & CType(FileListBox.Items(f), String)
            xBox(n).Key = OldKey
            FileListBox.SelectedIndex = f
            Call WaitForInterrupt(0)
            Try
                Using sr As StreamReader = New StreamReader(Path, System.Text.Encoding.UTF8)
                    strTextData = DecryptString(sr.ReadToEnd(), OldKey)
                End Using
                If xResult Then
                    DateData = File.GetLastWriteTime(Path)
                    Using sw As StreamWriter = New StreamWriter(Path, False, System.Text.Encoding.UTF8)
                        sw.Write(EncryptString(strTextData, newKey))
                    End Using
                    File.SetLastWriteTime(Path, DateData)
                    fn = fn + 1
                End If
            Catch ex As IOException
                MessageBox.Show("ファイルの更新に失敗しました！" & vbLf & Path,
                                "Write Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Try
        Next
        ' Afterwards no file is targeted and the list selection is cleared, so a file must be
        ' picked again.
        xTarget.File = ""
        Call NoTargetFileDisp()
        FileListBox.SelectedIndex = -1
        MessageBox.Show(fn & "個のファイルを更新しました！",
                        "処理完了", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Picks a folder for box i, starting from the last chosen folder or Documents when that no
    ''' longer exists. On OK the entry is reset to defaults first, dropping any previous style, and
    ''' the config is saved immediately.
    ''' </summary>
    Private Sub BoxPathSelect(i As Integer)
        If Directory.Exists(xSelectDir) = False Then
            xSelectDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
        Using f As New FolderBrowserDialog
            With f
                .Description = "メモを保存するフォルダを指定してください。" & vbCrLf &
                    "フォルダ名が.keyで終わるフォルダを指定すると鍵付になります。"
                .SelectedPath = xSelectDir
                Dim fnd As String()
                If .ShowDialog() = DialogResult.OK Then
                    xBox(i) = xBoxIni
                    BOX(i).ForeColor = Color.Black
                    ' The name is the last path segment; a drive root such as D:\ splits into D:
                    ' and an empty piece, so the full path becomes the name.
                    fnd = .SelectedPath.Split("\"c)
                    If fnd(fnd.Count - 1) <> "" Then
                        xBox(i).Path = .SelectedPath
                        xBox(i).Name = fnd(fnd.Count - 1)
                    Else
                        xBox(i).Path = .SelectedPath
                        xBox(i).Name = .SelectedPath
                    End If
                    xBox(i).TopDir = xBox(i).Path
                    xSelectDir = .SelectedPath
                    ' A folder ending in .key makes the box encrypted with an empty key, so the
                    ' next left click asks for one; the suffix leaves the name, blue text marks
                    ' the box, and OS version 10 or later appends a lock glyph.
                    If xBox(i).Path.EndsWith(".key") Then
                        xBox(i).Crypt = True : xBox(i).Key = ""
                        BOX(i).ForeColor = Color.Blue
                        xBox(i).Name = Regex.Replace(xBox(i).Name, "\.key$", "")
                        If xOSver >= 10 Then
                            xBox(i).Name &= "🔐" 'もじれ対策
                        End If
                    End If
                    BOX(i).Text = xBox(i).Name
                    Call SaveConfig()
                End If
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds FileListBox for the selected box: Sort 0 is name ascending, 2 name descending, any
    ''' other value date newest first, and System files are skipped. A missing folder deselects the
    ''' box and the recursive call clears the list; an empty path leaves the list as it was.
    ''' </summary>
    Private Sub BoxFileListDisp()
        If xBoxNum >= 0 Then
            Dim path As String, i As Integer
            path = xBox(xBoxNum).Path
            If path <> "" Then
                If Directory.Exists(path) Then
                    Dim files As FileInfo()
                    Select Case xBox(xBoxNum).Sort
                        Case 0
                            files = GetFilesOrderFilename(path, False)
                        Case 2
                            files = GetFilesOrderFilename(path, True)
                        Case Else
                            files = GetFilesOrderDate(path)
                    End Select
                    FileListBox.Items.Clear()
                    Dim n As Integer
                    n = files.Count - 1
                    FileListBox.BeginUpdate()
                    For i = 0 To n
                        If (files(i).Attributes And FileAttributes.System) = 0 Then
                            FileListBox.Items.Add(files(i).Name)
                        End If
                    Next
                    FileListBox.EndUpdate()
                Else
                    MsgBox("フォルダ " & path & " が見つかりません。" &
                           vbLf & "（ネットワークドライブの場合は無線LANを確認してください）")
                    xBoxNum = -1
                    Call BoxFileListDisp()
                    Call ButtonBoxBackColor()
                End If
            End If
        Else
            FileListBox.Items.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Array.Sort with keys orders files by last-write time, oldest first, and the reverse gives
    ''' newest first; an empty folder yields an empty result.
    ''' </summary>
    Private Function GetFilesOrderDate(Path As String) As FileInfo()
        Dim dirInfo As New DirectoryInfo(Path)
        Dim files As FileInfo() = dirInfo.GetFiles()
        Dim dateArray(files.Length - 1) As DateTime
        For i = 0 To files.Length - 1
            dateArray(i) = files(i).LastWriteTime
        Next
        Array.Sort(dateArray, files)
        Array.Reverse(files)
        Return files
    End Function

    ''' <summary>
    ''' Names are sorted with the default string comparer, which is culture-sensitive; Reverse gives
    ''' descending order.
    ''' </summary>
    Private Function GetFilesOrderFilename(Path As String, Reverse As Boolean) As FileInfo()
        Dim dirInfo As New DirectoryInfo(Path)
        Dim files As FileInfo() = dirInfo.GetFiles()
        Dim fileArray(files.Length - 1) As String
        For i = 0 To files.Length - 1
            fileArray(i) = files(i).Name
        Next
        Array.Sort(fileArray, files)
        If Reverse Then Array.Reverse(files)
        Return files
    End Function

    Private Sub BOX00_KeyDown(sender As Object, e As KeyEventArgs) Handles BOX00.KeyDown
        Dim BOXn As Integer
        BOXn = Integer.Parse(CType(sender, Button).Name.Replace("BOX", "")) - 1
        Call BoxXX_KeyDown(BOXn, e)
    End Sub

    ''' <summary>
    ''' Ctrl+Left swaps box i with the previous box, Ctrl+Right with the next; Box_Swap ignores
    ''' out-of-range indexes, so the ends do not wrap.
    ''' </summary>
    Private Sub BoxXX_KeyDown(i As Integer, e As KeyEventArgs)
        If ((e.Modifiers And Keys.Control) = Keys.Control) Then
            If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Then
                If e.KeyCode = Keys.Left Then
                    Call Box_Swap(i, i - 1)
                Else
                    Call Box_Swap(i, i + 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Swaps two entries with their captions and colours; an unbound box takes the default name of
    ''' its new position, e.g. an empty box moved from index 2 to 3 becomes BOX 04.
    ''' </summary>
    Private Sub Box_Swap(x As Integer, y As Integer)
        If x >= 0 And x < BOX_MAX Then
            If y >= 0 And y < BOX_MAX Then
                Dim cB As BoxAtr
                cB = xBox(x)
                xBox(x) = xBox(y)
                xBox(y) = cB
                If xBox(x).Path = "" Then xBox(x).Name = "BOX " & (x + 1).ToString("00")
                If xBox(y).Path = "" Then xBox(y).Name = "BOX " & (y + 1).ToString("00")
                BOX(x).Text = xBox(x).Name
                BOX(y).Text = xBox(y).Name
                Dim org As Color
                org = BOX(x).ForeColor
                BOX(x).ForeColor = BOX(y).ForeColor
                BOX(y).ForeColor = org
                org = BOX(x).BackColor
                BOX(x).BackColor = BOX(y).BackColor
                BOX(y).BackColor = org
                BOX(y).Focus()   'BOX x のままでも問題無さそう

                ' The selected box and the current target follow the swap.
                If xBoxNum = x Then
                    xBoxNum = y
                ElseIf xBoxNum = y Then
                    xBoxNum = x
                End If
                ' Clearing SetFont makes the next file selection reapply the memo font for the
                ' selected box.
                If xBoxNum >= 0 Then xBox(xBoxNum).SetFont = False
                If xTarget.i = x Then
                    xTarget.i = y
                ElseIf xTarget.i = y Then
                    xTarget.i = x
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an empty note named from the current time: two-digit year, MMdd, a space and HHmmss,
    ''' plus .txt when 拡張子MI is checked. Append mode creates the file if absent and leaves an
    ''' existing one unchanged.
    ''' </summary>
    Private Sub Btn_NewFile_Click(sender As Object, e As EventArgs) Handles Bt_New.Click
        If xBoxNum >= 0 Then
            If xBox(xBoxNum).Path = "" Then Exit Sub
            CheckTextBoxChanged()

            Dim tm As DateTime
            tm = Now
            xTarget.Path = xBox(xBoxNum).Path
            xTarget.Name = (tm.Year - 2000).ToString & tm.ToString("MMdd HHmmss")
            If 拡張子MI.Checked Then
                xTarget.Name &= ".txt"
            End If
            xTarget.Extension = System.IO.Path.GetExtension(xTarget.Name)
            xTarget.ExtLow = xTarget.Extension.ToLower
            xTarget.File = xTarget.Path & "\" & xTarget.Name
            xTarget.Crypt = xBox(xBoxNum).Crypt
            xTarget.i = xBoxNum

            Try
                Using sw As StreamWriter = New StreamWriter(xTarget.File, True)
                    '新規or上書
                End Using
            Catch ex As IOException
                MsgBox("新規作成失敗！")
                xTarget.File = ""
            End Try
            Call BoxFileListDisp()
            ' Selecting the new name runs the selection handler, which loads it as target;
            ' characters 7 to 12 of the name box are the HHmmss part, so typing replaces the time
            ' with a title.
            FileListBox.SelectedItem = xTarget.Name
            TextBoxFN.Select()
            TextBoxFN.SelectionStart = 7
            TextBoxFN.SelectionLength = 6
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Each encoding button runs CheckTextBoxChanged before ReadTextFile rereads the target with
    ''' the chosen encoding name.
    ''' </summary>
    Private Sub Btn_Text_UTF8_Click(sender As Object, e As EventArgs) Handles Bt_UTF.Click
        Call CheckTextBoxChanged()
        Call ReadTextFile("UTF8")
    End Sub

    Private Sub Btn_Text_Sjis_Click(sender As Object, e As EventArgs) Handles Bt_SJIS.Click
        Call CheckTextBoxChanged()
        Call ReadTextFile("SJIS")
    End Sub

    Private Sub Btn_Text_JIS_Click(sender As Object, e As EventArgs) Handles Bt_JIS.Click
        Call CheckTextBoxChanged()
        Call ReadTextFile("JIS")
    End Sub

    Private Sub Btn_Text_EUC_Click(sender As Object, e As EventArgs) Handles Bt_EUC.Click
        Call CheckTextBoxChanged()
        Call ReadTextFile("EUC")
    End Sub

    Private Sub Btn_Html_Click(sender As Object, e As EventArgs) Handles Bt_Html.Click
        Call CheckTextBoxChanged()
        Call ReadHtmlFile()
    End Sub

    ''' <summary>
    ''' xReselecting blocks this during programmatic reselection and index -1 is ignored. xTarget is
    ''' filled from the selected box, the memo font applied only on a box's first selection, and
    ''' AbortWatcher(False) drops a watcher following another file before TargetFileDisplay loads
    ''' this one.
    ''' </summary>
    Private Sub FileListBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles FileListBox.SelectedIndexChanged
        If xReselecting Then Exit Sub '再選択中
        If FileListBox.SelectedIndex < 0 Then Exit Sub '無効選択
        'エディタ解放
        Call CheckTextBoxChanged()
        xTarget.Path = xBox(xBoxNum).Path
        xTarget.Name = CType(FileListBox.Items(FileListBox.SelectedIndex), String)
        xTarget.Extension = System.IO.Path.GetExtension(xTarget.Name)
        xTarget.ExtLow = xTarget.Extension.ToLower
        xTarget.File = xTarget.Path & "\" & xTarget.Name
        xTarget.Crypt = xBox(xBoxNum).Crypt
        xTarget.i = xBoxNum
        If xBox(xBoxNum).SetFont = False Then '初回クリック 1回だけ 必須
            Call SetMemoFont(xBoxNum)    'フォント設定
            xBox(xBoxNum).SetFont = True
        End If
        xSearched = False
        AbortWatcher(False)
        Call TargetFileDisplay()
        FileListBox.Focus()
    End Sub

    ''' <summary>
    ''' Disposes the external-edit watcher when forced or when the target differs from the watched
    ''' file; events are disabled and the handler removed before Dispose so no Changed event arrives
    ''' midway, and TargetFile is cleared.
    ''' </summary>
    Private Sub AbortWatcher(forced As Boolean)
        If xEditFile.Watcher IsNot Nothing Then
            If forced OrElse xTarget.File <> xEditFile.TargetFile Then
                xEditFile.Watcher.EnableRaisingEvents = False
                RemoveHandler xEditFile.Watcher.Changed, AddressOf ExEditFileChanged
                xEditFile.Watcher.Dispose()
                xEditFile.Watcher = Nothing
                xEditFile.TargetFile = ""
            End If
        End If
    End Sub
End Class
End Namespace
