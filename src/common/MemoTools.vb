Imports System.IO

' The memo helpers that both versions share: garnetro keeps its memos in DTM, Jalviria in its
' Memo module, and each project compiles these members into that place (Jalviria defines
' JALVIRIA).
#If JALVIRIA Then
Namespace Jalviria
Partial Friend Module Memo
#Else
Namespace garnetro
Partial Public Class DTM
#End If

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
    ''' A folder whose name ends in ".files" or "_files" holds an HTML page's resources; the
    ''' subfolder lists leave it out.
    ''' </summary>
    Friend Function IsResourceFolder(path As String) As Boolean
        Return path.EndsWith(".files") OrElse path.EndsWith("_files")
    End Function

    ''' <summary>
    ''' The text colour on background c: the memo font colour, or white on a dark colour.
    ''' </summary>
    Friend Function PenColor(c As Color) As Color
        If c.R * 0.299 + c.G * 0.587 + c.B * 0.114 < 160 Then Return Color.White
        Return xMemo.FontColor
    End Function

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
    Friend Function FileExecuteCommandLine(cmd As String) As Boolean
        Dim j As Integer = cmd.IndexOf(".exe ", StringComparison.OrdinalIgnoreCase)
        If j < 0 Then Return FileExecute(cmd)
        Return FileExecute(cmd.Substring(0, j + 4), cmd.Substring(j + 5))
    End Function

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
    Friend Sub PopClipboard()
        Try
            xClipboard = If(Clipboard.ContainsText(), Clipboard.GetText(), Nothing)
        Catch ex As Exception
            xClipboard = Nothing
        End Try
    End Sub

    Friend Sub PushClipboard()
        If xClipboard IsNot Nothing Then ClipText(xClipboard)
    End Sub

    Friend Sub MeasuringCheckbox()
        xCheckboxSize = TextRenderer.MeasureText("☐", xMemo.Font)
    End Sub

    ''' <summary>
    ''' The lines of the memo text and the index of the one under p, a point on the label; the
    ''' label draws one line per text line, each as high as the ☐ glyph.
    ''' </summary>
    Friend Function LineAt(i As Integer, p As Point, ByRef n As Integer) As String()
        Dim lines() As String = xMemoAtr(i).Text.Split(New String() {vbCrLf}, StringSplitOptions.None)
        n = -1
        If xCheckboxSize.Height > 0 AndAlso p.Y >= 0 Then n = p.Y \ xCheckboxSize.Height
        If n >= lines.Length Then n = -1
        Return lines
    End Function

    Friend Function CheckEdit() As Boolean
        For k As Integer = 0 To xMemo.Max - 1
            If xMemoAtr(k).Edit Then Return True
        Next
        Return False
    End Function

    Friend Sub InitImage(i As Integer)
        xMemoAtr(i).ImgFlg = False
        xMemoAtr(i).Zoom = 0
        xMemoAtr(i).ImgFile = ""
        xMemoAtr(i).Image = Nothing
    End Sub

    ''' <summary>
    ''' Loads the file without locking it. A file that is missing or no image keeps its path and
    ''' zoom, so the record is saved as it was read.
    ''' </summary>
    Friend Sub GetImage(i As Integer, file As String, zoom As Single)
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

    ''' <summary>
    ''' Releases the picture; the label's image is a scaled copy unless it is the picture itself.
    ''' </summary>
    Friend Sub ClearPicture(i As Integer)
        Dim li As Image = xMemoForm(i).Label.Image
        xMemoForm(i).Label.Image = Nothing
        If li IsNot Nothing AndAlso li IsNot xMemoAtr(i).Image Then li.Dispose()
        If xMemoAtr(i).Image IsNot Nothing Then xMemoAtr(i).Image.Dispose()
        xMemoAtr(i).Image = Nothing
    End Sub

    ''' <summary>
    ''' Aligns the memos and saves them after one was added, changed or removed.
    ''' </summary>
    Private Sub AlignAndSave()
#If JALVIRIA Then
        AlignOnMemoScreen(DTM, False)
#Else
        Align(Me)
#End If
        SaveMemo()
    End Sub

    Private Sub SaveMemo()
#If JALVIRIA Then
        Save()
#Else
        MemoSave()
#End If
    End Sub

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
        AlignAndSave()
    End Sub

    Friend Sub DuplicateStick(i As Integer)
        Dim n As Integer = xMemo.Max
        If n >= xMemoAtr.Count Then ExpandMemo(n + 20)
        xMemoAtr(n) = xMemoAtr(i)
        With xMemoAtr(n)
            .fm3 = Nothing
            .Edit = False
            .ShowFlg = False
#If Not JALVIRIA Then
            .Sort = 0
#End If
            .Locate = xMemoForm(i).Location + New Size(GAPSPC, GAPSPC)
            .HidePos = .Locate
        End With
        ' The copy loads its own image, so deleting either memo leaves the other one's intact.
        InitImage(n)
        If xMemoAtr(i).Zoom > 0 Then GetImage(n, xMemoAtr(i).ImgFile, xMemoAtr(i).Zoom)
        xMemoForm(n) = New Form2
        xMemoForm(n).Show(n)
        xMemo.Max += 1
        AlignAndSave()
    End Sub

    Friend Sub SetPicture(i As Integer, file As String)
        Dim keep As MemoAtr = xMemoAtr(i)
        InitImage(i)
        GetImage(i, file, 100)
        Dim picture As MemoAtr = xMemoAtr(i)
        xMemoAtr(i) = keep
        ' A file that is no image leaves the memo's picture as it was.
        If Not picture.ImgFlg Then Exit Sub
        ClearPicture(i)
        xMemoAtr(i) = picture
        ' A picture wider than half the working area starts zoomed down to that width.
        Dim w As Integer = Screen.GetWorkingArea(xMemoForm(i)).Width \ 2
        If xMemoAtr(i).Image.Width > w Then xMemoAtr(i).Zoom = 100.0F * w / xMemoAtr(i).Image.Width
        LabelDraw(i)
        AlignAndSave()
    End Sub

    Friend Sub DelPicture(i As Integer)
        ClearPicture(i)
        InitImage(i)
        LabelDraw(i)
        AlignAndSave()
    End Sub

    Friend Sub ToggleTaskBar(i As Integer)
        xMemoForm(i).ShowInTaskbar = Not xMemoForm(i).ShowInTaskbar
        xMemoForm(i).タスクバーMI.Checked = xMemoForm(i).ShowInTaskbar
    End Sub

    Friend Sub ThisWidth(i As Integer)
        If xMemoAtr(i).Adjust Then
            xMemo.WdMinA = xMemoForm(i).Label.Width
        Else
            xMemo.WdMinF = xMemoForm(i).Label.Width
        End If
        ' The widths are saved for the current DPI, as the memo reader rescales them from it.
#If JALVIRIA Then
        xMemo.Dpi = CInt(DTM.CurrentAutoScaleDimensions.Width)
#Else
        xMemo.Dpi = CInt(CurrentAutoScaleDimensions.Width)
#End If
        xMemo.DpiWdA = xMemo.WdMinA
        xMemo.DpiWdF = xMemo.WdMinF
        For k As Integer = 0 To xMemo.Max - 1
            LabelDraw(k)
        Next
        AlignAndSave()
    End Sub

    Friend Sub ThisHeight(i As Integer)
        xMemo.StartY = xMemoForm(i).Top - Screen.GetWorkingArea(xMemoForm(i)).Y
        AlignAndSave()
    End Sub

    Friend Sub UnderHere(i As Integer)
        xMemo.EndY = xMemoForm(i).Bottom - Screen.GetWorkingArea(xMemoForm(i)).Y
        AlignAndSave()
    End Sub

#If JALVIRIA Then
    Friend Function Checkbox(i As Integer, p As Point) As Boolean
#Else
    Friend Function MemoCheckbox(i As Integer, p As Point) As Boolean
#End If
        Dim n As Integer
        Dim lines() As String = LineAt(i, p, n)
        If n < 0 OrElse lines(n) = "" Then Return False
        ' Cycles ☐ → ☑ → ☒ → ☐, as TextCheckBox does in the notebook.
        Dim c As Integer = "☐☑☒".IndexOf(lines(n)(0))
        If c < 0 Then Return False
        lines(n) = "☑☒☐"(c) & lines(n).Substring(1)
        xMemoAtr(i).Text = String.Join(vbCrLf, lines)
        LabelDraw(i)
        SaveMemo()
        Return True
    End Function

#If JALVIRIA Then
    Friend Sub CheckBoxClear(i As Integer)
#Else
    Friend Sub MemoCheckBoxClear(i As Integer)
#End If
        xMemoAtr(i).Text = xMemoAtr(i).Text.Replace("☑", "☐")
        LabelDraw(i)
        SaveMemo()
    End Sub

    ''' <summary>
    ''' One wheel notch (120) changes the zoom by 5 points, between 5 and 100 percent. An aligned
    ''' memo keeps its right edge.
    ''' </summary>
#If JALVIRIA Then
    Friend Sub MouseWheel(i As Integer, delta As Integer)
#Else
    Friend Sub ZoomImage(i As Integer, delta As Integer)
#End If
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

#If JALVIRIA Then
End Module
#Else
End Class
#End If
End Namespace
