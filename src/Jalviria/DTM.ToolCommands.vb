Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Microsoft.Win32
Namespace Jalviria
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flips the full-path flag and its menu check together, then rebuilds the window title so the
    ''' change shows at once.
    ''' </summary>
    Private Sub フルパス表示_Click(sender As Object, e As EventArgs) Handles フルパス表示MI.Click
        If xFullPathTitle Then
            xFullPathTitle = False
            フルパス表示MI.Checked = False
        Else
            xFullPathTitle = True
            フルパス表示MI.Checked = True
        End If
        TitleDisp()
    End Sub
    ''' <summary>
    ''' Opens the current file in xEditor. When this file is not the one already watched, the old
    ''' watcher is replaced so that ExEditFileChanged reloads the text after an external save.
    ''' </summary>
    Private Sub メモ帳で開く_Click(sender As Object, e As EventArgs) Handles メモ帳で開くMI.Click
        If xTarget.File = "" Then Return
        CheckTextBoxChanged()
        If Memo.FileExecute(xEditor, xTarget.File) Then
            If xEditFile.TargetFile <> xTarget.File Then
                AbortWatcher(True)
                xEditFile.TargetFile = xTarget.File
                ' Setting LastCall to now makes ExEditFileChanged drop any Changed event in the
                ' first second after launch.
                xEditFile.LastCall = Now()
                ' The filter names just this file, and SynchronizingObject = Me raises the events
                ' on the form's UI thread, so the handler can touch controls.
                xEditFile.Watcher = New FileSystemWatcher With {.Path = xTarget.Path, .Filter = xTarget.Name, .NotifyFilter = NotifyFilters.FileName Or NotifyFilters.LastWrite, .SynchronizingObject = Me}
                AddHandler xEditFile.Watcher.Changed, AddressOf ExEditFileChanged
                xEditFile.Watcher.EnableRaisingEvents = True
            End If
        End If
    End Sub
    Private Sub メモ非表示_Click(sender As Object, e As EventArgs) Handles メモ非表示MI.Click
        AppearStick(メモ非表示MI.Checked)
    End Sub
    ''' <summary>
    ''' Sets Visible = state on every memo form only when the menu check already equals state, then
    ''' leaves the check as Not state. For example, check False with state False hides all memos and
    ''' checks the item.
    ''' </summary>
    Private Sub AppearStick(ByVal state As Boolean)
        If メモ非表示MI.Checked = state Then
            For c = 0 To Memo.xMemo.Max - 1
                Memo.xMemoForm(c).Visible = state
            Next
        End If
        メモ非表示MI.Checked = Not state
    End Sub
    ''' <summary>
    ''' Builds a five-character token from the lowercased xCode and returns True only when the
    ''' space-prefixed token is first found at index 123 of s. xCode needs at least 13 characters,
    ''' or Remove and Substring throw.
    ''' </summary>
    Private Function VersionCheck(ByVal s As String) As Boolean
        VersionCheck = False
        Dim ss As String = xCode.ToLower
        ss = ss.Remove(2, 1).Remove(3, 7).Substring(0, 5)
        ss = " " + ss
        If s.IndexOf(ss) = 123 Then VersionCheck = True
    End Function
    Private Sub DisplayChanged(sender As Object, e As EventArgs)
        ' xDPIChange blocks re-entry while one display change is still being handled, and is
        ' cleared at the end.
        If xDPIChange Then Return
        xDPIChange = True
        ' When the taskbar EnableTransparency value is 2, it is set to 0 here. TB_Transparent_Set
        ' then waits 1500 ms on the UI thread, writes 2 back and sets the menu check.
        Dim tEReg As Integer = TB_Transparent_1st()
        TB_Transparent_Set(tEReg, 1500)

        Memo.ReMake()
        ' xAdjustHiDef is True only for this one alignment after the memos are rebuilt.
        Memo.xAdjustHiDef = True
        Memo.AlignOnMemoScreen(Me, False)
        Memo.xAdjustHiDef = False
        Memo.MeasuringCheckbox()
        ' Memos that were hidden stay hidden: clearing the check and calling AppearStick(False)
        ' hides every rebuilt memo form and checks the item again.
        If メモ非表示MI.Checked Then
            メモ非表示MI.Checked = False
            AppearStick(False)
        End If
        NotifyIcon.Visible = False
        NotifyIcon.Visible = True
        ' Only the Checked state restarts the timer. Indeterminate, which is set when suppression
        ' timed out, leaves it stopped.
        If Sleep抑制MI.CheckState = CheckState.Checked Then
            EventTimer.Start()
        End If
        xDPIChange = False

    End Sub
    Private Sub デスクトップの表示_Click(sender As Object, e As EventArgs) Handles WinD_MI.Click
        CreateObject("Shell.Application").ToggleDesktop
    End Sub
    Private Sub 電卓_Click(sender As Object, e As EventArgs) Handles 電卓MI.Click
        Memo.FileExecute("calc.exe")
    End Sub
    Private Sub タイマーの起動_Click(sender As Object, e As EventArgs) Handles シャミタイマーMI.Click
        Dim t As New FormT
        t.Show()
    End Sub
    Private Sub クリップボードへコピー_Click(sender As Object, e As EventArgs) Handles コピーMI.Click
        If FileListBox.SelectedIndex < 0 Or xTarget.File = "" Then Return
        CheckTextBoxChanged()
        ' The file goes on the clipboard as a file-drop list, so it pastes as a file. Any
        ' exception from the clipboard is ignored.
        Dim ft As StringCollection = New StringCollection From {xTarget.File}
        Try
            Clipboard.SetFileDropList(ft)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub 折り返し_Click(sender As Object, e As EventArgs) Handles 折返しMI.Click
        TextBox.WordWrap = 折返しMI.Checked
        折返しMI.Checked = Not TextBox.WordWrap
    End Sub

    Private Sub ペイントの起動_Click(sender As Object, e As EventArgs) Handles ペイントMI.Click
        Memo.FileExecute("mspaint.exe")
    End Sub

    ''' <summary>
    ''' Derives a 32-byte key from password and xSalt with Rfc2898DeriveBytes and uses the fixed
    ''' xIV. It encrypts the UTF-16 bytes and returns Base64, and DecryptString needs the same xSalt
    ''' and xIV to reverse it.
    ''' </summary>
    Private Function EncryptString(ByVal orgStr As String, ByVal password As String) As String
        Dim rijndael As New RijndaelManaged()
        Dim pwdByte As Byte() = New Rfc2898DeriveBytes(password, xSalt).GetBytes(32)
        rijndael.IV = xIV
        rijndael.Key = pwdByte
        Dim strByte As Byte() = Encoding.Unicode.GetBytes(orgStr)
        Dim encryptor As ICryptoTransform = rijndael.CreateEncryptor()
        Dim encByte As Byte() = encryptor.TransformFinalBlock(strByte, 0, strByte.Length)
        encryptor.Dispose()
        EncryptString = Convert.ToBase64String(encByte)
    End Function
    Private Function DecryptString(ByVal encStr As String, ByVal password As String) As String
        ' xResult tells callers whether decryption worked. On a CryptographicException or
        ' non-Base64 input it becomes False, and a message string is returned instead of the text.
        xResult = True
        Dim rijndael As New RijndaelManaged()
        Dim pwdByte As Byte() = New Rfc2898DeriveBytes(password, xSalt).GetBytes(32)
        rijndael.IV = xIV
        rijndael.Key = pwdByte
        Try
            Dim encByte As Byte() = Convert.FromBase64String(encStr)
            Using decryptor As ICryptoTransform = rijndael.CreateDecryptor()
                Dim strByte As Byte() = decryptor.TransformFinalBlock(encByte, 0, encByte.Length)
                DecryptString = Encoding.Unicode.GetString(strByte)
            End Using
        Catch ex2 As System.Security.Cryptography.CryptographicException
            xResult = False
            Return "Password Error"
        Catch ex2 As System.FormatException
            xResult = False
            Return "Not Base64"
        End Try
    End Function

    Private Sub 複製_Click(sender As Object, e As EventArgs) Handles 複製MI.Click
        FileCopy(xBoxNum)
    End Sub

    ''' <summary>
    ''' Stops itself so it fires once, then blocks the UI thread for 4 seconds before sending "+"
    ''' through SendKeys.
    ''' </summary>
    Private Sub ResumeTimer_Tick(sender As Object, e As EventArgs) Handles ResumeTimer.Tick
        ResumeTimer.Stop()
        Thread.Sleep(4000)
        SendKeys.Send("+")
    End Sub

    Private Sub フォルダを開く_Click(sender As Object, e As EventArgs) Handles フォルダを開くMI.Click
        Memo.FileExecute("EXPLORER.EXE", "/select," & xTarget.File)
    End Sub
    Private Function Credit() As String
        Credit = "DeskTopMemo garnetro Ver. 1.11.2©サンプル作者,2023" & vbLf & vbLf
        Credit &= "本ソフトはフリーウヱアです。" & vbLf & "個人、法人問わず無料でご利用いただけます。" & vbLf & vbLf
        Credit &= "寄付歓迎です。" & vbLf & "390円であれば寄付してもいいかなと思われた方は、" & vbLf & "PayPay ID: sample_id までよろしくお願いします。"
    End Function
    Private Sub TrackBar_Scroll(sender As Object, e As EventArgs) Handles TrackBar.Scroll
        Try
            ' Sends the xZoom entry for the slider position to the browser control, and ignores
            ' any error. Moving the slider clears FitCheck, whose CheckedChanged handler reloads
            ' the HTML.
            WebBrowser.ActiveXInstance.ExecWB(63, 1, xZoom(TrackBar.Value), 0)
            If FitCheck.Checked Then FitCheck.Checked = False
        Catch ex As Exception

        End Try
    End Sub
    Private Sub 再配色_Click(sender As Object, e As EventArgs) Handles 再配色MI.Click
        ' The colour values are seeded from the clock. At 12:34:56, NextHur = 34*6 = 204, AddHur =
        ' 7 + 56*0.57 = 38.92 and Bright = 175 + 6*4.53125 = 202.1875, so Bright stays between 175
        ' and 215.78125.
        Dim tDateTime As DateTime = Date.Now
        Memo.xReColor.Used = True
        Memo.xReColor.画像付 = 画像付MI.Checked
        Memo.xReColor.対象外 = 対象外MI.Checked
        Memo.xReColor.NextHur = tDateTime.Minute * 6
        Dim ss As Single = tDateTime.Second
        Memo.xReColor.AddHur = 7.0F + ss * 0.57F

        Memo.xReColor.Bright = 175.0F + (tDateTime.Second Mod 10) * 4.53125F
        Memo.AlignOnMemoScreen(Me, False)
        ' Used is True only while that one AlignOnMemoScreen call runs.
        Memo.xReColor.Used = False
    End Sub
    Private Sub FitCheck_CheckedChanged(sender As Object, e As EventArgs) Handles FitCheck.CheckedChanged
        If xTarget.File = "" Then Return
        ReadHtmlFile()
    End Sub
    Private Sub Btn_UP_Click(sender As Object, e As MouseEventArgs) Handles Bt_UP.MouseDown
        FontSizeUp(True, e)
    End Sub
    Private Sub Btn_DOWN_Click(sender As Object, e As MouseEventArgs) Handles Bt_DOWN.MouseDown
        FontSizeUp(False, e)
    End Sub
    ''' <summary>
    ''' Rebuilds the text box font one step larger or smaller and shows the size in the title. It
    ''' then tints the button on the side where the size now differs from the box's stored font.
    ''' </summary>
    Private Sub FontSizeUp(ByVal up As Boolean, ByVal e As System.Windows.Forms.MouseEventArgs)
        If xBoxNum < 0 Then Return
        ' FontConverter text is the name, then the size, then any other parts. stfont(0) is the
        ' name, stfont(1) is the size, and afterFont keeps what follows them.
        Dim currentFont As String = New FontConverter().ConvertToString(TextBox.Font)
        Dim stfont() As String = currentFont.Split(","c)
        Dim afterFont As String = Regex.Replace(currentFont, stfont(0) & "," & stfont(1), "")
        Dim FontSize As Decimal = Regex.Replace(stfont(1), "[^\d\.]", "")
        Dim diffSize As Decimal = 0.75D
        ' A left click steps by 0.75 * (size \ 12 + 1): 12pt goes up by 1.5 to 13.5, and 13.5pt
        ' comes down by 0.75 * ((13.5 - 1.5) \ 12 + 1) = 1.5 back to 12. Other buttons step by
        ' 0.75.
        If e.Button = MouseButtons.Left Then
            If up Then
                diffSize = 0.75D * (Convert.ToInt64(FontSize) \ 12 + 1)
            Else
                diffSize = 0.75D * (Convert.ToInt64(FontSize - 1.5D) \ 12 + 1)
            End If
        End If
        If up Then
            If FontSize < 10000 Then FontSize += diffSize
        Else
            If FontSize >= 1.75D Then FontSize -= diffSize
        End If
        TitleDisp()
        Me.Text &= " (" & FontSize.ToString & "pt)"
        Dim af As String = stfont(0) & ", " & FontSize & "pt" & afterFont
        TextBox.Font = New FontConverter().ConvertFromString(af)
        Dim iniFontSize As Decimal
        If xBoxNum >= 0 Then
            iniFontSize = xBox(xBoxNum).Font.SizeInPoints
        Else
            iniFontSize = xBoxIni.Font.SizeInPoints
        End If
        Bt_UP.BackColor = Color.Azure
        Bt_DOWN.BackColor = Color.Azure
        ' Down turns LavenderBlush when the size is below the box's own size, and Up when it is
        ' above. At equal size both stay Azure.
        If FontSize < iniFontSize Then
            Bt_DOWN.BackColor = Color.LavenderBlush
        ElseIf FontSize > iniFontSize Then
            Bt_UP.BackColor = Color.LavenderBlush
        End If
    End Sub

    Private Sub 水平線の追加_Click(sender As Object, e As EventArgs) Handles 水平線追加MI.Click
        AddLine(True, Color.DeepPink)
    End Sub
    Private Sub 垂直線の追加_Click(sender As Object, e As EventArgs) Handles 垂直線追加MI.Click
        AddLine(False, Color.DeepPink)
    End Sub
    ''' <summary>
    ''' Reuses the first unused line slot, or grows Memo.xLine by one when all slots are used. Slot
    ''' 0 is read before the bound check, so the array must hold at least one element. Show gets the
    ''' slot index and the direction.
    ''' </summary>
    Friend Sub AddLine(ByVal HR As Boolean, ByVal col As Color)
        Dim c As Integer = 0
        Dim max As Integer = Memo.xLine.Count
        Do While Memo.xLine(c).Used
            c += 1
            If c >= max Then Exit Do
        Loop
        ' ReDim to upper bound max adds exactly one slot, index max, which c already points to.
        If c >= max Then ReDim Preserve Memo.xLine(max)
        Memo.xLine(c).Form = New FormL
        Memo.xLine(c).Used = True
        Memo.xLine(c).Form.PicBox.BackColor = col
        Memo.xLine(c).Form.Show(c, HR)
    End Sub
    Private Sub 線の非表示_Click(sender As Object, e As EventArgs) Handles 線の非表示MI.Click
        線の非表示()
    End Sub
    ''' <summary>
    ''' Sets each used line form's Visible to the current check, then inverts the check, so a
    ''' checked item means the lines are hidden.
    ''' </summary>
    Friend Sub 線の非表示()
        For c As Integer = 0 To Memo.xLine.Count - 1
            If Memo.xLine(c).Used Then Memo.xLine(c).Form.Visible = 線の非表示MI.Checked
        Next
        線の非表示MI.Checked = Not 線の非表示MI.Checked
    End Sub
    Private Sub コントロールパネル_Click(sender As Object, e As EventArgs) Handles コントロールMI.Click
        Memo.FileExecute("control.exe")
    End Sub
    ''' <summary>
    ''' Returns the taskbar EnableTransparency value, or 0 when it is missing, and writes 0 only
    ''' when the value was 2.
    ''' </summary>
    Private Function TB_Transparent_1st() As Integer
        TB_Transparent_1st = My.Computer.Registry.GetValue(xRegTaskBar, "EnableTransparency", Nothing)
        If TB_Transparent_1st = 2 Then My.Computer.Registry.SetValue(xRegTaskBar, "EnableTransparency", 0, RegistryValueKind.DWord)
    End Function
    Private Sub TB_Transparent_Set(ByVal tbReg As Integer, ByVal t As Integer)
        ' Only an original value of 2 is written back, after waiting t ms. The menu check shows
        ' whether the value was 2.
        If tbReg = 2 Then
            Thread.Sleep(t)
            My.Computer.Registry.SetValue(xRegTaskBar, "EnableTransparency", 2, RegistryValueKind.DWord)
            タスクバー透明化MI.Checked = True
        Else
            タスクバー透明化MI.Checked = False
        End If
    End Sub
    Private Sub 日時変更_Click(sender As Object, e As EventArgs) Handles 日時変更MI.Click
        If xTarget.File = "" Then Return
        ' Form7 works on the current file. The list is reselected only on OK, and the dialog is
        ' disposed either way.
        Dim form2 As New Form7
        form2.ShowDialog(Me, xTarget.File)
        If form2.DialogResult = Windows.Forms.DialogResult.OK Then FileListReselect()
        form2.Dispose()
    End Sub
    Private Sub TextBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyDown
        ' Only Ctrl with the OemQuotes key inserts ☐, replacing any selection and marking the text
        ' modified.
        If e.KeyCode <> Keys.OemQuotes Or (e.Modifiers And Keys.Control) <> Keys.Control Then Return
        TextBox.SelectedText = "☐"
        TextBox.Modified = True
    End Sub
    Private Sub TextBox_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TextBox.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub TextBox_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TextBox.DragDrop
        Dim FileName() As String = e.Data.GetData(DataFormats.FileDrop, False)
        For Each f In FileName
            Dim pos As Integer = TextBox.SelectionStart
            f = "file://" + f + vbCrLf
            TextBox.Text = TextBox.Text.Insert(TextBox.SelectionStart, f)
            TextBox.SelectionStart = pos + f.Length
        Next
        TextBox.Modified = True
    End Sub

    ''' <summary>
    ''' Cycles ☐ to ☑ to ☒ to ☐ at pos by replacing that one character, and leaves the caret at pos.
    ''' Returns False when pos is past the end or holds no mark.
    ''' </summary>
    Private Function CheckBox(ByVal pos As Integer) As Boolean
        If pos >= TextBox.Text.Length Then Return False
        Dim s As String = TextBox.Text.Substring(pos, 1)
        Dim d As String
        Select Case s
            Case "☐"
                d = "☑"
            Case "☑"
                d = "☒"
            Case "☒"
                d = "☐"
            Case Else
                Return False
        End Select
        TextBox.SelectionStart = pos
        TextBox.SelectionLength = 1
        TextBox.SelectedText = d
        TextBox.Modified = True
        TextBox.SelectionStart = pos
        Return True
    End Function

    Private Sub TextBox_Click(sender As Object, e As EventArgs) Handles TextBox.Click
        ' DoubleClick works from this position, saved on the preceding single click, rather than
        ' from the selection after the double-click.
        xPos = TextBox.SelectionStart
    End Sub
    Private Sub TextBox_DoubleClick(sender As Object, e As EventArgs) Handles TextBox.DoubleClick
        If CheckBox(xPos) Then Return
        ' Finds the line around xPos: ls is one past the previous LF or 0, and le is the next LF
        ' or the end of the text.
        Dim ls As Integer = TextBox.Text.LastIndexOf(vbLf, xPos)
        If ls < 0 Then ls = 0 Else ls += 1
        Dim le As Integer = TextBox.Text.IndexOf(vbLf, xPos)
        If le < 0 Then le = TextBox.Text.Length
        Dim s As String = TextBox.Text.Substring(ls, le - ls)
        If s.Contains("://") Then
            ' A web link wins: the first http, https or ftp match, ending before whitespace or the
            ' line end, is opened and nothing else runs.
            Dim r As New Regex("(http|https|ftp)://.+?(?=\s|$)")
            Dim m As String = r.Match(s).ToString
            If m <> "" Then Memo.FileExecute(m) : Return
            Dim r2 As New Regex("(?<=file://).+(?=$)")
            m = r2.Match(s.TrimEnd()).ToString
            If m <> "" Then Memo.FileExecuteCommandLine(m)
            Dim r3 As New Regex("(?<=Box://).+(?=$)")
            m = r3.Match(s.TrimEnd()).ToString
            If m <> "" Then DTM_Display(m)

        End If
    End Sub
    Private Sub エクスプローラーMI_Click(sender As Object, e As EventArgs) Handles エクスプローラーMI.Click
        Memo.FileExecute("explorer.exe", "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}")
    End Sub
    Private Sub 透明化MI_Click(sender As Object, e As EventArgs) Handles 透明化MI.Click
        透明化MI.Checked = Not 透明化MI.Checked
        ' Opacity goes to this form and to every used timer and line form. With transparency off
        ' it is 1, which is fully opaque.
        Memo.xTransparency.Used = 透明化MI.Checked
        Memo.SetOpacity()
        Dim Op As Double
        If Memo.xTransparency.Used Then
            Op = Memo.xTransparency.Form
        Else
            Op = 1
        End If
        Me.Opacity = Op
        For c As Integer = 0 To Memo.xTimer.Count - 1
            If Memo.xTimer(c).Used Then Memo.xTimer(c).Form.Opacity = Op
        Next
        For c As Integer = 0 To Memo.xLine.Count - 1
            If Memo.xLine(c).Used Then Memo.xLine(c).Form.Opacity = Op
        Next
    End Sub
    Private Sub Sleep抑制方式_Click(sender As Object, e As EventArgs) Handles MouseEventMI.Click, KeyEventMI.Click
        ' xAS_tt becomes 1 when both methods are unchecked. While it is above 0, EventTimer_Tick
        ' sends both kinds of input anyway and counts idle time toward a one-hour stop.
        If Not (MouseEventMI.Checked Or KeyEventMI.Checked) Then
            xAS_tt = 1
        Else
            xAS_tt = 0
        End If
    End Sub
    Private Sub スリープ抑制MI_Click(sender As Object, e As EventArgs) Handles Sleep抑制MI.Click
        ' Turning off stops the timer and resets the tray text. Turning on remembers the cursor X,
        ' plans three "+" sends before the first "^", checks both methods if neither was checked,
        ' and runs the first tick after 3 seconds.
        If Sleep抑制MI.CheckState = CheckState.Checked Then
            EventTimer.Stop()
            NotifyIcon.Text = "付箋紙"
            Sleep抑制MI.CheckState = CheckState.Unchecked
        Else
            xAS_x0 = Cursor.Position.X
            xAS_n = 3
            xAS_r = New Random
            If (Not (KeyEventMI.Checked Or MouseEventMI.Checked)) Then
                KeyEventMI.Checked = True
                MouseEventMI.Checked = True
                Thread.Sleep(200)
            End If
            EventTimer.Interval = 3000
            EventTimer.Start()
            xAS_be = True
            xAS_bo = False
            ConfKeyInput()
            Sleep抑制MI.CheckState = CheckState.Checked
        End If
        xAS_tt = 0
        Thread.Sleep(250)
        SendKeys.Send("%")
    End Sub
    ''' <summary>
    ''' Adds the GetAsyncKeyState results for eleven fixed keys. Any non-zero sum converts to True
    ''' and counts as user input.
    ''' </summary>
    Private Function ConfKeyInput() As Boolean
        Return GetAsyncKeyState(&H41) + GetAsyncKeyState(&H49) + GetAsyncKeyState(&H55) + GetAsyncKeyState(&H45) + GetAsyncKeyState(&H4F) + GetAsyncKeyState(&H26) + GetAsyncKeyState(&H28) + GetAsyncKeyState(&H25) + GetAsyncKeyState(&H27) + GetAsyncKeyState(&HD) + GetAsyncKeyState(&H20)
    End Function
    ''' <summary>
    ''' Each tick records whether the user was active (key input, or the cursor X moved since the
    ''' last tick) in xAS_ue, and whether this tick sent input in xAS_eo. Both are saved as the
    ''' previous state for the next tick.
    ''' </summary>
    Private Sub EventTimer_Tick(sender As Object, e As EventArgs) Handles EventTimer.Tick
        xAS_ue = False
        xAS_eo = False
        xAS_x1 = Cursor.Position.X
        If ConfKeyInput() Then
            xAS_ue = True
            xAS_n = 4
        Else
            If (xAS_x0 <> xAS_x1) Then xAS_ue = True
        End If
        If xAS_ue Then
            ' User activity restarts the idle count at 1 and skips sending.
            If xAS_tt > 0 Then xAS_tt = 1
            GoTo CM0
        End If
        If (xAS_tt > 0) Then
            ' Idle time adds up one interval at a time. Past 3,600,000 ms the timer stops and the
            ' item shows Indeterminate.
            xAS_tt += EventTimer.Interval
            If (xAS_tt > 3600000) Then
                EventTimer.Stop()
                xAS_tt = 0
                Sleep抑制MI.CheckState = CheckState.Indeterminate
                NotifyIcon.Text = "Abort" & vbLf & Now.ToString("HH:mm:ss")
                Return
            End If
        End If
        ' If the previous tick sent input, this one sends none, so input goes out at most every
        ' other tick.
        If xAS_bo Then GoTo CM0
        If (KeyEventMI.Checked Or xAS_tt > 0) Then
            Try
                If xAS_n > 0 Then
                    SendKeys.Send("+")
                    xAS_n -= 1
                Else
                    SendKeys.Send("^")
                    ' Random.Next(2, 5) excludes 5, so 2 to 4 "+" sends follow each "^".
                    xAS_n = xAS_r.Next(2, 5)
                End If
                xAS_eo = True
            Catch ex As Win32Exception
                EventTimer.Stop()
                NotifyIcon.Text = "Win32例外" & vbLf & Now.ToString("HH:mm:ss")
                Return
            End Try
        End If
        If (MouseEventMI.Checked Or xAS_tt > 0) Then
            ' Next(2) yields 0 or 1, so the cursor moves 1 pixel left or right.
            If xAS_r.Next(2) Then xAS_x1 += 1 Else xAS_x1 -= 1
            Cursor.Position = New Point(xAS_x1, Cursor.Position.Y)
            xAS_eo = True
        End If
CM0:
        EventTimer.Interval = xAS_r.Next(90000, 150000)
        If xAS_ue Then
            NotifyIcon.Text = "*"
        ElseIf xAS_eo Then
            NotifyIcon.Text = "+"
        Else
            NotifyIcon.Text = "-"
        End If
        ' The tray text is the current mark (* user, + sent, - idle), then the interval in
        ' seconds, then the previous mark. For example, "+123.456*" follows a sending tick that
        ' came after user activity.
        NotifyIcon.Text &= EventTimer.Interval / 1000
        If xAS_be Then
            NotifyIcon.Text &= "*"
        ElseIf xAS_bo Then
            NotifyIcon.Text &= "+"
        Else
            NotifyIcon.Text &= "-"
        End If
        ' Storing the nudged X as xAS_x0 keeps this tick's own cursor move from counting as user
        ' movement on the next tick.
        xAS_x0 = xAS_x1
        xAS_be = xAS_ue
        xAS_bo = xAS_eo
    End Sub

    Private Sub コンピューターの管理起動(sender As Object, e As EventArgs) Handles PC管理MI.Click
        Memo.FileExecute("compmgmt.msc")
    End Sub

    Private Sub HELP_Click(sender As Object, e As EventArgs) Handles HELPMI.Click
        MessageBox.Show(("《付箋紙》" & vbCrLf & "　作成画面にファイルをDropするとファイルへのリンクが作成されます。" & vbCrLf & "　行頭に書かれた ☐（CTRL+^で入力）はチェック☑することができます。" & vbCrLf & "　付箋に画像ファイルをDropすると画像を表示できます。マウスホイールで拡大縮小。" & vbCrLf & "　メモ帳のファイル一覧の「リンクをコピー」から取得したリンクを貼ることができます。" & vbCrLf & "　常駐アイコンは garnetro.ico で変更できます。" & vbCrLf & vbCrLf & "《メモ帳》" & vbCrLf & "　アイコンのダブルクリックで起動します。" & vbCrLf & "　BOXをクリックしてデータフォルダを設定してから利用します。" & vbCrLf & "　新規作成はNEW、削除はDEL、編集禁止の解除はR/Oボタンです。" & vbCrLf & "　BOXの初期化は右クリック。並びはCTRL+カーソルで変更できます。" & vbCrLf & "　拡張子が .🔐 のファイルは鍵付になります。" & vbCrLf & vbCrLf & "《シャミタイマー》" & vbCrLf & "　左のSETボタンは設定分後、右のSETボタンは設定した時間にタイムアウトします。" & vbCrLf & "　0分後を設定すると経過時間を表示します。" & vbCrLf & "　タイムアウト音は garnetro.wav で変更できます。（要再起動）" & vbCrLf & vbCrLf & "《ランチャー》" & vbCrLf & "　ランチメニュー.txt を用意することで「その他」から任意のファイルを実行できます。" & vbCrLf & "　メニュー表示と起動したいプログラムのパスを , で区切り1行ずつ記述します。" & vbCrLf & "　例" & vbCrLf & "　　エディタ,C:\Program Files\edit.exe /b" & vbCrLf & "　' で始まる行はコメント行です。---で始まる行は区切線になります。" & vbCrLf & "　-->文字列で始まる行は--<で始まる行までサブメニューになります。" & vbCrLf & "　例" & vbCrLf & "　　-->インターネット" & vbCrLf & "　　メール,C:\BIN\mail.exe" & vbCrLf & "　　ポータル,https://yahoo.co.jp/" & vbCrLf & "　　--<" & vbCrLf & "　MACアドレスを記述するとWakeOnLan対応機を起動します。" & vbCrLf & "　ブロードキャストアドレスを指定する場合 , で区切り記述します。" & vbCrLf & "　例" & vbCrLf & "　　LanHDD,00:23:45:67:AC:DC,192.168.0.255").Replace(vbCr, ""), "❓簡易HELP", MessageBoxButtons.OK)

    End Sub

    ''' <summary>
    ''' Flips the item and writes 1 or 0 as ForceEffectMode under xRegForce.
    ''' </summary>
    Private Sub ForceEffectMI_Click(sender As Object, e As EventArgs) Handles ForceEffectMI.Click
        ForceEffectMI.Checked = Not ForceEffectMI.Checked
        If ForceEffectMI.Checked Then
            My.Computer.Registry.SetValue(xRegForce, "ForceEffectMode", 1, RegistryValueKind.DWord)
        Else
            My.Computer.Registry.SetValue(xRegForce, "ForceEffectMode", 0, RegistryValueKind.DWord)
        End If
    End Sub

    ''' <summary>
    ''' Flips the item and writes 1 or 0 as UseOLEDTaskbarTransparency under xRegUseOLED.
    ''' </summary>
    Private Sub UseOLEDMI_Click(sender As Object, e As EventArgs) Handles UseOLEDMI.Click
        UseOLEDMI.Checked = Not UseOLEDMI.Checked
        If UseOLEDMI.Checked Then
            My.Computer.Registry.SetValue(xRegUseOLED, "UseOLEDTaskbarTransparency", 1, RegistryValueKind.DWord)
        Else
            My.Computer.Registry.SetValue(xRegUseOLED, "UseOLEDTaskbarTransparency", 0, RegistryValueKind.DWord)
        End If
    End Sub

    Private Sub メモリンク_Click(sender As Object, e As EventArgs) Handles メモリンクMI.Click
        If xTarget.File = "" Then Return
        CheckTextBoxChanged()
        Try
            Clipboard.SetText("Box://" & xTarget.File)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Splits path at its last backslash and picks the first box whose Path equals the folder
    ''' exactly. It then brings the window up and selects that box and the file; e.g. C:\memo\a.txt
    ''' gives folder C:\memo and file a.txt. Returns False when there is no backslash or no matching
    ''' box.
    ''' </summary>
    Friend Function DTM_Display(ByVal path As String) As Boolean
        Dim pos As Integer = path.LastIndexOf("\")
        If pos < 0 Then Return False
        Dim fn As String = path.Substring(pos + 1)
        Dim fp As String = path.Substring(0, pos)
        Dim findBox As Integer = -1
        For i As Integer = 0 To BOX_MAX - 1
            If xBox(i).Path = fp Then findBox = i : Exit For
        Next
        If findBox < 0 Then Return False
        If Me.Visible = False Then Me.Visible = True
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        BoxXX_Click(findBox, &H100000)
        FileListReselect(fn, False)
        Return True
    End Function

    Private Sub URL_Click(sender As Object, e As EventArgs) Handles URL0.Click, URL1.Click, URL2.Click, URL3.Click
        Dim m As ToolStripMenuItem = sender
        ' The level is the digit after URL in the item name, so the items must stay named URL0 to
        ' URL3.
        SetURLlevel(Int32.Parse(m.Name.Replace("URL", "")))
    End Sub

    Private Sub URL表示MI_Open(sender As Object, e As EventArgs) Handles URL表示MI.DropDownOpening
        URL0.Checked = False
        URL1.Checked = False
        URL2.Checked = False
        URL3.Checked = False
        Select Case Memo.xMemo.URILen
            Case 0
                URL0.Checked = True
            Case 1
                URL1.Checked = True
            Case 2
                URL2.Checked = True
            Case 3
                URL3.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Each memo label is redrawn before the memos are realigned.
    ''' </summary>
    Private Sub SetURLlevel(v As Integer)
        Memo.xMemo.URILen = v
        For i As Integer = 0 To Memo.xMemo.Max - 1
            Memo.LabelDraw(i)
        Next
        Memo.AlignOnMemoScreen(Me, False)
    End Sub
    Private Sub 上限MI_Click(sender As Object, e As EventArgs) Handles 上限0.Click, 上限1.Click, 上限2.Click, 上限3.Click
        Dim m As ToolStripMenuItem = sender
        SetMarginT(Int32.Parse(m.Name.Replace("上限", "")))
    End Sub
    Private Sub 下限MI_Click(sender As Object, e As EventArgs) Handles 下限0.Click, 下限1.Click, 下限2.Click, 下限3.Click
        Dim m As ToolStripMenuItem = sender
        SetMarginB(Int32.Parse(m.Name.Replace("下限", "")))
    End Sub
    ''' <summary>
    ''' Reapplying the stored top margin refreshes the checks. SetMarginT also stores the margin
    ''' again and realigns the memos each time the menu opens.
    ''' </summary>
    Private Sub 上限MI_Open(sender As Object, e As EventArgs) Handles 上限MI.DropDownOpening
        SetMarginT(Memo.xMemo.MarginT)
    End Sub

End Class
End Namespace
