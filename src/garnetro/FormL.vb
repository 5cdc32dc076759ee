Option Strict On

#If JALVIRIA Then
Namespace Jalviria
#Else
Namespace garnetro
#End If
Friend Class FormL
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim x As CreateParams = MyBase.CreateParams
            x.ExStyle = x.ExStyle Or WS_EX_TOOLWINDOW
            Return x
        End Get
    End Property
    Private HR As Boolean
    Private xI As Integer
    ''' <summary>
    ''' The tool-window style also keeps the line out of the Alt+Tab list.
    ''' </summary>
    Private Const WS_EX_TOOLWINDOW As Integer = &H80 'タスクトレイアイコンを表示しないスタイル
    ''' <summary>
    ''' i is this line's slot in DTM.xLine, freed again on close; h True makes a horizontal line,
    ''' and once set it stays set.
    ''' </summary>
    Public Overloads Sub Show(ByVal i As Integer, ByVal h As Boolean)
        xI = i
        If h Then
            HR = h
        End If
        MyBase.Show()
        If DTM.xTransparency.Used Then
            Me.Opacity = DTM.xTransparency.Form
        End If
    End Sub
    Private Sub FormL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim w As Rectangle = DTM.ScrSize

        ' A horizontal line spans the full screen width and is only as tall as its label; a
        ' vertical one spans the full height and is only as wide. The label shows the form's top
        ' or left edge.
        If HR Then
            Me.Width = w.Width
            Me.Height = Label.Height
            Me.Location = New Point(w.X, Me.Location.Y)
            PicBox.Width = Me.Width
            PicBox.Height = 1
            Label.Text = CStr(Me.Location.Y)
            ToolTip.SetToolTip(PicBox, "Y=" & Label.Text)
            PicBox.Cursor = Cursors.HSplit
        Else
            Me.Width = Label.Width
            Me.Height = w.Height
            Me.Location = New Point(Me.Location.X, w.Y)
            PicBox.Width = 1
            PicBox.Height = Me.Height
            Label.Text = CStr(Me.Location.X)
            ToolTip.SetToolTip(PicBox, "X=" & Label.Text)
            PicBox.Cursor = Cursors.VSplit
        End If
        ChangeColor()
    End Sub
    Private Sub Label_MouseDown(sender As Object, e As MouseEventArgs) Handles Label.MouseDown
        MouseDownEvent(e)
    End Sub
    Private Sub Label_MouseMove(sender As Object, e As MouseEventArgs) Handles Label.MouseMove
        MouseMoveEvent(e)
    End Sub
    Private Sub PicBox_MouseDown(sender As Object, e As MouseEventArgs) Handles PicBox.MouseDown
        MouseDownEvent(e)
    End Sub
    Private Sub PicBox_MouseMove(sender As Object, e As MouseEventArgs) Handles PicBox.MouseMove
        MouseMoveEvent(e)
    End Sub
    ''' <summary>
    ''' Grab point in the pressed control's coordinates; both controls sit at (0,0), so the offset
    ''' means the same in either.
    ''' </summary>
    Private mouse As Point
    Private Sub MouseDownEvent(ByVal e As MouseEventArgs)
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            mouse = New Point(e.X, e.Y)
        End If
    End Sub
    Private Sub MouseMoveEvent(ByVal e As MouseEventArgs)
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            If HR Then
                ' e.Y is relative to a control that moves with the form, so the difference is the
                ' drag step: grabbed at 5, moved to 8, the line moves down 3.
                Me.Location = New Point(Location.X, Location.Y + e.Y - mouse.Y)
                Label.Text = CStr(Me.Location.Y)
                ToolTip.SetToolTip(PicBox, "Y=" & Label.Text)
            Else
                Me.Location = New Point(Location.X + e.X - mouse.X, Location.Y)
                Label.Text = CStr(Me.Location.X)
                ToolTip.SetToolTip(PicBox, "X=" & Label.Text)
            End If
        End If
    End Sub
    Private Sub 赤_Click(sender As Object, e As EventArgs) Handles 赤MI.Click
        PicBox.BackColor = Color.DeepPink
        ChangeColor()
    End Sub
    Private Sub 緑_Click(sender As Object, e As EventArgs) Handles 緑MI.Click
        PicBox.BackColor = Color.Lime
        ChangeColor()
    End Sub
    Private Sub 青_Click(sender As Object, e As EventArgs) Handles 青MI.Click
        PicBox.BackColor = Color.RoyalBlue
        ChangeColor()
    End Sub
    Private Sub ChangeColor()
        赤MI.Checked = False
        緑MI.Checked = False
        青MI.Checked = False
        ' Only the three colours set here match; any other colour leaves all items unchecked and
        ' keeps the previous label fore colour.
        Select Case PicBox.BackColor
            Case Color.DeepPink
                Label.ForeColor = Color.White
                赤MI.Checked = True
            Case Color.Lime
                Label.ForeColor = Color.Black
                緑MI.Checked = True
            Case Color.RoyalBlue
                Label.ForeColor = Color.Yellow
                青MI.Checked = True
        End Select
        Label.BackColor = PicBox.BackColor
    End Sub
    Private Sub 削除_Click(sender As Object, e As EventArgs) Handles 削除MI.Click
        Me.Close()
    End Sub
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Frees the slot so DTM can reuse it.
        DTM.xLine(xI).Used = False
    End Sub
    ''' <summary>
    ''' KeyPreview routes keys here even when a child control has focus.
    ''' </summary>
    Private Sub KeyIn(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                If My.Computer.Keyboard.CtrlKeyDown Then
                    DTM.DelAllLine()
                End If
                Me.Close()
            Case Keys.Enter
                If My.Computer.Keyboard.CtrlKeyDown Then
                    ' Ctrl+Enter adds a line of the other direction in the same colour, then
                    ' closes this one.
                    DTM.AddLine(Not HR, PicBox.BackColor)
                    Me.Close()
                Else
                    Select Case PicBox.BackColor
                        Case Color.DeepPink
                            PicBox.BackColor = Color.Lime
                            ChangeColor()
                        Case Color.Lime
                            PicBox.BackColor = Color.RoyalBlue
                            ChangeColor()
                        Case Color.RoyalBlue
                            PicBox.BackColor = Color.DeepPink
                            ChangeColor()
                    End Select
                    ' Returning here and for Insert skips the position refresh below; Escape and
                    ' Delete fall through to it.
                    Exit Sub
                End If
            Case Keys.Insert
                DTM.AddLine(HR, PicBox.BackColor)
                Exit Sub
            Case Keys.Escape
                DTM.線の非表示()
        End Select
        ' Arrow keys nudge by one pixel; only the keys along the line's axis move it.
        If HR Then
            Select Case e.KeyCode
                Case Keys.Up
                    Me.Location = New Point(Me.Location.X, Me.Location.Y - 1)
                Case Keys.Down
                    Me.Location = New Point(Me.Location.X, Me.Location.Y + 1)
            End Select
            Label.Text = CStr(Me.Location.Y)
            ToolTip.SetToolTip(PicBox, "Y=" & Label.Text)
        Else
            Select Case e.KeyCode
                Case Keys.Left
                    Me.Location = New Point(Me.Location.X - 1, Me.Location.Y)
                Case Keys.Right
                    Me.Location = New Point(Me.Location.X + 1, Me.Location.Y)
            End Select
            Label.Text = CStr(Me.Location.X)
            ToolTip.SetToolTip(PicBox, "X=" & Label.Text)
        End If
    End Sub
End Class
End Namespace
