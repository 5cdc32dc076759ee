' Holds two fixed pale green colours, Box and Save, as shared read-only properties.
Option Explicit On
Option Strict On
Namespace garnetro
Friend Class MyColor
    Public Shared ReadOnly Property Box As Color = Color.FromArgb(184, 255, 192)
    Public Shared ReadOnly Property Save As Color = Color.FromArgb(150, 255, 220)
End Class
End Namespace
