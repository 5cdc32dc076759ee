' Copies the numeric value, checkbox state and radio choice into shared DTM fields when OK is
' clicked, then closes the form.
Namespace garnetro
Public Class Form9l
    Private Sub Bt_OK_Click(sender As Object, e As EventArgs) Handles Bt_OK.Click
        DTM.xInt1 = Num1.Value
        DTM.xCheck1 = CB1.Checked
        ' Radio2 maps to 2, Radio3 to 3, and any other selection to 1.
        If Radio2.Checked Then
            DTM.xInt2 = 2
        Else
            If Radio3.Checked Then
                DTM.xInt2 = 3
            Else
                DTM.xInt2 = 1
            End If
        End If
        Me.Close()
    End Sub
End Class
End Namespace
