' Handles the main form's file-box navigation, file search and memo-plane switching. It also
' handles Wake-on-LAN sending, panel folding, and the autorun and taskbar-transparency registry
' toggles. xBoxNum picks the current xBox entry, and a negative value means no box is selected, so
' most handlers check it first. Search reads the shown file through TextBox or WebBrowser, using
' WaitWWWComplete to let the browser finish loading, and then moves the FileListBox selection to
' the next candidate. Every memo-plane change closes the editors and saves before Plane is
' changed, then clears and re-reads through MemoSet_ReadDisp, with the Prev/Next buttons disabled
' in between.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Threading
Imports System.ComponentModel
Imports Microsoft.Win32

Namespace Jalviria
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the folder chosen from the subfolder menu in the current box, then rebuilds the list
    ''' with BoxFileListDisp.
    ''' </summary>
    Private Sub MIDir_Click(sender As Object, e As EventArgs)

        ' The index comes from the menu item's name after "SubDir" is removed, so "SubDir3" gives
        ' 3; any name not of that form makes Integer.Parse throw.
        Dim c As Integer = Integer.Parse(CType(sender, ToolStripMenuItem).Name.Replace("SubDir", ""))


        ' Only entry 0 can be the ".." item; any other entry, or entry 0 with other text, goes
        ' down into the folder named by its text.
        If c = 0 AndAlso MIDir(c).Text = ".." Then
            ' Going up cuts the path at its last backslash, so "C:\a\b" becomes "C:\a".
            xBox(xBoxNum).Path = Strings.Left(xBox(xBoxNum).Path, xBox(xBoxNum).Path.LastIndexOf("\"))
        Else
            xBox(xBoxNum).Path = xBox(xBoxNum).Path & "\" & MIDir(c).Text
        End If

        BoxFileListDisp()

    End Sub

    ''' <summary>
    ''' Tells whether a subfolder menu would have any entry to offer for the current box.
    ''' </summary>
    Private Function DispSubDir() As Boolean

        Dim xDIR() As String

        ' Below the top folder ".." is always offered, so True. At the top, folders whose path
        ' ends in ".files" or "_files" are ignored; False means no other subfolder exists.
        If xBox(xBoxNum).Path <> xBox(xBoxNum).TopDir Then
            Return True
        Else
            ' Directory.GetDirectories throws if the top folder no longer exists.
            xDIR = Directory.GetDirectories(xBox(xBoxNum).Path)
            For Each wD In xDIR
                If Not IsResourceFolder(wD) Then
                    Return True
                End If
            Next

            Return False
        End If

    End Function

    ''' <summary>
    ''' Treats xRun(i) as "MAC[,IP]" and sends a Wake-on-LAN packet. False means the entry is not a
    ''' MAC line and is left to the caller. True means it was handled: sent, failed to send, or
    ''' rejected as an invalid MAC.
    ''' </summary>
    Private Function SendMagicPacket(ByVal i As Integer) As Boolean

        ' 102 bytes: six 0xFF bytes followed by sixteen copies of the six-byte MAC.
        Dim mPacket(101) As Byte
        Dim mac As String
        Dim ip As String

        Dim c As Integer
        Dim j As Integer

        Dim parts() As String = xRun(i).Split(","c)
        mac = parts(0).Trim.ToUpper
        ' Only the 17-character form "AA:BB:CC:DD:EE:FF" is accepted; the length test also makes
        ' the unanchored pattern below cover the whole string.
        If 17 <> mac.Length Then
            Return False
        End If
        If Not Regex.Match(mac, "[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]:[0-9A-F][0-9A-F]").Success Then
            ' Here the whole entry is tested, not just the first field. If it only has the colon
            ' shape, as in "GG:11:22:33:44:55", it is reported as invalid and counts as handled.
            If Regex.Match(xRun(i), "..:..:..:..:..:..").Success Then
                MsgBox("MACアドレスが無効です！")
                Return True
            Else
                Return False
            End If
        End If
        ip = ""
        If parts.Count > 1 Then
            ip = parts(1).Trim
        End If
        ' With no IP given, the packet goes to the limited broadcast address.
        If ip = "" Then ip = "255.255.255.255"

        ' Magic Packet FFh*6 + (MAC6Byte)*16
        For c = 0 To 5
            mPacket(c) = &HFF
        Next
        Dim result(5) As Byte
        Dim mArr() As String = mac.Split(":"c)
        For c = 0 To 5
            ' Each pair is read as hex, so "1A" gives 26.
            result(c) = Convert.ToByte(mArr(c), 16)
        Next
        For c = 0 To 15
            For j = 0 To 5
                ' Copy c, byte j lands at 6 + 6c + j; for c = 2 and j = 1 that is index 19.
                mPacket(6 + (6 * c) + j) = result(j)
            Next
        Next

        Dim udpClient As New UdpClient()
        ' Needed so that sending to a broadcast address is allowed.
        udpClient.EnableBroadcast = True

        Try
            ' Send
            udpClient.Send(mPacket, mPacket.Length, ip, 9)
            ' Shows the target and the MAC as hex without dashes, for example "001A2B3C4D5E".
            MessageBox.Show("IP=" & ip & vbLf & "MP=FFFFFFFFFFFF " & BitConverter.ToString(result).[Replace]("-", "") & "x16", "Wake On Lan", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MsgBox("送信に失敗しました！")
        End Try

        ' Reached after both a successful and a failed send, because the send error is caught.
        udpClient.Dispose()

        Return True

    End Function


    ''' <summary>
    ''' Resets every box button to the fixed green, then gives the current box its own OnColor; with
    ''' no box selected, none is highlighted.
    ''' </summary>
    Private Sub ButtonBoxBackColor()

        Dim c As Integer

        For c = 0 To BOX_MAX - 1
            BOX(c).BackColor = Color.FromArgb(184, 255, 192)
        Next
        If Not xBoxNum < 0 Then BOX(xBoxNum).BackColor = xBox(xBoxNum).OnColor

    End Sub


    ''' <summary>
    ''' Cycles ABC → DATE_ESC → ZYX → ABC; any other stored mode restarts at ABC. The list is then
    ''' rebuilt in the new order.
    ''' </summary>
    Private Sub Btn_Sort_Click(sender As Object, e As EventArgs) Handles Bt_Sort.Click

        If xBoxNum < 0 Then Exit Sub

        Select Case xBox(xBoxNum).Sort
            Case SortMode.ABC
                xBox(xBoxNum).Sort = SortMode.DATE_ESC
            Case SortMode.DATE_ESC
                xBox(xBoxNum).Sort = SortMode.ZYX
            Case Else
                xBox(xBoxNum).Sort = SortMode.ABC
        End Select

        SetSortBtnTxt()

        FileListReselect()

    End Sub

    Private Sub SetSortBtnTxt()

        ' Any mode other than ABC or ZYX shows "DATE". xBoxNum must not be negative here, because
        ' it indexes xBox.
        Select Case xBox(xBoxNum).Sort
            Case SortMode.ABC
                Bt_Sort.Text = "ABC"
            Case SortMode.ZYX
                Bt_Sort.Text = "ZYX"
            Case Else
                Bt_Sort.Text = "DATE"
        End Select

    End Sub

    Private Sub TextBoxFileName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxFN.KeyPress

        ' Enter in the file-name box is swallowed and moves focus to the text area with the caret
        ' at the start. That focus move also raises Leave, which runs the name check below.
        If e.KeyChar = vbCr Then
            e.Handled = True
            TextBox.Select()
            TextBox.SelectionStart = 0
            TextBox.SelectionLength = 0
        End If

    End Sub

    ''' <summary>
    ''' Any exit from the file-name box, by Enter or by clicking elsewhere, runs
    ''' CheckFileNameChanged.
    ''' </summary>
    Private Sub TextBoxFileName_leave(sender As Object, e As EventArgs) Handles TextBoxFN.Leave

        CheckFileNameChanged()

    End Sub

    Private Sub TextBoxWindow_ModifiedChanged(sender As Object, e As EventArgs) Handles TextBox.ModifiedChanged
        ' Tints Save and ReLoad while the text has unsaved edits, and restores both to the same
        ' green once Modified is cleared.
        If TextBox.Modified Then
            Bt_Save.BackColor = Color.MistyRose
            Bt_ReLoad.BackColor = Color.MistyRose
        Else
            Bt_Save.BackColor = Color.FromArgb(150, 255, 220)
            Bt_ReLoad.BackColor = Bt_Save.BackColor
        End If
    End Sub

    Private Sub 新規メモ作成_Click(sender As Object, e As EventArgs) Handles 新規メモMI.Click
        Memo.NewStick()
        Memo.AlignOnMemoScreen(Me, False)
    End Sub

    Private Sub Btn_Left_Click(sender As Object, e As EventArgs) Handles Bt_Left.Click
        LeftFold()
    End Sub

    ''' <summary>
    ''' Moves the left edge of the text, file-name and browser panes one step left along the BOX
    ''' button positions: 5→4, 4→3, 3→0. The panes widen by the gap, and the list box shrinks to the
    ''' new edge.
    ''' </summary>
    Private Sub LeftFold()

        Dim V1 As Integer
        Dim dV As Integer

        ' Matching is by exact X equality against the TextBox edge, so all three panes must share
        ' that edge. At BOX(0), or at any other X, nothing changes.
        Select Case TextBox.Location.X
            Case BOX(5).Location.X
                V1 = BOX(4).Location.X
                dV = BOX(5).Location.X - BOX(4).Location.X
            Case BOX(4).Location.X
                V1 = BOX(3).Location.X
                dV = BOX(4).Location.X - BOX(3).Location.X
            Case BOX(3).Location.X
                V1 = BOX(0).Location.X
                ' Example: with BOX(3) at 300 and BOX(0) at 100, the panes move to 100 and grow by
                ' 200, and FileListBox becomes 100 wide.
                dV = BOX(3).Location.X - BOX(0).Location.X
            Case Else
                dV = 0
        End Select

        If dV = 0 Then Exit Sub

        TextBox.Location = New Point(V1, TextBox.Location.Y)
        TextBox.Width += dV
        TextBoxFN.Location = New Point(V1, TextBoxFN.Location.Y)
        TextBoxFN.Width += dV
        WebBrowser.Location = New Point(V1, WebBrowser.Location.Y)
        WebBrowser.Width += dV

        FileListBox.Width = V1

    End Sub

    Private Sub Btn_Right_Click(sender As Object, e As EventArgs) Handles Bt_Right.Click
        RightOpen()
    End Sub

    ''' <summary>
    ''' Reverses LeftFold one step (0→3, 3→4, 4→5): the panes move right and narrow by the gap, and
    ''' the list box widens to the new edge.
    ''' </summary>
    Private Sub RightOpen()

        Dim V1 As Integer
        Dim dV As Integer

        Select Case TextBox.Location.X
            Case BOX(4).Location.X
                V1 = BOX(5).Location.X
                dV = BOX(5).Location.X - BOX(4).Location.X
            Case BOX(3).Location.X
                V1 = BOX(4).Location.X
                dV = BOX(4).Location.X - BOX(3).Location.X
            Case BOX(0).Location.X
                V1 = BOX(3).Location.X
                dV = BOX(3).Location.X - BOX(0).Location.X
            Case Else
                dV = 0
        End Select

        If dV = 0 Then Exit Sub

        TextBox.Location = New Point(V1, TextBox.Location.Y)
        TextBox.Width -= dV
        TextBoxFN.Location = New Point(V1, TextBoxFN.Location.Y)
        TextBoxFN.Width -= dV
        WebBrowser.Location = New Point(V1, WebBrowser.Location.Y)
        WebBrowser.Width -= dV

        FileListBox.Width = V1

    End Sub

    ''' <summary>
    ''' Each menu item shows the new autorun state returned after toggling.
    ''' </summary>
    Private Sub 自動起動ON_Click(sender As Object, e As EventArgs) Handles 自動起動ON.Click
        自動起動ON.Checked = 自動起動_Click()
    End Sub


    Private Sub 自動起動OFF_Click(sender As Object, e As EventArgs) Handles 自動起動OFF.Click
        自動起動OFF.Checked = 自動起動_Click()
    End Sub

    Private Function 自動起動_Click() As Boolean

        Dim r As RegistryKey

        ' Whether the "garnetro" value exists decides the direction. If it is missing, it is added
        ' with this executable's path; if present, it is deleted. The result is the new state.
        If My.Computer.Registry.GetValue(xRegAutoRun, "garnetro", Nothing) = Nothing Then
            My.Computer.Registry.SetValue(xRegAutoRun, "garnetro", Application.ExecutablePath)
            Return True
        Else
            ' Removal opens the current user's Run key with write access. DeleteValue with False
            ' does not throw when the value is already gone.
            r = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            r.DeleteValue("garnetro", False)
            r.Close()
            Return False
        End If

    End Function

    Private Sub TB透明化_Click(sender As Object, e As EventArgs) Handles タスクバー透明化MI.Click
        ' Unchecking writes 0. Checking first drops a stored 1 to 0 and waits 500 ms before
        ' writing 2, so the value always passes through 0 on its way to 2.
        If タスクバー透明化MI.Checked Then
            タスクバー透明化MI.Checked = False
            My.Computer.Registry.SetValue(xRegTaskBar, "EnableTransparency", 0, RegistryValueKind.DWord)
        Else
            タスクバー透明化MI.Checked = True
            If My.Computer.Registry.GetValue(xRegTaskBar, "EnableTransparency", Nothing) = 1 Then
                My.Computer.Registry.SetValue(xRegTaskBar, "EnableTransparency", 0, RegistryValueKind.DWord)
                Thread.Sleep(500)
            End If
            My.Computer.Registry.SetValue(xRegTaskBar, "EnableTransparency", 2, RegistryValueKind.DWord)
        End If
        ' After either write, waits 250 ms and then sends a single Alt keystroke.
        Thread.Sleep(250)
        SendKeys.Send("%")

    End Sub


    Private Sub FileListBox_DragOver(sender As Object, e As DragEventArgs) Handles FileListBox.DragOver

        ' Drops are refused when no box is selected or the box is encrypted.
        Select Case xBoxNum
            Case < 0
                e.Effect = DragDropEffects.None
                Return
            Case Else
                If xBox(xBoxNum).Crypt Then
                    e.Effect = DragDropEffects.None
                    Return
                End If
        End Select


        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' KeyState bit 8 is the Ctrl key: with Ctrl the drop copies, otherwise it moves. Only
            ' file drops are accepted.
            Select Case e.KeyState And 8
                Case 8
                    e.Effect = DragDropEffects.Copy
                Case Else
                    e.Effect = DragDropEffects.Move
            End Select
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub


    Private Sub FileListBox_DragDrop(sender As Object, e As DragEventArgs) Handles FileListBox.DragDrop

        Dim ListItemFileName As String
        Dim rFile() As String
        Dim DragCopyMode As Boolean

        ' Besides the checks done in DragOver, a box with no folder path also ignores the drop.
        Select Case xBoxNum
            Case < 0
                Exit Sub
            Case Else
                If xBox(xBoxNum).Crypt OrElse xBox(xBoxNum).Path = "" Then
                    Exit Sub
                End If
        End Select

        Select Case e.KeyState And 8
            Case 8
                DragCopyMode = True
            Case Else
                DragCopyMode = False
        End Select

        ' Each entry is the full path of one dropped item.
        rFile = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        For Each DropPath As String In rFile

            Dim DropFile As New FileInfo(DropPath)
            ' The target keeps the dropped item's name inside the current box folder.
            ListItemFileName = xBox(xBoxNum).Path & "\" & DropFile.Name

            ' A name clash skips only that item; the rest of the drop goes on.
            If File.Exists(ListItemFileName) Then
                MsgBox("同名のファイルがあります！")
                Continue For
            End If

            Try
                If DragCopyMode Then
                    File.Copy(DropPath, ListItemFileName)
                Else
                    File.Move(DropPath, ListItemFileName)
                End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' A folder, or a file that cannot be read, is reported and the rest go on.
                MsgBox("失敗した！失敗した！" & vbLf & DropPath)
            End Try
        Next

        ' Rebuilds the list once after all items, whether they succeeded or failed.
        FileListReselect()

    End Sub

    ''' <summary>
    ''' Shows the Credit text in a dialog whose caption is built from the pieces in ファイル.
    ''' </summary>
    Private Sub Ver情報_Click(sender As Object, e As EventArgs) Handles Ver情報MI.Click

        Dim X As String = Credit()
        Dim ファイル(2) As String
        ファイル(0) = "ジョン"
        ファイル(1) = "フト"
        ファイル(2) = "布禁"

        If VersionCheck(X) Then
            MessageBox.Show(X, "バー" & ファイル(0) & "情報")
        Else
            ' When VersionCheck fails, Singleline lets "." cross line breaks, so everything from
            ' the first newline to the end is replaced. "A\nB\nC" becomes "A", two line feeds and
            ' the notice built from the pieces.
            MessageBox.Show(Regex.Replace(X, "\n.*$", vbLf & vbLf & "本ソ" & ファイル(1) & "は再配" & ファイル(2) & "止です。", RegexOptions.Singleline), "バー" & ファイル(0) & "情報")
        End If

    End Sub


    Private Sub TextBox_Word_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxFind.KeyPress

        ' Enter in the search box runs the search and is swallowed.
        If e.KeyChar = vbCr Then
            e.Handled = True
            Search()
        End If

    End Sub


    Private Sub Btn_Search_Click(sender As Object, e As EventArgs) Handles Bt_Search.Click

        Search()

    End Sub


    ''' <summary>
    ''' Finds the next match for the TextBoxFind pattern. It first searches the shown target file
    ''' from its current selection, then the list entries after the selected one. It stops at the
    ''' first hit and reports when the box's end is reached.
    ''' </summary>
    Private Sub Search()

        Dim R_Ext As String

        ' An empty pattern or no box stops the search, and a box without a path falls through the
        ' empty Case, so nothing runs.
        If TextBoxFind.Text = "" Then Exit Sub

        If xBoxNum < 0 Then Exit Sub
        Select Case xBox(xBoxNum).Path
            Case ""
            Case Else


                If xTarget.File <> "" Then

                    R_Ext = xTarget.ExtLow

                    ' xSearched is set by an HTML-mode search. Navigating back and then forward
                    ' before waiting reloads the browser page before searching again.
                    If xSearched Then

                        WebBrowser.GoBack()
                        WebBrowser.GoForward()
                        WaitWWWComplete()

                    End If

                    If xHtmlSearch Then
                        Select Case R_Ext
                            Case ".htm", ".html", ".mht", ".mhtml"
                                ' An HTML target already searched is not searched again; the
                                ' search moves straight on to the list so repeated searches
                                ' advance.
                                If xSearched Then GoTo ListSearch
                                If Not WebBrowser.Visible Then
                                    TargetFileDisplay()
                                    WaitWWWComplete()
                                End If
                                If SearchTargetFile(True) Then Exit Sub
                                GoTo ListSearch
                        End Select
                    End If

                    ' While the browser is showing, the target is shown again with xInSearch
                    ' raised before its text is searched.
                    If WebBrowser.Visible Then
                        xInSearch = True
                        TargetFileDisplay()
                        xInSearch = False
                        Application.DoEvents()
                    End If

                    If SearchTargetFile(False) Then
                        Exit Sub
                    End If

                End If

ListSearch:
                ' With no selection, SelectedIndex is -1, so the walk starts at the first item.
                For ListIndex = FileListBox.SelectedIndex + 1 To FileListBox.Items.Count - 1
                    ' The extension is lowercased so ".JPG" matches the skip list below.
                    R_Ext = Path.GetExtension(CStr(FileListBox.Items(ListIndex))).ToLower
                    Select Case R_Ext
                        ' These empty cases skip image, audio, video, document, flash and
                        ' executable/archive entries.
                        Case ".jpg", ".png", ".gif", ".bmp", ".jpeg", ".jfif"
                        Case ".wav", ".mp3", ".m4a", ".aac", ".flac"
                        Case ".mp4", ".ts", ".m2ts", ".webm", ".wmv", ".avi", ".mov", ".flv", ".mpg", ".mkv", ".divx"
                        Case ".pdf", ".xps"
                        Case ".swf"
                        Case ".exe", ".zip", ".lnk", ".iso"

                        Case Else
                            If xHtmlSearch Then
                                Select Case R_Ext
                                    Case ".htm", ".html", ".mht", ".mhtml"
                                        ' Selecting the item displays it, and WaitWWWComplete lets
                                        ' the page load before its HTML is searched.
                                        FileListBox.SelectedIndex = ListIndex
                                        WaitWWWComplete()
                                        If SearchTargetFile(True) Then
                                            Activate()
                                            WebBrowser.Focus()
                                            ' On a hit, the browser's own find is opened with
                                            ' Ctrl+F and the pattern is typed into it.
                                            SendKeys.Send("^f")
                                            ' SendKeys treats + ^ % ~ ( ) { } [ ] as key codes, so
                                            ' each is wrapped in braces to be typed literally.
                                            SendKeys.Send(Regex.Replace(TextBoxFind.Text, "[+^%~(){}\[\]]", "{$0}"))
                                            Exit Sub
                                        End If
                                        Continue For
                                End Select
                            End If

                            Select Case R_Ext
                                Case ".mht", ".mhtml"
                                    ' Outside HTML mode, MHT files are skipped.
                                    Continue For
                            End Select

                            ' Selecting the item with xInSearch raised displays its text.
                            ' WaitForInterrupt(0) runs before the text search.
                            xInSearch = True
                            FileListBox.SelectedIndex = ListIndex
                            WaitForInterrupt(0)
                            xInSearch = False
                            If SearchTargetFile(False) Then
                                Exit Sub
                            End If
                    End Select
                Next

                MsgBox("BOXの最後まで検索しました。")

        End Select

    End Sub


    ''' <summary>
    ''' Searches the shown content with TextBoxFind.Text as a case-insensitive multiline regex; True
    ''' means the caller should stop.
    ''' </summary>
    Private Function SearchTargetFile(HtmlMode As Boolean) As Boolean

        Dim FileText As String
        Dim matchs As MatchCollection
        Dim ts As Integer

        Try
            Dim rgx As New Regex(TextBoxFind.Text, RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        Catch ex As ArgumentException
            MsgBox("正規表現の書式エラー")
            ' An invalid pattern returns True so the caller does not keep searching with it.
            Return True
        End Try

        Dim rc As New Regex(TextBoxFind.Text, RegexOptions.IgnoreCase Or RegexOptions.Multiline)


        If HtmlMode Then
            ' HTML mode searches the body's OuterHtml, so tags and attributes can match as well as
            ' visible text.
            FileText = WebBrowser.Document.Body.OuterHtml
        Else
            FileText = TextBox.Text
        End If

        matchs = rc.Matches(FileText)

        If HtmlMode Then
            ' Marks the page as searched and only reports whether any match exists; nothing is
            ' selected.
            xSearched = True
            If matchs.Count > 0 Then Return True Else Return False
        End If

        ' Searching resumes after the current selection. With the selection at 10 and length 5, ts
        ' is 15: a match at 12 is passed over and a match at 15 is selected, so repeated searches
        ' advance.
        ts = TextBox.SelectionStart + TextBox.SelectionLength
        For Each Matched As Match In matchs
            If Matched.Index >= ts Then
                TextBox.Select()
                TextBox.SelectionStart = Matched.Index
                TextBox.SelectionLength = Matched.Length
                TextBox.ScrollToCaret()
                Return True
            End If
        Next

        Return False

    End Function


    ''' <summary>
    ''' Polls the browser up to 1001 times, pumping messages and sleeping 10 ms between polls, about
    ''' ten seconds in all. On timeout it stops loading and returns False.
    ''' </summary>
    Private Function WaitWWWComplete() As Boolean

        Dim i As Integer

        For i = 0 To 1000
            Application.DoEvents()
            If Not WebBrowser.IsBusy Then
                Return True
            End If
            WaitForInterrupt(10)
        Next

        WebBrowser.Stop()
        Return False

    End Function

    Private Sub 強制整列_Click(sender As Object, e As EventArgs) Handles 強制整列MI.Click
        Memo.Align(Me, True)
    End Sub

    Private Sub メモ切替_Click(sender As Object, e As EventArgs) Handles メモ切替MI.Click

        ' Ctrl is tested first, so Ctrl+Shift jumps to the first plane; Shift alone goes back, and
        ' no modifier goes forward.
        If My.Computer.Keyboard.CtrlKeyDown Then
            MemoSet1st()
            Exit Sub
        End If

        If My.Computer.Keyboard.ShiftKeyDown Then
            MemoSetPrev()
            Exit Sub
        End If

        MemoSetNext()

    End Sub

    Private Sub Btn_MemoNext_Click(sender As Object, e As EventArgs) Handles Bt_Next.Click
        MemoSetNext()
    End Sub

    Private Sub Btn_MemoPrev_Click(sender As Object, e As EventArgs) Handles Bt_Prev.Click
        MemoSetPrev()
    End Sub

    ''' <summary>
    ''' Ignored while a memo read is in progress. The button toggles on both sides disable Prev/Next
    ''' during the switch and re-enable them afterwards.
    ''' </summary>
    Private Sub MemoSetNext()

        If Memo.xReadBusy Then Exit Sub
        ToggleMemoButton()

        Memo.CloseEditors()
        ' A failed save leaves the plane and the shown memos unchanged.
        If Memo.Save() Then

            ' With Max at 0 the plane stays at 0; otherwise Next only adds one here.
            If Memo.xMemo.Max = 0 Then
                Memo.xMemo.Plane = 0
            Else
                Memo.xMemo.Plane += 1
            End If

            Memo.ClearAll()
            MemoSet_ReadDisp()

        End If

        ToggleMemoButton()

    End Sub

    Private Sub MemoSetPrev()

        If Memo.xReadBusy Then Exit Sub
        ToggleMemoButton()

        ' Only moves back from planes above 0, but the buttons are still toggled twice, so they
        ' end up enabled either way.
        If 0 < Memo.xMemo.Plane Then

            Memo.CloseEditors()
            If Memo.Save() Then
                Memo.xMemo.Plane -= 1
                Memo.ClearAll()
                MemoSet_ReadDisp()
            End If

        End If

        ToggleMemoButton()

    End Sub


    Private Sub MemoSet1st()

        If Memo.xReadBusy Then Exit Sub
        ' Already at plane 0, nothing is saved or re-read.
        If Memo.xMemo.Plane <= 0 Then Exit Sub

        Memo.CloseEditors()
        If Memo.Save() Then
            ' The toggle pair is inside the successful-save branch, so the buttons are left as
            ' they were when the save fails.
            ToggleMemoButton()
            Memo.xMemo.Plane = 0
            Memo.ClearAll()
            MemoSet_ReadDisp()
            ToggleMemoButton()
        End If

    End Sub


    ''' <summary>
    ''' Reads the memos for the current plane at the form's current scaling, then updates the Prev
    ''' colour and the menu caption.
    ''' </summary>
    Private Sub MemoSet_ReadDisp()

        Memo.Read(CurrentAutoScaleDimensions)

        If Memo.xMemo.Plane = 0 Then
            Bt_Prev.BackColor = Color.White
            メモ切替MI.Text = "メモ切替"
        Else
            Bt_Prev.BackColor = Color.LavenderBlush
            ' Plane 3 shows "メモ(3)切替" when Max is 0 and "メモ 3 切替" otherwise.
            Select Case Memo.xMemo.Max
                Case 0
                    メモ切替MI.Text = "メモ" & "(" & Memo.xMemo.Plane.ToString & ")" & "切替"
                Case Else
                    メモ切替MI.Text = "メモ" & " " & Memo.xMemo.Plane.ToString & " " & "切替"
            End Select
        End If

        ' xAdjustHiDef is raised only around this one alignment.
        Memo.xAdjustHiDef = True
        Memo.AlignOnMemoScreen(Me, False)
        Memo.xAdjustHiDef = False
        メモ非表示MI.Checked = False

    End Sub


    ''' <summary>
    ''' Inverts the buttons' state instead of setting it, so calls must come in pairs to restore it.
    ''' </summary>
    Private Sub ToggleMemoButton()

        Bt_Prev.Enabled = Not Bt_Prev.Enabled
        Bt_Next.Enabled = Not Bt_Next.Enabled

    End Sub


    ''' <summary>
    ''' Sleeps s milliseconds only when s is positive, then flips Memo.xDummy, so each call changes
    ''' it even when s is 0.
    ''' </summary>
    Private Sub WaitForInterrupt(s As Integer)

        If s > 0 Then
            Thread.Sleep(s)
        End If

        If Memo.xDummy Then
            Memo.xDummy = False
        Else
            Memo.xDummy = True
        End If

    End Sub

    Private Sub 整列停止_Click(sender As Object, e As EventArgs) Handles 整列停止MI.Click

        ' Turning alignment back on realigns the memos at once; turning it off only sets the flag.
        If Memo.xAutoAdjustDisable Then
            Memo.xAutoAdjustDisable = False
            整列停止MI.Checked = False
            Memo.AlignOnMemoScreen(Me, False)
        Else
            Memo.xAutoAdjustDisable = True
            整列停止MI.Checked = True
        End If

    End Sub

    Private Sub メモ帳を開く_Click(sender As Object, e As EventArgs) Handles エディタMI.Click
        Memo.FileExecute(xEditor)
    End Sub

    Private Sub ファイルを実行_Click(sender As Object, e As EventArgs) Handles ファイル実行MI.Click
        Memo.FileExecute(xTarget.File)
    End Sub


    Private Sub TitleDisp()

        ' With no target the plain title is shown; otherwise the title shows either the full path
        ' or "DeskTopMemo - " plus the name.
        If xTarget.File = "" Then
            Text = "DeskTopMemo"
            Exit Sub
        End If

        If xFullPathTitle Then
            Text = xTarget.File
            Exit Sub
        End If

        Text = "DeskTopMemo - " & xTarget.Name

    End Sub

End Class

End Namespace
