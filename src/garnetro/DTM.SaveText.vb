' Saves, renames and deletes the text file shown in the editor, and handles the form's tray icon,
' closing, font, colour and revert buttons. CheckTextBoxChanged is the usual entry point: it
' writes pending edits through SaveTextKeepTime and SaveText, then applies a pending rename
' through CheckFileNameChanged. SaveText first normalises line endings, then either encrypts the
' text or writes it in the encoding chosen in MojiCodeBox. xTarget describes the open file and is
' shared by every method here, xReadOnly blocks writes, and xReselecting is raised while the file
' list is reselected by code. A rename that moves a file into or out of the .🔐 extension forces a
' re-save, so the content matches the new extension.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decodes the whole byte buffer with the given encoding and replaces the editor text with it;
    ''' both streams are disposed before returning.
    ''' </summary>
    Private Sub ReadTextStream(bs() As Byte, en As Encoding)
        Using ms As New MemoryStream(bs, False)
            Using sr As New StreamReader(ms, en)
                TextBox.Text = sr.ReadToEnd()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Every encoding button is reset to the neutral colour first, so at most one is highlighted.
    ''' For example "SJIS" highlights only Bt_SJIS, and a name not listed, such as "", leaves none
    ''' highlighted.
    ''' </summary>
    Private Sub MojiCodeTabColorSet(tn As String)
        Bt_UTF8.BackColor = Color.LightYellow
        Bt_JIS.BackColor = Color.LightYellow
        Bt_SJIS.BackColor = Color.LightYellow
        Bt_EUC.BackColor = Color.LightYellow
        Bt_Htm.BackColor = Color.LightYellow
        Select Case tn
            Case "UTF8"
                Bt_UTF8.BackColor = Color.MistyRose
            Case "JIS"
                Bt_JIS.BackColor = Color.MistyRose
            Case "SJIS"
                Bt_SJIS.BackColor = Color.MistyRose
            Case "EUC"
                Bt_EUC.BackColor = Color.MistyRose
            Case "HTML"
                Bt_Htm.BackColor = Color.MistyRose
        End Select
    End Sub

    Private Sub CheckTextBoxChanged()    'テキストボックスの内容が変更されていれば変更を保存する
        ' Runs only when a file is open and the body or the file-name box has been modified.
        If xTarget.File <> "" AndAlso (TextBox.Modified OrElse TextFN.Modified) Then
            ' If the file has vanished, the user is asked whether to save. Yes makes SaveText
            ' recreate the file here, and only a successful write lets the rest run. Because
            ' SaveText clears TextBox.Modified on success, the body is not written a second time
            ' below.
            If (File.Exists(xTarget.File) OrElse MessageBox.Show(xTarget.File & " が見つかりません！" & vbLf & vbLf &
                    "ネットワークドライブの場合はLAN接続を確認してください。" & vbLf & vbLf & "保存しますか？", "変更を保存",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.No) AndAlso
                (File.Exists(xTarget.File) OrElse SaveText()) Then
                If TextBox.Modified Then
                    Dim 保存 As Boolean
                    If xReadOnly Then
                        保存 = False
                    Else
                        ' The listed extensions, including none at all, are saved without asking.
                        ' Any other extension needs the user's confirmation before it is
                        ' overwritten as text.
                        Select Case xTarget.ExtLow
                            Case "", ".txt", ".text", ".md", ".smt", ".htm", ".html", ".🔐", ".csv", ".css", ".m3u"
                                保存 = True
                            Case Else
                                If MessageBox.Show("ファイルが変更されています。" & vbLf & xTarget.Name & " を上書きしますか？",
                                        "テキストファイルでない可能性", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                    保存 = True
                                Else
                                    保存 = False
                                End If
                        End Select
                    End If
                    If 保存 = True Then
                        ' Writes the edits but restores the file's previous last-write time.
                        SaveTextKeepTime()
                    End If
                End If
                ' The rename is applied after the content has been written to the old path.
                CheckFileNameChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' File.GetLastWriteTime and File.SetLastWriteTime are covered by the same IOException handler,
    ''' which copies the text to the clipboard. The time is restored only when SaveText reports
    ''' success.
    ''' </summary>
    Private Sub SaveTextKeepTime()
        Try
            Dim t As Date = File.GetLastWriteTime(xTarget.File)
            If SaveText() Then File.SetLastWriteTime(xTarget.File, t)
        Catch ex As IOException
            MessageBox.Show("ファイルを保存できませんでした！" & vbLf & "編集内容はクリップボードにコピーしました。",
                "やばいですね☆", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClipText(TextBox.Text)
        End Try
    End Sub

    Private Function SaveText() As Boolean
        ' With no file, or in read-only mode, nothing is written, and True is returned so callers
        ' proceed as if the save had succeeded.
        If xTarget.File = "" OrElse xReadOnly Then Return True
        'CR/LFの修正
        Dim s As String = TextBox.Text
        ' A lone CR or a lone LF triggers normalisation: every CR is removed, then every LF
        ' becomes CRLF. For example "a\r\nb\nc" becomes "a\r\nb\r\nc", but in "a\rb" the lone CR
        ' is simply dropped, giving "ab". The editor is updated too, so it shows what is written.
        If Regex.IsMatch(s, "\r(?!\n)") OrElse Regex.IsMatch(s, "(?<!\r)\n") Then
            s = TextBox.Text.Replace(vbCr, "")
            TextBox.Text = s.Replace(vbLf, vbCrLf)
        End If
        Try
            ' Encrypted targets ignore MojiCodeBox. The encrypted string, made with the key held
            ' in box xTarget.i, is always written as UTF-8.
            If xTarget.Crypt OrElse xTarget.Extension = ".🔐" Then
                Using sw As New StreamWriter(xTarget.File, False, Encoding.UTF8)
                    sw.Write(EncryptString(TextBox.Text, xBox(xTarget.i).Key))
                End Using
            Else
                ' The encoding follows the MojiCodeBox index. An index outside 0–9, such as -1
                ' when nothing is selected, falls back to UTF-8.
                Select Case MojiCodeBox.SelectedIndex
                    Case 0 'UTF8
                        ' Encoding.UTF8 makes StreamWriter write a byte-order mark.
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.UTF8)
                            sw.Write(TextBox.Text)
                        End Using
                    Case 1 'JIS
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.GetEncoding(50222))
                            sw.Write(TextBox.Text)
                        End Using
                    Case 2 'SJIS
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.GetEncoding(932))
                            sw.Write(TextBox.Text)
                        End Using
                    Case 3 'EUC
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.GetEncoding(51932))
                            sw.Write(TextBox.Text)
                        End Using
                    Case 4 'HTML
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.GetEncoding(65000))
                            sw.Write(TextBox.Text)
                        End Using
                    Case 5 'Default
                        ' A StreamWriter given only a path writes UTF-8 without a byte-order mark,
                        ' which is how this case differs from case 0.
                        Using sw As New StreamWriter(xTarget.File)
                            sw.Write(TextBox.Text)
                        End Using
                    Case 6 'Unicode
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.Unicode)
                            sw.Write(TextBox.Text)
                        End Using
                    Case 7 'UnicodeBig
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.BigEndianUnicode)
                            sw.Write(TextBox.Text)
                        End Using
                    Case 8 'UTF32
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.UTF32)
                            sw.Write(TextBox.Text)
                        End Using
                    Case 9 'JIS_X_0212
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.GetEncoding(12001))
                            sw.Write(TextBox.Text)
                        End Using
                    Case Else
                        Using sw As New StreamWriter(xTarget.File, False, Encoding.UTF8)
                            sw.Write(TextBox.Text)
                        End Using
                End Select
            End If
            ' Success is reported, and the modified flag cleared, only after the writer has been
            ' disposed without an IOException; other exception types propagate to the caller.
            SaveText = True
            TextBox.Modified = False
        Catch ex As IOException
            MessageBox.Show("ファイルを保存できませんでした！" & vbLf & "編集内容はクリップボードにコピーしました。",
                "やばいですね☆", MessageBoxButtons.OK, MessageBoxIcon.Error)
            SaveText = False
        End Try
        ' On failure the unsaved text is copied to the clipboard so the edits are not lost.
        If SaveText = False Then ClipText(TextBox.Text)
        ' xWatchDir.LastCall is stamped whether or not the write succeeded.
        xWatchDir.LastCall = Date.Now
    End Function

    Private Sub CheckFileNameChanged()
        If TextFN.Modified Then
            Dim fn As String = TextFN.Text, fp As String = xTarget.Path & "\" & fn
            Dim InvChar() As Char = Path.GetInvalidFileNameChars
            ' A name with invalid characters, ending in a dot, or already existing in the folder
            ' is rejected by restoring the old name. An unchanged name also ends here, because its
            ' path exists.
            If fn.IndexOfAny(InvChar) >= 0 OrElse fn.EndsWith(".") OrElse
                    File.Exists(fp) Then TextFN.Text = xTarget.Name : Exit Sub
            Dim 鍵処理 As Boolean = False, xe As String = Path.GetExtension(fn)
            ' AndAlso binds tighter than OrElse, so this is true exactly when one of the old and
            ' new extensions is .🔐 and the other is not. For example memo.txt to memo.🔐 is true,
            ' and a.🔐 to b.🔐 is false. Such a change rewrites the content, so it is refused in
            ' read-only mode.
            If xTarget.Extension = ".🔐" AndAlso xe <> ".🔐" OrElse
                        xe = ".🔐" AndAlso xTarget.Extension <> ".🔐" Then
                If xReadOnly = True Then TextFN.Text = xTarget.Name : MsgBox("[R/O]の状態では変更できません！") : Exit Sub
                鍵処理 = True
            End If
            ' Renaming to .🔐 needs a key for box xTarget.i. If none is held the user is prompted,
            ' and an empty answer cancels the rename.
            If xe = ".🔐" Then
                If xBox(xTarget.i).Key = "" Then
                    xBox(xTarget.i).Key = InputCryptKey()
                End If
                If xBox(xTarget.i).Key = "" Then TextFN.Text = xTarget.Name : Exit Sub
            End If
            Try
                ' When both the old and the new names are .htm or .html, companion folders follow
                ' the page. For example page.htm renamed to doc.html moves page.files to doc.files
                ' and page_files to doc_files. Renaming page.htm to page.txt leaves the folders in
                ' place.
                File.Move(xTarget.File, fp)
                If xTarget.ExtLow = ".html" Or xTarget.ExtLow = ".htm" Then
                    Dim x As String = Path.GetExtension(fp)
                    If x = ".html" Or x = ".htm" Then
                        Dim sp1 As String = xTarget.Path & "\" & Path.GetFileNameWithoutExtension(xTarget.Name)
                        Dim dp1 As String, sp2 As String
                        sp2 = sp1 & ".files"
                        If Directory.Exists(sp2) Then
                            dp1 = xTarget.Path & "\" & Path.GetFileNameWithoutExtension(fp) & ".files"
                            My.Computer.FileSystem.MoveDirectory(sp2, dp1)
                        End If
                        sp2 = sp1 & "_files"
                        If Directory.Exists(sp2) Then
                            dp1 = xTarget.Path & "\" & Path.GetFileNameWithoutExtension(fp) & "_files"
                            My.Computer.FileSystem.MoveDirectory(sp2, dp1)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Once the file has moved, its new name stands even if a folder could not follow.
                If Not File.Exists(fp) Then TextFN.Text = xTarget.Name : Exit Sub
            End Try
            TextFN.Modified = False
            ' Only the name parts of xTarget change; the folder stays the same.
            With xTarget
                .File = fp
                .Name = fn
                .Extension = xe
                .ExtLow = xe.ToLower
            End With
            TitleDisp()
            If 鍵処理 = True Then
                System.Threading.Thread.Sleep(250)
                ' Re-saves under the new name. SaveText checks xTarget.Extension, so the content
                ' is now written encrypted or plain to match the new extension, with the
                ' last-write time kept.
                SaveTextKeepTime()
            End If
            ' The list is rebuilt, and the renamed entry is reselected by name only if an entry
            ' was selected beforehand.
            Dim lc As Integer = FileList.SelectedIndex
            BoxFileListDisp()
            If lc >= 0 Then
                FileListReselect(fn, True)
            End If
            xWatchFLB.LastCall = Date.Now
        End If
    End Sub

    ''' <summary>
    ''' xReselecting stays raised until WaitForInterrupt(0) has returned, so anything that runs
    ''' during the selection change or that call still sees it set.
    ''' </summary>
    Private Sub FileListReselect(fn As String, noselect As Boolean)    'ファイル一覧ボックス(ListBox)のカーソル移動を抑制
        xReselecting = noselect
        FileList.SelectedItem = fn
        WaitForInterrupt(0)
        xReselecting = False
    End Sub

    ''' <summary>
    ''' Remembers the selected entry by name rather than by index, so the same file is reselected
    ''' even if the rebuild moves it.
    ''' </summary>
    Private Sub FileListReselect()    'ファイル一覧再表示
        Dim sel As Integer = FileList.SelectedIndex, fn As String = ""
        If sel >= 0 Then fn = FileList.Items(sel)
        BoxFileListDisp()
        If sel >= 0 Then FileListReselect(fn, True)
    End Sub

    ''' <summary>
    ''' After a deletion, the same index is selected if it still exists, otherwise the last entry.
    ''' For example, deleting entry 4 of 5 leaves 4 entries, so entry 3 is selected. An empty list
    ''' falls back to TargetFileDisplay with no target file.
    ''' </summary>
    Private Sub FileListReselect(id As Integer)    'ファイル一覧削除後の再表示
        xTarget.File = ""
        BoxFileListDisp()
        Dim Max As Integer = FileList.Items.Count
        If id < Max Then
            FileList.SelectedIndex = id
        ElseIf Max > 0 Then
            FileList.SelectedIndex = Max - 1
        Else
            TargetFileDisplay()
        End If
    End Sub

    Private Sub NotifyIcon_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon.MouseClick
        ' The single-click action waits for the double-click time, with DoEvents letting a
        ' double-click arrive. The double-click handler clears xNFIClick, which cancels the
        ' action. The flag also ignores further clicks while waiting.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left AndAlso xNFIClick = False Then
            xNFIClick = True
            System.Threading.Thread.Sleep(xDoubleClickTime)
            Application.DoEvents()
            If xNFIClick Then
                xNFIClick = False
                Try
                    ' Forms are activated in four passes: adjusted memos with ShowFlg off, then
                    ' unadjusted memos, then adjusted memos with ShowFlg on, then timers in use.
                    ' The last pass's forms therefore end up in front. An ArgumentException from
                    ' any Activate stops the remaining passes silently.
                    For i = 0 To xMemo.Max - 1
                        If xMemoAtr(i).Adjust = True AndAlso xMemoAtr(i).ShowFlg = False Then
                            xMemoForm(i).Activate()
                        End If
                    Next
                    For i = 0 To xMemo.Max - 1
                        If xMemoAtr(i).Adjust = False Then
                            xMemoForm(i).Activate()
                        End If
                    Next
                    For i = 0 To xMemo.Max - 1
                        If xMemoAtr(i).Adjust = True AndAlso xMemoAtr(i).ShowFlg = True Then
                            xMemoForm(i).Activate()
                        End If
                    Next
                    For i = 0 To xTimer.Count - 1
                        If xTimer(i).Used = True Then
                            xTimer(i).Form.Activate()
                        End If
                    Next
                Catch ex As ArgumentException
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows and restores the window, then clears xNFIClick so the pending single-click action is
    ''' skipped.
    ''' </summary>
    Private Sub NotifyIcon_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon.MouseDoubleClick
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            Me.Visible = True
            If Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Normal
            End If
            Me.Activate()
        End If
        xNFIClick = False
    End Sub

    Private Sub DTM_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close is intercepted: it is cancelled and the form is hidden. Closes for any
        ' other reason go ahead without these steps.
        If (e.CloseReason = CloseReason.UserClosing) Then
            e.Cancel = True
            CheckTextBoxChanged()
            ' The revert snapshot is taken only if none exists yet.
            If xRewText = "" Then
                xRewText = TextBox.Text
                Bt_Rew.BackColor = MyColor.Save
            End If
            ' Unless key keeping is checked, an encrypted box and file are closed and every box
            ' key is wiped, so encrypted content needs its key again after reopening.
            If 鍵保持MI.Checked = False Then
                If xBoxNum >= 0 AndAlso xBox(xBoxNum).Crypt Then
                    xBoxNum = -1
                    BoxFileListDisp()
                End If
                If xTarget.Crypt Then
                    xTarget.File = ""
                    NoTargetFileDisp()
                ElseIf xTarget.Extension = ".🔐" Then
                    xTarget.File = ""
                    TitleDisp()
                    TextBox.Text = "ファイルを再選択してください。"
                End If
                For i = 0 To BOX_MAX - 1
                    xBox(i).Key = ""
                Next
            End If
            Me.Visible = False
        End If
    End Sub

    Private Sub Bt_Font_Click(sender As Object, e As MouseEventArgs) Handles Bt_設定.MouseDown
        ' A left press opens Menu3 just below the settings button.
        If e.Button = MouseButtons.Left Then
            Menu3.Show(Cursor.Position)
            Menu3.Show(Bt_設定, 0, Bt_設定.Height)
        End If
    End Sub

    Private Sub フォントMI_Click(sender As Object, e As EventArgs) Handles フォントMI.Click
        FontSetting()
    End Sub

    Private Sub FontSetting()
        ' Starts from the current box's font, colour and style, or from the defaults in xBoxIni
        ' when no box is selected (xBoxNum < 0), and writes the dialog result back to the same
        ' place.
        Dim bn As Integer = xBoxNum
        If bn >= 0 Then
            With xFont
                .Font = xBox(bn).Font
                .Color = xBox(bn).Color
                .OrgStyle = xBox(bn).OrgStyle
            End With
        Else
            With xFont
                .Font = xBoxIni.Font
                .Color = xBoxIni.Color
                .OrgStyle = xBoxIni.OrgStyle
            End With
        End If

        TitleDispWithFont()
        Dim flg As Boolean = SelectFontDialog(True)
        If flg Then
            If bn >= 0 Then
                xBox(bn).UseFont = True
                xBox(bn).Font = xFont.Font
                xBox(bn).Color = xFont.Color
                xBox(bn).OrgStyle = xFont.OrgStyle
                xBox(bn).FontMargin.X = -1
                SetMemoFont(bn)
                Dim lc As Integer = FileList.SelectedIndex
                ListBoxFontSize(bn)
                ' Reselects the previous entry with xReselecting raised, since ListBoxFontSize may
                ' reset the list selection.
                If lc >= 0 Then
                    xReselecting = True
                    FileList.SelectedIndex = lc
                    WaitForInterrupt(0)
                    xReselecting = False
                End If
                If Web.Visible AndAlso xTarget.ExtLow = ".smt" Then
                    TargetFileDisplay()
                End If
            Else
                xBoxIni.Font = xFont.Font
                xBoxIni.Color = xFont.Color
                xBoxIni.OrgStyle = xFont.OrgStyle
                SetBoxFont_NonUse()
            End If
            TitleDispWithFont()
        End If
    End Sub
    ''' <summary>
    ''' The title gains the font's name, its English family name, its size and its style, in the
    ''' form ' － "Name (Family)" 12p Regular'.
    ''' </summary>
    Friend Sub TitleDispWithFont()
        TitleDisp()
        With xFont.Font
            Text &= " － " & Chr(34) & .Name & " (" & .FontFamily.GetName(xLangEN) & ")" & Chr(34) & " " & .Size & "p " & .Style.ToString
        End With
    End Sub

    Private Sub 背景色MI_Click(sender As Object, e As EventArgs) Handles 背景色MI.Click
        Dim bn As Integer = xBoxNum, clr As Color
        If bn >= 0 Then
            clr = xBox(bn).BgColor
        Else
            clr = xBoxIni.BgColor
        End If
        Using sd3 As New ColorDialog
            ' Custom colours are carried between dialogs through xBGColor and stored again only
            ' when OK is pressed.
            sd3.CustomColors = xBGColor
            sd3.Color = clr
            If sd3.ShowDialog = Windows.Forms.DialogResult.OK Then
                If bn >= 0 Then
                    xBox(bn).UseFont = True
                    xBox(bn).BgColor = sd3.Color
                    SetMemoFont(bn)
                    If xTarget.ExtLow = ".smt" Then
                        TargetFileDisplay()
                    End If
                Else
                    xBoxIni.BgColor = sd3.Color
                    SetBoxFont_NonUse()
                    FileList.BackColor = xBoxIni.BgColor
                End If
                xBGColor = sd3.CustomColors
            End If
        End Using
    End Sub

    Private Sub Bt_SaveFile_Click(sender As Object, e As EventArgs) Handles Bt_Save.Click    'セーブボタン
        ' Does nothing with no file, in read-only mode, or while x検索中 is set.
        If xTarget.File = "" OrElse xReadOnly OrElse x検索中 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        ' A pending rename is applied first, so the save goes to the new path. Unlike
        ' SaveTextKeepTime, this save updates the last-write time.
        CheckFileNameChanged()
        SaveText()
        ' With Sort equal to 1 the list is rebuilt and the same file reselected after saving.
        If xBoxNum >= 0 AndAlso xBox(xBoxNum).Sort = 1 Then
            FileListReselect()
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Bt_DEL_Click(sender As Object, e As EventArgs) Handles Bt_DEL.Click    'Delボタン
        If x検索中 OrElse xTarget.File = "" Then Exit Sub
        ' With the web view showing, it navigates back and waits for that to complete before
        ' deleting.
        If Web.Visible Then
            Web.GoBack()
            WaitWWWComplete()
        End If
        Try
            ' Deletion goes to the recycle bin with the system dialogs; if the user cancels,
            ' nothing happens. The .files and _files folders of an .htm or .html page are removed
            ' the same way.
            My.Computer.FileSystem.DeleteFile(xTarget.File, UIOption.AllDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing)
            If xTarget.ExtLow = ".html" Or xTarget.ExtLow = ".htm" Then
                Dim sp As String = xTarget.Path & "\" & Path.GetFileNameWithoutExtension(xTarget.Name), dp As String = sp & ".files"
                If Directory.Exists(dp) Then
                    My.Computer.FileSystem.DeleteDirectory(dp, UIOption.AllDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing)
                End If
                dp = sp & "_files"
                If Directory.Exists(dp) Then
                    My.Computer.FileSystem.DeleteDirectory(dp, UIOption.AllDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing)
                End If
            End If
        Catch ex As IOException
            MsgBox("ファイルが使用中です。")
        End Try
        ' The list is refreshed and the selection moved even when the deletion failed.
        FileListReselect(FileList.SelectedIndex)
        xWatchFLB.LastCall = Date.Now
    End Sub

    Private Sub Bt_Rew_Click(sender As Object, e As EventArgs) Handles Bt_Rew.Click    '両側手つながれた赤いTの字に見えるボタン
        ' 8,000,000 ticks is 0.8 seconds. Within that time after xLeaveFNTime, if the name differs
        ' from the original, a click restores the original file name instead of reverting the
        ' text.
        If Date.Now.Ticks - xLeaveFNTime.Ticks < 8000000 AndAlso xTarget.Name <> xTarget.OrgName Then
            TextFN.Text = xTarget.OrgName : TextFN.Modified = True : System.Threading.Thread.Sleep(1000)
            CheckFileNameChanged()
        Else
            Dim is0 As Boolean = xInSearch
            ' Otherwise the click toggles between the snapshot in xRewText and the pre-revert text
            ' in xRewUndo. For example, with snapshot "A" and the editor holding "B", a click
            ' shows "A" and stores "B" in xRewUndo; a second click shows "B" again.
            If TextBox.Text = xRewText Then
                If xRewUndo <> "" Then
                    Dim rt As String = xRewText, rb As String = xRewUndo
                    xInSearch = True
                    ' The file is reloaded with xInSearch raised, and the saved strings are put
                    ' back afterwards because the reload may overwrite them. The editor is then
                    ' marked modified only if its text differs from the reloaded file.
                    TargetFileDisplay()
                    xInSearch = is0
                    xRewText = rt : xRewUndo = rb
                    If TextBox.Text = xRewUndo Then TextBox.Modified = False Else TextBox.Text = xRewUndo : TextBox.Modified = True
                    Bt_Rew.Text = "9"
                End If
            Else
                Dim rt As String = TextBox.Text, rb As String = xRewText
                xInSearch = True
                TargetFileDisplay()
                xInSearch = is0
                xRewUndo = rt : xRewText = rb
                If TextBox.Text = xRewText Then TextBox.Modified = False Else TextBox.Text = xRewText : TextBox.Modified = True
                Bt_Rew.Text = ":"
            End If
            If xRewUndo <> "" Then Bt_Rew.BackColor = Color.MistyRose
            GC.Collect()
        End If
    End Sub

End Class
End Namespace
