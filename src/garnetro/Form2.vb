' Shows one memo as a borderless window whose index xI selects its entry in DTM.xMemoAtr. Nearly
' every mouse, key, menu and timer action is passed to shared DTM routines together with that
' index. Show(i) must run first because it stores the index that Load and every handler read. On
' the label, a left drag moves the window, a single click toggles the memo open or closed or hits
' a checkbox, and a double-click opens a URL or starts editing. The fields xCB, xDC and xShow
' carry state from Click into the DoubleClick that may follow it.
Namespace garnetro
Friend Class Form2
    ''' <summary>
    ''' Index into DTM.xMemoAtr; only Show assigns it.
    ''' </summary>
    Private xI As Integer
    ''' <summary>
    ''' xCB is True when the last click landed on a checkbox. xDC is set by DoubleClick so a Click
    ''' that is waiting can see it. xShow keeps ShowFlg as it was before Click opened or closed the
    ''' memo.
    ''' </summary>
    Private xCB, xDC, xShow As Boolean

    Friend WithEvents UpdateTimer As Timer

    'このフォームはタスクバーに表示しない。WindowStyleにWS_EX_TOOLWINDOW(128)を追加する
    Const WS_EX_TOOLWINDOW As Integer = 128
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Or keeps every extended style the base class already set and adds only the
            ' tool-window bit.
            cp.ExStyle = cp.ExStyle Or WS_EX_TOOLWINDOW
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' xI is set before Me.Show() because the first Show raises Load, and Form2_Load reads xI to
    ''' position the window. For example, i = 0 gives the title "Memo 1".
    ''' </summary>
    Public Overloads Sub Show(i As Integer)
        xI = i
        Me.FormBorderStyle = FormBorderStyle.None
        Me.Text = "Memo " & (i + 1).ToString
        Me.Show()
        ' When the memo text contains any of the check or arrow marks, the label takes the memo
        ' font before LabelDraw paints it.
        If System.Text.RegularExpressions.Regex.IsMatch(DTM.xMemoAtr(i).Text, "(☐|☑|☒|◀|▶)") Then
            Me.Label.Font = DTM.xMemo.Font
            Me.Label.Text = "森川春香"
            Me.Label.Text = "☑森川春香"
        End If
        DTM.LabelDraw(i)
        Me.BringToFront()
        ' TopMost and the menu check come from the same attribute, so they start out in agreement.
        Me.TopMost = DTM.xMemoAtr(i).TopMost
        Me.前面表示MI.Checked = DTM.xMemoAtr(i).TopMost
        ' Opacity is only changed when transparency is in use; otherwise the form keeps its
        ' current value.
        If DTM.xTransparency.Used Then Me.Opacity = DTM.xTransparency.Memo
    End Sub
    '
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Formの表示位置を決定する
        Me.Location = DTM.xMemoAtr(xI).Locate
        DTM.SetMenuIcon(xI)
    End Sub

    ''' <summary>
    ''' mPoint is the left-press position in label coordinates; Click uses it for the checkbox test
    ''' and DoubleClick uses it for the URL test. mMove records whether the press became a drag.
    ''' mRPoint is the right-press position that the line-copy menu items use.
    ''' </summary>
    Private mPoint As Point
    Private mMove As Boolean
    Private mRPoint As Point
    Private Sub Form2_MouseDown(sender As Object, e As MouseEventArgs) Handles Label.MouseDown
        ' Every left press clears mMove, so a press released without moving is treated as a click.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            mPoint.X = e.X
            mPoint.Y = e.Y
            mMove = False
        ElseIf (e.Button And MouseButtons.Right) = MouseButtons.Right Then
            mRPoint.X = e.X
            mRPoint.Y = e.Y

        End If
    End Sub
    Private Sub Form2_MouseMove(sender As Object, e As MouseEventArgs) Handles Label.MouseMove
        ' The form is shifted by the pointer's offset from the press point, so the same label spot
        ' stays under the pointer. For example, a press at (10,5) followed by a move to (14,5)
        ' shifts the form 4 px right.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            'マウスボタンが押されているときは、フォームの位置を移動させる
            Me.Location = New Point(Me.Location.X + e.X - mPoint.X,
                Me.Location.Y + e.Y - mPoint.Y)
            If e.X <> mPoint.X Or e.Y <> mPoint.Y Then mMove = True
        End If
    End Sub

    Private Sub Label_Click(sender As Object, e As EventArgs) Handles Label.Click
        xDC = False
        xShow = DTM.xMemoAtr(xI).ShowFlg
        ' Every click calls PopClipboard, while DoubleClick calls PushClipboard.
        DTM.PopClipboard()
        Dim i As Integer = xI
        If mMove Then
            'ボタンのドラッグなら移動を記憶
            DTM.xMemoAtr(i).Locate = Me.Location
            ' A drag triggers auto-alignment only when the memo is adjustable and not shown, and
            ' 整列停止 is unchecked.
            If DTM.xMemoAtr(i).Adjust AndAlso
                Not DTM.xMemoAtr(i).ShowFlg AndAlso
                (Not DTM.xMemoAtr(i).ImgFlg OrElse DTM.xMemoAtr(i).Hide OrElse
                Not DTM.xMemoAtr(i).ShowFlg) AndAlso
                Not 整列停止MI.Checked Then
                DTM.Align(Me, False, True)
            End If
        Else
            xCB = False
            '四角チェックのクリック判定
            If mPoint.X < DTM.xCheckboxSize.Width Then
                If Not DTM.xMemoAtr(i).Hide OrElse DTM.xMemoAtr(i).ShowFlg Then
                    xCB = DTM.MemoCheckbox(xI, mPoint)
                End If
            End If
            If Not xCB Then
                ' Closing is delayed by the system double-click time. DoEvents then lets a pending
                ' DoubleClick run and set xDC, and the memo is closed only if no double-click
                ' arrived. Opening happens at once.
                If DTM.xMemoAtr(i).ShowFlg Then
                    Threading.Thread.Sleep(DTM.xDoubleClickTime)
                    Application.DoEvents()
                    If Not xDC Then DTM.MemoClosed(i)
                Else
                    DTM.MemoOpened(i)
                End If
            End If
            If DTM.xMemoAtr(i).Adjust AndAlso
                Not xCB AndAlso
                Not DTM.xMemoAtr(i).Hide Then
                DTM.MemoToFront()
                Me.BringToFront()
            End If
            ' If the edit window fm3 is open, it is restored from minimized and brought forward.
            If DTM.xMemoAtr(i).Edit Then
                If DTM.xMemoAtr(i).fm3.WindowState = FormWindowState.Minimized Then
                    DTM.xMemoAtr(i).fm3.WindowState = FormWindowState.Normal
                End If
                DTM.xMemoAtr(i).fm3.BringToFront()
            End If
        End If
    End Sub
    ''' <summary>
    ''' This runs after Click. A False xShow means the memo was closed before that Click opened it,
    ''' so MemoClosed reverts it. A True result from MemoClickURL skips editing.
    ''' </summary>
    Private Sub Label_DoubleClick(sender As Object, e As EventArgs) Handles Label.DoubleClick
        xDC = True
        DTM.PushClipboard()
        If Not xCB Then
            If Not xShow Then
                DTM.MemoClosed(xI)
            End If
            If DTM.xMemoAtr(xI).Text.Contains("://") Then
                If DTM.MemoClickURL(xI, mPoint) Then Exit Sub
            End If
            DTM.EditStick(xI)
        End If
    End Sub

    Private Sub Form_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' While the memo appears in the taskbar, a user close only removes it from the taskbar and
        ' unchecks the menu item; the form stays open.
        If ShowInTaskbar AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.ShowInTaskbar = False
            タスクバーMI.Checked = False
            Exit Sub
        End If
        ' When the note really closes, the timer is stopped and released so Tick no longer calls
        ' UpdateDT for this note.
        If UpdateTimer IsNot Nothing Then
            UpdateTimer.Stop()
            UpdateTimer.Dispose()
            UpdateTimer = Nothing
        End If
    End Sub

    Private Sub 新規メモ_Click(sender As Object, e As EventArgs) Handles 新規MI.Click
        DTM.NewStick()
        DTM.Align(Me)
    End Sub

    Private Sub メモ編集_Click(sender As Object, e As EventArgs) Handles 編集MI.Click
        DTM.EditStick(xI)
    End Sub
    Private Sub メモ削除_Click(sender As Object, e As EventArgs) Handles 削除MI.Click
        DTM.DelStick(xI)
    End Sub

    Private Sub メモ複製_Click(sender As Object, e As EventArgs) Handles 複製MI.Click
        DTM.DuplicateStick(xI)
    End Sub

    Private Sub この幅で_Click(sender As Object, e As EventArgs) Handles この幅MI.Click
        DTM.ThisWidth(xI)
    End Sub

    Private Sub この高さから_Click(sender As Object, e As EventArgs) Handles 上限MI.Click
        DTM.ThisHeight(xI)
    End Sub

    Private Sub この下まで_Click(sender As Object, e As EventArgs) Handles 下限MI.Click
        DTM.UnderHere(xI)
    End Sub
    Private Sub 作成日表示_Click(sender As Object, e As EventArgs) Handles 作成日表示MI.Click
        DTM.DisplayCreateTime(xI)
    End Sub

    Private Sub コピー_Click(sender As Object, e As EventArgs) Handles コピーMI.Click
        DTM.CopyToClipboard(xI, False)
        ' Sends an Alt keystroke to the active window after copying.
        SendKeys.Send("%")
    End Sub
    Private Sub 書式付コピー_Click(sender As Object, e As EventArgs) Handles 書式付コピーMI.Click
        DTM.CopyToClipboard(xI, True)
    End Sub
    Private Sub コピー1_Click(sender As Object, e As EventArgs) Handles コピー1MI.Click, コピー2MI.Click, コピー3MI.Click
        Dim i As Integer
        ' Uses the fourth character of the menu item's name as the digit. For example, コピー2MI
        ' gives コ,ピ,ー,2, so i = 2. A non-digit there would throw FormatException.
        i = Integer.Parse(CType(sender, ToolStripMenuItem).Name.Chars(3))
        DTM.CopyToClipboard(xI, i, False)
    End Sub

    Private Sub コピー行_Click(sender As Object, e As EventArgs) Handles コピー行MI.Click
        ' The line is chosen from the right-press position; this item and コピー以降 differ only in the
        ' last argument.
        DTM.CopyToClipboard(xI, mRPoint, False)
    End Sub
    Private Sub コピー以降_Click(sender As Object, e As EventArgs) Handles コピー以降MI.Click
        DTM.CopyToClipboard(xI, mRPoint, True)
    End Sub

    Private Sub 次のメモへ移動_Click(sender As Object, e As EventArgs) Handles 次のメモへMI.Click
        ' The step is +1 here and -1 for the previous memo.
        DTM.MoveToMemo(xI, 1)
    End Sub

    Private Sub 前のメモへ移動_Click(sender As Object, e As EventArgs) Handles 前のメモへMI.Click
        DTM.MoveToMemo(xI, -1)
    End Sub

    Private Sub 常に手前に表示_Click(sender As Object, e As EventArgs) Handles 前面表示MI.Click
        DTM.MemoToggleTopMost(xI)
    End Sub

    Private Sub この下を整列_Click(sender As Object, e As EventArgs) Handles 下整列MI.Click
        DTM.AlignUnderThis(xI)
    End Sub

    Private Sub この右を整列_Click(sender As Object, e As EventArgs) Handles 右整列MI.Click
        DTM.AlignRightThis(xI)
    End Sub

    Private Sub 強制整列_Click(sender As Object, e As EventArgs) Handles 強制整列MI.Click
        DTM.Align(Me, True, False)
    End Sub

    Private Sub チェックのクリア_Click(sender As Object, e As EventArgs) Handles チェッククリアMI.Click
        DTM.MemoCheckBoxClear(xI)
    End Sub

    Private Sub 整列停止_Click(sender As Object, e As EventArgs) Handles 整列停止MI.Click
        ' When the item is checked, the form is only brought forward; otherwise the memos are
        ' realigned around this one.
        If 整列停止MI.Checked Then
            Me.BringToFront()
        Else
            DTM.Align(Me)
        End If
    End Sub
    Private Sub Label_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles Label.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then 'e.Data の情報がファイルかどうか 
            e.Effect = DragDropEffects.Copy ' ドロップを許可する
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub
    Private Sub Label_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Label.DragDrop
        ' Each dropped path is passed to SetPicture in the order given.
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        Me.Activate()
        For Each s As String In files
            DTM.SetPicture(xI, s)
        Next s
    End Sub
    Private xDelta As Integer
    ''' <summary>
    ''' Wheel zoom applies only while the label shows an image.
    ''' </summary>
    Private Sub Label_MouseWheel(sender As Object, e As MouseEventArgs) Handles Label.MouseWheel
        Dim w As Integer
        ' A touchpad pinch arrives as a wheel turn with Ctrl held: with ピンチズーム checked only
        ' that zooms, and a plain turn leaves the memo as it is.
        If DTM.PinchZoomMI.Checked AndAlso (ModifierKeys And Keys.Control) = 0 Then Exit Sub
        '単体のメモの場合、Labelに画像がセットされている時
        If Label.Image IsNot Nothing Then
            '回転方向が変わったらリセットする
            If (xDelta < 0 AndAlso e.Delta > 0) OrElse
                (xDelta > 0 AndAlso e.Delta < 0) OrElse
                DTM.xMemoAtr(xI).Zoom = 100 Then xDelta = 0
            ' xDelta is reset to 0 when the wheel reverses direction or the zoom is at 100. For
            ' example, xDelta = 240 followed by e.Delta = -120 gives xDelta = -120.
            xDelta += e.Delta
            ' While xWheelBusy is set, turns keep accumulating in xDelta and are applied in a
            ' single ZoomImage call on the first event after it clears.
            If Not DTM.xWheelBusy Then
                w = xDelta
                xDelta = 0
                DTM.ZoomImage(xI, w)
                ' When transparency is in use, zooming makes the form fully opaque.
                If DTM.xTransparency.Used _
                    And Me.Opacity <> 1 Then Me.Opacity = 1
            End If
        End If
    End Sub
    Private Sub 画像削除MI_Click(sender As Object, e As EventArgs) Handles 画像削除MI.Click
        DTM.DelPicture(xI)
    End Sub

    Private Sub タスクバーMI_Click(sender As Object, e As EventArgs) Handles タスクバーMI.Click
        DTM.ToggleTaskBar(xI)
    End Sub
    ''' <summary>
    ''' Fires for as long as the timer exists; Form_Closing stops and releases it.
    ''' </summary>
    Private Sub UpdateElapsed(sender As Object, e As EventArgs) Handles UpdateTimer.Tick
        DTM.UpdateDT(xI)
    End Sub
    Private Sub KeyIn(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' All keys are ignored while xReadBusy is set.
        If DTM.xReadBusy Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Insert
                DTM.NewStick()
                DTM.Align(Me)
            Case Keys.Delete
                DTM.DelStick(xI)
                ' Returns before the position code below so nothing is stored for the memo just
                ' deleted.
                Exit Sub
            Case Keys.Return
                DTM.EditStick(xI)
            Case Keys.Escape
                DTM.AppearStick()
        End Select
        ' Arrow keys nudge the window by 1 px only when the memo is shown or not adjustable. In
        ' that case Locate is rewritten after any key, not only arrows.
        If DTM.xMemoAtr(xI).ShowFlg OrElse
            Not DTM.xMemoAtr(xI).Adjust Then
            Select Case e.KeyCode
                Case Keys.Left
                    Me.Location = New Point(Me.Location.X - 1, Me.Location.Y)
                Case Keys.Right
                    Me.Location = New Point(Me.Location.X + 1, Me.Location.Y)
                Case Keys.Up
                    Me.Location = New Point(Me.Location.X, Me.Location.Y - 1)
                Case Keys.Down
                    Me.Location = New Point(Me.Location.X, Me.Location.Y + 1)
            End Select
            '動かした位置を記憶
            DTM.xMemoAtr(xI).Locate = Me.Location
        End If
    End Sub
End Class
End Namespace
