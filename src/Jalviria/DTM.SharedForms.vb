Namespace Jalviria
' What the shared forms (FormL, FormV) call on the main window.
Partial Public Class DTM
    Inherits Form

    Friend ReadOnly Property xTransparency As Transparent
        Get
            Return Memo.xTransparency
        End Get
    End Property

    Friend ReadOnly Property xLine As DotLine()
        Get
            Return Memo.xLine
        End Get
    End Property

    ''' <summary>
    ''' Covers every monitor, not only the primary one.
    ''' </summary>
    Friend ReadOnly Property ScrSize As Rectangle
        Get
            Return SystemInformation.VirtualScreen
        End Get
    End Property

    ''' <summary>
    ''' Closes each line form whose slot is in use and marks the slot free. The array keeps its
    ''' length, so AddLine can reuse the slots.
    ''' </summary>
    Friend Sub DelAllLine()
        For c As Integer = 0 To Memo.xLine.Count - 1
            If Memo.xLine(c).Used Then
                Memo.xLine(c).Form.Close()
                Memo.xLine(c).Used = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' At pos in tBox: cycles a ☐/☑/☒ mark, or opens the link on that line. True when it did.
    ''' </summary>
    Friend Function TextBoxDoubleClick(tBox As TextBox, pos As Integer) As Boolean
        If pos < tBox.Text.Length Then
            ' The index of the mark picks its successor from the second string, e.g. ☑ at index 1
            ' becomes ☒ and ☒ wraps back to ☐.
            Dim c As Integer = "☐☑☒".IndexOf(tBox.Text(pos))
            If c >= 0 Then
                tBox.SelectionStart = pos
                tBox.SelectionLength = 1
                tBox.SelectedText = "☑☒☐"(c)
                tBox.Modified = True
                tBox.SelectionStart = pos
                Return True
            End If
        End If
        ' Finds the line holding pos: ls is just after the previous LF, or 0 on the first line,
        ' and le is the next LF or the end of the text.
        Dim ls As Integer = If(pos > 0, tBox.Text.LastIndexOf(vbLf, pos - 1) + 1, 0)
        Dim le As Integer = tBox.Text.IndexOf(vbLf, Math.Min(pos, tBox.Text.Length))
        If le < 0 Then le = tBox.Text.Length
        Dim s As String = tBox.Text.Substring(ls, le - ls)
        ' Only a line containing :// reaches ClickURL, and its result becomes the return value.
        Return s.Contains("://") AndAlso Memo.ClickURL(s)
    End Function
End Class
End Namespace
