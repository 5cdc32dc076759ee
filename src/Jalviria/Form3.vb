' Edits one sticky memo in a non-modal window. Show(i) binds the window to slot i of the shared
' xMemoAtr and xMemoForm arrays and marks that memo as being edited. It centres the window for the
' new-memo slot (i = xMemo.Max) and otherwise places it near the memo. OK writes the text, colour
' and check-list options back into xMemoAtr(i), sets xOK and closes. Every close, whether by OK,
' Cancel or the window frame, runs Form3_Closed, which clears the edit flag, redraws the label and
' then either saves or discards a new memo.
Namespace Jalviria
Friend Class Form3
    ''' <summary>
    ''' Slot index set by Show and read by every handler, so Show(i) must run before anything else.
    ''' </summary>
    Private xI As Integer
    Private xNew As Boolean
    ''' <summary>
    ''' Set only by OK just before Close, so Form3_Closed can tell saving from cancelling.
    ''' </summary>
    Private xOK As Boolean
    ''' <summary>
    ''' Memo form width at Show time, used by OK to keep the memo's right edge still when Adjust is
    ''' on.
    ''' </summary>
    Private xWidth As Integer

    Public Sub Show(i As Integer)
        xI = i
        ' Resetting xOK here means any close without OK is treated as a cancel.
        xOK = False
        xWidth = xMemoForm(i).Width
        xMemoAtr(i).Edit = True
        If i = xMemo.Max Then
            xNew = True
            StartPosition = FormStartPosition.CenterScreen

        Else
            xNew = False
            StartPosition = FormStartPosition.Manual
            Dim x As Integer
            Dim y As Integer

            If xMemoAtr(i).Hide Then
                x = xMemoAtr(i).HidePos.X
                y = xMemoAtr(i).HidePos.Y
            Else
                x = xMemoAtr(i).Locate.X
                y = xMemoAtr(i).Locate.Y
            End If
            ' The editor opens above and left of the memo's point by a quarter of its width and a
            ' third of its height, then is pulled into the working area. Example: a memo at (100,
            ' 50) with a 400×300 window gives (0, -50), and y is then raised to the working area's
            ' top.
            x = CInt(x - Width / 4)
            y = CInt(y - Height / 3)
            Dim WorkingArea As Rectangle = Screen.GetWorkingArea(Me)
            If x < WorkingArea.X Then
                x = WorkingArea.X
            ElseIf x + Width > WorkingArea.X + WorkingArea.Width Then
                x = WorkingArea.X + WorkingArea.Width - Width
            End If
            If y < WorkingArea.Y Then
                y = WorkingArea.Y
            ElseIf y + Height > WorkingArea.Y + WorkingArea.Height Then
                y = WorkingArea.Y + WorkingArea.Height - Height
            End If

            Location = New Point(x, y)
        End If
        MyBase.Show()
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Dim i As Integer = xI
        ' Only a new memo records its colour as xMemo.LastColor and copies check item 2 into Top;
        ' editing an existing memo leaves both unchanged.
        If xNew Then
            xMemo.LastColor = TextBox.BackColor
            xMemoAtr(i).Top = CheckList.GetItemChecked(2)
        End If
        Dim s As String = TextBox.Text()
        ' CRLF must be replaced before lone CR; otherwise each CRLF would become two LFs and look
        ' like an empty line.
        s = s.Replace(vbNewLine, vbLf)
        s = s.Replace(vbCr, vbLf)
        If CheckList.GetItemChecked(3) Then
            ' Without RegexOptions.Multiline, ^ matches only at the start of the text, so this
            ' pass strips only the leading blank or whitespace-only lines.
            s = System.Text.RegularExpressions.Regex.Replace(s, "^([ 　\t]*" & vbLf & ")+", "")
            ' Collapses the lines in a row that are empty or hold only spaces, full-width spaces or
            ' tabs. For example, "a" LF " " LF LF "b" becomes "a" LF "b".
            s = System.Text.RegularExpressions.Regex.Replace(s, vbLf & "([ 　\t]*" & vbLf & ")+", vbLf)
        End If
        ' The stored text uses vbNewLine (CR LF) breaks, so the LF form exists only during
        ' cleanup.
        xMemoAtr(i).Text = s.Replace(vbLf, vbNewLine)
        xMemoAtr(i).Color = TextBox.BackColor
        xMemoAtr(i).Adjust = CheckList.GetItemChecked(0)
        xMemoAtr(i).Hide = CheckList.GetItemChecked(1)
        If Not xMemoAtr(i).Hide Then xMemoAtr(i).ShowFlg = False
        xMemoAtr(i).TopMost = CheckList.GetItemChecked(2)
        ' CreateTime is filled only when empty, so re-editing keeps the first creation time.
        If xMemoAtr(i).CreateTime = "" Then xMemoAtr(i).CreateTime = DateTime.Now.ToString("yyyy年M月d日(ddd) HH:mm")
        LabelDraw(i)
        ' With Adjust on, the memo moves left by as much as its form widened since Show, keeping
        ' its right edge fixed: a width of 200 at Show, 260 now, and Locate.X 500 give 440.
        ' Otherwise a new memo is placed at the editor's text box on screen, shifted 3 right and 2
        ' down.
        If xMemoAtr(i).Adjust Then
            xMemoAtr(i).Locate = New Point(xMemoAtr(i).Locate.X - (xMemoForm(i).Width - xWidth), xMemoAtr(i).Locate.Y)
        ElseIf xNew Then
            Dim p As Point = PointToScreen(TextBox.Location)
            xMemoAtr(i).Locate = New Point(p.X + 3, p.Y + 2)
        End If
        AlignOnMemoScreen(Me, False)
        ' This must come before Close, because Close runs Form3_Closed, which saves only when xOK
        ' is true.
        xOK = True
        Close()
    End Sub

    Private Sub Btn_CANCEL_Click(sender As Object, e As EventArgs) Handles Btn_CANCEL.Click
        Close()
    End Sub

    Private Sub Form3_Closed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        xMemoAtr(xI).Edit = False
        ' A new memo closed without OK is set to Black and then removed by DelNewStick. An
        ' existing memo closed without OK is only redrawn, not saved.
        If xNew AndAlso Not xOK Then xMemoAtr(xI).Color = Color.Black
        LabelDraw(xI)
        If xOK Then
            Save()
        ElseIf xNew Then
            DelNewStick(xI)
        End If
    End Sub

    Private Sub ColorSet_Click(sender As Object, e As EventArgs) Handles ColorSet.Click
        ' Custom colours are seeded from the shared xUserColor and written back on OK, so they
        ' carry over between edits. Unlike ColorSel, this does not preview the colour on the memo
        ' label.
        Using c As New ColorDialog With {
            .CustomColors = xUserColor,
            .Color = TextBox.BackColor
        }
            If (c.ShowDialog() = DialogResult.OK) Then
                TextBox.BackColor = c.Color
                TextBox.ForeColor = PenColor(c.Color)
                xUserColor = c.CustomColors
            End If
        End Using
    End Sub

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = DTM.Icon
        ' Owner drawing lets each item show a colour swatch. The item height is 70% of the OK
        ' button's height.
        ColorSel.DrawMode = DrawMode.OwnerDrawFixed
        ColorSel.ItemHeight = CInt(Btn_OK.Height * 0.7)
        AddHandler ColorSel.DrawItem, AddressOf ColorSel_DrawItem
        TextBox.SelectionStart = 0
    End Sub

    Private Sub ColorSel_DrawItem(sender As Object, e As DrawItemEventArgs)
        e.DrawBackground()
        With ColorSel
            Dim itemText As String
            ' Index is -1 when there is no item to draw; the text then comes from the box, and
            ' SelectedColor(-1) gives Black.
            If e.Index > -1 Then
                itemText = .Items(e.Index).ToString
            Else
                itemText = .Text
            End If
            Dim fontText As New Font("Meiryo UI", 10)
            Dim fontBox As New Font("MS Gothic", 12)
            Dim brushBox As New SolidBrush(SelectedColor(e.Index))
            Dim brushText As New SolidBrush(e.ForeColor)
            Dim dx As Single = e.Graphics().MeasureString("■", fontBox).Width() / 3
            e.Graphics().DrawString(itemText, fontText, brushText, e.Bounds.X + dx, e.Bounds.Y)
            e.Graphics().DrawString("■", fontBox, brushBox, e.Bounds.X, e.Bounds.Y + 2)
            fontText.Dispose()
            fontBox.Dispose()
            brushBox.Dispose()
            brushText.Dispose()
            e.DrawFocusRectangle()
        End With
    End Sub

    ''' <summary>
    ''' The chosen colour is previewed on the memo label in reverse: the label text takes the
    ''' background colour and the label background takes the pen colour.
    ''' </summary>
    Private Sub ColorSel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ColorSel.SelectedIndexChanged
        TextBox.BackColor = SelectedColor(ColorSel.SelectedIndex)
        TextBox.ForeColor = PenColor(TextBox.BackColor)
        xMemoForm(xI).Label.ForeColor = TextBox.BackColor
        xMemoForm(xI).Label.BackColor = TextBox.ForeColor
    End Sub

    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox.KeyDown
        ' The mask test accepts Ctrl even when Shift or Alt is also held; the inserted box
        ' replaces any selection.
        If e.KeyCode = Keys.OemQuotes AndAlso
           (e.Modifiers And Keys.Control) = Keys.Control Then TextBox.SelectedText = "☐"
    End Sub

    ''' <summary>
    ''' Maps a list position to a palette entry. Any position outside 0 to 17, including -1, yields
    ''' Black.
    ''' </summary>
    Private Function SelectedColor(ByVal index As Integer) As Color
        Select Case index
            Case 0
                Return xColor.Yellow
            Case 1
                Return xColor.Blue
            Case 2
                Return xColor.Green
            Case 3
                Return xColor.Pink
            Case 4
                Return xColor.Violet
            Case 5
                Return xColor.Orange
            Case 6
                Return xColor.Aqua
            Case 7
                Return xColor.Emerald
            Case 8
                Return xColor.Red
            Case 9
                Return xColor.White
            Case 10
                Return xColor.Navy
            Case 11
                Return xColor.Scarlet
            Case 12
                Return xColor.Olive
            Case 13
                Return xColor.LapisLazuli
            Case 14
                Return xColor.EverGreen
            Case 15
                Return xColor.Crimson
            Case 16
                Return xColor.Shion
            Case 17
                Return xColor.Brown
            Case Else
                Return xColor.Black
        End Select
    End Function

    Private Sub TextBox_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) _
     Handles TextBox.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TextBox_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) _
     Handles TextBox.DragDrop
        For Each filename As String In CType(e.Data.GetData(DataFormats.FileDrop, False), String())
            Dim i As Integer = TextBox.SelectionStart
            filename = "file://" & filename & vbCrLf
            TextBox.Text = TextBox.Text.Insert(TextBox.SelectionStart, filename)
            TextBox.SelectionStart = i + filename.Length
        Next
    End Sub
End Class
End Namespace
