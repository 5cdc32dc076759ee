' Partial part of the main form that handles dropping files into the current box folder, regex
' search through the selected file and then through the files after it in the list, switching
' between memo planes, and a set of menu commands. Search decides per file whether to search the
' rendered page or the text box, and calls SearchTargetFile, which returns True to stop (match
' shown or bad pattern) and False to go on. The search loop and Search_Click share Bt_Find's back
' color: red while a multi-file search runs, and any other color stops it. The memo plane commands
' share xMemo, xMemoForm and xMemoAtr: they save, close the current plane's memo forms, then read
' and show the new plane.
Option Explicit On
Imports System.Collections
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Media
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Forms
Imports 履歴選択
Imports System.Xml.Linq
Imports ファイルList操作.FileListBox
Imports System.Threading
Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

#Region " ウィンドウ バックアップと復旧"
    Private Sub RegSetTaskBar(v As Integer)
        ' Writes EnableTransparency as a DWORD value under the key held in xRegTaskBar.
        My.Computer.Registry.SetValue(
            xRegTaskBar, "EnableTransparency", v, RegistryValueKind.DWord)
        'エクスプローラーやタスクバーの透明化を有効にする場合--v=2 |無効にする場合--v=0 
    End Sub

#End Region
#Region " イベント FileList D&D"
    Private Sub FileListBox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FileList.DragOver
        ' Dropping is refused when no box is selected or the selected box is Crypt.
        If xBoxNum < 0 OrElse xBox(xBoxNum).Crypt Then
            e.Effect = DragDropEffects.None : Exit Sub
        End If
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Bit value 8 in KeyState is the Ctrl key.
            If (e.KeyState And 8) = 8 Then
                'CTRLキーが押されていればコピー
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub FileListBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles FileList.DragDrop
        ' Unlike DragOver, this also requires the box to have a folder path, because every dropped
        ' file is placed directly inside it.
        If xBoxNum < 0 OrElse xBox(xBoxNum).Crypt OrElse xBox(xBoxNum).Path = "" Then Exit Sub
        Dim Flag As Boolean
        If (e.KeyState And 8) = 8 Then Flag = True Else Flag = False
        Dim files() As String = e.Data.GetData(DataFormats.FileDrop, False)
        For Each filename As String In files
            Dim FileInf As New FileInfo(filename)
            ' Only the file name is kept, so "C:\a\memo.txt" dropped on a box with Path "D:\box"
            ' targets "D:\box\memo.txt".
            Dim FileMove As String = xBox(xBoxNum).Path & "\" & FileInf.Name
            ' A name clash is reported and that file is skipped without overwriting, and the
            ' remaining files are still processed.
            If IO.File.Exists(FileMove) Then
                MsgBox("同名のファイルがあります！")
            Else
                Try
                    If Flag Then IO.File.Copy(filename, FileMove) Else IO.File.Move(filename, FileMove)
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                    ' A folder, or a file that cannot be read, is reported and the rest go on.
                    MsgBox("失敗した！失敗した！" & vbLf & filename)
                End Try
            End If
        Next
        ' Runs once after the whole batch rather than once per file.
        FileListReselect()
        xWatchFLB.LastCall = Now
    End Sub
#End Region
#Region " イベント Ver情報表示"
    Private Sub Ver情報_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Ver情報MI.Click
        Dim s As New VersionInfo With {
            .バージョン = Credit,
            .Name = {"ジョン", "フト", "布禁"}
        }

        ' On True the form is started through Task.Run on a thread-pool thread; on False only a
        ' message box is shown.
        If VersionCheck(s.バージョン) Then
            Task.Run(AddressOf s.Form起動)
        Else
            ' With Singleline, ".*" also matches newlines, so everything from the first line feed
            ' to the end is replaced: "A\nB\nC" becomes "A", two line feeds, then the notice built
            ' from the Name pieces.
            Dim s2 As String = Regex.Replace(s.バージョン, "\n.*$", vbLf & vbLf & "本ソ" & s.Name(1) & "は再配" & s.Name(2) & "止です。", RegexOptions.Singleline) ' 優先度最高！
            MessageBox.Show(s2, "バー" & s.Name(0) & "情報")
        End If
    End Sub
#End Region
#Region " イベント 検索"
    Private Sub TextBox_Word_KeyPress(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) _
    Handles FindBox.KeyPress
        ' Handled stops the Enter character from being processed by the text box itself.
        If e.KeyChar = vbCr Then
            e.Handled = True : Search_Click()
        End If
    End Sub
    Private Sub Search_Click() Handles Bt_Find.Click
        ' x検索中 blocks re-entry; a click during a running search skips Search and only resets the
        ' button color, which the loop in Search notices after DoEvents and treats as a cancel.
        If Not x検索中 Then
            ' Editing the search text clears xFindNext, so the "search next files?" prompt is
            ' shown again for the new text.
            If FindBox.Modified Then xFindNext = False
            x検索中 = True : Search() : x検索中 = False
            FindBox.Modified = False
        End If
        Bt_Find.BackColor = System.Drawing.Color.PaleTurquoise
    End Sub
    Private Sub Search()

        ' Holding Ctrl at the start skips the prompt and goes straight on to the following files.
        Dim KeyCtrl As Boolean = My.Computer.Keyboard.CtrlKeyDown

        If FindBox.Text = "" Then Exit Sub
        If xBoxNum < 0 OrElse xBox(xBoxNum).Path = "" Then Exit Sub

        ' When a page was already searched and the text has since changed, the browser goes back
        ' and forward through its history, waiting after each step, and the searched flag is
        ' cleared so the page is searched again.
        If xHtSearched AndAlso FindBox.Modified Then
            Web.GoBack()
            WaitWWWComplete()
            Web.GoForward() : WaitWWWComplete()
            xHtSearched = False
        End If

        Dim Ext As String
        If xTarget.File <> "" Then

            Ext = xTarget.ExtLow
            ' The page was searched for this same text already; answering No sets KeyCtrl, so the
            ' current page is not searched again and the loop over the next files starts without
            ' the second prompt.
            If xHtSearched AndAlso Not FindBox.Modified Then
                Dim n As DialogResult _
                = MessageBox.Show("もう一度このファイルから検索しますか？", "検索済",
                        MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2)
                If n = DialogResult.Yes Then
                    xHtSearched = False
                Else
                    KeyCtrl = True
                End If
            End If
            If Htm検索MI.Checked AndAlso (Ext = ".htm" OrElse Ext = ".html" OrElse Ext = ".mht" OrElse Ext = ".mhtml") Then
                If Not xHtSearched Then
                    If Not Web.Visible Then
                        ' The page must be shown and loaded before its body HTML can be read.
                        TargetFileDisplay() : WaitWWWComplete()
                    End If
                    If SearchTargetFile(True) Then Exit Sub
                End If
            Else
                '対象が文字なら
                If Web.Visible Then
                    ' xInSearch is set around the redisplay and cleared right after it, so the
                    ' file is shown as text before the text box is searched.
                    xInSearch = True
                    TargetFileDisplay() : xInSearch = False
                    Application.DoEvents()
                End If
                If SearchTargetFile(False) Then Exit Sub
            End If
        End If

        If Not KeyCtrl Then
            If Not xFindNext Then
                Dim n As DialogResult _
                = MessageBox.Show(
                                  "次のFILEも検索しますか？" & vbLf & vbLf &
                                  "検索中は他の操作をしないでください！" & vbLf &
                                  "検索は赤色の検索ボタンで中止できます。",
                                  "Not Found!!",
                                  MessageBoxButtons.YesNo,
                                  MessageBoxIcon.Exclamation,
                                  MessageBoxDefaultButton.Button1)
                If n = DialogResult.No Then Exit Sub
                xFindNext = True
            End If
        End If

        ' Red marks the search as running; the loop checks this color after each file.
        Bt_Find.BackColor = System.Drawing.Color.Red


        ' The scan starts at the item after the current selection and never wraps to the top of
        ' the list.
        For i As Integer = (FileList.SelectedIndex + 1) To FileList.Items.Count - 1
            Ext = Path.GetExtension(FileList.Items(i)).ToLower
            Select Case Ext
                ' These empty Case branches skip images, audio, video, documents and archives
                ' without selecting them.
                Case ".jpg", ".png", ".gif", ".bmp", ".jpeg", ".jfif", ".ico", ".webp"
                Case ".wav", ".wma", ".mp2", ".mp3", ".aac", ".m4a", ".adts", ".flac",
                 ".aif", ".aiff", ".mid", ".midi", ".ra", ".amr", ".ogg", ".wv", ".weba"
                Case ".avi", ".wmv", ".asf", ".mpg", ".mpeg", ".mov", ".mp4", ".m4v", ".3gp",
                    ".m2ts", ".ts", ".vob", ".iso", ".rm", ".flv", ".divx", ".mkv", ".webm"
                Case ".pdf", ".xps", ".swf"
                Case ".exe", ".zip"
                Case Else
                    If Htm検索MI.Checked AndAlso (Ext = ".htm" OrElse Ext = ".html" OrElse Ext = ".mht" OrElse Ext = ".mhtml") Then
                        FileList.SelectedIndex = i : WaitWWWComplete()
                        If SearchTargetFile(True) Then Exit Sub
                    ElseIf Ext <> ".mht" AndAlso Ext <> ".mhtml" Then
                        xInSearch = True
                        ' Selecting the item is what loads the file into the text box before
                        ' SearchTargetFile reads it.
                        FileList.SelectedIndex = i : WaitForInterrupt(0) : xInSearch = False
                        If SearchTargetFile(False) Then Exit Sub
                    End If
            End Select
            Application.DoEvents()
            If Bt_Find.BackColor <> Color.Red Then Exit For
        Next
        ' Still red means the end of the list was reached without a match or a cancel.
        If Bt_Find.BackColor = Color.Red Then
            Bt_Find.BackColor = System.Drawing.Color.PaleTurquoise
            MsgBox("BOXの最後まで検索しました。")
        End If

    End Sub
    Private Function SearchTargetFile(HtmlMode As Boolean) As Boolean
        Dim Reg As Regex
        Dim sTarget As String
        Try
            ' The pattern is compiled once inside Try so that an invalid pattern returns True,
            ' which makes the caller stop instead of moving on to other files.
            Reg = New Regex(FindBox.Text, RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        Catch ex As ArgumentException
            MsgBox("正規表現の書式エラー") : Return True
        End Try
        Reg = New Regex(FindBox.Text, RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        If HtmlMode Then
            sTarget = Web.Document.Body.OuterHtml
        Else
            sTarget = TextBox.Text
        End If
        Dim Match As MatchCollection = Reg.Matches(sTarget)

        If HtmlMode Then
            xHtSearched = True
            ' For a page, finding at least one match is enough: the browser's own find is then
            ' opened and typed into, so the highlighted hit comes from the browser and not from
            ' the regex.
            If Match.Count <= 0 Then Return False

            Activate() : Web.Select() : FindBox.Select() : Web.Select() ' 無いと発火しないよーん

            SendKeys.Send("^f")
            ' SendKeys treats + ^ % ~ ( ) { } [ ] as special, so each one is wrapped in braces:
            ' "a+b" is sent as "a{+}b".
            SendKeys.Send(Regex.Replace(FindBox.Text, "[+^%~(){}\[\]]", "{$0}"))
            Return True
        End If

        ' Only a match starting at or after the end of the current selection counts, so repeated
        ' searches step forward: with SelectionStart 10 and SelectionLength 3, EndNum is 13, and
        ' matches at 5 and 13 select the one at 13.
        Dim EndNum = TextBox.SelectionStart + TextBox.SelectionLength
        For i As Integer = 0 To Match.Count - 1
            If Match(i).Index >= EndNum Then
                TextBox.Select() : TextBox.SelectionStart = Match(i).Index : TextBox.SelectionLength = Match(i).Length
                TextBox.ScrollToCaret() : Return True
            End If
        Next
        ' No later match in this file returns False, so Search continues with the next file in the
        ' list.
        Return False
    End Function
    Private Function WaitWWWComplete() As Boolean
        Dim n As Integer = 0
        ' Polls up to 41 times with a 100 ms sleep between polls, about four seconds in all, then
        ' stops the browser and returns False.
        Do
            Application.DoEvents()
            If Not Web.IsBusy Then Return True
            WaitForInterrupt(100)
            n += 1
        Loop While n <= 40
        Web.Stop() : Return False ' 4秒たっても完了しない？
    End Function
#End Region
#Region " イベント メモボタン"
    Private Sub 強制整列_Click(sender As Object, e As EventArgs) Handles 強制整列MI.Click
        Align(Me, True, False)     ' Ztyleを無視して整列
    End Sub
    Private Sub メモ切替_Click(sender As Object, e As EventArgs) Handles メモ切替MI.Click
        Dim n As Integer = 0
        ' Ctrl returns to plane 0, Shift steps back one plane, and otherwise it steps forward.
        If Not My.Computer.Keyboard.CtrlKeyDown Then
            If My.Computer.Keyboard.ShiftKeyDown Then n = -1 Else n = 1
        End If
        MemoSetNext(n)
    End Sub
    Private Sub Bt_MemoNext_Click(sender As Object, e As EventArgs) Handles Bt_Next.Click
        MemoSetNext(1)
    End Sub
    Private Sub Bt_MemoPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Prev.Click
        MemoSetNext(-1)
    End Sub
    Private Sub MemoSetNext(n As Integer)

        If xReadBusy Then Exit Sub
        ' Plane 0 is the lowest plane: stepping back from it, or going to plane 0 while already
        ' there, does nothing.
        If n <= 0 AndAlso xMemo.Plane = 0 Then Exit Sub
        ' If saving the current plane fails, the plane number stays unchanged and nothing is
        ' closed.
        If Not MemoSave() Then Exit Sub

        Select Case n
            ' xMemo.Max is the memo count of the current plane, so stepping forward from an empty
            ' plane wraps to plane 0; for example plane 3 with no memos goes to plane 0.
            Case 1 : If xMemo.Max = 0 Then xMemo.Plane = 0 Else xMemo.Plane += 1
            Case -1 : xMemo.Plane -= 1
            Case 0 : xMemo.Plane = 0
        End Select

        Dim X As Control = ActiveControl
        ' The two ToggleMemoButton calls must stay paired, because each one inverts Enabled
        ' instead of setting it.
        ToggleMemoButton() ' ボタンロック
        For i As Integer = 0 To xMemo.Max - 1
            ' Pictures are cleared before the form closes, using the attributes of the plane being
            ' left.
            If xMemoAtr(i).ImgFlg Then ClearPicture(i)
            xMemoForm(i).ShowInTaskbar = False
            xMemoForm(i).Close() ' 閉じる
        Next
        MemoSet_ReadDisp() ' 必要な物に書き換えて
        ToggleMemoButton() ' ボタン解禁
        ' Focus goes back to the control that was active before the forms were closed.
        X.Select()
    End Sub
    Private Sub MemoSetSelect(x As Integer)

        ' Same steps as MemoSetNext, but it jumps to a given plane and does nothing when that
        ' plane is already shown.
        If xReadBusy OrElse x = xMemo.Plane OrElse Not MemoSave() Then Exit Sub
        xMemo.Plane = x

        Dim y As Control = ActiveControl
        ToggleMemoButton() ' ボタンロック
        For n As Integer = 0 To xMemo.Max - 1
            If xMemoAtr(n).ImgFlg Then ClearPicture(n)
            xMemoForm(n).ShowInTaskbar = False
            xMemoForm(n).Close() ' 閉じる
        Next
        MemoSet_ReadDisp() ' 必要な物に書き換えて
        ToggleMemoButton() ' ボタン解禁
    End Sub
    Private Sub MemoSet_ReadDisp()
        ' Reads the memos of xMemo.Plane and refreshes xMemo.Max, which the menu text below uses.
        MemoRead(Me.CurrentAutoScaleDimensions) ' メモ読み込んで。
        If xMemo.Plane = 0 Then ' ボタン
            Bt_Prev.ForeColor = Color.DarkGray
            Bt_設定.SendToBack() : Bt_Next.SendToBack() : Bt_あ.SendToBack() : Bt_ぁ.SendToBack() : NumTAB.SendToBack()
            Bt_Prev.SendToBack() : メモ切替MI.Text = "メモ切替"
        Else
            Bt_Prev.ForeColor = Color.Black : Bt_Prev.SendToBack()
            Bt_設定.SendToBack() : Bt_Next.SendToBack() : Bt_あ.SendToBack() : Bt_ぁ.SendToBack() : NumTAB.SendToBack()
            メモ切替MI.Text = "メモ切替 (" & xMemo.Plane.ToString & ")"
            ' Shows "*new" when the chosen plane has no memos yet.
            If xMemo.Max = 0 Then メモ切替MI.Text &= "*new"
        End If
        Align(Me)
        メモ非表示MI.Checked = False
    End Sub
    Private Sub ToggleMemoButton()
        Bt_Prev.Enabled = Not Bt_Prev.Enabled
        Bt_Next.Enabled = Not Bt_Next.Enabled
    End Sub
    Private Sub WaitForInterrupt(s As Integer)
        ' Sleeps only for a positive time in milliseconds, then always flips xDummy.
        If s > 0 Then Thread.Sleep(s)
        If xDummy Then
            xDummy = False
        Else
            xDummy = True
        End If
    End Sub
    Private Sub 整列停止_Click(sender As Object, e As EventArgs) Handles 整列停止MI.Click
        ' Turning the stop off aligns at once; turning it on only sets the flag.
        If xStopAlign Then
            xStopAlign = False : 整列停止MI.Checked = False
            Align(Me) ' 整列実行
        Else
            xStopAlign = True : 整列停止MI.Checked = True
        End If
    End Sub
#End Region
#Region " イベント ファイル"
    Private Sub メモ帳_Click(sender As Object, e As EventArgs) Handles エディタMI.Click
        FileExecute(xEditor)
    End Sub
    Private Sub ファイルを実行_Click(sender As Object, e As EventArgs) Handles ファイル実行MI.Click
        FileExecute(xTarget.File)
    End Sub
    Friend Sub TitleDisp()
        If xTarget.File = "" Then
            Me.Text = "DeskTopMemo"
        Else
            If xFullPathTitle Then
                Me.Text = xTarget.File
            Else
                Me.Text = "DeskTopMemo" & " - " & xTarget.Name
            End If
        End If
    End Sub
    Private Sub フルパス表示_Click(sender As Object, e As EventArgs) Handles フルパス表示MI.Click
        If xFullPathTitle Then
            xFullPathTitle = False : フルパス表示MI.Checked = False
        Else
            xFullPathTitle = True : フルパス表示MI.Checked = True
        End If
        TitleDisp()
    End Sub
    Private Sub メモ帳で開く_Click(sender As Object, e As EventArgs) Handles メモ帳で開くMI.Click
        If xTarget.File = "" Then Exit Sub
        CheckTextBoxChanged()
        FileExecute(xEditor, xTarget.File)
    End Sub
    Private Sub メモ非表示_Click(sender As Object, e As EventArgs) Handles メモ非表示MI.Click
        AppearStick()
    End Sub
    Friend Sub AppearStick()
        ' The checked state means the memos are hidden: when checked, the forms are made visible
        ' and the check is cleared, and the reverse when unchecked.
        Dim Flag As Boolean = メモ非表示MI.Checked
        For i = 0 To xMemo.Max - 1 : xMemoForm(i).Visible = Flag : Next
        メモ非表示MI.Checked = Not Flag

    End Sub
    Private Function VersionCheck(s As String) As Boolean
        ' マイナスバージョン用
        VersionCheck = False
        Dim Ver As String = xCode.ToLower
        ' Drops the character at index 2, then seven characters from index 3, keeps the first five
        ' and prefixes a space: "abcdefghijklmnop" gives " abdlm". xCode needs at least 13
        ' characters or Remove and Substring throw.
        Ver = Ver.Remove(2, 1) : Ver = Ver.Remove(3, 7) : Ver = Ver.Substring(0, 5) : Ver = " " & Ver
        ' True only when that token is found at exactly character position 100 of s.
        If s.IndexOf(Ver) = 100 Then VersionCheck = True
    End Function
#End Region
#Region " イベント Windowsデスクトップ"
    Private Sub DisplayChanged(sender As Object, e As EventArgs)
        ' xDPIChange blocks re-entry while the forms are being rebuilt.
        If xDPIChange Then Exit Sub
        xDPIChange = True
        Dim A As Integer = TB_Transparent_1st()
        TB_Transparent_Set(A, 1000)
        For n As Integer = 0 To xMemo.Max - 1
            xMemoForm(n).ShowInTaskbar = False
            xMemoForm(n).Close()
            ' Each memo form is closed and replaced by a new Form2 placed at its saved location.
            xMemoForm(n) = New Form2
            xMemoForm(n).Show(n)
            xMemoForm(n).Location = xMemoAtr(n).Locate

        Next
        Align(Me) ' 整列実行
        MeasuringCheckbox() ' レイヤーサイズ調整
        ' If memos were hidden, unchecking and then calling AppearStick hides the new forms again
        ' and sets the check back.
        If メモ非表示MI.Checked Then
            メモ非表示MI.Checked = False : AppearStick()
        End If
        ' Hiding and then showing the notify icon puts it back in the tray.
        NotifyIcon.Visible = False : NotifyIcon.Visible = True
        ' An indeterminate sleep setting restarts EventTimer and is shown as checked.
        If Sleep抑制MI.CheckState = CheckState.Indeterminate Then EventTimer.Start() : Sleep抑制MI.CheckState = CheckState.Checked
        xDPIChange = False
    End Sub

    Private Sub デスクトップ表示_Click(sender As Object, e As EventArgs) Handles WinDMI.Click
        CreateObject("Shell.Application").ToggleDesktop()
    End Sub
    Private Sub 電卓_Click(sender As Object, e As EventArgs) Handles 電卓MI.Click
        FileExecute("calc.exe")
    End Sub
    Private Sub タイマー起動_Click(sender As Object, e As EventArgs) Handles シャミタイマーMI.Click
        Dim newform As New FormT
        newform.Show()
    End Sub
    Private Sub クリップボードへコピー_Click(sender As Object, e As EventArgs) Handles メモコピーMI.Click
        ' And, not AndAlso, so both conditions are always evaluated.
        If FileList.SelectedIndex >= 0 And xTarget.File <> "" Then
            CheckTextBoxChanged()
            Dim sc = New Specialized.StringCollection From {
                xTarget.File
            }

            Try
                ' Puts the current file on the clipboard as a file for pasting in Explorer; any
                ' failure is ignored.
                Clipboard.SetFileDropList(sc)
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub 折返し_Click(sender As Object, e As EventArgs) Handles 折返MI.Click
        ' The menu check and WordWrap always end up opposite: a check that was True turns wrapping
        ' on and clears the check.
        TextBox.WordWrap = 折返MI.Checked : 折返MI.Checked = Not TextBox.WordWrap
    End Sub
    Private Sub ペイント起動_Click(sender As Object, e As EventArgs) Handles ペイントMI.Click
        FileExecute("mspaint.exe")
    End Sub
#End Region
End Class
End Namespace
