Imports System.IO
Imports System.Text.RegularExpressions

Namespace Jalviria
' 付箋の作成・編集・削除、文字、画像と、共通の小道具
Partial Friend Module Memo

#Region "作成・編集・削除"
    Friend Sub NewStick()
        Dim i As Integer = xMemo.Max
        If i >= xMemoAtr.Count Then ExpandMemo(i + 20)
        Dim wa As Rectangle = Screen.GetWorkingArea(DTM)
        With xMemoAtr(i)
            .Text = ""
            .Color = xMemo.LastColor
            .CreateTime = ""
            .Adjust = True
            .Hide = False
            .TopMost = False
            .Top = False
            .ShowFlg = False
            .Edit = False
            .Locate = New Point(wa.Right - xMemo.WdMinA, wa.Top)
            .HidePos = .Locate
        End With
        InitImage(i)
        xMemoForm(i) = New Form2
        xMemoForm(i).Show(i)
        ' Form3 takes i = Max as a new memo, so Max grows only after the editor is open.
        EditStick(i, True)
        xMemo.Max += 1
    End Sub

    ''' <summary>
    ''' Opens the editor on memo i, filled from the memo; isNew marks a memo not yet confirmed.
    ''' </summary>
    Friend Sub EditStick(i As Integer, isNew As Boolean)
        If xMemoAtr(i).Edit Then
            xMemoAtr(i).fm3.WindowState = FormWindowState.Normal
            xMemoAtr(i).fm3.BringToFront()
            Exit Sub
        End If
        Dim f As New Form3
        xMemoAtr(i).fm3 = f
        f.Text = If(isNew, "新規 Memo " & (i + 1), "Memo " & (i + 1) & " の編集")
        f.Btn_CANCEL.Enabled = Not isNew
        f.TextBox.Text = xMemoAtr(i).Text
        f.TextBox.BackColor = xMemoAtr(i).Color
        f.TextBox.ForeColor = PenColor(xMemoAtr(i).Color)
        f.TextBox.Font = xMemo.Font
        f.CheckList.SetItemChecked(0, xMemoAtr(i).Adjust)
        f.CheckList.SetItemChecked(1, xMemoAtr(i).Hide)
        f.CheckList.SetItemChecked(2, xMemoAtr(i).TopMost)
        f.Show(i)
        LabelDraw(i)
    End Sub

    Private Function CheckEdit() As Boolean
        For k As Integer = 0 To xMemo.Max - 1
            If xMemoAtr(k).Edit Then Return True
        Next
        Return False
    End Function

    Friend Sub DelStick(i As Integer)
        ' Form3 keeps its memo index, so no memo is removed while one is being edited.
        If CheckEdit() Then
            MsgBox("メモの編集中は削除できません。")
            Exit Sub
        End If
        DeleteStick(i)
    End Sub

    Friend Sub DelNewStick(i As Integer)
        DeleteStick(i)
    End Sub

    Private Sub DeleteStick(i As Integer)
        ClearPicture(i)
        xMemoForm(i).ShowInTaskbar = False
        xMemoForm(i).Close()
        ' The memos after i move down one place, and each form is shown again under its new index.
        For k As Integer = i To xMemo.Max - 2
            xMemoAtr(k) = xMemoAtr(k + 1)
            xMemoForm(k) = xMemoForm(k + 1)
            xMemoForm(k).Show(k)
        Next
        xMemo.Max -= 1
        xMemoForm(xMemo.Max) = Nothing
        Align0(DTM, False)
        Save()
    End Sub

    Friend Sub DuplicateStick(i As Integer)
        Dim n As Integer = xMemo.Max
        If n >= xMemoAtr.Count Then ExpandMemo(n + 20)
        xMemoAtr(n) = xMemoAtr(i)
        With xMemoAtr(n)
            .fm3 = Nothing
            .Edit = False
            .ShowFlg = False
            .Locate = xMemoForm(i).Location + New Size(8, 8)
            .HidePos = .Locate
        End With
        ' The copy loads its own image, so deleting either memo leaves the other one's intact.
        InitImage(n)
        If xMemoAtr(i).Zoom > 0 Then GetImage(n, xMemoAtr(i).ImgFile, xMemoAtr(i).Zoom)
        xMemoForm(n) = New Form2
        xMemoForm(n).Show(n)
        xMemo.Max += 1
        Align0(DTM, False)
        Save()
    End Sub

    Friend Sub DisplayCreateTime(i As Integer)
        MessageBox.Show("作成日：" & xMemoAtr(i).CreateTime, "Memo " & (i + 1).ToString, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The font of all memos.
    ''' </summary>
    Friend Sub FontMenu(i As Integer)
        xFont.Font = xMemo.Font
        xFont.Color = xMemo.FontColor
        If Not SelectFontDialog() Then Exit Sub
        xMemo.Font = xFont.Font
        xMemo.FontColor = xFont.Color
        MeasuringCheckbox()
        For k As Integer = 0 To xMemo.Max - 1
            LabelDraw(k)
        Next
        Align0(xMemoForm(i), False)
        Save()
    End Sub

    ''' <summary>
    ''' A FontDialog on xFont; on OK the choice is written back to xFont.
    ''' </summary>
    Friend Function SelectFontDialog() As Boolean
        Using fd As New FontDialog With {.Font = xFont.Font, .Color = xFont.Color, .ShowColor = True}
            If fd.ShowDialog() <> DialogResult.OK Then Return False
            xFont.Font = fd.Font
            xFont.Color = fd.Color
        End Using
        Return True
    End Function
#End Region

#Region "付箋の文字：チェック・リンク・コピー"
    ''' <summary>
    ''' The lines of the memo text and the index of the one under p, a point on the label.
    ''' </summary>
    Private Function LineAt(i As Integer, p As Point, ByRef n As Integer) As String()
        Dim lines() As String = xMemoAtr(i).Text.Split(New String() {vbCrLf}, StringSplitOptions.None)
        n = -1
        If xCheckboxSize.Height > 0 AndAlso p.Y >= 0 Then n = p.Y \ xCheckboxSize.Height
        If n >= lines.Length Then n = -1
        Return lines
    End Function

    Friend Function Checkbox(i As Integer, p As Point) As Boolean
        Dim n As Integer
        Dim lines() As String = LineAt(i, p, n)
        If n < 0 OrElse lines(n) = "" Then Return False
        Dim c As Integer = "☐☑☒".IndexOf(lines(n)(0))
        If c < 0 Then Return False
        lines(n) = "☑☒☐"(c) & lines(n).Substring(1)
        xMemoAtr(i).Text = String.Join(vbCrLf, lines)
        LabelDraw(i)
        Save()
        Return True
    End Function

    Friend Sub CheckBoxClear(i As Integer)
        xMemoAtr(i).Text = xMemoAtr(i).Text.Replace("☑", "☐")
        LabelDraw(i)
        Save()
    End Sub

    Friend Function ClickURL(i As Integer, p As Point) As Boolean
        Dim n As Integer
        Dim lines() As String = LineAt(i, p, n)
        Return n >= 0 AndAlso ClickURL(lines(n))
    End Function

    ''' <summary>
    ''' Opens the link in one line of text: a web address, a file:// path or a Box:// note.
    ''' </summary>
    Friend Function ClickURL(s As String) As Boolean
        Dim m As String = Regex.Match(s, "(http|https|ftp)://.+?(?=\s|$)").ToString
        If m <> "" Then Return FileExecute(m)
        m = Regex.Match(s.TrimEnd(), "(?<=file://).+(?=$)").ToString
        If m <> "" Then Return FileExecute0(m)
        m = Regex.Match(s.TrimEnd(), "(?<=Box://).+(?=$)").ToString
        If m <> "" Then Return DTM.DTM_Display(m)
        Return False
    End Function

    Friend Sub CopyToClipbord(i As Integer)
        ClipText(xMemoAtr(i).Text)
    End Sub

    ''' <summary>
    ''' Copies the first n lines.
    ''' </summary>
    Friend Sub CopyToClipbord(i As Integer, n As Integer)
        Dim lines() As String = xMemoAtr(i).Text.Split(New String() {vbCrLf}, StringSplitOptions.None)
        ClipText(String.Join(vbCrLf, lines, 0, Math.Min(n, lines.Length)))
    End Sub

    Friend Sub CopyToClipbord(i As Integer, p As Point)
        Dim n As Integer
        Dim lines() As String = LineAt(i, p, n)
        If n >= 0 Then ClipText(lines(n))
    End Sub

    Friend Sub ClipText(s As String)
        Try
            If s = "" Then Clipboard.Clear() Else Clipboard.SetText(s)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A double-click on a label copies its text to the clipboard. Pop keeps the clipboard text on
    ''' the first click, and Push puts it back on the double-click.
    ''' </summary>
    Friend Sub PopClipbord()
        Try
            xClipBord = If(Clipboard.ContainsText(), Clipboard.GetText(), Nothing)
        Catch ex As Exception
            xClipBord = Nothing
        End Try
    End Sub

    Friend Sub PushClipbord()
        If xClipBord IsNot Nothing Then ClipText(xClipBord)
    End Sub
#End Region

#Region "付箋の画像"
    Private Sub InitImage(i As Integer)
        xMemoAtr(i).ImgFlg = False
        xMemoAtr(i).Zoom = 0
        xMemoAtr(i).ImgFile = ""
        xMemoAtr(i).Image = Nothing
    End Sub

    ''' <summary>
    ''' Loads the file without locking it. A file that is missing or no image keeps its path and
    ''' zoom, so the record is saved as it was read.
    ''' </summary>
    Private Sub GetImage(i As Integer, file As String, zoom As Single)
        xMemoAtr(i).ImgFile = file
        xMemoAtr(i).Zoom = zoom
        Try
            Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
                Using im As Image = Image.FromStream(fs)
                    xMemoAtr(i).Image = New Bitmap(im)
                End Using
            End Using
            xMemoAtr(i).ImgFlg = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClearPicture(i As Integer)
        Dim li As Image = xMemoForm(i).Label.Image
        xMemoForm(i).Label.Image = Nothing
        If li IsNot Nothing AndAlso li IsNot xMemoAtr(i).Image Then li.Dispose()
        If xMemoAtr(i).Image IsNot Nothing Then xMemoAtr(i).Image.Dispose()
        xMemoAtr(i).Image = Nothing
    End Sub

    Friend Sub SetPicture(i As Integer, file As String)
        ClearPicture(i)
        InitImage(i)
        GetImage(i, file, 100)
        If xMemoAtr(i).ImgFlg Then
            ' A picture wider than half the working area starts zoomed down to that width.
            Dim w As Integer = Screen.GetWorkingArea(xMemoForm(i)).Width \ 2
            If xMemoAtr(i).Image.Width > w Then xMemoAtr(i).Zoom = 100.0F * w / xMemoAtr(i).Image.Width
        Else
            InitImage(i)
        End If
        LabelDraw(i)
        Align0(xMemoForm(i), False)
        Save()
    End Sub

    Friend Sub DelPicture(i As Integer)
        ClearPicture(i)
        InitImage(i)
        LabelDraw(i)
        Align0(xMemoForm(i), False)
        Save()
    End Sub

    ''' <summary>
    ''' One wheel notch (120) changes the zoom by 5 points, between 5 and 100 percent. An aligned
    ''' memo keeps its right edge.
    ''' </summary>
    Friend Sub MouseWheel(i As Integer, delta As Integer)
        xWheelBusy = True
        Dim r As Integer = xMemoForm(i).Right
        xMemoAtr(i).Zoom = Math.Max(5.0F, Math.Min(100.0F, xMemoAtr(i).Zoom + delta / 24.0F))
        LabelDraw(i)
        If xMemoAtr(i).Adjust Then
            xMemoAtr(i).Locate.X = r - xMemoForm(i).Width
            xMemoForm(i).Location = xMemoAtr(i).Locate
        End If
        xWheelBusy = False
    End Sub
#End Region

#Region "小道具"
    ''' <summary>
    ''' Icon idx of shell32.dll (a negative idx is a resource ID). Returns the number of icons
    ''' taken; where none can be had, img is a blank placeholder and the result is 0.
    ''' </summary>
    Friend Function SetIcon(ByRef img As Image, idx As Integer) As Integer
        Return ExtractIcon(img, "shell32.dll", idx)
    End Function

    ''' <summary>
    ''' The first icon of a file: below 0 if the file is missing, 0 if it has no icon.
    ''' </summary>
    Friend Function SetIcon(ByRef img As Image, file As String) As Integer
        If Not IO.File.Exists(file) Then Return -1
        Return ExtractIcon(img, file, 0)
    End Function

    Private Function ExtractIcon(ByRef img As Image, file As String, idx As Integer) As Integer
        Dim h(0) As IntPtr
        Try
            If ExtractIconEx(file, idx, IntPtr.Zero, h, 1) = 1 AndAlso h(0) <> IntPtr.Zero Then
                img = Icon.FromHandle(h(0)).ToBitmap()
                DestroyIcon(h(0))
                Return 1
            End If
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
        End Try
        img = New Bitmap(16, 16)
        Return 0
    End Function

    Friend Function FileExecute(file As String) As Boolean
        Return FileExecute(file, "")
    End Function

    Friend Function FileExecute(file As String, args As String) As Boolean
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
    Friend Function FileExecute0(cmd As String) As Boolean
        Dim j As Integer = cmd.IndexOf(".exe ", StringComparison.OrdinalIgnoreCase)
        If j < 0 Then Return FileExecute(cmd)
        Return FileExecute(cmd.Substring(0, j + 4), cmd.Substring(j + 5))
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

    ''' <summary>
    ''' The text colour on background c: the memo font colour, or white on a dark colour.
    ''' </summary>
    Friend Function PenColor(c As Color) As Color
        If c.R * 0.299 + c.G * 0.587 + c.B * 0.114 < 160 Then Return Color.White
        Return xMemo.FontColor
    End Function
#End Region

End Module

''' <summary>
''' The order of a BOX's file list (BoxAtr.Sort).
''' </summary>
Friend Enum SortMode
    ABC = 0
    DATE_ESC = 1
    ZYX = 2
End Enum
End Namespace
