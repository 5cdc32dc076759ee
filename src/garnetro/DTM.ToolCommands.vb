' Supplies the DTM form's tool-menu handlers and their helpers: password-based AES string
' encryption and decryption, font-size stepping for the edit box, checkbox-mark cycling and link
' opening on double-click, floating line forms, window opacity, and a timer that keeps the session
' active. The handlers share the form's state: xBoxNum and xBox for the current box, xTarget for
' the selected file, and the xLine, xTimer and xMemoForm arrays of helper forms. TextBox_Click
' stores the caret in xPos before TextBox_DoubleClick reads it. The sleep-prevention menu handler
' primes the xAS_* fields, and each EventTimer tick compares this tick's activity with the
' previous one, then copies the current values into the *0 fields for the next tick.
Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The 32-byte key comes from Rfc2898DeriveBytes over the password and the shared xSalt, and
    ''' the IV is the fixed xIV, so DecryptString rebuilds the same transform only when it uses the
    ''' same salt, IV and text encoding. RijndaelManaged defaults to 128-bit blocks with CBC and
    ''' PKCS7 padding.
    ''' </summary>
    Private Function EncryptString(ByVal orgStr As String, ByVal password As String) As String
        '文字列をAES暗号化する
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged
        '共通鍵を作成する
        '鍵を生成する。この鍵はAESの内部処理で使われる
        Dim bs() As Byte = New System.Security.Cryptography.Rfc2898DeriveBytes(password, xSalt).GetBytes(32)
        rijndael.IV = xIV
        rijndael.Key = bs

        '文字列をバイト型配列に変換する
        Dim strBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(orgStr)

        '対称暗号化オブジェクトの作成
        Dim encryptor As System.Security.Cryptography.ICryptoTransform = rijndael.CreateEncryptor()
        '文字列を暗号化する
        Dim encBytes() As Byte = encryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        'リソースを解放する
        encryptor.Dispose()

        '暗号化された文字列を返す
        Return System.Convert.ToBase64String(encBytes)

    End Function

    ''' <summary>
    ''' Failures do not throw: xResult is set True up front and False on either caught error, and
    ''' the returned text is then an error message, so callers must check xResult to tell real
    ''' plaintext from these messages.
    ''' </summary>
    Private Function DecryptString(ByVal encStr As String, ByVal password As String) As String
        '文字列をAES復号化する
        xResult = True
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged
        '共通鍵を作成する
        Dim bs() As Byte = New System.Security.Cryptography.Rfc2898DeriveBytes(password, xSalt).GetBytes(32)
        rijndael.IV = xIV
        rijndael.Key = bs

        ' Malformed Base64 fails in FromBase64String with FormatException, and a wrong password
        ' normally fails the padding check inside TransformFinalBlock with CryptographicException.
        Try
            '文字列をバイト型配列に戻す
            Dim encBytes() As Byte = System.Convert.FromBase64String(encStr)

            '対称暗号化オブジェクトの作成
            Using decryptor As System.Security.Cryptography.ICryptoTransform = rijndael.CreateDecryptor()
                '文字列を復号化する
                Dim decBytes() As Byte = decryptor.TransformFinalBlock(encBytes, 0, encBytes.Length)
                '文字列に戻す
                Return System.Text.Encoding.Unicode.GetString(decBytes)
            End Using
        Catch ex As System.Security.Cryptography.CryptographicException
            xResult = False
            Return "Password Error"
        Catch ex As System.FormatException
            xResult = False
            Return "Not Base64"
        End Try
    End Function

    Private Sub 複製_Click(sender As Object, e As EventArgs) Handles 複製MI.Click
        FileCopy(xBoxNum)
    End Sub

    ''' <summary>
    ''' The timer stops itself first so it acts once per start, then blocks the UI thread for four
    ''' seconds before sending a Shift keystroke ("+" in SendKeys notation).
    ''' </summary>
    Private Sub ResumeTimer_Tick(sender As Object, e As EventArgs) Handles ResumeTimer.Tick
        ResumeTimer.Stop()
        System.Threading.Thread.Sleep(4000)
        System.Windows.Forms.SendKeys.Send("+")
    End Sub

    ''' <summary>
    ''' Without a selected file this opens the current box's folder, but only when a box is selected
    ''' and has a path. With a file, Explorer's /select, switch opens the containing folder with
    ''' that file highlighted.
    ''' </summary>
    Private Sub フォルダを開く_Click(sender As Object, e As EventArgs) Handles フォルダを開くMI.Click
        If xTarget.File = "" Then
            If xBoxNum >= 0 Then
                If xBox(xBoxNum).Path <> "" Then
                    FileExecute("EXPLORER.EXE", xBox(xBoxNum).Path)
                End If
            End If
        Else
            FileExecute("EXPLORER.EXE", "/select," & xTarget.File)
        End If
    End Sub

    Private Function Credit() As String
        Return "DeskTopMemo" & " " & System_Name & " " & "Final Version" & "©garvalio,2025" & vbLf & vbLf &
               "本ソフトはフリーウヱアです。" & vbLf &
               "個人、法人問わず無料でご利用いただけます。" & vbLf & vbLf &
               "寄付歓迎します。" & vbLf & "PayPay ID: sample-user までよろしくお願いします。"
    End Function

    ''' <summary>
    ''' The zoom value comes from the xZoom table indexed by the slider position. Unchecking
    ''' FitCheck raises FitCheck_CheckedChanged, which may reload a media file. Any exception from
    ''' the browser call is swallowed, leaving the slider where the user put it.
    ''' </summary>
    Private Sub TrackBar_Scroll(sender As Object, e As EventArgs) Handles TrackBar.Scroll
        Try
            Web.ActiveXInstance.ExecWB(63, 1, xZoom(TrackBar.Value), 0)
            If FitCheck.Checked Then
                FitCheck.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The recolour parameters are seeded from the clock. The hue start is the minute times 6 (0 to
    ''' 354), the hue step is 7 + second × 0.57 (7 to 40.63), and saturation drops by 7 for each
    ''' unit of the second's last digit (90 down to 27). At 12:34:56 this gives 204, 38.92 and 48.
    ''' </summary>
    Private Sub 再配色_Click(sender As Object, e As EventArgs) Handles 再配色MI.Click
        Dim timeNow = DateTime.Now
        xReColor.Used = True
        xReColor.画像付 = 画像付MI.Checked
        xReColor.対象外 = 対象外MI.Checked
        xReColor.白文字 = 白文字MI.Checked
        xReColor.NextHur = timeNow.Minute * 6
        Dim fSec As Single = timeNow.Second
        xReColor.AddHur = 7 + (fSec * 0.57F)
        xReColor.Saturation = 90 - ((timeNow.Second Mod 10) * 7)

        ' Used is True only for the duration of Align(Me), so only this call sees the recolour
        ' settings.
        Align(Me)
        xReColor.Used = False
    End Sub

    ''' <summary>
    ''' Shared by FitCheck and WMPMI. The selected file is reloaded only when its lowercase
    ''' extension is an image, video or playlist type, so the new fit or player choice takes effect.
    ''' Other files are left alone.
    ''' </summary>
    Private Sub FitCheck_CheckedChanged(sender As Object, e As EventArgs) Handles FitCheck.CheckedChanged, WMPMI.CheckedChanged
        If xTarget.File <> "" Then
            Select Case xTarget.ExtLow
                Case ".jpg", ".png", ".gif", ".bmp", ".jpeg", ".jfif", ".webp",
                     ".avi", ".wmv", ".asf", ".mpg", ".mpeg", ".mov",
                     ".mp4", ".m4v", ".3gp", ".m2ts", ".ts", ".vob",
                     ".iso", ".rm", ".flv", ".divx", ".mkv", ".webm",
                     ".asx", ".m3u", ".wpl", ".cda", ".ram"
                    NavigateFile()
            End Select
        End If
    End Sub

    Private Sub Bt_UP_Click(sender As Object, e As MouseEventArgs) Handles Bt_あ.MouseDown
        FontSizeUp(True, e)
    End Sub

    Private Sub Bt_DOWN_Click(sender As Object, e As MouseEventArgs) Handles Bt_ぁ.MouseDown
        FontSizeUp(False, e)
    End Sub

    ''' <summary>
    ''' The font round-trips through FontConverter text such as "Name, 10.5pt, style=…". spStr(0)
    ''' holds the name and spStr(1) the size, and remStr keeps whatever follows those two fields.
    ''' </summary>
    Private Sub FontSizeUp(ByVal up As Boolean, ByVal e As MouseEventArgs)
        If xBoxNum < 0 Then Exit Sub

        Dim FontTxt = New System.Drawing.FontConverter().ConvertToString(TextBox.Font)
        Dim spStr() = FontTxt.Split(",")
        Dim remStr = System.Text.RegularExpressions.Regex.Replace(FontTxt, spStr(0) & "," & spStr(1), "")
        ' Every character except digits and dots is stripped, so "10.5pt" becomes 10.5.
        Dim nowFont = CDec(System.Text.RegularExpressions.Regex.Replace(spStr(1), "[^\d\.]", ""))
        ' Any button other than the left one steps a fixed 0.75pt. A left click scales the step by
        ' 12pt bands: going up from 11pt steps 0.75, from 12pt steps 1.5, and from 30pt steps
        ' 2.25.
        Dim stepPt = 0.75D
        If e.Button = MouseButtons.Left Then
            If up Then
                stepPt = 0.75 * (nowFont \ 12 + 1)
            Else
                ' Going down subtracts 1.5 before banding, so the step matches the one used going
                ' up: 13.5 → (12\12+1) × 0.75 = 1.5 → 12, and up from 12 again steps 1.5 back to
                ' 13.5.
                stepPt = 0.75 * ((nowFont - 1.5) \ 12 + 1)
            End If
        End If
        If up Then
            ' The size grows only while below 10000 and shrinks only from 1.75 upward, so a
            ' small-font click can still reach 1.0 (1.75 − 0.75) but nothing lower.
            If nowFont < 10000 Then
                nowFont += stepPt
            End If
        Else
            If nowFont >= 1.75 Then
                nowFont -= stepPt
            End If
        End If
        ' TitleDisp rebuilds the caption first, so the size suffix is appended once rather than
        ' piling up.
        TitleDisp()
        Me.Text &= " (" + nowFont.ToString() + "pt)"
        ''TextBox にフォントを与える
        Dim tmpStr = (spStr(0) & ", " & nowFont & "pt") & remStr
        TextBox.Font = New System.Drawing.FontConverter().ConvertFromString(tmpStr)
        ' The size is compared with the box's own font. The button for the direction the size has
        ' moved turns LavenderBlush: smaller tints ぁ, larger tints あ, and equal leaves both Azure.
        Dim idxFont As Decimal
        If xBoxNum >= 0 Then
            idxFont = CDec(xBox(xBoxNum).Font.SizeInPoints)
        Else
            idxFont = CDec(xBoxIni.Font.SizeInPoints)
        End If
        Bt_あ.BackColor = Color.Azure
        Bt_ぁ.BackColor = Color.Azure
        If nowFont < idxFont Then
            Bt_ぁ.BackColor = Color.LavenderBlush
        ElseIf nowFont > idxFont Then
            Bt_あ.BackColor = Color.LavenderBlush
        End If
    End Sub

    Private Sub 水平線の追加_Click(sender As Object, e As EventArgs) Handles 水平線MI.Click
        AddLine(True, Color.DeepPink)
    End Sub

    Private Sub 垂直線の追加_Click(sender As Object, e As EventArgs) Handles 垂直線MI.Click
        AddLine(False, Color.DeepPink)
    End Sub

    ''' <summary>
    ''' Takes the first free slot found by a linear scan. When every slot is used, ReDim Preserve
    ''' xLine(Max) adds exactly one element at index Max, which equals Cnt. The loop reads xLine(0)
    ''' before any bound check, so xLine must already hold at least one element.
    ''' </summary>
    Friend Sub AddLine(ByVal HR As Boolean, ByVal col As Color)
        Dim Cnt As Integer = 0
        Dim Max = xLine.Count
        While xLine(Cnt).Used
            Cnt += 1
            If Cnt >= Max Then Exit While
        End While
        If Cnt >= Max Then
            ReDim Preserve xLine(Max)
        End If
        xLine(Cnt).Form = New FormL
        xLine(Cnt).Used = True
        xLine(Cnt).Form.PicBox.BackColor = col
        ' The new form gets its slot index and orientation (True means horizontal).
        xLine(Cnt).Form.Show(Cnt, HR)
    End Sub

    ''' <summary>
    ''' Slots are only marked free and the array keeps its size, so AddLine reuses them later.
    ''' </summary>
    Friend Sub DelAllLine()
        For i = 0 To xLine.Count - 1
            If xLine(i).Used Then
                xLine(i).Form.Close()
                xLine(i).Used = False
            End If
        Next
    End Sub

    Private Sub 線の非表示_Click(sender As Object, e As EventArgs) Handles 線の非表示MI.Click
        線の非表示()
    End Sub

    ''' <summary>
    ''' Visibility takes the menu check state before it flips. Starting unchecked, the first call
    ''' hides the lines and checks the item, and the next call shows them and unchecks it, so
    ''' Checked means the lines are hidden.
    ''' </summary>
    Friend Sub 線の非表示()
        For i = 0 To xLine.Count - 1
            If xLine(i).Used Then
                xLine(i).Form.Visible = 線の非表示MI.Checked
            End If
        Next
        線の非表示MI.Checked = Not 線の非表示MI.Checked
    End Sub

    Private Sub コントロールパネル_Click(sender As Object, e As EventArgs) Handles コントロールMI.Click
        FileExecute("control.exe")
    End Sub

    Private Sub 日時変更_Click(sender As Object, e As EventArgs) Handles 日時変更MI.Click
        If xTarget.File <> "" Then
            Dim F As Form7 = New Form7
            F.ShowDialog(Me, xTarget.File)
            ' Only an OK result refreshes the file list. The dialog is disposed explicitly because
            ' forms shown with ShowDialog are not disposed when they close.
            If F.DialogResult = DialogResult.OK Then
                FileListReselect()
            End If
            F.Dispose()
        End If
    End Sub

    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox.KeyDown
        ' Ctrl with the OemQuotes key inserts an empty checkbox mark at the caret, replacing any
        ' selection. Modified is set so the insertion counts as an unsaved edit.
        If e.KeyCode = Keys.OemQuotes AndAlso (e.Modifiers And Keys.Control) = Keys.Control Then
            TextBox.SelectedText = "☐"
            TextBox.Modified() = True
        End If
    End Sub

    Private Sub TextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox.DragEnter
        ' Only file drops are accepted, and they are shown with the copy cursor.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'ドラッグ中のファイルやディレクトリの取得
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox.DragDrop
        Dim fileName() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        Dim smtFlg As Boolean
        ' smtFlg tells AvTagInsert to insert in the form suited to .smt/.htm/.html targets rather
        ' than the form for other files.
        Select Case xTarget.ExtLow
            Case ".smt", ".htm", ".html"
                smtFlg = True
            Case Else
                smtFlg = False
        End Select
        AvTagInsert(smtFlg, fileName)
    End Sub

    ''' <summary>
    ''' Cycles the mark at pos through ☐ → ☑ → ☒ → ☐ and returns True. It returns False when pos is
    ''' at or past the end, or when no mark is found.
    ''' </summary>
    Friend Function TextCheckBox(ByVal tBox As System.Windows.Forms.TextBox, ByVal pos As Integer) As Boolean
        If pos >= tBox.Text.Length Then
            Return False
        End If
        Dim subStr = tBox.Text.Substring(pos, 1)
        Dim remStr As String
        Select Case subStr
            Case "☐"
                remStr = "☑"
            Case "☑"
                remStr = "☒"
            Case "☒"
                remStr = "☐"
            Case Else
                ' Goes back to the nearest mark between pos and the start of its line, if any.
                If pos > 0 Then
                    ' The count is the distance back to the line start, so the search never
                    ' crosses into the previous line. In "ab\n☐ ta" with pos 6, the newline is at
                    ' 2, the count is 3, and indices 5, 4 and 3 are searched, which finds ☐ at 3.
                    ' With no newline the count is pos, which covers the whole text before pos. At
                    ' a line start the count is 0 and nothing is found. The recursive call lands
                    ' on a mark, so it ends in one of the first three cases.
                    Dim k As Integer = tBox.Text.LastIndexOfAny("☐☑☒".ToCharArray(), pos - 1, pos - tBox.Text.LastIndexOf(vbLf, pos - 1) - 1)
                    If k >= 0 Then Return TextCheckBox(tBox, k)
                End If
                Return False
        End Select
        ' The change goes through the selection so that only the one character is replaced. The
        ' caret then returns to pos instead of staying after the new mark.
        tBox.SelectionStart = pos
        tBox.SelectionLength = 1
        tBox.SelectedText = remStr
        tBox.Modified = True
        tBox.SelectionStart = pos
        Return True
    End Function

    Private Sub TextBox_Click(sender As Object, e As EventArgs) Handles TextBox.Click
        ' The caret is captured on the single click so that the double-click handler works from
        ' that position, not from the word selection the double-click makes.
        xPos = TextBox.SelectionStart
    End Sub

    Private Sub TextBox_DoubleClick(sender As Object, e As EventArgs) Handles TextBox.DoubleClick
        TextBoxDoubleClick(TextBox, xPos)
    End Sub

    Friend Function TextBoxDoubleClick(ByVal tBox As System.Windows.Forms.TextBox, ByVal pos As Integer) As Boolean
        ' A checkbox toggle takes priority, and only failing that is the whole line around pos
        ' inspected.
        If TextCheckBox(tBox, pos) Then
            Return True
        End If

        ' The line runs from just after the previous newline, or from the text start, up to the
        ' next newline or the text end. With CRLF line ends the CR stays at the end of selStr.
        Dim first = tBox.Text.LastIndexOf(vbLf, pos)
        If first < 0 Then
            first = 0
        Else
            first += 1
        End If
        Dim last = tBox.Text.IndexOf(vbLf, pos)
        If last < 0 Then
            last = tBox.Text.Length
        End If
        Dim selStr = tBox.Text.Substring(first, last - first)
        ' Any line containing "://" is passed whole to ClickURL, which decides the outcome. Other
        ' lines return False.
        If selStr.Contains("://") Then
            Return ClickURL(selStr)
        Else
            Return False
        End If
    End Function

    Private Sub エクスプローラーMI_Click(sender As Object, e As EventArgs) Handles エクスプローラーMI.Click
        FileExecute("explorer.exe", "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}")
    End Sub

    Private Sub 透明化MI_Click(sender As Object, e As EventArgs) Handles 透明化MI.Click
        透明化MI.Checked = Not 透明化MI.Checked
        ' With transparency on, memo forms get xTransparency.Memo, and this form plus every used
        ' timer and line form get xTransparency.Form. Turning it off restores all of them to 1.0.
        ' Unused timer and line slots are skipped both ways.
        xTransparency.Used = 透明化MI.Checked
        If xTransparency.Used Then
            Dim Opac = xTransparency.Memo
            For i = 0 To xMemo.Max - 1
                xMemoForm(i).Opacity = Opac
            Next
            Opac = xTransparency.Form
            Me.Opacity = Opac
            For i = 0 To xTimer.Count - 1
                If xTimer(i).Used Then
                    xTimer(i).Form.Opacity = Opac
                End If
            Next
            For i = 0 To xLine.Count - 1
                If xLine(i).Used Then
                    xLine(i).Form.Opacity = Opac
                End If
            Next
        Else
            For i = 0 To xMemo.Max - 1
                xMemoForm(i).Opacity = 1.0
            Next
            Me.Opacity = 1.0
            For i = 0 To xTimer.Count - 1
                If xTimer(i).Used Then
                    xTimer(i).Form.Opacity = 1.0
                End If
            Next
            For i = 0 To xLine.Count - 1
                If xLine(i).Used Then
                    xLine(i).Form.Opacity = 1.0
                End If
            Next
        End If
    End Sub

    Private Sub Sleep抑制方式_Click(sender As Object, e As EventArgs) Handles MouseEventMI.Click, KeyEventMI.Click
        ' xAS_tt doubles as the idle-time counter in milliseconds: 0 means it is off, and a
        ' positive value means it is counting. With both methods unchecked it is armed at 1, and
        ' EventTimer_Tick then sends keys anyway and stops the timer after 50 idle minutes.
        If MouseEventMI.Checked = False AndAlso
           KeyEventMI.Checked = False Then
            xAS_tt = 1
        Else
            xAS_tt = 0
        End If
    End Sub

    Private Sub スリープ抑制MI_Click(sender As Object, e As EventArgs) Handles Sleep抑制MI.Click
        Select Case Sleep抑制MI.CheckState
            Case CheckState.Checked
                EventTimer.Stop()
                NotifyIcon.Text = "付箋紙"
                Sleep抑制MI.CheckState = CheckState.Unchecked
            Case Else
                ' Unchecked and Indeterminate both start the feature. The input record is primed
                ' for a relative mouse move, the current cursor X becomes the baseline, and three
                ' Shift presses come before the first Ctrl.
                x_SendInput(0).mi.dwFlags = MOUSEEVENTF_MOVED
                xAS_x0 = System.Windows.Forms.Cursor.Position.X
                xAS_n = 3
                xAS_r = New Random()
                If KeyEventMI.Checked = False AndAlso
                   MouseEventMI.Checked = False Then
                    KeyEventMI.Checked = True
                    MouseEventMI.Checked = True
                    System.Threading.Thread.Sleep(200)
                End If
                ' The first tick comes after 3 s, and later ticks use random intervals. Marking
                ' the previous tick as user activity makes the first tick eligible to inject input
                ' only if the user stays idle.
                EventTimer.Interval = 3000
                EventTimer.Start()
                xAS_ue0 = True
                xAS_eo0 = False
                ' The result is ignored. The call clears the pressed-since-last-poll bits that
                ' GetAsyncKeyState keeps, so earlier key presses do not count as activity on the
                ' first tick.
                ConfKeyInput()
                Sleep抑制MI.CheckState = CheckState.Checked
        End Select
        ' Both branches reset the idle counter, and an Alt keystroke ("%") follows a short pause.
        xAS_tt = 0
        System.Threading.Thread.Sleep(250)
        System.Windows.Forms.SendKeys.Send("%")
    End Sub

    Private Function ConfKeyInput() As Boolean
        ' The key states for a fixed set of virtual-key codes are summed, and a nonzero total
        ' counts as keyboard activity since the last poll.
        Return (GetAsyncKeyState(&H41) + GetAsyncKeyState(&H49) + GetAsyncKeyState(&H55) + GetAsyncKeyState(&H45) + GetAsyncKeyState(&H4F) +
                GetAsyncKeyState(&H26) + GetAsyncKeyState(&H28) + GetAsyncKeyState(&H25) + GetAsyncKeyState(&H27) +
                GetAsyncKeyState(&HD) + GetAsyncKeyState(&H20)) <> 0
    End Function

    Private Sub EventTimer_Tick(sender As Object, e As EventArgs) Handles EventTimer.Tick
        xAS_ue = False
        xAS_eo = False
        xAS_x1 = System.Windows.Forms.Cursor.Position.X

        ' Keyboard activity also resets the Shift countdown to 4. A cursor X that differs from the
        ' last tick's counts as activity too.
        If ConfKeyInput() Then
            xAS_ue = True
            xAS_n = 4
        Else
            If xAS_x0 <> xAS_x1 Then
                xAS_ue = True
            End If
        End If

        If xAS_ue Then
            ' Activity restarts an armed idle counter at 1. Idleness adds the elapsed interval,
            ' and beyond 3,000,000 ms (50 minutes) the timer stops and the menu shows
            ' Indeterminate.
            If xAS_tt > 0 Then
                xAS_tt = 1
            End If
        Else
            If xAS_tt > 0 Then
                xAS_tt += EventTimer.Interval
                If xAS_tt > 50 * 60 * 1000 Then
                    EventTimer.Stop()
                    xAS_tt = 0
                    Sleep抑制MI.CheckState = CheckState.Indeterminate
                    NotifyIcon.Text = "Abort" & vbLf & DateTime.Now.ToString("HH:mm:ss")
                    Exit Sub
                End If
            End If

            ' Input is injected only when the previous tick did not inject, so injections never
            ' happen on two ticks in a row.
            If xAS_eo0 = False Then
                Try
                    ' Keys are sent when the key method is checked or the idle counter is armed.
                    ' xAS_n Shift presses are followed by one Ctrl, after which the countdown
                    ' restarts at a random 2 to 4, because the upper bound of Next is exclusive.
                    If KeyEventMI.Checked Or xAS_tt > 0 Then
                        If xAS_n > 0 Then
                            System.Windows.Forms.SendKeys.Send("+")
                            xAS_n -= 1
                        Else
                            System.Windows.Forms.SendKeys.Send("^")
                            xAS_n = xAS_r.Next(2, 5)
                        End If
                        xAS_eo = True
                    End If
                    If MouseEventMI.Checked Then
                        ' When keys are also in use, the cursor is moved one pixel directly and
                        ' the moved X is kept in xAS_x1. That X becomes the next baseline, so the
                        ' next tick does not count this move as user activity. Otherwise SendInput
                        ' sends a one-pixel relative move in a random direction.
                        If KeyEventMI.Checked Then
                            If xAS_r.Next(2) > 0 Then
                                xAS_x1 += 1
                            Else
                                xAS_x1 -= 1
                            End If
                            System.Windows.Forms.Cursor.Position = New System.Drawing.Point(xAS_x1, System.Windows.Forms.Cursor.Position.Y)
                        Else
                            If xAS_r.Next(2) > 0 Then
                                x_SendInput(0).mi.dx = 1
                            Else
                                x_SendInput(0).mi.dx = -1
                            End If
                            SendInput(1, x_SendInput(0), System.Runtime.InteropServices.Marshal.SizeOf(GetType(SEND_INPUT)))
                        End If
                        xAS_eo = True
                    End If
                Catch ex As System.ComponentModel.Win32Exception
                    EventTimer.Stop()
                    Sleep抑制MI.CheckState = CheckState.Indeterminate

                    NotifyIcon.Text = "Win32例外" & vbLf & DateTime.Now.ToString("HH:mm:ss")
                    Exit Sub
                End Try
            End If
        End If
        ' The next interval is random, from 35000 to 144999 ms.
        EventTimer.Interval = xAS_r.Next(35000, 145000)
        ' The tray text shows the current tick's state, the next interval in seconds, the previous
        ' tick's state and the idle count. In each state field '*' means user activity, '+' means
        ' injected input and '-' means neither, so an example is "+72.345*｜1".
        If xAS_ue Then
            NotifyIcon.Text = "*"
        ElseIf xAS_eo Then
            NotifyIcon.Text = "+"
        Else
            NotifyIcon.Text = "-"
        End If
        NotifyIcon.Text &= EventTimer.Interval / 1000
        If xAS_ue0 Then
            NotifyIcon.Text &= "*"
        ElseIf xAS_eo0 Then
            NotifyIcon.Text &= "+"
        Else
            NotifyIcon.Text &= "-"
        End If
        If xAS_tt > 0 Then
            NotifyIcon.Text &= "｜" & xAS_tt
        End If
        ' The current values become the previous-tick values for the next comparison.
        xAS_x0 = xAS_x1
        xAS_ue0 = xAS_ue
        xAS_eo0 = xAS_eo
    End Sub

    Private Sub HELP_Click(sender As Object, e As EventArgs) Handles HELPMI.Click
        Dim help = New HelpMessage With {.Text =
            "《付箋紙》" & vbCrLf &
            "　行頭に書かれた☐(CTRL+^で入力)は☑できます。" & vbCrLf &
            "　編集画面にファイルをDropするとリンク(file://)が作成されます。" & vbCrLf &
            "　メモ帳の「リンクをコピー」から取得したリンク(Box://)を貼ることもできます。" & vbCrLf &
            "　付箋に画像ファイルをDropすると画像を表示できます。ホイールで拡大縮小。" & vbCrLf &
            "　$DATE$，$TIME$で日時を表示します。小文字なら短縮表示。" & vbCrLf &
            "　時間に時差を付けたい場合は$TIME-0700$のように指定します。" & vbCrLf &
            "　$X-Day=26/7/5$のように記述するとXデー迄の残日数を表示します。" & vbCrLf &
            "　$X-Day=26/7/5 4:18$のように時刻を指定すると時間も表示します。" & vbCrLf &
            "　常駐アイコンは " & System_Name & ".ico で変更できます。" & vbCrLf &
            "　大きなフォントサイズは小さく変換されます。105➡10.5" & vbCrLf &
            "　コピー(これ以降)は__END__までをコピーします。" & vbCrLf & vbCrLf &
            "《メモ帳》" & vbCrLf &
            "　アイコンのダブルクリックで起動します。" & vbCrLf &
            "　BOXをクリックしてデータフォルダを設定してから利用します。" & vbCrLf &
            "　新規作成はNEW、削除はDEL、編集禁止の解除はR/Oボタンです。" & vbCrLf &
            "　BOXの初期化は右クリック。並びはCTRL+カーソルで変更できます。" & vbCrLf &
            "　拡張子が.keyのフォルダまたは.🔐(CTRL+\)のファイルは鍵付になります。" & vbCrLf &
            "　拡張子.smtのテキストはファイルをDropすることで画像を挿入できます。" & vbCrLf &
            "　先頭が . で始まるファイルはファイルリストに表示されません。" & vbCrLf &
            "　別窓は表示専用です。[Insert]で編集できますが保存されません。" & vbCrLf & vbCrLf &
            "《シャミタイマー》" & vbCrLf &
            "　左のSETは設定分後、右のSETは設定した時間にタイムアウトします。" & vbCrLf &
            "　0分後を設定すると経過時間を表示します。" & vbCrLf &
            "　タイムアウト音は " & System_Name & ".wav で変更できます。（要再起動）" & vbCrLf & vbCrLf &
            "《ランチャー》" & vbCrLf &
            "　ランチメニュー.txt を用意することで「その他」からファイルを実行できます。" & vbCrLf &
            "　メニュー表示と起動したいプログラムのパスを , で区切り記述します。" & vbCrLf & vbCrLf &
            "　　エディタ,C:\Program Files\edlin.exe /b" & vbCrLf & vbCrLf &
            "　' で始まる行はコメント行です。---で始まる行は区切線になります。" & vbCrLf &
            "　-->文字列で始まる行は--<で始まる行までサブメニューになります。" & vbCrLf &
            "　　-->メモ・付箋" & vbCrLf &
            "　　起動,C:\ETC\garnetro.EXE" & vbCrLf &
            "　　ポータル,http://memo-portal.example/garnetro/" & vbCrLf &
            "　　--<" & vbCrLf &
            "　MACアドレスを記述するとWakeOnLan機器を起動します。" & vbCrLf &
            "　ブロードキャストアドレスは , で区切り記述します。" & vbCrLf &
            "　　LanHDD,00:11:AB:BA:AC:DC,192.168.0.255"}
        ' Show runs on a thread-pool task, not on the UI thread.
        Task.Run(AddressOf help.Show)
    End Sub
End Class
End Namespace
