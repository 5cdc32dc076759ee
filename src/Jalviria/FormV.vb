' Shows a translucent text window: keys insert a box character or toggle read-only, double-clicks
' cycle opacity and colors unless DTM.TextBoxDoubleClick handles them, and closing copies edited
' text to the clipboard.
Namespace Jalviria
Public Class FormV

    Private fc As Color
    Private bc As Color
    Private xPos As Integer
    Private xTitle As String

    Private Sub FormV_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Makes the window square.
        Size = New Size(Size.Width, Size.Width)
        Opacity = 0.875
        fc = TextBox.ForeColor
        bc = TextBox.BackColor
        xTitle = Text
    End Sub

    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox.KeyDown
        If e.KeyCode = Keys.OemQuotes AndAlso (e.Modifiers And Keys.Control) = Keys.Control Then
            TextBox.SelectedText = "☐"
            ' Marks the text edited so closing copies it.
            TextBox.Modified = True
        End If

        If e.KeyCode = Keys.Insert Then
            TextBox.ReadOnly = Not TextBox.ReadOnly
            ' Restores the saved title so the marker is not appended twice.
            Text = xTitle
            If Not TextBox.ReadOnly Then Text &= "　__φ(•ᴗ•๑)"
        End If
    End Sub

    Private Sub TextBox_Click(sender As Object, e As EventArgs) Handles TextBox.Click
        ' Caret position handed to DTM on the next double-click.
        xPos = TextBox.SelectionStart
    End Sub

    Private Sub TextBox_DoubleClick(sender As Object, e As EventArgs) Handles TextBox.DoubleClick
        If Not DTM.TextBoxDoubleClick(TextBox, xPos) Then
            ' From 0.875 it goes to 1 with original colors, then 0.625 with colors swapped, then
            ' back up by 0.25.
            If Opacity > 0.9375 Then
                Opacity = 0.625
                TextBox.ForeColor = bc
                TextBox.BackColor = fc
            ElseIf Opacity > 0.75 Then
                Opacity = 1
                TextBox.ForeColor = fc
                TextBox.BackColor = bc
            Else
                Opacity += 0.25
            End If
        End If
    End Sub

    Private Sub FormVClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Skipped at system shutdown; clipboard errors are ignored so closing continues.
        If TextBox.Modified AndAlso e.CloseReason <> CloseReason.WindowsShutDown Then
            Try
                Clipboard.SetText(TextBox.Text)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
End Namespace
