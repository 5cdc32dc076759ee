' Shows text in a square window, either as plain text or in a web browser control, chosen by xWeb
' before loading. Loading sets the title from xTitle and brings the chosen control to the front.
' Double-clicks cycle the opacity and invert the colours. Edited text is copied to the clipboard
' on close.
Option Explicit On
Option Strict On
Namespace garnetro
Public Class FormV
    Dim fc, bc As Color
    Dim xPos As Integer
    Friend xTitle As String
    Friend xWeb As Boolean  'XPSO or HTML
    Friend xTargetFile As String

    'SHOW
    Private Sub FormV_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Size = New Size(Me.Size.Width, Me.Size.Width)  '正方
        ' fc keeps the starting fore colour and bc the starting back colour; double-click swaps
        ' them to invert the text.
        fc = TextBox.ForeColor
        bc = TextBox.BackColor
        Me.Text = xTitle
        If xWeb Then
            '本物のHTML 
            Web.BringToFront() : With DTM
                ' With DTM.xNavigate set, the browser loads xTargetFile; otherwise the text box
                ' contents are rendered as HTML.
                If .xNavigate Then Web.Navigate(xTargetFile) Else Web.DocumentText = TextBox.Text
            End With
        Else
            'テキスト
            Me.Opacity = 0.875
            TextBox.BringToFront()
        End If
    End Sub
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox.KeyDown
        ' Ctrl plus the quote key inserts a ballot box and marks the text modified, so it is
        ' copied on closing.
        If e.KeyCode = Keys.OemQuotes AndAlso (e.Modifiers And Keys.Control) = Keys.Control Then
            TextBox.SelectedText = "☐" : TextBox.Modified = True
        End If
        If e.KeyCode = Keys.Insert Then
            ' Insert toggles editing; resetting the title first means the suffix appears only
            ' while the text is editable.
            TextBox.ReadOnly = Not TextBox.ReadOnly : Me.Text = xTitle
            If Not TextBox.ReadOnly Then Me.Text &= "　__φ(•ᴗ•๑)"
        End If
    End Sub
    Private Sub TextBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.Click
        ' Saves the caret position for the double-click handler.
        xPos = TextBox.SelectionStart
    End Sub
    Private Sub TextBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.DoubleClick
        ' When DTM.TextBoxDoubleClick returns True for the saved caret, the opacity cycle is
        ' skipped.
        If DTM.TextBoxDoubleClick(TextBox, xPos) Then Exit Sub
        ' Text mode opens at 0.875, so double-clicks step through 1.0 normal, 0.625 inverted,
        ' 0.875 still inverted, then 1.0 normal again.
        If Me.Opacity > 0.9375 Then : Me.Opacity = 0.625
            TextBox.ForeColor = bc : TextBox.BackColor = fc
        ElseIf Me.Opacity > 0.75 Then : Me.Opacity = 1.0#
            TextBox.ForeColor = fc : TextBox.BackColor = bc
        Else : Me.Opacity += 0.25
        End If
    End Sub
    Private Sub FormVClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Skipped on Windows shutdown; a clipboard error is swallowed so it does not stop the
        ' close.
        If TextBox.Modified AndAlso e.CloseReason <> CloseReason.WindowsShutDown Then
            Try : Clipboard.SetText(TextBox.Text) : Catch ex As Exception : End Try
        End If
    End Sub
    Private Sub Web_Completed(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs) Handles Web.DocumentCompleted
        ' An empty document title keeps xTitle.
        If Web.DocumentTitle <> "" Then Me.Text = Web.DocumentTitle 'タイトルセット
    End Sub
End Class
End Namespace
