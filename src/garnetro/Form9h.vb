Namespace garnetro
''' <summary>
''' The heading dialog: Form9 with one number, the heading level 1 to 6, which its OK writes to
''' DTM.xInt1.
''' </summary>
Public Class Form9h
    Inherits Form9

    Public Sub New()
        Text = "見出しの挿入"
        Lab1.Text = "見出しレベル"
        Num1.Minimum = 1
        Num1.Maximum = 6
        Num1.Value = 1
        Num2.Visible = False
        CB1.Visible = False
    End Sub
End Class
End Namespace
