#If JALVIRIA Then
Namespace Jalviria
#Else
Namespace garnetro
#End If
Friend Class Form4
    Dim pwStr As String
    ' 自身を呼び出し元のモーダルダイアログとして表示
    Public Function ShowDialog() As String
        ' Returns the typed key on OK or Enter, "" on cancel, and "{Change Password}" plus the key
        ' on change.
        MyBase.ShowDialog()
        Return pwStr
    End Function

    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DTM.鍵保持MI.Checked Then CB鍵.Checked = True
    End Sub

    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox.CheckedChanged
        If CheckBox.Checked = True Then
            TextBox.PasswordChar = ChrW(0)
        Else
            ' Same character as the designer's ChrW(9926), so unchecking restores the original
            ' mask.
            TextBox.PasswordChar = ChrW(&H26C6)
        End If
    End Sub

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Bt_OK.Click
        If CB鍵.Checked = True Then
            DTM.鍵保持MI.Checked = True
        Else
            DTM.鍵保持MI.Checked = False
        End If

        pwStr = TextBox.Text
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Bt_Cancel.Click
        pwStr = ""
        Me.Close()
    End Sub


    Private Sub Btn_Change_Click(sender As Object, e As EventArgs) Handles Bt_Change.Click
        pwStr = "{Change Password}" & TextBox.Text
        Me.Close()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox.KeyPress
        ' Enter does what OK does.
        If e.KeyChar = vbCr Then
            e.Handled = True
            Btn_OK_Click(sender, e)
        End If
    End Sub
End Class
End Namespace
