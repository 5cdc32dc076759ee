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
    ''' <summary>
    ''' Icon idx of shell32.dll (a negative idx is a resource ID). Returns the number of icons
    ''' taken; where none can be had, img is a blank placeholder and the result is 0.
    ''' </summary>
    Private Function SetIcon(ByRef img As Image, idx As Integer) As Integer
        Return ExtractIcon(img, "shell32.dll", idx)
    End Function

    ''' <summary>
    ''' The first icon of a file: below 0 if the file is missing, 0 if it has no icon.
    ''' </summary>
    Private Function SetIcon(ByRef img As Image, file As String) As Integer
        If Not IO.File.Exists(file) Then Return -1
        Return ExtractIcon(img, file, 0)
    End Function

    Private Function ExtractIcon(ByRef img As Image, file As String, idx As Integer) As Integer
        Dim h(0) As IntPtr
        Try
            If ExtractIconS(file, idx, IntPtr.Zero, h, 1) = 1 AndAlso h(0) <> IntPtr.Zero Then
                img = Icon.FromHandle(h(0)).ToBitmap()
                DestroyIcon(h(0))
                Return 1
            End If
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
        End Try
        img = New Bitmap(16, 16)
        Return 0
    End Function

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

    ''' <summary>
    ''' The text colour on background c: the memo font colour, or white on a dark colour.
    ''' </summary>
    Friend Function PenColor(c As Color) As Color
        If c.R * 0.299 + c.G * 0.587 + c.B * 0.114 < 160 Then Return Color.White
        Return xMemo.FontColor
    End Function

    ''' <summary>
    ''' h in degrees (any value, wrapped), s and v from 0 to 255 (clamped).
    ''' </summary>
    Friend Function HSVtoRGB(h As Single, s As Single, v As Single) As Color
        h = ((h Mod 360) + 360) Mod 360
        s = Math.Max(0, Math.Min(255, s)) / 255
        v = Math.Max(0, Math.Min(255, v))
        Dim f As Func(Of Integer, Integer) =
            Function(n)
                Dim k As Single = (n + h / 60) Mod 6
                Return CInt(v - v * s * Math.Max(0, Math.Min(Math.Min(k, 4 - k), 1)))
            End Function
        Return Color.FromArgb(f(5), f(3), f(1))
    End Function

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

    Private Function FileExecute(file As String) As Boolean
        Return FileExecute(file, "")
    End Function

    Private Function FileExecute(file As String, args As String) As Boolean
        Try
            Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = True})
            Return True
        Catch ex As Exception
            MsgBox("実行できませんでした。" & vbLf & file)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A command line: a program up to ".exe " runs with the rest as its arguments; anything else
    ''' (a document, folder or address) is opened as it is.
    ''' </summary>
    Private Function FileExecute0(cmd As String) As Boolean
        Dim j As Integer = cmd.IndexOf(".exe ", StringComparison.OrdinalIgnoreCase)
        If j < 0 Then Return FileExecute(cmd)
        Return FileExecute(cmd.Substring(0, j + 4), cmd.Substring(j + 5))
    End Function
#End Region

End Class
End Namespace
