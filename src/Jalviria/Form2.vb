' A borderless tool window shows one memo, and almost every user action on it is passed to shared
' routines and attributes in Memo, keyed by the memo index that Show records. A left-button drag
' on the label moves the window, and the Click that follows checks whether a move happened. If it
' did, Click stores the position and may realign. If not, Click treats the press as a checkbox
' hit, a show/hide toggle or an opacity toggle. Click and DoubleClick coordinate through the xDC,
' xCB and xShow flags, and Click pauses for the double-click time so a DoubleClick can cancel its
' close. Each context-menu item passes the index to a single Memo routine.
Namespace Jalviria
Friend Class Form2

    ''' <summary>
    ''' Index for every Memo.xMemoAtr lookup; only Show assigns it.
    ''' </summary>
    Private xI As Integer       ' 自分が何番目かを指す
    ''' <summary>
    ''' Set by Click and read by DoubleClick, which does nothing further when the first click hit a
    ''' checkbox.
    ''' </summary>
    Private xCB As Boolean      ' チェックボックスクリックされた
    ''' <summary>
    ''' Cleared at the start of Click and set by DoubleClick; Click checks it after its pause to
    ''' decide whether to close.
    ''' </summary>
    Private xDC As Boolean      ' ダブルクリックされた
    ''' <summary>
    ''' Snapshot of ShowFlg taken before Click changes anything, so DoubleClick can tell whether
    ''' Click just opened the memo.
    ''' </summary>
    Private xShow As Boolean    ' 表示中か非表示

    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    ''' <summary>
    ''' Adds the tool-window extended style when the handle is created, which under Win32 keeps the
    ''' window out of Alt+Tab.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_TOOLWINDOW

            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Assigns xI before MyBase.Show so that Load and LabelDraw see the right index, then applies
    ''' the memo's top-most flag to the window and its menu check.
    ''' </summary>
    Public Sub Show(i As Integer)
        xI = i
        Me.FormBorderStyle = FormBorderStyle.None   ' None でないと、settext で文字列が出ない
        ' Index 0 produces the title "Memo 1".
        Me.Text = "Memo " & (i + 1).ToString        ' MouseClick('X') のロックを判別する
        MyBase.Show()
        Memo.LabelDraw(i)
        Me.BringToFront()
        Me.TopMost = Memo.xMemoAtr(i).Top
        前面表示MI.Checked = Memo.xMemoAtr(i).Top
        ' Opacity is only changed when transparency is enabled; otherwise the current value stays.
        If Memo.xTransparency.Used Then
            Me.Opacity = Memo.xTransparency.Memo
        End If
    End Sub

    ' メニューの記号
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Load fires during the first MyBase.Show, after Show has set xI.
        Memo.SetMenuIcon(xI)
    End Sub

    ' XY 記録
    Private mPoint As Point
    Private mMove As Boolean
    Private mRPoint As Point
    ''' <summary>
    ''' A left press records the grab point inside the label and clears the move flag. A right press
    ''' records the point that the line-copy menu item uses later.
    ''' </summary>
    Private Sub Form2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label.MouseDown
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            mPoint = New Point(e.X, e.Y)
            mMove = False
        ElseIf (e.Button And MouseButtons.Right) = MouseButtons.Right Then
            mRPoint = New Point(e.X, e.Y)
        End If
    End Sub

    ' 移動
    Private Sub Form2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label.MouseMove
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' Shifts the window by the pointer's offset from the grab point. For example, a grab
            ' at (10,5) and a pointer at (14,5) move the window 4 px right, which puts the grab
            ' point back under the pointer.
            Me.Location = New Point(Me.Location.X + e.X - mPoint.X, Me.Location.Y + e.Y - mPoint.Y)
            ' Any nonzero offset marks the press as a drag, so the Click that follows stores the
            ' position instead of acting as a click.
            If e.X <> mPoint.X Or e.Y <> mPoint.Y Then mMove = True
        End If
    End Sub

    ' MouseClick('X') のセット
    Private Sub Label_Click(sender As Object, e As EventArgs) Handles Label.Click
        ' Reset before any pause, so only a DoubleClick arriving during this click counts.
        xDC = False
        xShow = Memo.xMemoAtr(xI).ShowFlg           ' MouseClick('X') のセット
        Memo.PopClipboard()

        Dim i As Integer = xI
        ' After a drag, Align runs only when Adjust is set, the Hide/ShowFlg and image/width tests
        ' pass, and 整列停止MI is unchecked.
        If mMove Then
            ' 移動中
            Memo.xMemoAtr(i).Locate = Me.Location
            If Memo.xMemoAtr(i).Adjust Then                                     ' Adjust
                If Not Memo.xMemoAtr(i).Hide OrElse Not Memo.xMemoAtr(i).ShowFlg Then   ' Not hide, Hide
                    If Not Memo.xMemoAtr(i).ImgFlg OrElse Memo.xMemoAtr(i).Hide OrElse Me.Width = Memo.xMemo.WdMinA Then
                        If Not 整列停止MI.Checked Then
                            Memo.Align(Me, False)
                        End If
                    End If
                End If
            End If
        Else
            ' 移動以外時
            xCB = False
            ' チェックボックスクリック判定
            If mPoint.X < Memo.xCheckboxSize.Width Then             ' チェックボックスの範囲なら
                If Not Memo.xMemoAtr(xI).Hide OrElse Memo.xMemoAtr(xI).ShowFlg Then
                    xCB = Memo.Checkbox(xI, mPoint)
                End If
            End If

            ' サブルーチン
            If Not xCB Then
                If Memo.xMemoAtr(i).Hide Then
                    If Memo.xMemoAtr(i).ShowFlg Then
                        ' 表示中
                        Threading.Thread.Sleep(Memo.xDoubleClickTime)
                        Application.DoEvents()
                        If Not xDC Then Memo.MemoClosed(i)
                    Else
                        ' 非表示中
                        Memo.MemoOpened(i)
                    End If
                Else
                    ' For image memos, on-screen alignment happens only at full opacity and when
                    ' the width is not the minimum width.
                    If Memo.xMemoAtr(xI).ImgFlg AndAlso Memo.xMemoAtr(xI).Adjust AndAlso Me.Opacity = 1 AndAlso Me.Width <> Memo.xMemo.WdMinA Then
                        Memo.AlignOnMemoScreen(Me, False)
                    End If
                    ' 透過設定していたら
                    If Memo.xTransparency.Used Then
                        ' Toggles between fully opaque and the configured memo opacity.
                        If Me.Opacity = 1 Then
                            Me.Opacity = Memo.xTransparency.Memo
                        Else
                            Me.Opacity = 1
                        End If
                    End If
                End If
            End If
            ' Memo is raised first so this window ends above it, and an open edit window is
            ' restored and raised above both.
            If Memo.xMemoAtr(i).Adjust Then Memo.BringToFront()
            Me.BringToFront()
            If Memo.xMemoAtr(i).Edit Then
                If Memo.xMemoAtr(i).fm3.WindowState = FormWindowState.Minimized Then
                    Memo.xMemoAtr(i).fm3.WindowState = FormWindowState.Normal
                End If
                Memo.xMemoAtr(i).fm3.BringToFront()
            End If
        End If
    End Sub

    Private Sub Label_DoubleClick(sender As Object, e As EventArgs) Handles Label.DoubleClick
        xDC = True
        Memo.PushClipboard()
        If xCB Then Return                          ' チェックボックスクリックされた
        ' With Hide set and the memo hidden before the click, the first Click opened it, so
        ' closing here undoes that.
        If Memo.xMemoAtr(xI).Hide AndAlso Not xShow Then Memo.MemoClosed(xI)

        ' OrElse means ClickURL is tried only when the text contains "://". The memo is edited
        ' when there is no such text or ClickURL returns false.
        If Not Memo.xMemoAtr(xI).Text.Contains("://") OrElse Not Memo.ClickURL(xI, mPoint) Then Memo.EditStick(xI, False)
        If Not Memo.xTransparency.Used Then Return
        ' Hide memos keep their opacity on double-click.
        If Memo.xMemoAtr(xI).Hide Then Return

        If Me.Opacity = 1 Then
            Me.Opacity = Memo.xTransparency.Memo
        Else
            Me.Opacity = 1
        End If
    End Sub

    ' おかしなダイアログの解消
    Private Sub Form_Closing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user close while the window shows in the taskbar is cancelled and only removes the
        ' taskbar entry; other close reasons proceed.
        If Me.ShowInTaskbar AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.ShowInTaskbar = False
            タスクバーMI.Checked = False
        End If
    End Sub

    ' メニューの処理
    Private Sub 新規メモ_Click(sender As Object, e As EventArgs) Handles メモ新規MI.Click
        Memo.NewStick()
        ' The new memo is created first, then this window is aligned on screen.
        Memo.AlignOnMemoScreen(Me, False)
    End Sub

    Private Sub メモ編集_Click(sender As Object, e As EventArgs) Handles メモ編集MI.Click
        Memo.EditStick(xI, False)
    End Sub

    Private Sub メモ削除_Click(sender As Object, e As EventArgs) Handles メモ削除MI.Click
        Memo.DelStick(xI)
    End Sub

    Private Sub メモ複製_Click(sender As Object, e As EventArgs) Handles メモ複製MI.Click
        Memo.DuplicateStick(xI)
    End Sub

    Private Sub フォント_Click(sender As Object, e As EventArgs) Handles フォントMI.Click
        Memo.FontMenu(xI)
    End Sub

    Private Sub この幅で_Click(sender As Object, e As EventArgs) Handles この幅MI.Click
        Memo.ThisWidth(xI)
    End Sub

    Private Sub この高さから_Click(sender As Object, e As EventArgs) Handles 上限MI.Click
        Memo.ThisHeight(xI)
    End Sub

    Private Sub この下まで_Click(sender As Object, e As EventArgs) Handles 下限MI.Click
        Memo.UnderHere(xI)
    End Sub

    Private Sub 作成日表示_Click(sender As Object, e As EventArgs) Handles 作成日表示MI.Click
        Memo.DisplayCreateTime(xI)
    End Sub

    Private Sub コピー_Click(sender As Object, e As EventArgs) Handles コピーMI.Click
        Memo.CopyToClipboard(xI)
    End Sub

    Private Sub コピー1_Click(sender As Object, e As EventArgs) Handles コピー1MI.Click
        Memo.CopyToClipboard(xI, 1)
    End Sub

    Private Sub コピー2_Click(sender As Object, e As EventArgs) Handles コピー2MI.Click
        Memo.CopyToClipboard(xI, 2)
    End Sub

    Private Sub コピー3_Click(sender As Object, e As EventArgs) Handles コピーLine.Click
        ' mRPoint is the last right-press position, so the line under the point where the menu was
        ' opened is copied.
        Memo.CopyToClipboard(xI, mRPoint)
    End Sub

    Private Sub 次のメモへ移動_Click(sender As Object, e As EventArgs) Handles 次のメモへMI.Click
        Memo.MoveToNextMemo(xI)
    End Sub

    Private Sub 前のメモへ移動_Click(sender As Object, e As EventArgs) Handles 前のメモへMI.Click
        Memo.MoveToPrevMemo(xI)
    End Sub

    Private Sub 常に手前に表示_Click(sender As Object, e As EventArgs) Handles 前面表示MI.Click
        Memo.ToggleTopMost(xI)
    End Sub

    Private Sub この下を整列_Click(sender As Object, e As EventArgs) Handles 下整列MI.Click
        Memo.AlignUnderThis(xI)
    End Sub

    Private Sub この右を整列_Click(sender As Object, e As EventArgs) Handles 右整列MI.Click
        Memo.AlignRightThis(xI)
    End Sub

    Private Sub 強制整列_Click(sender As Object, e As EventArgs) Handles 強制整列MI.Click
        Memo.Align(Me, True)
    End Sub

    Private Sub チェックのクリア_Click(sender As Object, e As EventArgs) Handles チェッククリアMI.Click
        Memo.CheckBoxClear(xI)
    End Sub

    Private Sub 整列停止_Click(sender As Object, e As EventArgs) Handles 整列停止MI.Click
        ' Alignment runs only when 整列停止MI reads unchecked at the moment this handler runs.
        If Not 整列停止MI.Checked Then Memo.AlignOnMemoScreen(Me, False)
    End Sub

    Private Sub Label_DragEnter(sender As Object, e As DragEventArgs) Handles Label.DragEnter
        ' ドラッグ中のマウスカーソルに表示するアイコンを設定する
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub Label_DragDrop(sender As Object, e As DragEventArgs) Handles Label.DragDrop
        Dim str() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        ' The window is activated first, then each dropped path is passed to SetPicture in order.
        Me.Activate()
        For Each strMember As String In str
            Memo.SetPicture(xI, strMember)
        Next
    End Sub

    ''' <summary>
    ''' Wheel delta accumulated while Memo.xWheelBusy is set and handed over once it clears.
    ''' </summary>
    Private xDelta As Integer
    Private Sub Label_MouseWheel(sender As Object, e As MouseEventArgs) Handles Label.MouseWheel
        If Label.Image Is Nothing Then Return

        ' 逆行
        If (xDelta < 0 AndAlso e.Delta > 0) OrElse (xDelta > 0 AndAlso e.Delta < 0) OrElse Memo.xMemoAtr(xI).Zoom = 100 Then
            ' 逆転したか、限界なので リセット
            xDelta = 0
        End If
        xDelta = xDelta + e.Delta

        ' 単体起動中ではない
        If Not Memo.xWheelBusy Then
            Dim d = xDelta
            xDelta = 0
            ' 続行
            Memo.MouseWheel(xI, d)

            ' 透過設定していたら不透過に (完全制御できないので応急処置)
            If Memo.xTransparency.Used And Me.Opacity <> 1 Then
                Me.Opacity = 1
            End If
        End If
    End Sub

    Private Sub 画像削除MI_Click(sender As Object, e As EventArgs) Handles 画像削除MI.Click
        Memo.DelPicture(xI)
    End Sub

    Private Sub タスクバーMI_Click(sender As Object, e As EventArgs) Handles タスクバーMI.Click
        Memo.ToggleTaskBar(xI)
    End Sub

    Private Sub トレイMI_Click(sender As Object, e As EventArgs) Handles トレイMI.Click
        Memo.TrayIconRedraw()
    End Sub
End Class
End Namespace
