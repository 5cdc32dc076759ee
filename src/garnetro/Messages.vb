Namespace garnetro
''' <summary>
''' The version text of the tray menu's version item; Form起動 shows it.
''' </summary>
Friend Class VersionInfo
    Friend バージョン As String
    Friend Name As String()

    Friend Sub Form起動()
        MessageBox.Show(バージョン, "バー" & Name(0) & "情報")
    End Sub
End Class

''' <summary>
''' One Wake-on-LAN send; AfterSend reports the packet once it has gone out.
''' </summary>
Friend Class WakeTarget
    Friend Broadcast As String
    Friend Mac As Byte()

    Friend Sub AfterSend()
        MessageBox.Show("IP=" & Broadcast & vbLf & "MP=FFFFFFFFFFFF " & BitConverter.ToString(Mac).Replace("-", "") & "x16", "Wake On Lan", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class

''' <summary>
''' The short help text, which Show displays.
''' </summary>
Friend Class HelpMessage
    Friend Text As String

    Friend Sub Show()
        MessageBox.Show(Text.Replace(vbCr, ""), "❓簡易HELP", MessageBoxButtons.OK)
    End Sub
End Class
End Namespace
