Imports System.IO
Imports System.Text.RegularExpressions

Namespace Jalviria
''' <summary>
''' The sticky notes (付箋) of Jalviria: their settings, file, windows and menus. The memo file is
''' the one garnetro reads and writes.
''' </summary>
Partial Friend Module Memo
    ''' <summary>
    ''' Shared settings of the current memo set; Read fills them from the file's second and fourth
    ''' lines and Save writes them back.
    ''' </summary>
    Friend xMemo As MemoSetting
    ''' <summary>
    ''' Indexed by memo and parallel to xMemoForm; only entries 0 to xMemo.Max - 1 are in use, and
    ''' ExpandMemo may leave the arrays larger than that.
    ''' </summary>
    Friend xMemoAtr(0) As MemoAtr
    Friend xMemoForm(0) As Form2
    Friend xColor As MemoColor
    ''' <summary>
    ''' Sixteen custom colours as integers: Load sets the defaults, Read replaces them from the file
    ''' and Save writes all sixteen back.
    ''' </summary>
    Friend xUserColor(15) As Integer
    Friend xTimer(0) As WeltazoTimer
    Friend xLine(0) As DotLine
    Friend xTransparency As Transparent
    Friend xReColor As ReColor
    Friend xIcon As TsmiIcon
    Friend xFont As FontAtr
    ''' <summary>
    ''' Index 0 to 60, each a two-digit number and a space, e.g. 7 becomes "07 ".
    ''' </summary>
    Friend xTSS(60) As String
    Friend xTWav As Boolean
    Friend xDoubleClickTime As UInteger
    Friend xCheckboxSize As Size
    Friend xWheelBusy As Boolean
    ''' <summary>
    ''' True while Read runs, so Save refuses to write a memo set that is only partly loaded.
    ''' </summary>
    Friend xReadBusy As Boolean
    Friend xDummy As Boolean
    Friend xAutoAdjustDisable As Boolean
    Friend xAdjustHiDef As Boolean
    Private xClipboard As String
    Private Const GAPSPC As Integer = 8

    Private Declare Auto Function ExtractIconS Lib "shell32.dll" Alias "ExtractIconEx" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByVal phiconLarge As IntPtr, ByVal phiconSmall() As IntPtr, ByVal nIcons As UInteger) As UInteger
    Private Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

#Region "起動・読込み・保存"
    ''' <summary>
    ''' Start-up: the colours, the menu images and the timer's seconds table. The memos are read
    ''' later by Read.
    ''' </summary>
    Friend Sub Load()
        ' Fixed palette, set before Read, which uses xColor.Yellow as the default last colour.
        With xColor
            .Yellow = Color.FromArgb(255, 255, 170)
            .Blue = Color.FromArgb(202, 249, 255)
            .Green = Color.FromArgb(208, 255, 202)
            .Pink = Color.FromArgb(255, 224, 255)
            .Violet = Color.FromArgb(224, 224, 255)
            .Orange = Color.FromArgb(255, 216, 149)
            .Aqua = Color.FromArgb(96, 255, 255)
            .Emerald = Color.FromArgb(64, 255, 216)
            .Red = Color.FromArgb(255, 178, 255)
            .White = Color.FromArgb(255, 255, 240)
            .Navy = Color.FromArgb(0, 0, 255)
            .Scarlet = Color.FromArgb(255, 0, 0)
            .Olive = Color.FromArgb(146, 150, 0)
            .LapisLazuli = Color.FromArgb(0, 80, 160)
            .EverGreen = Color.FromArgb(0, 128, 32)
            .Crimson = Color.FromArgb(182, 0, 51)
            .Shion = Color.FromArgb(139, 96, 255)
            .Brown = Color.FromArgb(128, 68, 0)
            .Black = Color.FromArgb(16, 16, 32)
        End With
        Dim cols() As Integer = {
            13290239, 13295359, 13300479, 13303801, 13303780, 13303760, 14155722, 15466442,
            16777162, 16772042, 16766922, 16763600, 16763620, 16763641, 15911679, 14600959}
        ' Read overwrites these defaults whenever a memo file exists.
        cols.CopyTo(xUserColor, 0)
        For i As Integer = 0 To 60
            xTSS(i) = i.ToString("00") & " "
        Next

        SetIcon(xIcon.新規, -2)
        SetIcon(xIcon.削除, 271)
        SetIcon(xIcon.複製, 134)
        SetIcon(xIcon.PCLR, -67)
        SetIcon(xIcon.情報, 221)
        SetIcon(xIcon.Copy, 134)
        SetIcon(xIcon.Cop1, 1)
        SetIcon(xIcon.Font, 38)
        SetIcon(xIcon.Tray, 15)
        SetIcon(xIcon.編集, -246)
        SetIcon(xIcon.CCLR, -322)
        SetIcon(xIcon.前へ, -243)
        SetIcon(xIcon.次へ, -243)
        ' Next uses the same image as Previous, mirrored left to right.
        xIcon.次へ.RotateFlip(RotateFlipType.RotateNoneFlipX)
        SetIcon(xIcon.NoIcon, 2)
        SetIcon(xIcon.NoFile, 271)
        SetIcon(xIcon.EXE, 0)
        SetIcon(xIcon.WOL, 27)
        SetIcon(xIcon.URL, 220)
        SetIcon(xIcon.NFOL, 3)
        SetIcon(xIcon.FILE, 1)
        SetIcon(xIcon.UPD, 146)
        ' When the first index returns zero or less, the icon is loaded from a second index.
        If SetIcon(xIcon.KFOL, -321) <= 0 Then SetIcon(xIcon.KFOL, -107)

        Dim hd As New Pen(Color.SaddleBrown, 1)
        Dim hdj As New Pen(Color.SaddleBrown, 3)
        ' DrawIcon runs each lambda at once, so these pens are only needed until the last call
        ' below.
        xIcon.幅員 = DrawIcon(Sub(g)
                                g.FillRectangle(Brushes.SaddleBrown, 1, 1, 14, 4)
                                g.DrawLines(hd, {New Point(4, 8), New Point(2, 10), New Point(4, 12)})
                                g.DrawLines(hd, {New Point(11, 8), New Point(13, 10), New Point(11, 12)})
                                g.DrawLine(hd, 2, 10, 13, 10)
                                g.DrawLine(hd, 1, 7, 1, 13)
                                g.DrawLine(hd, 14, 7, 14, 13)
                            End Sub)
        xIcon.上限 = DrawIcon(Sub(g)
                                g.DrawLine(hd, 1, 2, 14, 2)
                                g.DrawLine(hdj, 7, 4, 7, 14)
                                g.DrawLines(hd, {New Point(4, 11), New Point(7, 14), New Point(10, 11)})
                            End Sub)
        xIcon.下限 = DrawIcon(Sub(g)
                                g.DrawLine(hd, 1, 13, 14, 13)
                                g.DrawLine(hdj, 7, 3, 7, 12)
                                g.DrawLines(hd, {New Point(4, 5), New Point(7, 2), New Point(10, 5)})
                            End Sub)
        xIcon.下整列 = DrawIcon(Sub(g)
                                 g.FillRectangle(Brushes.SaddleBrown, 1, 1, 14, 4)
                                 g.DrawRectangle(hd, 1, 6, 13, 3)
                                 g.DrawRectangle(hd, 1, 11, 13, 3)
                             End Sub)
        xIcon.右整列 = DrawIcon(Sub(g)
                                 g.FillRectangle(Brushes.SaddleBrown, 1, 6, 7, 5)
                                 g.DrawRectangle(hd, 9, 6, 6, 4)
                             End Sub)
        xIcon.整列 = DrawIcon(Sub(g) g.DrawRectangles(hd, {New Rectangle(1, 2, 6, 5), New Rectangle(9, 2, 6, 5), New Rectangle(1, 9, 6, 5), New Rectangle(9, 9, 6, 5)}))
        xIcon.再配色 = DrawIcon(Sub(g)
                                 g.FillRectangle(Brushes.HotPink, 1, 2, 7, 6)
                                 g.FillRectangle(Brushes.DarkSeaGreen, 9, 2, 7, 6)
                                 g.FillRectangle(Brushes.DeepSkyBlue, 1, 9, 7, 6)
                                 g.FillRectangle(Brushes.Orange, 9, 9, 7, 6)
                             End Sub)
        ' The thick pen is recoloured and thinned here, which changes only the icons drawn after
        ' this point.
        hdj.Color = Color.HotPink
        hdj.Width = 2
        xIcon.水平線 = DrawIcon(Sub(g)
                                 g.DrawLine(hdj, 0, 7, 15, 7)
                                 g.FillRectangle(Brushes.HotPink, 0, 6, 5, 5)
                             End Sub)
        xIcon.垂直線 = DrawIcon(Sub(g)
                                 g.DrawLine(hdj, 8, 0, 8, 15)
                                 g.FillRectangle(Brushes.HotPink, 7, 0, 6, 4)
                             End Sub)
        xIcon.背景色 = DrawIcon(Sub(g)
                                 g.FillRectangle(Brushes.DarkSeaGreen, 0, 2, 3, 12)
                                 g.FillRectangle(Brushes.LightSeaGreen, 4, 2, 12, 2)
                                 g.FillRectangle(Brushes.DarkSeaGreen, 4, 5, 12, 9)
                             End Sub)
        hd.Dispose()
        hdj.Dispose()
    End Sub

    ''' <summary>
    ''' Gives a new 16 by 16 bitmap drawn by the caller's action; only the Graphics is disposed, and
    ''' the caller owns the bitmap.
    ''' </summary>
    Private Function DrawIcon(draw As Action(Of Graphics)) As Image
        Dim bm As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(bm)
            draw(g)
        End Using
        Return bm
    End Function

    ''' <summary>
    ''' Plane 0 uses the bare name and other planes add the number, e.g. Plane 3 gives
    ''' DirPath\garnetro3; MoveToMemo builds names the same way.
    ''' </summary>
    Private Function GetFileName() As String
        If xMemo.Plane = 0 Then Return xMemo.DirPath & "\garnetro"
        Return xMemo.DirPath & "\garnetro" & xMemo.Plane
    End Function

    Private Sub ExpandMemo(i As Integer)
        ' Grows the two memo arrays and keeps their contents; xSortI is reallocated without
        ' Preserve, so its old values are lost.
        ReDim Preserve xMemoAtr(i), xMemoForm(i)
        ReDim xSortI(i)
    End Sub

    ''' <summary>
    ''' Reads the memo set xMemo.Plane and shows its memos, as garnetro's MemoRead does.
    ''' </summary>
    Friend Sub Read(Dpi As SizeF)
        ' Cleared on both normal exits below, the missing-file branch and the end of the file
        ' loop.
        xReadBusy = True
        Dim bf As String
        Dim a() As String
        Dim FileName As String = GetFileName()
        ' Resets the set to empty before reading, so a missing file leaves zero memos.
        xMemo.Max = 0
        ExpandMemo(0)

        xMemo.Dpi = Dpi.Width
        ' The default aligned minimum width scales 192 pixels from 96 DPI, e.g. 240 at 120 DPI.
        xMemo.WdMinA = 192 * (Dpi.Width / 96)
        xMemo.DpiWdA = xMemo.WdMinA
        xMemo.WdMinF = 0
        xMemo.DpiWdF = 0
        xMemo.StartY = 0
        xMemo.EndY = -1
        xMemo.FontColor = Color.Black
        xMemo.LastColor = xColor.Yellow
        xTransparency.Memo = 0.75

        If Not File.Exists(FileName) Then
            ' When the first family is not installed, the font created has another name, and the
            ' Contains test then falls back to Meiryo UI.
            xMemo.Font = New FontConverter().ConvertFromString("BIZ UDPゴシック, 10.5pt")
            If Not xMemo.Font.Name.Contains("BIZ UD") Then
                xMemo.Font = New FontConverter().ConvertFromString("Meiryo UI, 10.5pt")
            End If
            MeasuringCheckbox()
            xReadBusy = False
            Exit Sub
        End If

        Dim wa As Boolean
        xMemo.UpdateTime = File.GetLastWriteTime(FileName)
        Using sr As New StreamReader(FileName)
            ' The first line is the header text that Save writes; it is skipped.
            sr.ReadLine()
            ' Second line: font;font colour;16 custom colours, then the last colour as ARGB,
            ' separated by commas.
            a = sr.ReadLine.Split(";")
            xMemo.Font = New FontConverter().ConvertFromString(a(0))
            xMemo.FontColor = New ColorConverter().ConvertFromString(a(1))
            a = a(2).Split(",")
            For k As Integer = 0 To 15
                xUserColor(k) = Integer.Parse(a(k))
            Next
            ' The seventeenth value is the ARGB that Save appends, so older files with only
            ' sixteen keep the yellow default.
            If a.Count > 16 Then xMemo.LastColor = Color.FromArgb(a(16))

            sr.ReadLine()
            ' Fourth line, in the order Save writes it: count, DPI, aligned width, start Y, end Y,
            ' offset, free width, transparency, transparency on, font style; the count is not
            ' read, since memos are counted by the loop.
            a = sr.ReadLine.Split(",")
            xMemo.Dpi = Integer.Parse(a(1))
            xMemo.DpiWdA = Integer.Parse(a(2))
            xMemo.StartY = Integer.Parse(a(3))
            xMemo.EndY = Integer.Parse(a(4))
            If a.Count > 6 Then xMemo.DpiWdF = Integer.Parse(a(6))
            If Dpi.Width = xMemo.Dpi Then
                xMemo.WdMinA = xMemo.DpiWdA
                xMemo.WdMinF = xMemo.DpiWdF
            Else
                ' Widths are rescaled from the saved DPI, e.g. a width of 192 saved at 96 DPI
                ' becomes 288 at 144 DPI.
                xMemo.WdMinA = xMemo.DpiWdA * (Dpi.Width / xMemo.Dpi)
                xMemo.WdMinF = xMemo.DpiWdF * (Dpi.Width / xMemo.Dpi)
            End If
            If a.Count > 7 Then xTransparency.Memo = Double.Parse(a(7))
            ' wa holds whether transparency was on when the file was saved; the per-memo opacity
            ' below compares it with the current setting.
            If a.Count > 8 Then wa = Boolean.Parse(a(8))
            MeasuringCheckbox()
            sr.ReadLine()

            Dim i As Integer = 0
            Do
                bf = sr.ReadLine
                ' In VB an empty string equals Nothing, so an empty line also ends the memo list.
                If bf = Nothing Then Exit Do
                ' Grows to 20 slots past i, e.g. at i = 1 with one slot the arrays get 22.
                If i >= xMemoAtr.Count Then ExpandMemo(i + 20)
                ' Record fields: X, Y, R, G, B, aligned, hidden, top, creation time, zoom,
                ' opacity; files with fewer fields keep the defaults set below.
                a = bf.Split(",")
                With xMemoAtr(i)
                    .Locate = New Point(Integer.Parse(a(0)), Integer.Parse(a(1)))
                    .HidePos = .Locate
                    .Color = Color.FromArgb(Integer.Parse(a(2)), Integer.Parse(a(3)), Integer.Parse(a(4)))
                    .Adjust = Boolean.Parse(a(5))
                    .Hide = Boolean.Parse(a(6))
                    .TopMost = False
                    .CreateTime = ""
                    If a.Count > 8 Then
                        .TopMost = Boolean.Parse(a(7))
                        .CreateTime = a(8)
                    End If
                    .ShowFlg = False
                    .Edit = False
                    .fm3 = Nothing
                End With
                InitImage(i)
                ' A zoom other than empty or 0 means Save wrote an image line before the text, so
                ' that line is read here.
                If a.Count > 9 AndAlso a(9) <> "" AndAlso a(9) <> "0" Then
                    GetImage(i, sr.ReadLine, Single.Parse(a(9)))
                End If
                ' Reverses Save's escaping, which doubled each backslash and wrote line breaks as
                ' \r\n so the text fits on one line.
                bf = sr.ReadLine.Replace("\r\n", vbCrLf).Replace("\\", "\")
                xMemoAtr(i).Text = bf
                ' A memo that starts in front stays behind when all its check lines are ☒.
                bf = vbCrLf & bf
                xMemoAtr(i).Top = xMemoAtr(i).TopMost AndAlso Not (bf.Contains(vbCrLf & "☒") AndAlso
                    Not bf.Contains(vbCrLf & "☐") AndAlso Not bf.Contains(vbCrLf & "☑"))

                xMemoForm(i) = New Form2
                xMemoForm(i).Show(i)
                ' When transparency is on: with the same setting as when saved, only a saved
                ' opacity of exactly 1 is restored; with a different setting, each memo takes the
                ' shared transparency.
                If a.Count > 10 AndAlso xTransparency.Used Then
                    If wa = xTransparency.Used Then
                        If Double.Parse(a(10)) = 1 Then xMemoForm(i).Opacity = 1
                    Else
                        xMemoForm(i).Opacity = xTransparency.Memo
                    End If
                End If
                If xMemoAtr(i).Adjust Then
                    ' For aligned memos the file holds the right edge, so the window width is
                    ' subtracted, e.g. a stored 1200 with width 200 gives X = 1000.
                    xMemoAtr(i).Locate.X -= xMemoForm(i).Width
                    xMemoForm(i).Location = xMemoAtr(i).Locate
                End If
                i += 1
            Loop
            ' Max counts the records actually read, not the count written in the file.
            xMemo.Max = i
        End Using
        BringToFront()
        xReadBusy = False
    End Sub

    Private Function SaveRecord(i As Integer) As String
        ' Everything after X and Y; Read parses these fields by position, so order changes must be
        ' made in both.
        Dim bf As String = xMemoAtr(i).Color.R & "," & xMemoAtr(i).Color.G & "," & xMemoAtr(i).Color.B & "," & xMemoAtr(i).Adjust & "," & xMemoAtr(i).Hide & "," & xMemoAtr(i).TopMost & "," & xMemoAtr(i).CreateTime & "," & xMemoAtr(i).Zoom & "," & xMemoForm(i).Opacity
        ' The image line is written only when zoom is above 0, matching Read's test on field 9.
        If xMemoAtr(i).Zoom > 0 Then bf &= vbCrLf & xMemoAtr(i).ImgFile
        ' Backslashes are doubled before line breaks become \r\n, and Read undoes the two steps in
        ' the opposite order.
        Return bf & vbCrLf & xMemoAtr(i).Text.Replace("\", "\\").Replace(vbCrLf, "\r\n") & vbCrLf
    End Function

    ''' <summary>
    ''' Writes the memo set, as garnetro's MemoSave does; False when it was not saved. With cf, a
    ''' file changed by another process is overwritten only when the user agrees.
    ''' </summary>
    Friend Function Save(Optional cf As Boolean = True) As Boolean
        If xReadBusy Then
            MsgBox("付箋データ読み込み中のため編集結果を保存できませんでした。")
            Return False
        End If
        ' Header line; Read skips it, and the first value 3 is not checked there.
        Dim bf As String = "3,フォント；色；作成した色(16)，初期色" & vbCrLf
        bf &= New FontConverter().ConvertToString(xMemo.Font) & ";" & New ColorConverter().ConvertToString(xMemo.FontColor) & ";"
        For i As Integer = 0 To 15
            bf &= xUserColor(i) & ","
        Next
        bf &= xMemo.LastColor.ToArgb & vbCrLf
        bf &= "メモの数，DPI，整列最小幅，整列開始位置Y，終了位置Y，(未使用)，自由最小幅，透明度(0-1)，透明化，FontStyle" & vbCrLf
        ' Offset in the sixth place is written but not read back by Read.
        bf &= xMemo.Max & "," & xMemo.Dpi & "," & xMemo.DpiWdA & "," & xMemo.StartY & "," & xMemo.EndY & "," & xMemo.Offset & "," & xMemo.DpiWdF & "," & xTransparency.Memo & "," & xTransparency.Used & "," & CInt(xMemo.Font.Style) & vbCrLf
        bf &= "位置，色，自動整列，1行表示，前面起動，作成日時，倍率(\n画像)，透明度(終了時)" & vbCrLf
        For i As Integer = 0 To xMemo.Max - 1
            Dim wd As Integer = 0
            ' Aligned memos store their right edge: X plus the window width, or plus WdMinA when
            ' the memo has an image.
            If xMemoAtr(i).Adjust Then wd = If(xMemoAtr(i).ImgFlg, xMemo.WdMinA, xMemoForm(i).Width)
            Dim p As Point = xMemoAtr(i).Locate
            ' When ShowFlg is set and the memo is aligned or hidden, HidePos is stored instead of
            ' Locate.
            If xMemoAtr(i).ShowFlg AndAlso (xMemoAtr(i).Adjust OrElse xMemoAtr(i).Hide) Then p = xMemoAtr(i).HidePos
            bf &= p.X + wd & "," & p.Y & "," & SaveRecord(i)
        Next

        Dim FileName As String = GetFileName()
        ' An empty set on a plane above 0 makes no new file, so switching to an unused plane
        ' leaves nothing behind.
        If xMemo.Max = 0 AndAlso xMemo.Plane > 0 AndAlso Not File.Exists(FileName) Then Return True
        If File.Exists(FileName) Then
            ' An unchanged file is not rewritten, which also keeps its write time, and with it the
            ' UpdateTime check below, unchanged.
            If File.ReadAllText(FileName) = bf Then Return True
            ' The write time noted by Read or the last save differs from the file's, so it was
            ' written since; declining keeps the other version and still returns True.
            If cf AndAlso Date.Compare(xMemo.UpdateTime, File.GetLastWriteTime(FileName)) <> 0 AndAlso
               MessageBox.Show("他のプロセスによりメモが更新されています" & vbLf & "上書きしますか？", "上書きの確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Return True
            End If
        End If
        Do
            Try
                File.WriteAllText(FileName, bf)
                ' Noting the new write time keeps the next save from treating this write as an
                ' outside change.
                xMemo.UpdateTime = File.GetLastWriteTime(FileName)
                Return True
            Catch ex As IOException
                ' Retries until the write works or the user answers No, the only path that returns
                ' False.
                If MessageBox.Show("メモの保存に失敗しました。" & vbLf & "リトライしますか？", "やばいですね☆", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = DialogResult.No Then Return False
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Closes the open editors as their Cancel does, so a new memo not yet confirmed is removed
    ''' from the current set. From the last memo down, as that removal moves the later ones.
    ''' </summary>
    Friend Sub CloseEditors()
        For i As Integer = xMemo.Max - 1 To 0 Step -1
            If xMemoAtr(i).Edit Then xMemoAtr(i).fm3.Close()
        Next
    End Sub

    ''' <summary>
    ''' Closes every memo window before another memo set is read.
    ''' </summary>
    Friend Sub ClearAll()
        ' Editors close first, as closing one can remove a new memo and change Max.
        CloseEditors()
        For i As Integer = 0 To xMemo.Max - 1
            ClearPicture(i)
            ' Each window leaves the taskbar before it closes; its slot is then emptied and Max
            ' set to 0.
            xMemoForm(i).ShowInTaskbar = False
            xMemoForm(i).Close()
            xMemoForm(i) = Nothing
        Next
        xMemo.Max = 0
    End Sub

    ''' <summary>
    ''' Makes every memo window anew after the display changed.
    ''' </summary>
    Friend Sub ReMake()
        For i As Integer = 0 To xMemo.Max - 1
            xMemoForm(i).ShowInTaskbar = False
            xMemoForm(i).Close()
            xMemoForm(i) = New Form2
            xMemoForm(i).Show(i)
            ' The new window takes the stored position again, as Show does not set it here.
            xMemoForm(i).Location = xMemoAtr(i).Locate
        Next
    End Sub

    Friend Sub MoveToNextMemo(i As Integer)
        MoveToMemo(i, 1)
    End Sub

    Friend Sub MoveToPrevMemo(i As Integer)
        MoveToMemo(i, -1)
    End Sub

    ''' <summary>
    ''' Appends memo i to the file of the memo set n away, then deletes it here.
    ''' </summary>
    Private Sub MoveToMemo(i As Integer, n As Integer)
        If CheckEdit() Then
            MsgBox("メモの編集中は移動できません。")
            Exit Sub
        End If
        ' Only the lower bound is checked here; a missing upper plane is caught by the file test
        ' below.
        Dim np As Integer = xMemo.Plane + n
        If np < 0 Then
            MsgBox("このメモが先頭です。")
            Exit Sub
        End If
        Dim NewFileName As String = "garnetro" & If(np = 0, "", np.ToString)
        Dim NewFullPath As String = xMemo.DirPath & "\" & NewFileName
        If Not File.Exists(NewFullPath) Then
            MsgBox("移動先のデータファイル「" & NewFileName & "」がありません" & vbLf & "メモを切り替えて付箋を作ることで作成されます。")
            Exit Sub
        End If
        ' Same right-edge rule as Save, using the live window width.
        Dim wd As Integer = If(xMemoAtr(i).Adjust, xMemoForm(i).Width, 0)
        Try
            ' A record is only appended; Read counts records instead of trusting the header count,
            ' so the target picks it up when it is next read.
            File.AppendAllText(NewFullPath, xMemoAtr(i).Locate.X + wd & "," & xMemoAtr(i).Locate.Y & "," & SaveRecord(i))
        Catch ex As IOException
            MsgBox("ファイルが使用中です。" & vbLf & "保存できませんでした。")
            Exit Sub
        End Try
        ' The memo is deleted here only after the append succeeded.
        DeleteStick(i)
    End Sub
#End Region

#Region "整列の補助"
    ''' <summary>
    ''' Aligns on the screen of the first aligned memo, or of f when there is none.
    ''' </summary>
    Friend Sub AlignOnMemoScreen(f As Form, forced As Boolean)
        For i As Integer = 0 To xMemo.Max - 1
            If xMemoAtr(i).Adjust Then
                f = xMemoForm(i)
                Exit For
            End If
        Next
        Align(f, forced)
    End Sub

    Friend Sub BringToFront()
        For k As Integer = 0 To xMemo.Max - 1
            ' Only aligned memos are raised; Read calls this after all windows are shown.
            If xMemoAtr(k).Adjust Then xMemoForm(k).BringToFront()
        Next
    End Sub

#End Region

#Region "付箋の窓"
    Friend Sub SetMenuIcon(i As Integer)
        ' All windows share the same image objects from xIcon, and the three one-line copy items
        ' use the same icon.
        With xMemoForm(i)
            .メモ新規MI.Image = xIcon.新規
            .メモ編集MI.Image = xIcon.編集
            .メモ削除MI.Image = xIcon.削除
            .メモ複製MI.Image = xIcon.複製
            .チェッククリアMI.Image = xIcon.CCLR
            .画像削除MI.Image = xIcon.PCLR
            .作成日表示MI.Image = xIcon.情報
            .コピーMI.Image = xIcon.Copy
            .コピー1MI.Image = xIcon.Cop1
            .コピー2MI.Image = xIcon.Cop1
            .コピーLine.Image = xIcon.Cop1
            .次のメモへMI.Image = xIcon.次へ
            .前のメモへMI.Image = xIcon.前へ
            .フォントMI.Image = xIcon.Font
            .トレイMI.Image = xIcon.Tray
            .この幅MI.Image = xIcon.幅員
            .上限MI.Image = xIcon.上限
            .下限MI.Image = xIcon.下限
            .下整列MI.Image = xIcon.下整列
            .右整列MI.Image = xIcon.右整列
            .強制整列MI.Image = xIcon.整列
        End With
    End Sub

    Friend Sub SetOpacity()
        For i As Integer = 0 To xMemo.Max - 1
            ' Each window takes the shared transparency when it is on and full opacity otherwise,
            ' replacing any opacity restored by Read.
            xMemoForm(i).Opacity = If(xTransparency.Used, xTransparency.Memo, 1)
        Next
    End Sub

    Friend Sub ToggleTopMost(i As Integer)
        ' Toggles the current front state Top, not TopMost, which is the saved start flag, then
        ' redraws the memo's label.
        xMemoAtr(i).Top = Not xMemoAtr(i).Top
        LabelDraw(i)
    End Sub

    Friend Sub TrayIconRedraw()
        ' Hiding and showing the tray icon again makes the shell draw it anew.
        DTM.NotifyIcon.Visible = False
        DTM.NotifyIcon.Visible = True
    End Sub
#End Region

End Module
End Namespace
