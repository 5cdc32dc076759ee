' A timer window that counts down to a clock time or for a number of minutes, or counts up with
' laps when zero minutes are set. Each instance claims a free slot in the shared xTimer array on
' load and frees it on close. SetTime or SetRemain work out a total of seconds, and StartTimer
' shows it through TimerSet and starts Timer1. Each tick then steps the display one second and
' corrects the minute rollover against the wall clock. On expiry the window may repeat, plays a
' sound, shows a topmost box and can suspend or hibernate the machine. Power events force a
' recompute after resume and can arm a kernel waitable timer to wake the machine before the target
' time.
Imports Microsoft.Win32
Imports System.Threading

Namespace Jalviria
Friend Class FormT

    ''' <summary>
    ''' Slot index in xTimer, -1 until load claims one; the close handler releases the slot only
    ''' when this is not negative.
    ''' </summary>
    Private xI As Integer
    Private xTnum As Integer
    ''' <summary>
    ''' Total seconds of the current setting; a repeating remaining-time timer reloads this value on
    ''' expiry.
    ''' </summary>
    Private xSetTimerValue As Integer
    Private xTimeMode As Boolean
    ''' <summary>
    ''' Absolute target instant in clock-time mode, used to recompute the display after a resume and
    ''' to time the wake-up before a suspend.
    ''' </summary>
    Private xSetTime As Date
    ''' <summary>
    ''' Wall-clock second (0–59) at which the next minute rollover is expected; the tick handler
    ''' compares the current second with it.
    ''' </summary>
    Private xSetSec As Integer
    ''' <summary>
    ''' Displayed hours, minutes and seconds, plus the cached hour-minute prefix of Label1, which is
    ''' rebuilt only when the minutes change.
    ''' </summary>
    Private xTCh As UInt32
    Private xTCm As Integer
    Private xTcs As Integer
    Private xTShm As String
    ''' <summary>
    ''' Compact size recorded by Minimized; FormClosing compares the current size against it.
    ''' </summary>
    Private xMinSize As Size
    ''' <summary>
    ''' Result of the expiry box, set to None before the power-down thread starts and read by that
    ''' thread after its wait.
    ''' </summary>
    Private xResult As DialogResult
    ''' <summary>
    ''' True while hTimer holds an open waitable timer that the resume handler must cancel and
    ''' close.
    ''' </summary>
    Private xWTResume As Boolean
    ''' <summary>
    ''' Set by the resume event and cleared by the next tick once the display has been corrected.
    ''' </summary>
    Private xTResume As Boolean
    Private xStWtMode As Boolean
    Private xStartTime As Date
    ''' <summary>
    ''' Last length of the lap prefix; " 00:00:" has 7 characters, and 100 hours gives 8, which
    ''' triggers a relayout.
    ''' </summary>
    Private x桁 As Integer

    Private Sub FormT_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'タイマー番号の決定
        xI = -1
        ' The first unused slot is reused; if all three of three slots are used, xI becomes 3 and
        ' the array grows to four elements.
        For i = 0 To xTimer.Count - 1
            If xTimer(i).Used = False Then
                xI = i
                Exit For
            End If
        Next
        If xI < 0 Then
            xI = xTimer.Count
            ReDim Preserve xTimer(xI)
        End If
        xTimer(xI).Used = True
        xTimer(xI).Form = Me
        xTnum = xI + 1

        'フォーム初期化
        Text = "シャミタイマー " & xTnum.ToString
        Dim r As New Random
        ' A random hue of 0–359 and a value of 190–229 give each window its own background colour.
        Dim h As Integer = Math.Floor(r.Next(0, 360))
        Dim v As Integer = r.Next(190, 230)
        Label1.BackColor = HSVtoRGB(h, 255, v)
        BackColor = Label1.BackColor
        ' FrontTop toggles TopMost, so only the first ten slots get the toggle at load.
        If xI < 10 Then FrontTop()
        一時停止MI.Enabled = False
        設定MI.Checked = True
        ComboBox1.SelectedIndex = 0
        NumT1.Value = Date.Now.Hour
        ' Selecting the whole text lets typed digits replace the current value.
        NumR1.Select(0, NumR1.Text.Length)
        If xTransparency.Used Then Opacity = xTransparency.Form

    End Sub

    Private Sub FormT_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' The handler is on a static event, so it is paired with the RemoveHandler in FormClosed;
        ' otherwise it would keep firing for closed windows.
        AddHandler SystemEvents.PowerModeChanged, AddressOf PowerModeChanged

    End Sub

    Private Sub FormT_Closed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Timer1.Stop()
        RemoveHandler SystemEvents.PowerModeChanged, AddressOf PowerModeChanged
        If xI >= 0 Then
            xTimer(xI).Used = False
            xTimer(xI).Form = Nothing
        End If

    End Sub

    'タイマーフォームは閉じずに最少化させるので、ここで閉じる操作をキャンセルするかどうか
    Private Sub FormT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' A user close is turned into shrinking to compact size unless the form is already compact
        ' with settings hidden, so a second close really closes it; closes for other reasons
        ' always go through.
        If 設定MI.Checked = True Or Me.Size <> xMinSize Then
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Minimized()
            End If
        End If

    End Sub


#Region "ボタン等の処理"

    Private Sub SetTime_Click(sender As Object, e As EventArgs) Handles ButtonT.Click

        SetTime()

    End Sub

    Private Sub NumT1_KeyDown(sender As Object, e As KeyEventArgs) Handles NumT2.KeyDown, NumT1.KeyDown

        If e.KeyData = Keys.Enter Then SetTime()

    End Sub

    Private Sub SetRemain_Click(sender As Object, e As EventArgs) Handles ButtonR.Click

        SetRemain()

    End Sub

    Private Sub NumR1_KeyDown(sender As Object, e As KeyEventArgs) Handles NumR1.KeyDown

        If e.KeyData = Keys.Enter Then SetRemain()

    End Sub

    Private Sub SetTime()

        'フラグ類の初期化
        xTimeMode = True
        xStWtMode = False

        Dim Ns = Date.Now
        Dim h0 As Integer = Ns.Hour
        Dim m0 As Integer = Ns.Minute
        Dim s0 As Integer = Ns.Second
        Dim h As Integer = NumT1.Value
        Dim m As Integer = NumT2.Value
        Dim t As Integer
        ' Example: at 23:50:20 with 0:10 set, t=10 and t0=1430, so t1=-1420+1440=20 and the value
        ' is 20*60-20=1180 s. Setting the current minute gives a full day.
        t = h * 60 + m                       'セット時刻の0時からの分数
        Dim t0 = h0 * 60 + m0                '現在時刻の0時からの分数
        Dim t1 = t - t0                      'セットしようとしている残り分数
        If t <= t0 Then t1 = t1 + 1440       'セット時刻が過ぎている場合は、1日分の分数を補正する
        xSetTimerValue = t1 * 60 - s0        'タイマーセット時間（s）
        xSetTime = Date.Now.AddSeconds(xSetTimerValue)    'タイマーセット時刻
        ' The target falls on a whole minute, so rollovers are expected at second 0.
        xSetSec = 0                          'タイマー時刻修正用の秒計測時刻
        StartTimer()
        一時停止MI.Enabled = False
        一時停止MI.Text = "一時停止"
        一時停止MI.Checked = False
        Text = "シャミタイマー " & xTnum.ToString

    End Sub

    Private Sub SetRemain()

        'フラグ類設定
        xTimeMode = False
        ' Zero minutes selects the stopwatch, counting up from zero.
        If NumR1.Value = 0 Then
            xStWtMode = True
            xSetTimerValue = 0
            xSetSec = 0
            一時停止MI.Text = "LAP TIME"
            一時停止MI.CheckState = CheckState.Indeterminate
            x桁 = 7
        Else
            xStWtMode = False
            xSetTimerValue = NumR1.Value * 60        'タイマーセット時間（s）
            ' Minutes should roll over each time the wall clock reaches this second; at second 59,
            ' 60 wraps to 0.
            xSetSec = Date.Now.Second + 1            'タイマー時刻修正用の秒計測時刻
            If xSetSec >= 60 Then xSetSec = 0
            一時停止MI.Text = "一時停止"
            一時停止MI.Checked = False
        End If

        StartTimer()
        Text = "シャミタイマー " & xTnum.ToString

    End Sub

    'メニューその1
    Private Sub 手前に表示_Click(sender As Object, e As EventArgs) Handles 前面表示MI.Click

        FrontTop()

    End Sub

    Private Sub FrontTop()

        TopMost = Not TopMost
        前面表示MI.Checked = TopMost

    End Sub

    'メニューその2
    Private Sub 一時停止_Click(sender As Object, e As EventArgs) Handles 一時停止MI.Click

        Pause()

    End Sub

    Private Sub Pause()

        'ラップモードの場合
        If xStWtMode Then
            Dim s As String
            s = "LAP:" & Label1.Text
            TextBox1.Text = s & vbCrLf & TextBox1.Text
            If 設定MI.Checked = False Then
                Justsized()
            End If
        Else
            '一時停止する
            '一時停止・再開中ならトグル
            If Label1.Text <> " 00:00'00 " Then
                If Timer1.Enabled Then
                    Timer1.Stop()
                    一時停止MI.Checked = True
                    Text = "シャミタイマー ⏸"
                Else
                    ' On resume the rollover second is now, plus the seconds left in this minute,
                    ' plus one. Example: now 40 with 25 left gives 66, which wraps to 6.
                    xSetSec = Date.Now.Second + xTcs + 1
                    If xSetSec >= 60 Then xSetSec -= 60
                    If xSetSec >= 60 Then xSetSec = 0
                    Timer1.Start()
                    一時停止MI.Checked = False
                    Text = "シャミタイマー " & xTnum.ToString
                End If
            End If
        End If

    End Sub

    'メニューその3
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

    'タイマースタート時の処理
    Private Sub StartTimer()

        xStartTime = Date.Now
        TimerSet(xSetTimerValue)
        Timer1.Start()
        一時停止MI.Enabled = True
        Minimized()

    End Sub

    'コントロールを最少化
    Private Sub Minimized()

        ' With the settings controls hidden, auto-size fits the form to Label1. That size is
        ' recorded and fixed, and then the controls are shown again outside the compact area.
        TextBox1.Visible = False
        Label2.Visible = False
        Label3.Visible = False
        CheckBox1.Visible = False
        NumR1.Visible = False
        NumT1.Visible = False
        NumT2.Visible = False
        ButtonR.Visible = False
        ButtonT.Visible = False
        ComboBox1.Visible = False
        AutoSize = True
        Size = New Size(0, 0)
        xMinSize = Size
        AutoSize = False
        Size = xMinSize
        TextBox1.Visible = True
        Label2.Visible = True
        Label3.Visible = True
        CheckBox1.Visible = True
        NumR1.Visible = True
        NumT1.Visible = True
        NumT2.Visible = True
        ButtonR.Visible = True
        ButtonT.Visible = True
        ComboBox1.Visible = True
        設定MI.Checked = False

    End Sub

    'コントロールを復活
    Private Sub Justsized()

        ' With every control visible, auto-size grows the form to fit them before the size is
        ' fixed again.
        AutoSize = True
        Size = New Size(0, 0)
        Dim Sz As Size
        Sz = Size
        AutoSize = False
        Size = Sz
        設定MI.Checked = True

        Dim myScreen As Rectangle = Screen.GetWorkingArea(Me)
        Dim fx As Integer
        Dim fy As Integer
        ' The enlarged form is pulled back inside the working area. Example: an area 1920 wide,
        ' with X 1800 and width 300, moves X to 1620.
        If Me.Location.X + Me.Width > myScreen.X + myScreen.Width Then
            fx = myScreen.X + myScreen.Width - Me.Width
        Else
            fx = Me.Location.X
        End If
        If Me.Location.Y + Me.Height > myScreen.Y + myScreen.Height Then
            fy = myScreen.Y + myScreen.Height - Me.Height
        Else
            fy = Me.Location.Y
        End If
        Me.Location = New Point(fx, fy)

    End Sub

    'タイマー時間セット
    Private Sub TimerSet(t As Integer)

        If t <= 0 Then
            xTCh = 0
            xTCm = 0
            xTcs = 0
            xTShm = " 00:00:"
        Else
            ' Example: 3725 s gives 1 h, leaving 125 s, so 2 min and 5 s, with the prefix "
            ' 01:02'".
            xTCh = t \ 3600
            t = t Mod 3600
            xTCm = t \ 60
            xTcs = t Mod 60
            xTShm = xTCh.ToString(" 00:") & xTCm.ToString("00") & "'"
        End If
        Label1.Text = xTShm & xTSS(xTcs)

    End Sub

    'タイマーチック時の処理
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        '時間修正
        Dim tts As TimeSpan
        Dim t As Double
        ' After a resume, clock-time mode recomputes from xSetTime. The +1 offsets the decrement
        ' below, and a target already passed gives 1, so the timer expires on this tick.
        If xTResume Then
            If xTimeMode Then
                tts = xSetTime - Date.Now
                t = tts.TotalSeconds
                If t > 0 Then
                    TimerSet(t + 1)
                Else
                    TimerSet(1)
                End If
            ElseIf xStWtMode Then
                ' Setting 60 makes the increment below pass 59, so the lap time is recomputed from
                ' xStartTime.
                xTcs = 60
            End If
            xTResume = False
        End If

        'ラップタイムの場合
        If xStWtMode Then
            ' Each tick adds one second, and at every minute the elapsed time is rebuilt from
            ' xStartTime, which removes drift built up from the tick count.
            xTcs += 1
            If xTcs >= 60 Then
                Dim r As UInt32 = (Date.Now - xStartTime).TotalSeconds
                xTCh = r \ 3600
                r = r Mod 3600
                xTCm = r \ 60
                xTcs = r Mod 60
                xTShm = xTCh.ToString(" 00:") & xTCm.ToString("00") & ":"
            End If
            Label1.Text = xTShm & xTSS(xTcs)
            ' When the hour part gains a digit the label widens; Justsized then Minimized records
            ' a new compact size.
            If xTShm.Length <> x桁 Then
                Justsized()
                Minimized()
                x桁 = xTShm.Length
            End If
        Else
            '秒減
            xTcs -= 1
            If xTcs < 0 Then
                '分の減処理
                Dim n = Date.Now
                Dim ss As Integer = n.Second
                ' Seconds here are compared with xSetSec, the second at which a minute should roll
                ' over. If the clock is ahead (diff 1 or 2), the next minute is shortened to 58
                ' ticks. If it is behind (diff -1), the next minute is lengthened to 60 ticks.
                ' Near the top of the minute a large negative diff means the minute wrapped:
                ' xSetSec 59 and now 0 gives 0-59=-59, so 60 is added and the diff is 1; xSetSec 0
                ' and now 59 gives 59, so 60 is taken off and the diff is -1.
                If ss - xSetSec < -30 Then ss += 60     '　1分をまたいだ場合
                If ss - xSetSec > 30 Then ss -= 60
                Select Case ss - xSetSec
                    Case 1
                        xTcs = 58
                    Case 2
                        xTcs = 58
                    Case -1
                        xTcs = 60
                    Case Else
                        xTcs = 59
                End Select
                ' Minutes borrow from hours, so 1:00'00 becomes 0:59.
                xTCm -= 1
                If xTCm < 0 Then
                    xTCm = 59
                    xTCh -= 1
                End If
                xTShm = xTCh.ToString(" 00:") & xTCm.ToString("00") & "'"
            End If
            Label1.Text = xTShm & xTSS(xTcs)

            'タイマー満了時の処理
            If xTCh + xTCm + xTcs = 0 Then

                ' The first item of CheckBox1 means repeat: clock-time mode moves the target on
                ' one day and loads 86400 s, while remaining-time mode reloads the set duration.
                If CheckBox1.GetItemChecked(0) Then
                    If xTimeMode Then
                        xSetTime = xSetTime.AddDays(1)
                        TimerSet(60 * 60 * 24)
                    Else
                        TimerSet(xSetTimerValue)
                    End If
                Else
                    Timer1.Stop()
                    一時停止MI.Enabled = False
                End If

                ' The wav file beside the executable plays in the background and is stopped after
                ' the box is dismissed; otherwise the system asterisk sound plays.
                If xTWav Then
                    My.Computer.Audio.Play(My.Application.Info.DirectoryPath & "\garnetro.wav", AudioPlayMode.Background)
                Else
                    System.Media.SystemSounds.Asterisk.Play()
                End If

                ' The hidden topmost owner form makes the box appear above other windows.
                Using f As New Form
                    Dim s As String
                    If TextBox1.Text = "" Then
                        s = "シャミタイマー " & xTnum.ToString & " が満了しました。"
                    Else
                        s = TextBox1.Text.Replace(vbCrLf, vbLf)
                    End If
                    f.TopMost = True
                    ' Choices 1 and 2 start the power-down thread. MessageBox blocks here, and its
                    ' OK result reaching xResult stops the thread from acting.
                    If ComboBox1.SelectedIndex = 1 Or ComboBox1.SelectedIndex = 2 Then
                        xResult = Windows.Forms.DialogResult.None
                        Dim thr As New Thread(AddressOf PowerDown)
                        thr.Start(ComboBox1.SelectedIndex)
                    End If
                    xResult = MessageBox.Show(f, s, "シャミタイマー満了", MessageBoxButtons.OK)
                    Activate()

                End Using

                If xTWav Then My.Computer.Audio.Stop()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Waits ten seconds and then, if the expiry box is still open, suspends for id 1 or hibernates
    ''' for any other id.
    ''' </summary>
    Private Sub PowerDown(id As Integer)

        System.Threading.Thread.Sleep(10000)
        If xResult = Windows.Forms.DialogResult.None Then
            If id = 1 Then
                Application.SetSuspendState(PowerState.Suspend, False, False)
            Else
                Application.SetSuspendState(PowerState.Hibernate, False, False)
            End If
        End If

    End Sub

    'クリップボードにコピー
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

        PopClipboard()

    End Sub

    '設定画面表示、一時停止と再開
    Private Sub Label1_DoubleClick(sender As Object, e As EventArgs) Handles Label1.DoubleClick

        PushClipboard()
        Label_DoubleClick()

    End Sub

    Private Sub Me_DoubleClick(sender As Object, e As EventArgs) Handles MyBase.DoubleClick

        Label_DoubleClick()

    End Sub

    Private Sub Label_DoubleClick()

        ' At zero, a double-click toggles the settings panel; otherwise it pauses or resumes while
        ' the menu item is enabled.
        If Label1.Text = " 00:00'00 " Then
            Settings()
        Else
            If 一時停止MI.Enabled Then Pause()
        End If

    End Sub

    'システム電源イベント
    Private Sub PowerModeChanged(sender As Object, e As PowerModeChangedEventArgs)

        If e.Mode = PowerModes.Resume Then

            'スリープ再開時
            xTResume = True
            ' The wake timer has done its work, so it is cancelled and its handle is closed.
            If xWTResume Then
                CancelWaitableTimer(hTimer)
                CloseHandle(hTimer)
                xWTResume = False
            End If

        ElseIf e.Mode = PowerModes.Suspend Then

            'スリープ時、タイマースタート中なら
            If xTimeMode Then
                ' Choice 3 arms a wake-up only in clock-time mode while Timer1 runs.
                If ComboBox1.SelectedIndex = 3 Then
                    '電源起動フラグが入っていれば

                    Dim tts As TimeSpan = xSetTime - Date.Now
                    Dim t As Double = tts.TotalSeconds
                    ' The wake-up is set 60 s before the target and no earlier than 60 s from now.
                    ' Example: 600 s left gives 540 s.
                    If t > 60 Then t = t - 60
                    If t < 60 Then t = 60
                    ' A negative due time is relative, in 100 ns units, so 540 s becomes
                    ' -5,400,000,000; the final True asks the system to resume from suspend.
                    Dim tt As Long = -t * 10000000
                    If Timer1.Enabled Then
                        hTimer = CreateWaitableTimer(Nothing, False, Nothing)
                        SetWaitableTimer(hTimer, tt, 0, Nothing, Nothing, True)
                        xWTResume = True
                        DTM.ResumeTimer.Enabled = True
                    End If

                End If

            End If

        End If

    End Sub

    'タスクバーに表示
    Private Sub タスクバーに表示_Click(sender As Object, e As EventArgs) Handles タスクバーMI.Click

        ShowInTaskbar = Not ShowInTaskbar
        タスクバーMI.Checked = ShowInTaskbar

    End Sub

#End Region

#Region "WaitableTimerを実行する"

    Public Declare Auto Function CreateWaitableTimer Lib "kernel32" (
    ByVal lpTimerAttributes As IntPtr,
    ByVal bManualReset As Boolean,
    ByVal lpTimerName As String) As IntPtr

    ''' <summary>
    ''' pDueTime is passed ByRef, so the 64-bit due time is sent by address.
    ''' </summary>
    Public Declare Auto Function SetWaitableTimer Lib "kernel32" (
    ByVal hTimer As IntPtr,
    ByRef pDueTime As Long,
    ByVal lPeriod As Integer,
    ByVal pfnCompletionRoutine As IntPtr,
    ByVal lpArgToCompletionRoutine As IntPtr,
    ByVal fResume As Boolean) As Boolean

    Public Declare Auto Function CancelWaitableTimer Lib "kernel32" (ByVal hTimer As IntPtr) As Boolean

    Public Declare Auto Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Boolean

    ''' <summary>
    ''' Handle from CreateWaitableTimer, which stays open until the resume event closes it.
    ''' </summary>
    Private hTimer As IntPtr

#End Region

End Class
End Namespace
