' Runs the file and view commands of the DTM form. The read-only toggle has two paths: plain text
' flips the text box, while an HTML page shown in the Web control is made editable in place and
' its edited DOM is turned back into text that can be saved. Move and copy both pick a free name
' with MakeFileName and carry a page's ".files" or "_files" resource folder with them. A move
' falls back to a copy when it targets the current box or a locked folder on either side. Dynamic
' submenus for boxes, subfolders, memo sheets and run entries find their index again by parsing
' each item's Name. The rest handles sort order, panel width steps, the autorun registry value and
' taskbar transparency.
Namespace garnetro
Partial Public Class DTM
    Inherits Form

    Private Sub Bt_ReadOnly_Click(sender As Object, e As EventArgs) Handles Bt_RO.Click '▼▼▼読取専用ＯＮ／ＯＦＦボタン▼▼▼

        ' With no file open there is nothing to toggle. An HTML page with another extension shown
        ' in the Web control also returns early, further down, and its mode stays unchanged.
        If xTarget.File = "" Then Exit Sub

        If Not Web.Visible Then SetReadOnly(Not xReadOnly) : Exit Sub

        ' Only .htm, .html and .smt pages shown in the browser can be edited in place.
        If Not xTarget.ExtLow = ".htm" AndAlso Not xTarget.ExtLow = ".html" AndAlso Not xTarget.ExtLow = ".smt" Then Exit Sub

        If xReadOnly = True Then
            'ReadOnly ON ⇒ OFF 設定
            Dim H As New System.Text.RegularExpressions.Regex("<.*</HEAD.?>", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            ' The head is taken from the raw document bytes, decoded with the page's own encoding.
            ' The off path rebuilds the file from this saved head plus the body DOM, so it must be
            ' captured before editing starts.
            Dim b(Web.DocumentStream.Length - 1) As Byte
            Web.DocumentStream.Read(b, 0, Web.DocumentStream.Length)
            xHtmlHead = H.Match(System.Text.Encoding.GetEncoding(Web.Document.Encoding).GetString(b)).ToString
            Web.Document.Body.SetAttribute("contentEditable", "true")
            xAtrEditable = True
        Else
            ' contentEditable is cleared before OuterHtml is read, so the body tag carries
            ' "contentEditable=false". The Replace on the non-.smt path strips that attribute so
            ' it is not saved into the file.
            Web.Document.Body.SetAttribute("contentEditable", "false")
            xAtrEditable = False
            Dim m As Text.RegularExpressions.Match
            If xTarget.ExtLow = ".smt" Then
                ' For .smt only the inner body text is kept. The browser's LF line ends are
                ' widened to CRLF for the text box.
                m = System.Text.RegularExpressions.Regex.Match(Web.Document.Body.OuterHtml, "<BODY\b[^>]*>(.*?)</BODY>", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
                TextBox.Text = m.Groups(1).Value.Replace(vbLf, vbCrLf)
            Else
                TextBox.Text = xHtmlHead & System.Text.RegularExpressions.Regex.Replace(Web.Document.Body.OuterHtml, "<BODY contentEditable=false", "<BODY", System.Text.RegularExpressions.RegexOptions.IgnoreCase) & "</HTML>"
            End If
            ' The encoding choice follows the document's charset. Any other charset becomes UTF-8
            ' for .smt and UTF-8N for HTML.
            Select Case Web.Document.Encoding
                Case "iso-2022-jp"
                    MojiCodeBox.SelectedItem = "JIS"
                Case "shift_jis"
                    MojiCodeBox.SelectedItem = "Shift-JIS"
                Case "euc-jp"
                    MojiCodeBox.SelectedItem = "EUC-JP"
                Case Else
                    If xTarget.ExtLow = ".smt" Then
                        MojiCodeBox.SelectedItem = "UTF-8"
                    Else
                        MojiCodeBox.SelectedItem = "UTF-8N"
                    End If
            End Select
            Dim q As String = MojiCodeBox.SelectedItem & " で"
            ' Names ending in the ".🔐" extension (TextFN_KeyDown inserts that character) are asked
            ' about as encrypted, like files flagged Crypt.
            If xTarget.Crypt OrElse xTarget.Extension = ".🔐" Then q = "暗号化して"
            If MessageBox.Show(q & "保存しますか", "変更を保存", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                SaveTextKeepTime()
            End If
        End If

        ' Reached on both Web paths whether or not the user saved, so the mode always flips here.
        SetReadOnly(Not xReadOnly)

    End Sub

    Private Sub SetReadOnly(s As Boolean)

        xReadOnly = s

        If xReadOnly Then
            TextBox.ReadOnly = True
            Bt_RO.Text = "R/O"
            Bt_RO.BackColor = Color.LavenderBlush
            ' Switching to read-only also ends in-place HTML editing, so the browser view cannot
            ' keep changing the page.
            If xAtrEditable AndAlso Web.Visible Then
                Web.Document.Body.SetAttribute("contentEditable", "false")
                xAtrEditable = False
            End If
        Else
            TextBox.ReadOnly = False
            Bt_RO.Text = "Edit"
            Bt_RO.BackColor = Color.LightCyan
        End If

    End Sub


    Private Sub 終了_Click(sender As Object, e As EventArgs) Handles 終了MI.Click

        ' End follows Application.Exit and stops the process at once, so nothing runs after
        ' DeadEnd.
        DeadEnd(True)
        Application.Exit()
        End

    End Sub
    ''' <summary>
    ''' Picks the first free name in box i. For "memo.txt" it tries memo.txt, then memo'.txt, then
    ''' memo'(2).txt up to memo'(9999).txt. If every one exists it returns "", which callers report
    ''' as a name clash.
    ''' </summary>
    Private Function MakeFileName(i As Integer) As String

        Dim NewFile As String = xBox(i).Path & "\" & xTarget.Name
        If Not IO.File.Exists(NewFile) Then Return NewFile
        NewFile = xBox(i).Path & "\" & IO.Path.GetFileNameWithoutExtension(xTarget.Name) & "'" & xTarget.Extension
        If Not IO.File.Exists(NewFile) Then Return NewFile
        For n As Integer = 2 To 9999
            NewFile = xBox(i).Path & "\" & IO.Path.GetFileNameWithoutExtension(xTarget.Name) & "'" & "(" & n.ToString & ")" & xTarget.Extension
            If Not IO.File.Exists(NewFile) Then Return NewFile
        Next
        NewFile = ""

        Return NewFile

    End Function

    Private Sub FileMove(i As Integer)

        ' Needs a valid box, a selected list entry, an open file and a box with a path. Otherwise
        ' it does nothing.
        If i < 0 OrElse FileList.SelectedIndex < 0 OrElse xTarget.File = "" OrElse xBox(i).Path = "" Then Exit Sub

        ' A move into the current box, or into or out of a locked folder, goes through FileCopy.
        ' The original stays and the content is rewritten where encryption differs.
        If i = xBoxNum OrElse xTarget.Crypt OrElse xBox(i).Crypt Then
            FileCopy(i)
        Else
            CheckTextBoxChanged()

            Dim NewFile As String = MakeFileName(i)
            If NewFile = "" Then
                MsgBox("同名のファイルがあります！")
                Exit Sub
            End If

            Try
                My.Computer.FileSystem.MoveFile(xTarget.File, NewFile)
                If xTarget.ExtLow = ".html" Or xTarget.ExtLow = ".htm" Then
                    ' The resource folders take the new base name, including any "'" or "'(n)"
                    ' suffix that MakeFileName added. This keeps the page's relative links
                    ' working.
                    Dim n As String = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name) '拡張子を除いたファイルのパス
                    Dim NewP As String
                    Dim d As String = n & ".files" 'Windows形式
                    If IO.Directory.Exists(d) Then
                        NewP = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(NewFile) & ".files"
                        My.Computer.FileSystem.MoveDirectory(d, NewP)
                    End If
                    d = n & "_files" 'Mac形式
                    If IO.Directory.Exists(d) Then
                        NewP = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(NewFile) & "_files"
                        My.Computer.FileSystem.MoveDirectory(d, NewP)
                    End If
                End If
            Catch ex As IO.IOException
                MsgBox("失敗した！失敗した！")
            End Try

            FileListReselect(FileList.SelectedIndex)
        End If

    End Sub

    Private Sub FileCopy(i As Integer)
        If i < 0 OrElse FileList.SelectedIndex < 0 OrElse xTarget.File = "" OrElse xBox(i).Path = "" Then Exit Sub

        CheckTextBoxChanged()

        Dim NewFile As String = MakeFileName(i)
        If NewFile = "" Then
            MsgBox("同名のファイルがあります！")
            Exit Sub
        End If

        Try
            ' A byte copy is made in the same box or when neither side is locked. Otherwise the
            ' current TextBox text is written, which means only text shown in the text box can
            ' cross.
            If i = xBoxNum OrElse (Not xTarget.Crypt And Not xBox(i).Crypt) Then
                IO.File.Copy(xTarget.File, NewFile)
            Else
                '片方が暗号
                If Not TextBox.Visible Then MsgBox("鍵付フォルダの移動はテキストのみです。" & vbLf & "HTML表示中の移動はできません。" & vbLf & "テキスト表示させてから移動してください。（バイナリファイルは移動できません）") : Exit Sub

                ' To a locked box the text is encrypted with that box's key. From a locked source
                ' the text box already holds plain text, which is written as UTF-8.
                If xBox(i).Crypt Then
                    If xBox(i).Key = "" Then MsgBox("移動先の暗号鍵を入力してからやり直してください。") : Exit Sub
                    Using SR = New System.IO.StreamWriter(NewFile, False, System.Text.Encoding.UTF8)
                        SR.Write(EncryptString(TextBox.Text, xBox(i).Key))
                    End Using
                Else
                    Using SR = New System.IO.StreamWriter(NewFile, False, System.Text.Encoding.UTF8)
                        SR.Write(TextBox.Text)
                    End Using
                End If

            End If

            If xTarget.ExtLow = ".html" Or xTarget.ExtLow = ".htm" Then
                Dim n As String = xTarget.Path & "\" & System.IO.Path.GetFileNameWithoutExtension(xTarget.Name) '拡張子を除いたファイルのパス
                Dim NewP As String
                Dim d As String = n & ".files" 'Windows形式
                If IO.Directory.Exists(d) Then
                    NewP = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(NewFile) & ".files"
                    My.Computer.FileSystem.CopyDirectory(d, NewP)
                End If
                d = n & "_files" 'Mac形式
                If IO.Directory.Exists(d) Then
                    NewP = xBox(i).Path & "\" & System.IO.Path.GetFileNameWithoutExtension(NewFile) & "_files"
                    My.Computer.FileSystem.CopyDirectory(d, NewP)
                End If
            End If
        Catch ex As IO.IOException
            MsgBox("失敗した！失敗した！")
            ' Without the new file there is no time to set and nothing new to list.
            If Not IO.File.Exists(NewFile) Then Exit Sub
        End Try

        If i = xBoxNum Then
            ' A copy in the same folder is stamped 1 ms after the original. For example,
            ' 10:00:00.000 becomes 10:00:00.001, so the two never tie in date order.
            IO.File.SetLastWriteTime(NewFile, IO.File.GetLastWriteTime(xTarget.File).AddMilliseconds(1))
            FileListReselect()
        Else
            ' A copy to another box keeps the original time exactly.
            IO.File.SetLastWriteTime(NewFile, IO.File.GetLastWriteTime(xTarget.File))
            MsgBox("鍵付フォルダのためコピーしました。")
        End If

        xWatchFLB.LastCall = Date.Now

    End Sub


    Private Sub FileListBox_MouseDown(sender As Object, e As MouseEventArgs) Handles FileList.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' IndexFromPoint gives -1 on empty space, which clears the selection. FileMove and
            ' FileCopy then refuse to act.
            FileList.SelectedIndex = FileList.IndexFromPoint(e.X, e.Y)
        End If

    End Sub
    Private Sub Menu2_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Menu2.Opening

        ' The file menu is unavailable with no box chosen or while a search runs.
        If xBoxNum < 0 OrElse x検索中 Then Menu2.Enabled = False Else Menu2.Enabled = True

    End Sub

    Private Sub Menu3_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Menu3.Opening

        ' Formatting inserts are offered only when editing plain text in the text box.
        If Web.Visible OrElse xReadOnly Then Menu3_Set(False) Else Menu3_Set(True)

    End Sub
    Private Sub Menu3_Set(s As Boolean)
        見出しMI.Enabled = s
        文字色MI.Enabled = s
        太字MI.Enabled = s
        下線MI.Enabled = s
        打消線MI.Enabled = s
        画像挿入MI.Enabled = s
        表挿入MI.Enabled = s
        リスト挿入MI.Enabled = s
        区切線挿入MI.Enabled = s
    End Sub

    Private Sub 移動MI_DropDownOpening(sender As Object, e As EventArgs) Handles 移動MI.DropDownOpening

        For i As Integer = 0 To BOX_MAX - 1
            ' Each item mirrors its box button's label with the line breaks removed. Boxes without
            ' a path are greyed out.
            MIBOX(i).Text = BOX(i).Text.Replace(vbCrLf, "")
            If xBox(i).Path = "" Then
                MIBOX(i).Enabled = False
                MIBOX(i).Image = Nothing
            Else
                MIBOX(i).Enabled = True
                ' The key icon marks a target where the move becomes a copy, because the current
                ' box or the target is locked.
                If xBox(xBoxNum).Crypt OrElse xBox(i).Crypt Then MIBOX(i).Image = xIcon.KFOL Else MIBOX(i).Image = xIcon.NFOL
            End If
        Next
        ' The current box is never a move target from this menu.
        MIBOX(xBoxNum).Enabled = False

    End Sub

    Private Sub MI移動_Click(sender As Object, e As EventArgs)
        ' Item names are 1-based ("MIBOX3" becomes box 2), so one is subtracted.
        Dim n As Integer = Integer.Parse(CType(sender, ToolStripMenuItem).Name.Replace("MIBOX", "")) - 1
        FileMove(n)
    End Sub
    Private Sub MIRun_Click(sender As Object, e As EventArgs)
        Dim n As Integer = Integer.Parse(CType(sender, ToolStripMenuItem).Name.Replace("MIRun", "")) - 1
        Dim wl As Boolean = False
        ' An entry shaped like a MAC address is tried as Wake-on-LAN first. It runs as a command
        ' line only if SendMagicPacket returns False.
        If System.Text.RegularExpressions.Regex.Match(xRun(n), "..:..:..:..:..:..").Success Then wl = SendMagicPacket(n)
        If Not wl Then FileExecuteCommandLine(xRun(n))
    End Sub

    Private Sub SubDirMI_DropDownOpening(sender As Object, e As EventArgs) Handles サブフォルダMI.DropDownOpening

        Dim D() As String = IO.Directory.GetDirectories(xBox(xBoxNum).Path)

        ' Sized one past the folder count so an optional ".." entry still fits.
        ReDim MIDir(D.Count)

        サブフォルダMI.DropDownItems.Clear()

        Dim n As Integer = 0
        ' ".." is offered only while the current path is longer than the box's top folder, so the
        ' user cannot climb above it.
        If xBox(xBoxNum).Path.Length > xBox(xBoxNum).TopDir.Length Then
            ' Name holds the menu position ("SubDir0", "SubDir1"…), which MIDir_Click parses back
            ' to index MIDir.
            MIDir(n) = New ToolStripMenuItem() With {.Name = "SubDir" & n, .Text = "..", .Image = xIcon.UPD}
            サブフォルダMI.DropDownItems.Add(MIDir(n))
            AddHandler MIDir(n).Click, AddressOf MIDir_Click
            n += 1
        End If
        For i As Integer = 0 To D.Count - 1
            Dim FN As String = D(i).Substring(D(i).LastIndexOf("\") + 1)
            ' Folders ending in ".files" or "_files" are treated as HTML resource folders and
            ' hidden. DispSubDir uses the same rule.
            If Not IsResourceFolder(FN) Then
                MIDir(n) = New ToolStripMenuItem() With {.Name = "SubDir" & n, .Text = FN, .Image = xIcon.NFOL}
                サブフォルダMI.DropDownItems.Add(MIDir(n))
                AddHandler MIDir(n).Click, AddressOf MIDir_Click
                n += 1
            End If
        Next

    End Sub

    Private Sub MIDir_Click(sender As Object, e As EventArgs)
        Dim n As Integer = Integer.Parse(CType(sender, ToolStripMenuItem).Name.Replace("SubDir", ""))
        ' ".." can sit only at position 0. Checking the text too keeps a real first subfolder from
        ' being treated as "up". Going up from "C:\A\B" keeps "C:\A".
        If n = 0 AndAlso MIDir(n).Text = ".." Then
            xBox(xBoxNum).Path = Strings.Left(xBox(xBoxNum).Path, xBox(xBoxNum).Path.LastIndexOf("\"))
        Else
            xBox(xBoxNum).Path = xBox(xBoxNum).Path & "\" & MIDir(n).Text
        End If
        BoxFileListDisp()
    End Sub

    Private Function DispSubDir() As Boolean
        ' True whenever the subfolder menu would have something in it: a ".." entry below the top
        ' folder, or any subfolder that is not a resource folder.
        If xBox(xBoxNum).Path <> xBox(xBoxNum).TopDir Then Return True
        Dim D() As String = IO.Directory.GetDirectories(xBox(xBoxNum).Path)
        For i As Integer = 0 To D.Length - 1
            If Not IsResourceFolder(D(i)) Then Return True
        Next
        Return False
    End Function

    Private Sub メモ切替MI_DropDownOpening(sender As Object, e As EventArgs) Handles メモ切替MI.DropDownOpening

        ' Sheets are files "garnetro", "garnetro1", "garnetro2"… and counting stops at the first gap.
        ' Example: the base, 1 and 2 exist → MemoCnt = 3 → items 0, 1, 2 and "3 *new". With no
        ' base file only "0 *new" is offered.
        Dim MemoCnt As Integer = 0
        If IO.File.Exists(xMemo.DirPath & "\garnetro") Then MemoCnt = 1
        Do While MemoCnt <> 0 AndAlso IO.File.Exists(xMemo.DirPath & "\garnetro" & MemoCnt.ToString)
            MemoCnt += 1
        Loop
        ' One slot more than the sheet count, for the trailing "*new" item.
        ReDim MIMemo(MemoCnt)

        メモ切替MI.DropDownItems.Clear()

        For i As Integer = 0 To MemoCnt - 1
            ' Name is set from the integer index, and MIMemo_Click parses it back to choose the
            ' sheet.
            MIMemo(i) = New ToolStripMenuItem() With {.Name = i, .Text = i}
            メモ切替MI.DropDownItems.Add(MIMemo(i))
            If i = xMemo.Plane Then MIMemo(i).Checked = True
            AddHandler MIMemo(i).Click, AddressOf MIMemo_Click
        Next
        '最後に新たに作成
        MIMemo(MemoCnt) = New ToolStripMenuItem() With {.Name = MemoCnt, .Text = MemoCnt & " *new"}
        メモ切替MI.DropDownItems.Add(MIMemo(MemoCnt))
        AddHandler MIMemo(MemoCnt).Click, AddressOf MIMemo_Click

    End Sub

    Private Sub MIMemo_Click(sender As Object, e As EventArgs)
        Dim t As ToolStripMenuItem = sender
        ' The chosen index also covers the "*new" item, whose number is one past the last existing
        ' sheet.
        MemoSetSelect(Integer.Parse(t.Name))
    End Sub

    Private Function SendMagicPacket(i As Integer) As Boolean

        Dim clnt As New WakeTarget
        Dim v As Byte() = New Byte(102 - 1) {}
        Dim scbd As String
        Dim s1() As String = xRun(i).Split(",")
        scbd = s1(0).Trim.ToUpper

        ' 17 characters means six hex pairs and five colons.
        If scbd.Length <> 17 Then Return False
        If Not System.Text.RegularExpressions.Regex.Match(scbd, "[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]").Success Then
            ' Something MAC-like that is not valid hex is reported and consumed, so it is never
            ' run as a command.
            If System.Text.RegularExpressions.Regex.Match(xRun(i), "..:..:..:..:..:..").Success Then
                MsgBox("MACアドレスが無効です！")
                Return True
            End If
            Return False
        End If

        clnt.Broadcast = ""
        If s1.Count > 1 Then clnt.Broadcast = s1(1).Trim
        ' With no address given after the comma, the limited broadcast address is used.
        If clnt.Broadcast = "" Then clnt.Broadcast = "255.255.255.255"
        i = 0
        Do
            ' The Wake-on-LAN frame starts with six 0xFF bytes, at indices 0 to 5.
            v(i) = &HFF
            i += 1
        Loop Until i > 5

        clnt.Mac = New Byte(5) {}
        Dim s2() As String = scbd.Split(":")
        i = 0
        Do
            clnt.Mac(i) = Convert.ToByte(s2(i), 16)
            i += 1
        Loop Until i > 5

        i = 0
        Do
            Dim j As Integer = 0
            Do
                ' Sixteen copies of the MAC follow at offset 6+6i, and the last byte lands at
                ' index 101. This fills the 102-byte buffer exactly.
                v(6 + 6 * i + j) = clnt.Mac(j)
                j += 1
            Loop Until j > 5
            i += 1
        Loop Until i > 15

        Dim cli As System.Net.Sockets.UdpClient = New System.Net.Sockets.UdpClient() With {
            .EnableBroadcast = True
        }
        Try
            ' Sent by UDP to port 9. AfterSend runs on a worker task and does not hold up the UI.
            cli.Send(v, v.Length, clnt.Broadcast, 9)
            Task.Run(AddressOf clnt.AfterSend)
        Catch ex As Exception
            Task.Run(Sub() MsgBox("送信に失敗しました！"))
        End Try

        cli.Dispose()

        ' True is returned even when sending failed, so a parsed MAC is never handed to
        ' FileExecuteCommandLine.
        Return True

    End Function

    Private Sub ButtonBoxBackColor()
        For i As Integer = 0 To BOX_MAX - 1
            ' All box buttons are reset first, then only the current box is highlighted. With no
            ' box chosen, none is highlighted.
            BOX(i).BackColor = MyColor.Box
        Next
        If xBoxNum >= 0 Then BOX(xBoxNum).BackColor = xBox(xBoxNum).OnColor
    End Sub

    Private Sub Bt_Sort_Click(sender As Object, e As EventArgs) Handles Bt_Sort.Click

        If x検索中 OrElse xBoxNum < 0 Then Exit Sub

        ' Each click steps the order 0 (ABC) → 2 (ZYX) → 3 (.Ext) → 1 (DATE) → 0. Any other stored
        ' value falls to 1.
        Select Case xBox(xBoxNum).Sort
            Case 0 : xBox(xBoxNum).Sort = 2
            Case 1 : xBox(xBoxNum).Sort = 0
            Case 2 : xBox(xBoxNum).Sort = 3
            Case Else : xBox(xBoxNum).Sort = 1
        End Select
        SetSortBtnTxt()
        FileListReselect()

    End Sub

    Private Sub SetSortBtnTxt()

        Select Case xBox(xBoxNum).Sort
            Case 0 : Bt_Sort.Text = "ABC"
            Case 2 : Bt_Sort.Text = "ZYX"
            Case 3 : Bt_Sort.Text = ".Ext"
            Case Else : Bt_Sort.Text = "DATE"
        End Select

    End Sub


    Private Sub TextBoxFileName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextFN.KeyPress
        ' Enter is swallowed and moves the caret to the start of the body text.
        If e.KeyChar = vbCr Then
            e.Handled = True
            TextBox.Select()
            TextBox.SelectionStart = 0
            TextBox.SelectionLength = 0
        End If
    End Sub

    Private Sub TextFN_KeyDown(sender As Object, e As KeyEventArgs) Handles TextFN.KeyDown
        ' Ctrl plus the OemPipe key puts 🔐 into the file name. Modified is set by hand because the
        ' text was changed by code.
        If e.KeyCode = Keys.OemPipe AndAlso (e.Modifiers And Keys.Control) = Keys.Control Then
            TextFN.SelectedText = "🔐"           '選択範囲を書き換える
            TextFN.Modified = True
        End If
    End Sub

    Private Sub TextBoxFileName_leave(sender As Object, e As EventArgs) Handles TextFN.Leave
        ' The name change is checked before the leave time is recorded.
        CheckFileNameChanged()
        xLeaveFNTime = Date.Now
    End Sub

    Private Sub TextBox_ModifiedChanged(sender As Object, e As EventArgs) Handles TextBox.ModifiedChanged
        If TextBox.Modified Then
            Bt_Save.BackColor = Color.MistyRose
            Bt_Rew.BackColor = Color.MistyRose
            Bt_Rew.Text = "9"
        Else
            ' Only the save button colour is reset here. The rewind button keeps its marked state.
            Bt_Save.BackColor = MyColor.Save
        End If
    End Sub
    Private Sub 新規メモ作成_Click(sender As Object, e As EventArgs) Handles 新規メモMI.Click
        NewStick()
        Align(Me)
    End Sub


    Private Sub Bt_Left_Click(sender As Object, e As EventArgs) Handles Bt_Left.Click
        LeftFold()
    End Sub
    Private Sub LeftFold()

        Dim FX As Integer, d As Integer

        ' The editor's left edge snaps to the left edges of BOX(0), BOX(3), Bt_Right, BOX(4) and
        ' BOX(5). LeftFold moves it one stop left and widens the editor, the name box and the
        ' browser by the gap. An edge at none of these stops gives d = 0 and no change.
        Select Case TextBox.Location.X
            Case BOX(5).Location.X
                FX = BOX(4).Location.X
                d = BOX(5).Location.X - FX
            Case BOX(4).Location.X
                FX = Bt_Right.Location.X
                d = BOX(4).Location.X - FX
            Case Bt_Right.Location.X
                FX = BOX(3).Location.X
                d = Bt_Right.Location.X - FX
            Case BOX(3).Location.X
                FX = BOX(0).Location.X
                d = BOX(3).Location.X - FX
            Case Else
                d = 0
        End Select

        If d Then
            TextBox.Location = New Point(FX, TextBox.Location.Y)
            TextBox.Width += d
            TextFN.Location = New Point(FX, TextFN.Location.Y)
            TextFN.Width += d
            Web.Location = New Point(FX, Web.Location.Y)
            Web.Width += d
            ' The file list fills exactly the space left of the new editor edge.
            FileList.Width = FX
        End If

    End Sub

    Private Sub Bt_Right_Click(sender As Object, e As EventArgs) Handles Bt_Right.Click
        RightOpen()
    End Sub
    Private Sub RightOpen()

        Dim FX As Integer, d As Integer

        ' This is the mirror of LeftFold: the edge moves one stop right and the panes shrink by
        ' the same gap.
        Select Case TextBox.Location.X
            Case BOX(0).Location.X
                FX = BOX(3).Location.X
                d = FX - BOX(0).Location.X
            Case BOX(3).Location.X
                FX = Bt_Right.Location.X
                d = FX - BOX(3).Location.X
            Case Bt_Right.Location.X
                FX = BOX(4).Location.X
                d = FX - Bt_Right.Location.X
            Case BOX(4).Location.X
                FX = BOX(5).Location.X
                d = FX - BOX(4).Location.X
            Case Else
                d = 0
        End Select

        If d Then
            TextBox.Location = New Point(FX, TextBox.Location.Y)
            TextBox.Width -= d
            TextFN.Location = New Point(FX, TextFN.Location.Y)
            TextFN.Width -= d
            Web.Location = New Point(FX, Web.Location.Y)
            Web.Width -= d
            FileList.Width = FX
        End If

    End Sub

    Private Sub 自動起動ON_Click(sender As Object, e As EventArgs) Handles 自動起動ON.Click
        自動起動ON.Checked = 自動起動_Click()
    End Sub

    Private Sub 自動起動OFF_Click(sender As Object, e As EventArgs) Handles 自動起動OFF.Click
        自動起動OFF.Checked = 自動起動_Click()
    End Sub

    Private Function 自動起動_Click() As Boolean

        ' Toggles the autorun value. A missing value is created and True is returned. An existing
        ' one is deleted and False is returned. The ON and OFF menu items both call this toggle
        ' and show its result as their check mark.
        If My.Computer.Registry.GetValue(xRegAutoRun, "garnetro", Nothing) = Nothing Then
            Dim RP As String = """" & Application.ExecutablePath & """"
            ' The data folder is passed as a quoted argument only when it is neither the program
            ' folder nor Documents\garnetro. An example value is "C:\App\garnetro.exe" "D:\Notes".
            If Not xMyPath = My.Application.Info.DirectoryPath.TrimEnd("\"c) And Not xMyPath = xMyDoc & "\garnetro" Then
                RP = RP & " """ & xMyPath & """"
            End If
            My.Computer.Registry.SetValue(xRegAutoRun, "garnetro", RP)
            Return True
        Else
            With Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                .DeleteValue("garnetro", False)
                .Close()
            End With
            Return False
        End If

    End Function

    Private Function TB_Transparent_1st() As Integer
        ' Returns the value it read. When that value is 2 it is set to 0 for now, and
        ' TB_Transparent_Set puts 2 back after waiting t ms.
        Dim TB_Reg As Integer = My.Computer.Registry.GetValue(xRegTaskBar, "EnableTransparency", Nothing)
        If TB_Reg = 2 Then RegSetTaskBar(0)
        Return TB_Reg
    End Function
    Private Sub TB_Transparent_Set(ByVal tbReg As Integer, ByVal t As Integer)
        If tbReg = 2 Then
            Threading.Thread.Sleep(t)
            RegSetTaskBar(2)
            タスクバー透明化MI.Checked = True
        Else
            タスクバー透明化MI.Checked = False
        End If
    End Sub


    Private Sub TB透明化_Click(sender As Object, e As EventArgs) Handles タスクバー透明化MI.Click
        If タスクバー透明化MI.Checked Then
            タスクバー透明化MI.Checked = False
            RegSetTaskBar(0)
        Else
            タスクバー透明化MI.Checked = True
            ' When switching on from a stored value of 1, the value is first set to 0 with a 500
            ' ms pause before 2 is written.
            If My.Computer.Registry.GetValue(xRegTaskBar, "EnableTransparency", Nothing) = 1 Then
                '解除中からの場合
                RegSetTaskBar(0) : Threading.Thread.Sleep(500)
            End If
            RegSetTaskBar(2)
        End If
        Threading.Thread.Sleep(250)
        ' After a 250 ms pause, "%" sends a lone Alt key press.
        SendKeys.Send("%")
    End Sub

End Class
End Namespace
