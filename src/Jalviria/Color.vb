' Provides two fixed shared RGB colors and a structure holding integer H, S and V components.
Namespace Jalviria
Friend Class MyColor

    Public Shared ReadOnly Property Box As Color = Color.FromArgb(184, 255, 192)
    Public Shared ReadOnly Property Save As Color = Color.FromArgb(150, 255, 220)

End Class

Friend Structure ColorHSV
    Public H As Integer
    Public S As Integer
    Public V As Integer
End Structure
End Namespace
