Imports System.IO

Namespace garnetro
Partial Public Class DTM
    Inherits Form

    Friend Const System_Name As String = "garnetro"

    ''' <summary>
    ''' The order of a BOX's file list (xBox().Sort), as Bt_Sort_Click steps through it.
    ''' </summary>
    Friend Enum SORT
        番号順 = 0
        更新日順 = 1
        番号逆順 = 2
        拡張子順 = 3
    End Enum

#Region "アイコン"
    Friend Sub SetMenuIcon(i As Integer)
        With xMemoForm(i)
            .新規MI.Image = xIcon.新規
            .編集MI.Image = xIcon.編集
            .削除MI.Image = xIcon.削除
            .複製MI.Image = xIcon.複製
            .チェッククリアMI.Image = xIcon.CCLR
            .画像削除MI.Image = xIcon.PCLR
            .作成日表示MI.Image = xIcon.情報
            .コピーMI.Image = xIcon.CPAL
            .書式付コピーMI.Image = xIcon.CPFM
            .コピー1MI.Image = xIcon.CP1
            .コピー2MI.Image = xIcon.CP2
            .コピー行MI.Image = xIcon.CP1L
            .コピー以降MI.Image = xIcon.CPnL
            .この幅MI.Image = xIcon.幅員
            .上限MI.Image = xIcon.上限
            .下限MI.Image = xIcon.下限
            .下整列MI.Image = xIcon.下整列
            .右整列MI.Image = xIcon.右整列
            .強制整列MI.Image = xIcon.整列
            .次のメモへMI.Image = xIcon.次へ
            .前のメモへMI.Image = xIcon.前へ
        End With
    End Sub
#End Region

#Region "色・フォント"
    ''' <summary>
    ''' The custom colours of the background ColorDialog, all white as the dialog starts them.
    ''' </summary>
    Private Sub InitBgColor()
        For i As Integer = 0 To 15
            xBGColor(i) = &HFFFFFF
        Next
    End Sub

    Friend Function RGBtoHSV(c As Color) As ColorHSV
        Dim mx As Integer = Math.Max(c.R, Math.Max(c.G, c.B))
        Dim mn As Integer = Math.Min(c.R, Math.Min(c.G, c.B))
        Dim r As ColorHSV
        r.H = CInt(c.GetHue())
        r.S = If(mx = 0, 0, CInt((mx - mn) * 255 / mx))
        r.V = mx
        Return r
    End Function

    ''' <summary>
    ''' A FontDialog on xFont; on OK the choice is written back to xFont. Sizes of 100 and more
    ''' are taken as tenths (105 gives 10.5).
    ''' </summary>
    Private Function SelectFontDialog(showColor As Boolean) As Boolean
        Using fd As New FontDialog With {.Font = xFont.Font, .Color = xFont.Color, .ShowColor = showColor}
            If fd.ShowDialog() <> DialogResult.OK Then Return False
            Dim f As Font = fd.Font
            If f.Size >= 100 Then f = New Font(f.FontFamily, f.Size / 10, f.Style)
            xFont.Font = f
            xFont.Color = fd.Color
            xFont.OrgStyle = f.Style
        End Using
        Return True
    End Function

    ''' <summary>
    ''' The blank left (X) and top (Y) margin in pixels of sample s drawn in font f.
    ''' </summary>
    Private Function CalcSmtMargin(f As Font, s As String) As Point
        Dim sz As Size = TextRenderer.MeasureText(s, f)
        Dim r As New Point(sz.Width, sz.Height)
        Using bm As New Bitmap(Math.Max(1, sz.Width), Math.Max(1, sz.Height))
            Using g As Graphics = Graphics.FromImage(bm)
                g.Clear(Color.White)
                TextRenderer.DrawText(g, s, f, Point.Empty, Color.Black, Color.White)
            End Using
            For y As Integer = 0 To bm.Height - 1
                For x As Integer = 0 To bm.Width - 1
                    If bm.GetPixel(x, y).GetBrightness() < 0.5 Then
                        r.X = Math.Min(r.X, x)
                        r.Y = Math.Min(r.Y, y)
                    End If
                Next
            Next
        End Using
        If r.Y = sz.Height Then r = Point.Empty
        Return r
    End Function
#End Region

#Region "実行"
    Friend ReadOnly Property ScrSize As Rectangle
        Get
            Return SystemInformation.VirtualScreen
        End Get
    End Property
#End Region

End Class
End Namespace
