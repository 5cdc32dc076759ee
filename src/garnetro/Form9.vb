' Copies the two numeric inputs and the checkbox state into DTM's xInt1, xInt2 and xCheck1, then
' closes the form.
Option Explicit On
Option Strict On
Namespace garnetro
Public Class Form9
    Private Sub Bt_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Bt_OK.Click
        DTM.xInt1 = CInt(Num1.Value)
        DTM.xInt2 = CInt(Num2.Value)
        DTM.xCheck1 = CB1.Checked
        Me.Close()
    End Sub
End Class
End Namespace
