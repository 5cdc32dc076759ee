Namespace garnetro
Partial Class DTM
    Inherits System.Windows.Forms.Form

    Friend WithEvents 見出しMI As ToolStripMenuItem
    Friend WithEvents 区切線挿入MI As ToolStripMenuItem
    Friend WithEvents BarB4 As ToolStripSeparator
    Friend WithEvents WMPMI As ToolStripMenuItem
    Friend WithEvents 白文字MI As ToolStripMenuItem
    Friend WithEvents PinchZoomMI As ToolStripMenuItem
    Friend WithEvents CropMI As ToolStripMenuItem

    Public Structure BoxAtr
        Public Name As String
        Public Path As String
        Public TopDir As String
        Public Sort As Integer
        Public Crypt As Boolean
        Public Key As String
        Public UseFont As Boolean
        Public Font As Font
        Public OrgStyle As FontStyle
        Public Color As Color
        Public BgColor As Color
        Public Tab As Integer
        Public SetFont As Boolean
        Public LastFin As String
        Public LastPos As Integer
        Public OnColor As Color
        Public FontMargin As Point
    End Structure

    Public Structure FileAtr
        Public File As String
        Public Crypt As Boolean
        Public i As Integer
        Public Path As String
        Public Name As String
        Public Extension As String
        Public ExtLow As String
        Public OrgName As String
        Public LastPos As Integer
    End Structure

    Public Structure MOUSEINPUT
        Public dx As Integer
        Public dy As Integer
        Public mouseData As Integer
        Public dwFlags As Integer
        Public time As Integer
        Public dwExtraInfo As IntPtr
    End Structure

    Public Structure SEND_INPUT
        Public type As Integer
        Public mi As MOUSEINPUT
    End Structure

    Public Structure WatchAtr
        Public Watcher As System.IO.FileSystemWatcher
        Public Dir As String
        Public LastCall As DateTime
        Public Busy As Boolean
    End Structure
End Class
End Namespace
