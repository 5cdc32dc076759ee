' Runs one countdown, alarm-clock or lap-timer window that claims a free slot in the shared
' DTM.xTimer array on load and releases it on close. SetTime or SetRemain fills the hour, minute
' and second fields through TimerSet. StartTimer then starts the form's Timer, whose Tick handler
' counts those fields down, or up in lap mode. When a countdown reaches zero it plays a sound,
' shows a notice, and may repeat or start a suspend, hibernate or shutdown. Minimized and
' Justsized switch between a clock-only size and the full settings layout, while a
' PowerModeChanged subscription realigns the count after sleep and can arm a wake-up timer.
Imports System.Media
Imports System.Windows.Forms
Imports System.Threading
Imports Microsoft.Win32
Namespace garnetro
Friend Class FormT
    '終端識別
    Private xI As Integer
    Private xTnum As Integer
    '設定時間入力
    Private xSetTimerValue As Integer
    Private xTimeMode As Boolean
    Private xSetTime As Date
    ''' <summary>
    ''' Wall-clock second at which each counted minute should end; Tick compares Date.Now.Second
    ''' with it to pick the next seconds value.
    ''' </summary>
    Private xSetSec As Integer
    ''' <summary>
    ''' xTCh, xTCm and xTcs are the live hours, minutes and seconds on the label; xTShm caches the
    ''' hours-and-minutes prefix.
    ''' </summary>
    Private xTCh As UInteger
    Private xTCm As Integer
    Private xTcs As Integer
    Private xTShm As String
    ''' <summary>
    ''' Compact size measured by Minimized; FormClosing compares the current size with it.
    ''' </summary>
    Private xMinSize As Size
    ''' <summary>
    ''' Reset to None when an alarm fires and set by the notice's OK button; PowerDown acts only
    ''' while it is still None.
    ''' </summary>
    Private xResult As DialogResult
    ''' <summary>
    ''' True while hTimer holds an armed waitable timer that the next resume must cancel and close.
    ''' </summary>
    Private xWTResume As Boolean
    Private xTResume As Boolean
    Private xStWtMode As Boolean
    Private xStartTime As Date
    ''' <summary>
    ''' Length of xTShm when the lap layout was last measured; a longer hour field forces a
    ''' re-layout.
    ''' </summary>
    Private x桁 As Integer
    ''' <summary>
    ''' Stops a repeating alarm from stacking a second notice while one is open.
    ''' </summary>
    Private xTOM As Boolean
    Private hTimer As IntPtr

    'Win32 API
    Public Declare Auto Function CreateWaitableTimer Lib "kernel32" (lpTimerAttributes As IntPtr, ByVal bManualReset As Boolean, ByVal lpTimerName As String) As IntPtr
    ''' <summary>
    ''' A negative pDueTime is a relative delay in 100 ns units, and fResume True asks the timer to
    ''' wake a sleeping machine.
    ''' </summary>
    Public Declare Auto Function SetWaitableTimer Lib "kernel32" (hTimer As IntPtr, ByRef pDueTime As Long, ByVal lPeriod As Integer, pfnCompletionRoutine As IntPtr, lpArgToCompletionRoutine As IntPtr, ByVal fResume As Boolean) As Boolean
    Public Declare Auto Function CancelWaitableTimer Lib "kernel32" (ByVal hTimer As IntPtr) As Boolean
    Public Declare Auto Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean

    'シャミメモ起動時meg
    Private Shared ReadOnly x起動msg As String = "時間指定でのみ利用できます。" & vbCrLf &
                         "スリープまたは休止でご利用ください。" & vbCrLf &
                         "電源管理詳細の『スリープ解除タイマーの許可』が有効になっている必要があります。"

    ''' <summary>
    ''' Takes the first unused slot. With three slots all in use, xI becomes 3 and the array grows
    ''' to four elements.
    ''' </summary>
    Private Sub FormT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        xTOM = False
        xI = -1
        Dim Values, TValues As Integer
        For ii As Integer = 0 To DTM.xTimer.Count - 1
            If DTM.xTimer(ii).Used = False Then
                xI = ii
                Exit For
            End If
        Next
        If xI < 0 Then
            xI = DTM.xTimer.Count()
            ReDim Preserve DTM.xTimer(xI)
        End If
        DTM.xTimer(xI).Used = True
        DTM.xTimer(xI).Form = Me
        xTnum = xI + 1
        Text = "シャミタイマー " & xTnum.ToString
        ' Gives each window a random hue from 0 to 359 and saturation from 25 to 64.
        Dim r As New Random()
        Values = Math.Floor(r.Next(0, 360))
        TValues = r.Next(25, 65)
        Label1.BackColor = DTM.HSVtoRGB(Values, TValues, 255)
        BackColor = Label1.BackColor

        ' TopMost starts False, so FrontTop's toggle makes only the first ten windows topmost.
        If xI < 10 Then
            FrontTop()
        End If

        一時停止MI.Enabled = False
        設定MI.Checked = True
        ComBox.SelectedIndex = 0
        NumT1.Value = Date.Now.Hour
        NumR1.Select(0, NumR1.Text.Length)
        If DTM.xTransparency.Used Then
            Opacity = DTM.xTransparency.Form
        End If

    End Sub

    ''' <summary>
    ''' SystemEvents is static, so the handler added here is removed in FormClosed; otherwise it
    ''' would outlive the form.
    ''' </summary>
    Private Sub FormT_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        AddHandler SystemEvents.PowerModeChanged, AddressOf PowerModeChanged
    End Sub

    Private Sub FormT_Closed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Timer.Stop()
        RemoveHandler SystemEvents.PowerModeChanged, AddressOf PowerModeChanged
        If xI >= 0 Then
            DTM.xTimer(xI).Used = False
            DTM.xTimer(xI).Form = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A user close becomes a collapse to the compact view; only a close from the compact view, or
    ''' a close for another reason, goes through.
    ''' </summary>
    Private Sub FormT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '終了の拒否
        If (設定MI.Checked Or Me.Size <> xMinSize) AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Minimized()
        End If
    End Sub

    Private Sub SetTime_Click(sender As Object, e As EventArgs) Handles Bt_T.Click
        SetTime()
    End Sub

    Private Sub NumT1_KeyDown(sender As Object, e As KeyEventArgs) Handles NumT1.KeyDown, NumT2.KeyDown
        If e.KeyData = Keys.Enter Then
            SetTime()
        End If
    End Sub

    Private Sub SetRemain_Click(sender As Object, e As EventArgs) Handles Bt_R.Click
        SetRemain()
    End Sub

    Private Sub NumR1_KeyDown(sender As Object, e As KeyEventArgs) Handles NumR1.KeyDown
        If e.KeyData = Keys.Enter Then
            SetRemain()
        End If
    End Sub

    ''' <summary>
    ''' Counts seconds to the next time the clock shows the chosen hh:mm. At 23:50:20 with 00:10
    ''' chosen, dt is 10-1430+1440=20 minutes, so the value is 1180 s. Choosing the current minute
    ''' waits a full day.
    ''' </summary>
    Private Sub SetTime()
        '時間入力
        xTimeMode = True
        xStWtMode = False
        Dim nt As Date = Date.Now
        Dim nh, nm, ns As Integer
        nh = nt.Hour
        nm = nt.Minute
        ns = nt.Second
        Dim th As Integer = NumT1.Value * 60 + NumT2.Value
        Dim nhm As Integer = nh * 60 + nm
        Dim dt As Integer = th - nhm
        If th <= nhm Then
            dt = dt + 1440
        End If
        xSetTimerValue = dt * 60 - ns
        xSetTime = Date.Now.AddSeconds(xSetTimerValue)
        ' The target lies on a minute boundary, so minutes end at second 0.
        xSetSec = 0
        StartTimer()
        一時停止MI.Enabled = False
        一時停止MI.Text = "一時停止"
        一時停止MI.Checked = False
        Text = "Alarm" & xTnum.ToString & NumT1.Value.ToString(" 00:") & NumT2.Value.ToString("00")
    End Sub

    ''' <summary>
    ''' A value of 0 minutes selects lap mode and counts up from zero.
    ''' </summary>
    Private Sub SetRemain()
        '残り時間入力
        xTimeMode = False
        If NumR1.Value = 0 Then
            'ストップウォッチモード
            xStWtMode = True
            xSetTimerValue = 0
            xSetSec = 0
            一時停止MI.Text = "LAP TIME"
            一時停止MI.CheckState = CheckState.Indeterminate
            ' Seven is the length of " 00:00:", so lap mode re-lays out only once the hours need
            ' three digits.
            x桁 = 7
            Text = "ラップタイマー " & xTnum.ToString
        Else
            'シャミタイマー
            xStWtMode = False
            xSetTimerValue = NumR1.Value * 60
            ' Each counted minute should end one second after the start second. Starting at second
            ' 45 gives 46, and starting at second 59 wraps to 0.
            xSetSec = Date.Now.Second + 1
            If xSetSec >= 60 Then
                xSetSec = 0
            End If
            一時停止MI.Text = "一時停止"
            一時停止MI.Checked = False
            Text = "シャミタイマー " & xTnum.ToString
        End If
        StartTimer()
    End Sub

    Private Sub 手前に表示_Click(sender As Object, e As EventArgs) Handles 前面表示MI.Click
        FrontTop()
    End Sub

    Private Sub FrontTop()
        TopMost = Not TopMost
        前面表示MI.Checked = TopMost

    End Sub

    Private Sub 一時停止_Click(sender As Object, e As EventArgs) Handles 一時停止MI.Click
        Pause()
    End Sub

    ''' <summary>
    ''' In lap mode this prepends the current reading to TextBox as a lap. Otherwise it toggles
    ''' pause, but does nothing once the label shows the zero reading.
    ''' </summary>
    Private Sub Pause()
        If xStWtMode Then
            TextBox.Text = "LAP:" & Label1.Text & vbCrLf & TextBox.Text
            If 設定MI.Checked = False Then
                Justsized()
            End If
        ElseIf Label1.Text <> " 00:00'00 " Then
            If Timer.Enabled Then
                Timer.Stop()
                一時停止MI.Checked = True
                Text = "シャミタイマー ⏸"
            Else
                ' Re-anchors xSetSec so the xTcs seconds left end on a wall-clock second. At
                ' second 50 with 20 seconds left, 71 becomes 11.
                xSetSec = Date.Now.Second + xTcs + 1
                If xSetSec >= 60 Then
                    xSetSec -= 60
                End If
                If xSetSec >= 60 Then
                    xSetSec = 0
                End If
                Timer.Start()
                一時停止MI.Checked = False
                Text = "シャミタイマー " & xTnum.ToString
            End If
        End If
    End Sub

    Private Sub 設定_Click(sender As Object, e As EventArgs) Handles 設定MI.Click
        Settings()
    End Sub

    Private Sub Settings()
        If 設定MI.Checked Then
            Minimized()
        Else
            Justsized()
        End If

    End Sub

    ''' <summary>
    ''' Records the start time for lap mode, shows the initial value, starts ticking and collapses
    ''' to the clock-only view.
    ''' </summary>
    Private Sub StartTimer()
        xStartTime = Date.Now
        TimerSet(xSetTimerValue)
        Timer.Start()
        一時停止MI.Enabled = True
        Minimized()

    End Sub

    ''' <summary>
    ''' Hides every input so AutoSize shrinks the form to the label, then fixes that size. The
    ''' controls are shown again but lie outside the frozen client area.
    ''' </summary>
    Private Sub Minimized()
        TextBox.Visible = False
        Label2.Visible = False
        Label3.Visible = False
        CheckBox.Visible = False
        NumR1.Visible = False
        NumT1.Visible = False
        NumT2.Visible = False
        Bt_R.Visible = False
        Bt_T.Visible = False
        ComBox.Visible = False
        AutoSize = True
        Size = New Size(0, 0)
        xMinSize = Size
        AutoSize = False
        Size = xMinSize
        TextBox.Visible = True
        Label2.Visible = True
        Label3.Visible = True
        CheckBox.Visible = True
        NumR1.Visible = True
        NumT1.Visible = True
        NumT2.Visible = True
        Bt_R.Visible = True
        Bt_T.Visible = True
        ComBox.Visible = True
        設定MI.Checked = False

    End Sub

    ''' <summary>
    ''' Autosizes with all controls visible, then moves the form so its right and bottom edges stay
    ''' inside its screen's working area.
    ''' </summary>
    Private Sub Justsized()
        AutoSize = True
        Size = New Size(0, 0)
        Dim J2SSiz As Size = Size
        AutoSize = False
        Size = J2SSiz
        設定MI.Checked = True
        Dim MWARect As Rectangle = Screen.GetWorkingArea(Me)
        Dim nX, nY As Integer
        If Location.X + Me.Width > MWARect.X + MWARect.Width Then
            nX = MWARect.X + MWARect.Width - Me.Width
        Else
            nX = Location.X
        End If
        If Location.Y + Me.Height > MWARect.Y + MWARect.Height Then
            nY = MWARect.Y + MWARect.Height - Me.Height
        Else
            nY = Location.Y
        End If
        Location = New Point(nX, nY)

    End Sub

    ''' <summary>
    ''' Splits seconds into fields, so 3725 gives 1 h, 2 min, 5 s and " 01:02'". Zero or less gives
    ''' all zeros with a colon separator.
    ''' </summary>
    Private Sub TimerSet(ByVal t As Integer)
        If t <= 0 Then
            xTCh = 0
            xTCm = 0
            xTcs = 0
            xTShm = " 00:00:"
        Else
            xTCh = t \ 3600
            t = t Mod 3600
            xTCm = t \ 60
            xTcs = t Mod 60
            xTShm = xTCh.ToString(" 00:") & xTCm.ToString("00") & "'"
        End If
        Label1.Text = xTShm & DTM.xTSS(xTcs)

    End Sub

    ''' <summary>
    ''' Treats each tick as one second. After a resume it first realigns the fields with the wall
    ''' clock.
    ''' </summary>
    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        If xTResume Then
            If xTimeMode Then
                ' One second is added because the decrement below takes it off again this tick.
                Dim Rtime As TimeSpan = xSetTime - Date.Now
                If Rtime.TotalSeconds > 0 Then
                    TimerSet(Rtime.TotalSeconds + 1)
                Else
                    ' The target has already passed, so 1 makes this tick's decrement reach zero
                    ' and fire the alarm.
                    TimerSet(1)
                End If
            Else
                If xStWtMode Then
                    '<HD_Timer>
                    xTcs = 60
                Else
                    xSetSec = Date.Now.Second + xTcs
                    If xSetSec >= 60 Then
                        xSetSec -= 60
                    End If
                End If
            End If
            xTResume = False
        End If
        ' Lap mode counts seconds locally and rebuilds all fields from xStartTime at each minute,
        ' so drift lasts at most a minute.
        If xStWtMode Then
            xTcs += 1
            If xTcs >= 60 Then
                Dim PT As UInteger = (Date.Now - xStartTime).TotalSeconds
                xTCh = PT \ 3600
                PT = PT Mod 3600
                xTCm = PT \ 60
                xTcs = PT Mod 60
                xTShm = xTCh.ToString(" 00:") & xTCm.ToString("00") & ":"
            End If
            Label1.Text = xTShm & DTM.xTSS(xTcs)
            '<HD_Timer>
            If xTShm.Length <> x桁 Then
                Justsized()
                Minimized()
                x桁 = xTShm.Length
            End If
        Else
            ' At each minute rollover, the next seconds value depends on where the clock stands
            ' against xSetSec.
            xTcs -= 1
            If xTcs < 0 Then
                Dim ns As Integer = Date.Now.Second
                If ns - xSetSec < -30 Then 'xSetSec ≧ 30
                    ns += 60
                ElseIf ns - xSetSec > 30 Then ' xSetSec near 0 and the tick early, e.g. 0 and 59 give -1.
                    ns -= 60
                End If
                Dim x As Integer = ns - xSetSec
                ' A tick one or two seconds early gets 60, and one or two seconds late gets 58.
                ' For example, xSetSec 46 with ns 48 gives x=2 and so 58. Larger gaps are ignored
                ' and give 59.
                Select Case x
                    Case 0
                        xTcs = 59
                    Case -1, -2
                        xTcs = 60
                    Case 1, 2
                        xTcs = 58
                    Case Else
                        xTcs = 59
                End Select
                xTCm -= 1
                If xTCm < 0 Then
                    xTCm = 59
                    xTCh -= 1
                End If
                xTShm = xTCh.ToString(" 00:") & xTCm.ToString("00") & "'"
            End If
            Label1.Text = xTShm & DTM.xTSS(xTcs)

            ' None of the fields are negative here, so the sum is zero only when all three are
            ' zero.
            If CUInt(xTCh) + xTCm + xTcs = 0 Then
                ' CheckBox item 0 repeats the alarm. Clock mode moves xSetTime a day ahead and
                ' counts 86400 s, while remaining mode reloads the set duration.
                If CheckBox.GetItemChecked(0) Then
                    If xTimeMode Then
                        xSetTime = xSetTime.AddDays(1)
                        TimerSet(86400)
                    Else
                        TimerSet(xSetTimerValue)
                    End If
                Else
                    Timer.Stop()
                    一時停止MI.Enabled = False
                End If
                'wav
                If DTM.xTWav Then
                    My.Computer.Audio.Play(DTM.xMyPath & "\garnetro.wav", AudioPlayMode.Background)
                Else
                    SystemSounds.Asterisk.Play()
                End If
                '<HD_Timer>
                Dim xMSG As String
                ' The notice falls back to a default text when TextBox is empty or still holds the
                ' startup hint; line breaks become LF.
                If TextBox.Text = "" OrElse TextBox.Text = x起動msg Then
                    xMSG = "シャミタイマー " & xTnum.ToString & " が満了しました。"
                Else
                    xMSG = TextBox.Text.Replace(vbCrLf, vbLf)
                End If

                ' ComBox entries 1 to 3 start PowerDown on a worker. xResult is reset first so
                ' pressing OK within its delay cancels the power action.
                If ComBox.SelectedIndex = 1 Or ComBox.SelectedIndex = 2 Or ComBox.SelectedIndex = 3 Then
                    xResult = DialogResult.None
                    Dim id As Integer = ComBox.SelectedIndex
                    Task.Run(Sub() PowerDown(id))
                End If
                ' The form is forced topmost so the notice shows, and it returns to the menu's
                ' setting after OK.
                TopMost = True
                ' The notice runs on the UI thread, after this tick.
                BeginInvoke(New MethodInvoker(Sub()
                             Activate()
                             If xTOM = False Then
                                 xTOM = True
                                 xResult = MessageBox.Show(Me, xMSG, "シャミタイマー満了", MessageBoxButtons.OK)
                                 If DTM.xTWav Then
                                     My.Computer.Audio.Stop()
                                 End If
                                 TopMost = 前面表示MI.Checked
                                 xTOM = False
                             End If
                         End Sub))

            End If
        End If
    End Sub

    ''' <summary>
    ''' Waits ten seconds and then, if the notice is still unanswered, suspends (1), hibernates (2)
    ''' or shuts down at once (3).
    ''' </summary>
    Private Sub PowerDown(id As Integer)
        Thread.Sleep(10000)
        If xResult = DialogResult.None Then
            Select Case id
                Case 1
                    Application.SetSuspendState(PowerState.Suspend, False, False)
                Case 2
                    Application.SetSuspendState(PowerState.Hibernate, False, False)
                Case 3
                    Process.Start("shutdown.exe", "/s /t 0")
            End Select
        End If

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        DTM.PopClipboard()
    End Sub

    Private Sub Label1_DoubleClick(sender As Object, e As EventArgs) Handles Label1.DoubleClick
        DTM.PushClipboard()
        Label_DoubleClick()
    End Sub

    Private Sub Me_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        Label_DoubleClick()
    End Sub

    ''' <summary>
    ''' Double-clicking at the zero reading opens or closes settings. Otherwise it pauses or records
    ''' a lap only when that menu item is enabled.
    ''' </summary>
    Private Sub Label_DoubleClick()
        If Label1.Text = " 00:00'00 " Then
            Settings()
        Else
            If 一時停止MI.Enabled Then
                Pause()
            End If

        End If
    End Sub

    ''' <summary>
    ''' On resume the next tick realigns the count, and any armed waitable timer is cancelled and
    ''' closed.
    ''' </summary>
    Private Sub PowerModeChanged(sender As Object, e As PowerModeChangedEventArgs)
        '<HD_Timer>
        If e.Mode = PowerModes.Resume Then
            xTResume = True
            If xWTResume Then
                CancelWaitableTimer(hTimer)
                CloseHandle(hTimer)
                xWTResume = False
            End If
        ElseIf e.Mode = PowerModes.Suspend Then
            ' Only a running clock-mode timer with ComBox entry 4 arms a one-shot wake timer,
            ' about a minute before the alarm and never under 60 s. With 600 s left, dt becomes
            ' 540 and t becomes -5400000000.
            If xTimeMode AndAlso ComBox.SelectedIndex = 4 Then
                Dim dw As TimeSpan = xSetTime - Date.Now
                Dim dt As Double = dw.TotalSeconds
                If dt > 60 Then
                    dt -= 60
                End If
                If dt < 60 Then
                    dt = 60
                End If
                Dim t As Long = -dt * 10000000
                If Timer.Enabled Then
                    hTimer = CreateWaitableTimer(Nothing, False, Nothing)
                    SetWaitableTimer(hTimer, t, 0, Nothing, Nothing, True)
                    xWTResume = True
                    DTM.ResumeTimer.Enabled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Entry 4 puts the hint text into an empty TextBox; leaving entry 4 removes the hint only if
    ''' the text is unchanged.
    ''' </summary>
    Private Sub ComBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComBox.SelectedIndexChanged
        If ComBox.SelectedIndex = 4 Then
            If TextBox.Text = "" Then
                TextBox.Text = x起動msg
            End If
        Else
            If TextBox.Text = x起動msg Then
                TextBox.Text = ""
            End If
        End If

    End Sub

    Private Sub タスクバーに表示_Click(sender As Object, e As EventArgs) Handles タスクバーMI.Click
        ShowInTaskbar = Not ShowInTaskbar
        タスクバーMI.Checked = ShowInTaskbar

    End Sub

    ''' <summary>
    ''' Values past the ends wrap, so 60 becomes 0 and -1 becomes 59; NumT1 below wraps hours
    ''' between 0 and 23 the same way.
    ''' </summary>
    Private Sub NumT2_ValueChanged(sender As Object, e As EventArgs) Handles NumT2.ValueChanged
        If NumT2.Value > 59 Then
            NumT2.Value = 0
        End If
        If NumT2.Value < 0 Then
            NumT2.Value = 59
        End If

    End Sub

    Private Sub NumT1_ValueChanged(sender As Object, e As EventArgs) Handles NumT1.ValueChanged
        If NumT1.Value > 23 Then
            NumT1.Value = 0
        End If
        If NumT1.Value < 0 Then
            NumT1.Value = 23
        End If

    End Sub

End Class
End Namespace
