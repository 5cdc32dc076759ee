' Handles the file side of the note window: it saves the edited text in the selected encoding or
' encrypted, renames, deletes, moves and copies notes between boxes, and carries each HTML note's
' ".files"/"_files" folders along. It also holds the handlers for the tray icon, closing the
' window, font and background colour, the read-only toggle, and the box and subfolder menus.
' Shared form state ties these together: xTarget describes the file on show, xBox(i) holds each
' box's folder, key, sort and encryption flag, xBoxNum is the active box (-1 for none), and
' xReadOnly blocks writes. After any file change, BoxFileListDisp rebuilds the list and a
' FileListReselect overload restores the selection, by name or by position.
Namespace Jalviria
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    '　テキストファイルの保存（常時上書き）
    '-------------------------------------------------------------------------------
    Private Function SaveText() As Boolean
        ' Returns True without writing when no file is targeted or the view is read-only, so
        ' callers see "nothing to save" as success; only an IOException yields False.
        If xTarget.File = "" OrElse xReadOnly Then Return True

        Try
            ' Encrypted output is used when the box is flagged Crypt or the file has the lock
            ' extension; the cipher text is always written as UTF-8, ignoring the encoding
            ' selector, with the key of box xTarget.i.
            If xTarget.Crypt OrElse xTarget.Extension = ".🔐" Then  '暗号化ファイルの書き込み
                Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.UTF8)
                    wFile.Write(EncryptString(TextBox.Text, xBox(xTarget.i).Key))
                End Using

            Else
                ' The MojiCode index picks the output encoding, so the case order must match the
                ' order of the combo's items; every branch overwrites the file rather than
                ' appending.
                Select Case MojiCode.SelectedIndex
                    ' Encoding.UTF8 writes a byte order mark at the start of the file, which is
                    ' what separates this case from case 5.
                    Case 0  'UTF8
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.UTF8)
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 1  'JIS
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.GetEncoding(50222))
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 2  'SJIS
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.GetEncoding(932))
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 3  'EUC
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.GetEncoding(51932))
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 4  'UTF7
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.GetEncoding(65000))
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 5  'UTF8（BOMなし）
                        ' A StreamWriter created without an encoding argument writes UTF-8 with no
                        ' byte order mark.
                        Using wFile As New System.IO.StreamWriter(xTarget.File)
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 6  'Unicode
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.Unicode)
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 7  'UnicodeBig
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.BigEndianUnicode)
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 8  'UTF32
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.UTF32)
                            wFile.Write(TextBox.Text)
                        End Using
                    Case 9 'UTF32BE
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.GetEncoding(12001))
                            wFile.Write(TextBox.Text)
                        End Using
                    ' Any other index falls back to UTF-8 with a byte order mark; this includes
                    ' -1, when nothing is selected.
                    Case Else
                        Using wFile As New System.IO.StreamWriter(xTarget.File, False, System.Text.Encoding.UTF8)
                            wFile.Write(TextBox.Text)
                        End Using
                End Select
            End If

            ' The text counts as saved only after one of the writes above has completed without an
            ' exception.
            TextBox.Modified = False

            Return True

        Catch ex As System.IO.IOException
            ' The unsaved text goes to the clipboard so the edit survives a locked or missing
            ' file; only IOException is handled here.
            MessageBox.Show("ファイルを保存できませんでした！" & vbLf & "編集内容はクリップボードにコピーしました。", "やばいですね☆", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClipText(TextBox.Text)
            Return False
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '　ファイル名の変更チェック
    '-------------------------------------------------------------------------------
    Private Sub CheckFileNameChanged()
        ' Does nothing unless the user edited the file-name box; the rename always stays inside
        ' the current file's folder.
        If TextBoxFN.Modified Then
            Dim fn As String = TextBoxFN.Text
            Dim newfile As String = xTarget.Path & "\" & fn

            ' A name with invalid characters, a trailing dot, or one that already exists is
            ' rejected silently by restoring the old name, e.g. "memo." or "a?b.txt".
            If fn.IndexOfAny(System.IO.Path.GetInvalidFileNameChars) >= 0 OrElse
               fn.EndsWith(".") OrElse
               System.IO.File.Exists(newfile) Then
                TextBoxFN.Text = xTarget.Name
                Exit Sub
            End If

            Dim Crypt As Boolean = False
            Dim newExt As String = System.IO.Path.GetExtension(fn)
            ' AndAlso binds tighter than OrElse, so Crypt is True when the rename crosses the lock
            ' extension in either direction, e.g. "a.txt" to "a.🔐" or "a.🔐" to "a.txt".
            If xTarget.Extension = ".🔐" AndAlso newExt <> ".🔐" OrElse
               newExt = ".🔐" AndAlso xTarget.Extension <> ".🔐" Then Crypt = True  '"暗号化拡張子の状態変更あり"
            ' A change in encryption state means rewriting the content, which is not allowed while
            ' read-only.
            If Crypt AndAlso xReadOnly Then '読込専用モードでは変更不可
                TextBoxFN.Text = xTarget.Name
                MsgBox("[R/O]の状態では変更できません！")
                Exit Sub
            ElseIf newExt = ".🔐" Then  '新規が暗号化ファイルの場合
                If xBox(xTarget.i).Key = "" Then xBox(xTarget.i).Key = InputCryptKey()
                If xBox(xTarget.i).Key = "" Then
                    TextBoxFN.Text = xTarget.Name
                    Exit Sub
                End If
            End If

            ' The file moves first; the HTML companion folders follow only after the move, so a
            ' failed move leaves the folders untouched.
            Try
                System.IO.File.Move(xTarget.File, newfile)

                ' For an HTML-to-HTML rename, the folders base.files and base_files beside the
                ' file are renamed to the new base, e.g. "page.htm" to "note.html" moves
                ' "page_files" to "note_files".
                If xTarget.ExtLow = ".html" Or
                   xTarget.ExtLow = ".htm" Then
                    Dim newExt2 As String = System.IO.Path.GetExtension(newfile)
                    If newExt2 = ".html" Or newExt2 = ".htm" Then   'HTML系間のリネーム
                        Dim ofile As String = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name)
                        Dim ff As String = ofile & ".files"
                        Dim nd As String
                        If System.IO.Directory.Exists(ff) Then
                            nd = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(newfile) & ".files"
                            My.Computer.FileSystem.MoveDirectory(ff, nd)
                        End If
                        ff = ofile & "_files"
                        If System.IO.Directory.Exists(ff) Then
                            nd = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(newfile) & "_files"
                            My.Computer.FileSystem.MoveDirectory(ff, nd)
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Once the note has moved, its new name stands even if a folder could not follow.
                If Not System.IO.File.Exists(newfile) Then
                    TextBoxFN.Text = xTarget.Name
                    Exit Sub
                End If
            End Try

            ' xTarget is updated only after a successful move, so any early exit above leaves it
            ' pointing at the old file.
            TextBoxFN.Modified = False
            xTarget.File = newfile
            xTarget.Name = fn
            xTarget.Extension = newExt
            xTarget.ExtLow = newExt.ToLower

            TitleDisp()

            ' The rewrite runs after xTarget.Extension already holds the new extension, so the
            ' content is rewritten in its new encrypted or plain form.
            If Crypt Then   '暗号化状態が変わったので書き直す
                Threading.Thread.Sleep(250)
                SaveTextKeepTime()
            End If

            ' The selection index is captured before BoxFileListDisp rebuilds the list; if a file
            ' was selected, the renamed entry is found again by its new name.
            Dim itm As Integer = FileListBox.SelectedIndex

            BoxFileListDisp()

            If itm >= 0 Then FileListReselect(fn, True)

        End If
    End Sub

    '-------------------------------------------------------------------------------
    '　ファイルリストの再選択
    '-------------------------------------------------------------------------------
    Private Sub FileListReselect(ByVal fn As String, ByVal noselect As Boolean)    'File Name to be Selected
        ' xReselecting holds noselect only while SelectedItem is set and WaitForInterrupt(0) runs,
        ' then it goes back to False.
        xReselecting = noselect
        FileListBox.SelectedItem = fn
        WaitForInterrupt(0)
        xReselecting = False
    End Sub

    ''' <summary>
    ''' Keeps the selected entry's name rather than its index, so the same file is selected again
    ''' even if the rebuilt list puts it elsewhere.
    ''' </summary>
    Private Sub FileListReselect()
        Dim id As Integer = FileListBox.SelectedIndex
        Dim fn As String = ""
        If id >= 0 Then fn = FileListBox.Items(id)
        BoxFileListDisp()
        If id >= 0 Then FileListReselect(fn, True)
    End Sub

    ''' <summary>
    ''' Used after a file leaves the list: it selects the same position, or the last item if the
    ''' list shrank, e.g. removing item 4 of 5 leaves 4 items and selects index 3; with an empty
    ''' list it calls TargetFileDisplay.
    ''' </summary>
    Private Sub FileListReselect(ByVal id As Integer)
        xTarget.File = ""  '再選択とともに読み直しを抑止するためのフラグ
        BoxFileListDisp()
        Dim mx As Integer = FileListBox.Items.Count
        If id < mx Then
            FileListBox.SelectedIndex = id
        ElseIf mx > 0 Then
            FileListBox.SelectedIndex = mx - 1
        Else
            TargetFileDisplay()
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '　NotifyIcon1のクリックイベント
    '　メモとタイマーを前面に表示する
    '-------------------------------------------------------------------------------
    Private Sub NotifyIcon_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseClick
        ' Only left clicks count, and a click that arrives while an earlier one is still pending
        ' is ignored.
        If (e.Button And MouseButtons.Left) <> MouseButtons.Left OrElse xNFIClick Then Exit Sub
        xNFIClick = True    'マルチクリックの可能性が残される
        ' Waits one double-click interval and pumps messages so MouseDoubleClick can run and clear
        ' xNFIClick; if the flag is still set afterwards, the click is treated as a single click.
        Threading.Thread.Sleep(xDoubleClickTime)
        Application.DoEvents()
        If Not xNFIClick Then Exit Sub 'フラグ解除されていればダブルクリックと判定
        xNFIClick = False   'マルチクリックが発生しないためフラグを解除

        ' An ArgumentException from any activation is swallowed and skips the remaining
        ' activations.
        Try
            ' Activation runs in three passes, and the last window activated ends up in front, so
            ' adjusted memos with ShowFlg set finish on top, followed by the timer windows in use.
            For i = 0 To xMemo.Max - 1  '非表示設定の表示
                If xMemoAtr(i).Adjust AndAlso Not xMemoAtr(i).ShowFlg Then xMemoForm(i).Activate()
            Next
            For i = 0 To xMemo.Max - 1  '表示設定
                If Not xMemoAtr(i).Adjust Then xMemoForm(i).Activate()
            Next
            For i = 0 To xMemo.Max - 1  '最前面設定
                If xMemoAtr(i).Adjust AndAlso xMemoAtr(i).ShowFlg Then xMemoForm(i).Activate()
            Next

            For i = 0 To xTimer.Count - 1
                If xTimer(i).Used Then xTimer(i).Form.Activate()
            Next
        Catch ex As ArgumentException
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　NotifyIcon1のダブルクリックイベント（フォームの再表示）
    '-------------------------------------------------------------------------------
    Private Sub NotifyIcon_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon.MouseDoubleClick
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            Visible = True  'TaskBarに表示
            If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
            Activate()
        End If
        ' The flag is cleared for any button, so a pending single click gives up after its wait.
        xNFIClick = False   'ダブルクリック時にマルチクリックが発生しないため、フラグを解除
    End Sub

    '-------------------------------------------------------------------------------
    '　フォームのクローズ禁止（非表示にする）
    '　鍵保持でなければ暗号キー情報を消す
    '-------------------------------------------------------------------------------
    Private Sub DTM_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user is intercepted; Windows shutdown, Application.Exit and other
        ' close reasons go ahead.
        If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
        ' The window is never closed here, only hidden at the end, so its state stays in memory.
        e.Cancel = True

        ' Pending edits are handled first, while the box keys are still present for any encrypted
        ' save.
        CheckTextBoxChanged()

        ' Without key retention, an encrypted box is deselected and an encrypted target is
        ' dropped; a lock-extension file is replaced by a placeholder, and every box key is
        ' erased, so the key must be entered again after reopening.
        If Not 鍵保持MI.Checked Then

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
                TextBox.Text = "再表示が必要です！"
            End If
            For i = 0 To BOX_MAX - 1
                xBox(i).Key = ""
            Next
        End If

        Me.Visible = False
    End Sub

    '-------------------------------------------------------------------------------
    '　フォント設定
    '-------------------------------------------------------------------------------
    Private Sub Btn_Font_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Bt_Font.MouseDown
        ' Font selection reacts to the left button only.
        If e.Button <> MouseButtons.Left Then Exit Sub
        FontSetting()
    End Sub

    Private Sub フォントMI_Click(sender As Object, e As EventArgs) Handles フォントMI.Click
        FontSetting()
    End Sub

    Private Sub FontSetting()
        ' With no active box (xBoxNum -1) the defaults in xBoxIni are edited and applied to boxes
        ' without their own font; otherwise the active box gets its own font and UseFont is set.
        Dim i As Integer = xBoxNum

        If i >= 0 Then
            xFont.Font = TextBox.Font
            xFont.Color = TextBox.ForeColor
        Else
            xFont.Font = xBoxIni.Font
            xFont.Color = xBoxIni.Color
        End If

        ' xFont is filled before the dialog and read back after it; a cancelled dialog changes
        ' nothing.
        If Not SelectFontDialog() Then Exit Sub

        If i >= 0 Then
            xBox(i).UseFont = True
            xBox(i).Font = xFont.Font
            xBox(i).Color = xFont.Color
            SetMemoFont(i)
            ListBoxFontSize(i)
        Else
            xBoxIni.Font = xFont.Font
            xBoxIni.Color = xFont.Color
            SetBoxFont_NonUse()
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '　背景色設定
    '-------------------------------------------------------------------------------
    Private Sub 背景色MI_Click(sender As System.Object, e As System.EventArgs) Handles 背景色MI.Click
        Dim i As Integer = xBoxNum
        Dim bgc As System.Drawing.Color
        If i >= 0 Then
            bgc = xBox(i).BgColor
        Else
            bgc = xBoxIni.BgColor
        End If

        ' The custom colours are stored in xBGColor and passed to each new dialog, so they carry
        ' over between calls.
        Using dlg As New ColorDialog With {.CustomColors = xBGColor, .Color = bgc}
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            xBGColor = dlg.CustomColors

            If i >= 0 Then
                ' Giving a box its own background colour also sets UseFont, so the box stops
                ' following the defaults in xBoxIni.
                xBox(i).UseFont = True
                xBox(i).BgColor = dlg.Color
                SetMemoFont(i)
            Else
                xBoxIni.BgColor = dlg.Color
                SetBoxFont_NonUse()
            End If
        End Using
    End Sub

    '-------------------------------------------------------------------------------
    '　上書き保存　button
    '-------------------------------------------------------------------------------
    Private Sub Btn_SaveFile_Click(sender As Object, e As System.EventArgs) Handles Bt_Save.Click
        ' A pending rename runs first, so the text is then saved to the file's new path.
        If xTarget.File = "" OrElse xReadOnly Then Exit Sub
        CheckFileNameChanged()
        SaveText()

        ' When the box's Sort is 1, the list is rebuilt after saving and the same file name is
        ' selected again.
        If xBoxNum >= 0 AndAlso xBox(xBoxNum).Sort = 1 Then FileListReselect()
    End Sub


    '-------------------------------------------------------------------------------
    '　ファイルの削除（ゴミ箱へ移動）
    '-------------------------------------------------------------------------------
    Private Sub Btn_DEL_Click(sender As Object, e As System.EventArgs) Handles Bt_DEL.Click
        If xTarget.File <> "" Then
            Try
                ' The file goes to the recycle bin with the system dialogs shown; with DoNothing,
                ' a cancel by the user returns without an exception.
                My.Computer.FileSystem.DeleteFile(xTarget.File, _
                Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, _
                Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, _
                Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)

                ' An HTML note's base.files and base_files folders also go to the recycle bin.
                If xTarget.ExtLow = ".html" Or
                   xTarget.ExtLow = ".htm" Then
                    Dim fb As String = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name)
                    Dim ff As String = fb & ".files"
                    If System.IO.Directory.Exists(ff) Then
                        My.Computer.FileSystem.DeleteDirectory(ff, _
                        Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, _
                        Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, _
                        Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                    End If
                    ff = fb & "_files"
                    If System.IO.Directory.Exists(ff) Then
                        My.Computer.FileSystem.DeleteDirectory(ff, _
                        Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, _
                        Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, _
                        Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                    End If
                End If

            Catch ex As System.IO.IOException
                MsgBox("ファイルが使用中です。")
            End Try
        End If

        ' The list is rebuilt either way, and the selection stays at the same position through the
        ' index overload.
        FileListReselect(FileListBox.SelectedIndex)
    End Sub

    '-------------------------------------------------------------------------------
    '　リロード
    '-------------------------------------------------------------------------------
    Private Sub Btn_ReLoad_Click(sender As Object, e As System.EventArgs) Handles Bt_ReLoad.Click
        TargetFileDisplay()
    End Sub

    '-------------------------------------------------------------------------------
    '　Edit/R/O　読込専用オプション変更
    '-------------------------------------------------------------------------------
    Private Sub Btn_ReadOnly_Click(sender As Object, e As System.EventArgs) Handles Bt_RO.Click
        If xTarget.File = "" Then Exit Sub

        ' In text view the toggle simply flips read-only mode; in browser view only HTML files can
        ' be edited, through the body's contentEditable attribute.
        If Not WebBrowser.Visible Then  'テキストボックスでの表示時
            SetReadOnly(Not xReadOnly)
            Exit Sub
        End If

        Select Case xTarget.ExtLow
            Case ".htm", ".html"

                ' Entering edit mode makes the page body editable; leaving it turns the body back
                ' into a complete HTML document and saves it.
                If xReadOnly Then
                    WebBrowser.Document.Body.SetAttribute("contentEditable", "true")
                    xAtrEditable = True
                Else
                    WebBrowser.Document.Body.SetAttribute("contentEditable", "false")
                    xAtrEditable = False

                    '編集結果のBODYをHTML 4.01文書として組み立てる
                    Dim htmlall As String = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01 Transitional//EN"">" & vbCrLf &
                    "<HTML><HEAD>" & vbCrLf &
                    "<META content="" text/html; charset=utf-8"" http-equiv=Content-Type>" & vbCrLf &
                    "</HEAD>" & WebBrowser.Document.Body.OuterHtml & "</HTML>"

                    'タグに残ったcontentEditable=false属性を取り除いて保存する
                    TextBox.Text = System.Text.RegularExpressions.Regex.Replace(htmlall, " contentEditable=false>", ">", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    ' The rebuilt HTML goes into TextBox first because the save reads its text
                    ' from there.
                    SaveTextKeepTime()

                End If
                SetReadOnly(Not xReadOnly)

        End Select
    End Sub

    ''' <summary>
    ''' Keeps xReadOnly, the TextBox, the button's label and colour in step; switching to R/O also
    ''' turns off contentEditable in the browser if it was on.
    ''' </summary>
    Private Sub SetReadOnly(ByVal s As Boolean)
        xReadOnly = s

        If xReadOnly Then
            TextBox.ReadOnly = True
            Bt_RO.Text = "R/O"
            Bt_RO.BackColor = Color.LavenderBlush

            If xAtrEditable AndAlso WebBrowser.Visible Then
                WebBrowser.Document.Body.SetAttribute("contentEditable", "false")
                xAtrEditable = False
            End If

        Else
            TextBox.ReadOnly = False
            Bt_RO.Text = "Edit"
            Bt_RO.BackColor = Color.LightCyan
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '　メインメニューから終了　＝　必ず終了する
    '-------------------------------------------------------------------------------
    Private Sub 終了_Click(sender As System.Object, e As System.EventArgs) Handles 終了MI.Click
        ' DeadEnd(True) runs before the exit, and the End statement then stops the process
        ' unconditionally.
        DeadEnd(True)
        Application.Exit()
        End
    End Sub

    '-------------------------------------------------------------------------------
    '　ファイルのコピーor移動
    '-------------------------------------------------------------------------------
    Private Function MakeFileName(ByVal i As Integer) As String

        ' Builds a free path in box i: the plain name first, then name' plus extension, then
        ' name'(2) up to name'(9999), e.g. "memo.txt", then "memo'.txt", then "memo'(2).txt";
        ' returns "" when all of them exist.
        Dim s As String
        Dim ff As String = xBox(i).Path & "\" & xTarget.Name

        If System.IO.File.Exists(ff) Then
            ff = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name) & "'" & xTarget.Extension
            If System.IO.File.Exists(ff) Then
                For s1 As Integer = 2 To 9999
                    s = s1.ToString()
                    ff = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name) & "'(" & s & ")" & xTarget.Extension
                    If System.IO.File.Exists(ff) Then Continue For
                    Return ff
                Next
                ff = ""  '同じ名前のファイルあり！
            Else
                Return ff
            End If
        Else
            Return ff
        End If

        Return ff
    End Function

    Private Sub FileMove(ByVal i As Integer)
        ' Needs a valid box index, a selected list entry, a target file and a destination folder;
        ' otherwise nothing happens.
        If i < 0 OrElse
           FileListBox.SelectedIndex < 0 OrElse
           xTarget.File = "" OrElse
           xBox(i).Path = "" Then Exit Sub

        ' A move within the same box, or one involving an encrypted box on either side, becomes a
        ' copy instead, so same-box moves produce a renamed duplicate.
        If i = xBoxNum OrElse xTarget.Crypt OrElse xBox(i).Crypt Then
            FileCopy(i)
            Exit Sub
        End If

        ' Pending edits are handled before the file leaves its folder.
        CheckTextBoxChanged()

        Dim ff As String = MakeFileName(i)

        If ff = "" Then   '同じ名前のファイルあり！
            MsgBox("同名のファイルがあります！")
            Exit Sub
        End If

        Try
            '暗号化無しを前提
            My.Computer.FileSystem.MoveFile(xTarget.File, ff)

            ' The companion folders take the destination file's base name, which may carry the
            ' apostrophe suffix from MakeFileName.
            If xTarget.ExtLow = ".html" Or
               xTarget.ExtLow = ".htm" Then
                Dim s As String
                Dim SourceDirPath As String = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name)
                Dim destinationDirPath As String
                Dim ff2 As String = SourceDirPath & ".files"
                If System.IO.Directory.Exists(ff2) Then
                    s = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(ff) & ".files"
                    destinationDirPath = s
                    My.Computer.FileSystem.MoveDirectory(ff2, destinationDirPath)
                End If
                ff2 = SourceDirPath & "_files"
                If System.IO.Directory.Exists(ff2) Then
                    s = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(ff) & "_files"
                    destinationDirPath = s
                    My.Computer.FileSystem.MoveDirectory(ff2, destinationDirPath)
                End If
            End If

        Catch ex As System.IO.IOException
            MsgBox("失敗した！失敗した！")
        End Try

        ' The list is rebuilt afterwards and the selection kept at the same position.
        FileListReselect(FileListBox.SelectedIndex)
    End Sub

    Private Sub FileCopy(ByVal i As Integer)

        If i < 0 OrElse
           FileListBox.SelectedIndex < 0 OrElse
           xTarget.File = "" OrElse
           xBox(i).Path = "" Then Exit Sub

        CheckTextBoxChanged()

        Dim ff As String = MakeFileName(i)
        If ff = "" Then  ' 同じ名前のファイルあり！
            MsgBox("同名のファイルがあります！")
            Exit Sub
        End If

        Try
            ' A byte copy is made when copying within the same box or when neither box is
            ' encrypted; otherwise the note is rewritten from TextBox, encrypted with the
            ' destination key or in plain text.
            If i = xBoxNum OrElse
               Not xTarget.Crypt And Not xBox(i).Crypt Then   'HTMLを含めて
                '暗号化無しを前提
                System.IO.File.Copy(xTarget.File, ff)

            Else
                ' A re-encrypted copy is built from the displayed text, so it is only possible
                ' while the text box is visible.
                If Not TextBox.Visible Then
                    MsgBox("鍵付フォルダの移動はテキストのみです。" & vbLf &
                           "HTML表示中の移動はできません。" & vbLf &
                           "テキスト表示させてから移動してください。（バイナリファイルは移動できません）")
                    Exit Sub
                ElseIf xBox(i).Crypt Then
                    If xBox(i).Key = "" Then
                        MsgBox("移動先の暗号鍵を入力してからやり直してください。")
                        Exit Sub
                    End If
                    Using wFile As New System.IO.StreamWriter(ff, False, System.Text.Encoding.UTF8)
                        wFile.Write(EncryptString(TextBox.Text, xBox(i).Key))
                    End Using
                Else
                    Using wFile As New System.IO.StreamWriter(ff, False, System.Text.Encoding.UTF8)
                        wFile.Write(TextBox.Text)
                    End Using
                End If
            End If
            ' The HTML companion folders are copied beside the new file under its base name.
            If xTarget.ExtLow = ".html" Or
               xTarget.ExtLow = ".htm" Then
                Dim s As String
                Dim SourceDirPath As String = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name)
                Dim destinationDirPath As String
                Dim ff2 As String = SourceDirPath & ".files"
                If System.IO.Directory.Exists(ff2) Then
                    s = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(ff) & ".files"
                    destinationDirPath = s
                    My.Computer.FileSystem.CopyDirectory(ff2, destinationDirPath)
                End If
                ff2 = SourceDirPath & "_files"
                If System.IO.Directory.Exists(ff2) Then
                    s = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(ff) & "_files"
                    destinationDirPath = s
                    My.Computer.FileSystem.CopyDirectory(ff2, destinationDirPath)
                End If
            End If

        Catch ex As System.IO.IOException
            MsgBox("失敗した！失敗した！")
            ' Without the new file there is no time to set and nothing new to list.
            If Not System.IO.File.Exists(ff) Then Exit Sub
        End Try

        ' A same-box copy gets a write time 1 ms after the original's, so the two files never
        ' share a time, and the list is refreshed; a copy to another box keeps the original's
        ' time.
        If i = xBoxNum Then
            System.IO.File.SetLastWriteTime(ff, System.IO.File.GetLastWriteTime(xTarget.File).AddMilliseconds(1))
            FileListReselect()
        Else
            System.IO.File.SetLastWriteTime(ff, System.IO.File.GetLastWriteTime(xTarget.File))
            MsgBox("鍵付フォルダのためコピーしました。")
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '　ファイルリストの右クリック：クリック位置の項目を選択
    '-------------------------------------------------------------------------------
    Private Sub FileListBox_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FileListBox.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub

        ' IndexFromPoint returns -1 over empty space, which clears the selection.
        FileListBox.SelectedIndex = FileListBox.IndexFromPoint(e.X, e.Y)
    End Sub

    Private Sub Menu2_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Menu2.Opening
        ' The context menu is disabled while no box is active.
        If xBoxNum < 0 Then
            Menu2.Enabled = False
        Else
            Menu2.Enabled = True
        End If
    End Sub

    Private Sub 移動MI_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles 移動MI.DropDownOpening
        ' Each box entry shows the box label without line breaks; boxes with no folder are
        ' disabled, and the locked icon appears when the current box or the target box is
        ' encrypted.
        For i = 0 To BOX_MAX - 1
            MIBOX(i).Text = BOX(i).Text.Replace(vbCrLf, "")
            If xBox(i).Path = "" Then
                MIBOX(i).Enabled = False
                MIBOX(i).Image = Nothing
            Else
                MIBOX(i).Enabled = True
                If xBox(xBoxNum).Crypt OrElse xBox(i).Crypt Then
                    MIBOX(i).Image = xIcon.KFOL
                Else
                    MIBOX(i).Image = xIcon.NFOL
                End If
            End If
        Next i
        ' The current box is disabled so a note cannot be moved onto itself from this menu.
        MIBOX(xBoxNum).Enabled = False
    End Sub

    Private Sub MI移動_Click(sender As System.Object, e As System.EventArgs)
        ' The box index comes from the item name, e.g. "MIBOX3" gives 2.
        Dim i As Integer = Integer.Parse(CType(sender, ToolStripMenuItem).Name.Replace("MIBOX", "")) - 1
        FileMove(i)
    End Sub

    '-------------------------------------------------------------------------------
    '　ファイル実行 = 指定プログラムの起動
    '-------------------------------------------------------------------------------
    Private Sub MIRun_Click(sender As System.Object, e As System.EventArgs)
        ' The command index comes from the item name, e.g. "MIRun2" gives xRun(1).
        Dim i As Integer = Integer.Parse(CType(sender, ToolStripMenuItem).Name.Replace("MIRun", "")) - 1

        Dim b As Boolean = False
        Dim m As String = "..:..:..:..:..:.." 'MACアドレスの予想値
        ' The pattern matches six two-character groups joined by colons anywhere in the command,
        ' with "." matching any character; if it matches and SendMagicPacket returns True, the
        ' command line is not run.
        If System.Text.RegularExpressions.Regex.Match(xRun(i), m).Success Then
            b = SendMagicPacket(i)
        End If

        If Not b Then
            FileExecuteCommandLine(xRun(i))
        End If
    End Sub

    '-------------------------------------------------------------------------------
    '　サブフォルダメニューの作成
    '-------------------------------------------------------------------------------
    Private Sub SubDirMI_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles フォルダMI.DropDownOpening
        ' MIDir has one slot per subfolder plus one for the ".." entry.
        Dim s() As String = System.IO.Directory.GetDirectories(xBox(xBoxNum).Path)
        'サブフォルダ数＋上位フォルダ分の配列

        ReDim MIDir(System.Linq.Enumerable.Count(s))
        フォルダMI.DropDownItems.Clear()
        Dim i As Integer = 0
        ' ".." appears only when the current path is longer than the box's TopDir, so the user
        ' cannot move above the box's top folder.
        If xBox(xBoxNum).Path.Length > xBox(xBoxNum).TopDir.Length Then
            MIDir(i) = New ToolStripMenuItem With {
               .Name = "SubDir" & i,
               .Text = "..",
               .Image = xIcon.UPD
            }
            フォルダMI.DropDownItems.Add(MIDir(i))
            AddHandler MIDir(i).Click, AddressOf MIDir_Click
            i = i + 1
        End If
        Dim f As String  'フォルダ名（最後の\より右）
        For h As Integer = 0 To System.Linq.Enumerable.Count(s) - 1
            ' The folder name is the part after the last backslash; i counts only the items added,
            ' so item names run SubDir0, SubDir1 and so on without gaps.
            f = s(h).Substring(s(h).LastIndexOf("\") + 1)
            ' Folders ending in ".files" or "_files" are skipped, which hides HTML asset folders
            ' such as x.files and x_files.
            If Not IsResourceFolder(f) Then
                MIDir(i) = New ToolStripMenuItem With {
                   .Name = "SubDir" & i,
                   .Text = f,
                   .Image = xIcon.NFOL
                   }
                フォルダMI.DropDownItems.Add(MIDir(i))
                AddHandler MIDir(i).Click, AddressOf MIDir_Click
                i = i + 1
            End If
        Next
    End Sub

End Class
End Namespace
