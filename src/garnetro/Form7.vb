Option Strict On

#If JALVIRIA Then
Namespace Jalviria
#Else
Namespace garnetro
#End If
Friend Class Form7
    Private xFI As System.IO.FileInfo
    Private xDT1 As DateTime
    Private xDT2 As DateTime

    Public Overloads Sub ShowDialog(ByVal owner As IWin32Window, ByVal fn As String)
        xFI = New System.IO.FileInfo(fn)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = xFI.Name
        xDT1 = xFI.CreationTime
        xDT2 = xFI.LastWriteTime
        Date1.Value = xDT1
        Date2.Value = xDT2
        MyBase.ShowDialog(owner)
    End Sub
    Private Sub Bt_Now_Click(sender As Object, e As EventArgs) Handles Bt_Now.Click
        Date2.Value = Now
    End Sub
    Private Sub Bt_Copy_Click(sender As Object, e As EventArgs) Handles Bt_Copy.Click
        Date2.Value = Date1.Value
    End Sub
    Private Sub Update_Click(sender As Object, e As EventArgs) Handles Bt_OK.Click
        ' Comparing text at one-second precision keeps a time the picker has not visibly changed
        ' from being written back.
        If xDT1.ToString <> Date1.Value.ToString Then
            xFI.CreationTime = Date1.Value
        End If
        If xDT2.ToString <> Date2.Value.ToString Then
            xFI.LastWriteTime = Date2.Value
            ' OK is returned only when the modified time changed, not for a creation time change
            ' alone.
            Me.DialogResult = DialogResult.OK
        End If
        Me.Close()
    End Sub
End Class
End Namespace
