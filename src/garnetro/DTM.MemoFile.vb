' Loads and saves the sticky-note memo file and builds the note windows and toolbar icons for this
' form. MemoLoad sets the palette and icons once, and MemoRead then parses the header lines and
' one record per note into the parallel xMemoAtr and xMemoForm arrays. MemoSave and MemoSaveRecord
' write the same layout back, and MoveToMemo appends one record to another plane's file. xReadBusy
' is raised during a read so that a save cannot run partway through a load. The header fields and
' record fields are matched by position, so the reader and the writer must change together.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace garnetro
Partial Public Class DTM
    Inherits Form

    Private xSortI(0) As Integer

    Friend xMemoAtr(0) As MemoAtr
    Friend xMemoForm(0) As Form2

    Friend xUserColor(15) As Integer

    ''' <summary>
    ''' Matches a token such as "$TIME+0930$", capturing the sign and two two-digit groups; the
    ''' lower-case pattern below accepts only the lower-case keyword.
    ''' </summary>
    Private ReadOnly xWtimeUp As String = "\$TIME([+-])(\d{2})(\d{2})\$"
    Private ReadOnly xWtimeLo As String = "\$time([+-])(\d{2})(\d{2})\$"
    ''' <summary>
    ''' Captures all text after "$X-Day=" up to the next dollar sign.
    ''' </summary>
    Private ReadOnly xXDayPat As String = "\$X-Day=([^\$]+)\$"

    Private xBox(0) As BoxAtr
    Private BOX(0) As Button
    Private MIBOX(0) As ToolStripMenuItem
    Private xBGColor(15) As Integer

    Private ReadOnly xCode As String = "Factory_Code = 192324"

    Private xReselecting As Boolean = False
    Private xInSearch As Boolean = False
    Private x検索中 As Boolean = False
    Private xFullPathTitle As Boolean = False
    Private xEditor As String = ""
    Private xDPIChange As Boolean = False
    Private xNFIClick As Boolean = False
    Private xLDWait As Integer = 0
    Private xHtSearched As Boolean = False

    Private Const TABMAX As Integer = 128

    Private ReadOnly DOCTYPE As String = "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.01//EN"">" & vbCrLf & "<HTML>" & vbCrLf & "<HEAD>" & vbCrLf & "<META http-equiv=""X-UA-Compatible"" content=""IE=EmulateIE10"">"
    Private ReadOnly xIV As Byte() = Encoding.GetEncoding(932).GetBytes("IV_PLACEHOLDER16")
    Private ReadOnly xSalt As Byte() = Encoding.UTF8.GetBytes("SALT_PLACEHOLDER")
    ''' <summary>
    ''' Twenty-one zoom percentages, from 20 to 500.
    ''' </summary>
    Private ReadOnly xZoom() As Integer = {20, 25, 30, 35, 40, 50, 60, 70, 80, 90, 100, 110, 120, 135, 150, 175, 200, 250, 300, 400, 500}

    Public x_SendInput(0) As SEND_INPUT

    Friend Shared xTimer(0) As WeltazoTimer
    Friend Shared xTSS(60) As String
    Friend Shared xLine(0) As DotLine


#Region "Init..."
    Sub New()

        ' フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
    End Sub

    ''' <summary>
    ''' Sets the sixteen default custom colours. MemoRead overwrites them from the file's second
    ''' line whenever a memo file exists.
    ''' </summary>
    Private Sub InitUserColor()
        Dim Cols() As Integer = {
            13290239, 13295359, 13300479, 13303801, 13303780, 13303760, 14155722, 15466442,
         16777162, 16772042, 16766922, 16763600, 16763620, 16763641, 15911679, 14600959}
        For i As Integer = 0 To 15
            xUserColor(i) = Cols(i)
        Next
    End Sub

    ''' <summary>
    ''' Sets up the fixed palette and the toolbar bitmaps before any memo is read. Some bitmaps come
    ''' from SetIcon and others are drawn by hand with two SaddleBrown pens, which are recoloured
    ''' along the way and disposed at the end.
    ''' </summary>
    Private Sub MemoLoad()

        With xColor
            .Yellow = Color.FromArgb(255, 255, 170)
            .Blue = Color.FromArgb(202, 249, 255)
            .Green = Color.FromArgb(208, 255, 202)
            .Pink = Color.FromArgb(255, 224, 255)
            .Violet = Color.FromArgb(224, 224, 255)
            .Orange = Color.FromArgb(255, 216, 149)
            .Aqua = Color.FromArgb(96, 255, 255)
            .Emerald = Color.FromArgb(64, 255, 216)
            .Red = Color.FromArgb(255, 178, 255) 'ffb2ff 前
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
        InitUserColor()

        SetIcon(xIcon.新規, -2)
        SetIcon(xIcon.削除, 271)
        SetIcon(xIcon.複製, 134)
        SetIcon(xIcon.PCLR, -67)
        SetIcon(xIcon.情報, 221)
        SetIcon(xIcon.CPFM, 73)

        ' The edit, colour and previous/next icons use different SetIcon indices when xOSver is 10
        ' or higher. Only one arrow is mirrored, so that the previous and next icons point in
        ' opposite directions.
        If xOSver >= 10 Then
            SetIcon(xIcon.編集, -246)
            SetIcon(xIcon.CCLR, -322)
            SetIcon(xIcon.前へ, -243)
            SetIcon(xIcon.次へ, -243)
            xIcon.次へ.RotateFlip(RotateFlipType.RotateNoneFlipX)
        Else
            SetIcon(xIcon.編集, -97)
            SetIcon(xIcon.CCLR, -12)
            SetIcon(xIcon.前へ, -176)
            SetIcon(xIcon.次へ, -176)
            xIcon.前へ.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End If

        SetIcon(xIcon.NoIcon, 2)
        SetIcon(xIcon.NoFile, 271)
        SetIcon(xIcon.EXE, 0)
        SetIcon(xIcon.Pow, 27)
        SetIcon(xIcon.URL, 220)
        SetIcon(xIcon.NFOL, 3)
        SetIcon(xIcon.FILE, 1)
        SetIcon(xIcon.UPD, 146)

        ''幅員 
        Dim hd As New Pen(Color.SaddleBrown, 1)
        Dim hdj As New Pen(Color.SaddleBrown, 3)

        '整列
        xIcon.幅員 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.幅員)
            .FillRectangle(Brushes.SaddleBrown, 1, 1, 14, 4)
            .DrawLine(hd, 1, 7, 1, 13)
            .DrawLine(hd, 14, 7, 14, 13)
            .DrawLine(hd, 2, 10, 13, 10)
            .DrawLine(hd, 2, 10, 4, 8)
            .DrawLine(hd, 2, 10, 4, 12)
            .DrawLine(hd, 13, 10, 11, 8)
            .DrawLine(hd, 13, 10, 11, 12)
        End With

        ''海図
        '上限 
        xIcon.上限 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.上限)
            .DrawLine(hd, 1, 2, 14, 2)
            .DrawLine(hdj, 7, 4, 7, 14)
            .DrawLine(hd, 4, 11, 7, 14)
            .DrawLine(hd, 10, 11, 7, 14)
        End With

        '下限
        xIcon.下限 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.下限)
            .DrawLine(hd, 1, 13, 14, 13)
            .DrawLine(hdj, 7, 3, 7, 12)
            .DrawLine(hd, 7, 2, 10, 5)
            .DrawLine(hd, 7, 2, 4, 5)
        End With

        '下整列
        xIcon.下整列 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.下整列)
            .FillRectangle(Brushes.SaddleBrown, 1, 1, 14, 4)
            .DrawRectangle(hd, 1, 6, 13, 3)
            .DrawRectangle(hd, 1, 11, 13, 3)
        End With

        '右整列
        xIcon.右整列 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.右整列)
            .FillRectangle(Brushes.SaddleBrown, 1, 6, 7, 5)
            .DrawRectangle(hd, 9, 6, 6, 4)
        End With

        '整列2
        xIcon.整列 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.整列)
            .DrawRectangle(hd, 1, 2, 6, 5)
            .DrawRectangle(hd, 9, 2, 6, 5)
            .DrawRectangle(hd, 1, 9, 6, 5)
            .DrawRectangle(hd, 9, 9, 6, 5)
        End With

        '再配色
        xIcon.再配色 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.再配色)
            .FillRectangle(Brushes.HotPink, 1, 2, 7, 6)
            .FillRectangle(Brushes.DarkSeaGreen, 9, 2, 7, 6)
            .FillRectangle(Brushes.DeepSkyBlue, 1, 9, 7, 6)
            .FillRectangle(Brushes.Orange, 9, 9, 7, 6)
        End With

        '別窓
        hd.Color = Color.DodgerBlue
        xIcon.別窓 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.別窓)
            .FillRectangle(Brushes.DodgerBlue, 1, 1, 15, 4)
            .DrawRectangle(hd, 1, 1, 14, 13)
        End With

        'メモコピー
        xIcon.CP1 = New Bitmap(メモコピーMI.Image)
        xIcon.CP1L = New Bitmap(xIcon.CP1)
        With Graphics.FromImage(xIcon.CP1L)
            .DrawLine(hd, 4, 8, 10, 8)
        End With
        xIcon.CP2 = New Bitmap(xIcon.CP1)
        With Graphics.FromImage(xIcon.CP2)
            .DrawLine(hd, 4, 6, 10, 6)
        End With
        With Graphics.FromImage(xIcon.CP1)
            .DrawLine(hd, 4, 4, 10, 4)
        End With
        xIcon.CPnL = New Bitmap(xIcon.CP1L)
        With Graphics.FromImage(xIcon.CPnL)
            .DrawLine(hd, 4, 10, 10, 10)
            .DrawLine(hd, 4, 12, 10, 12)
        End With
        xIcon.CPAL = New Bitmap(xIcon.CPnL)
        With Graphics.FromImage(xIcon.CPAL)
            .DrawLine(hd, 4, 4, 10, 4)
            .DrawLine(hd, 4, 6, 10, 6)
        End With


        '水平線
        hdj.Color = Color.HotPink
        xIcon.水平線 = New Bitmap(16, 16)
        hdj.Width = 2
        With Graphics.FromImage(xIcon.水平線)
            .DrawLine(hdj, 0, 7, 15, 7)
            .FillRectangle(Brushes.HotPink, 0, 6, 5, 5)
        End With

        '垂直線
        xIcon.垂直線 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.垂直線)
            .DrawLine(hdj, 8, 0, 8, 15)
            .FillRectangle(Brushes.HotPink, 7, 0, 6, 4)
        End With

        '背景色
        xIcon.背景色 = New Bitmap(16, 16)
        With Graphics.FromImage(xIcon.背景色)
            .FillRectangle(Brushes.DarkSeaGreen, 0, 2, 3, 12)
            .FillRectangle(Brushes.LightSeaGreen, 4, 2, 12, 2)
            .FillRectangle(Brushes.DarkSeaGreen, 4, 5, 12, 9)
            .Dispose()
        End With

        hd.Dispose()
        hdj.Dispose()

        ' When SetIcon reports zero or less for the first index, a second index is tried for the
        ' same icon.
        If SetIcon(xIcon.KFOL, -321) <= 0 Then
            SetIcon(xIcon.KFOL, -107)    'vista
        End If

        xLastWheel = Date.Now

        xLangEN = CultureInfo.GetCultureInfo("en-us").LCID

    End Sub
#End Region


#Region "Memo Read/Write..."
    ''' <summary>
    ''' Rebuilds every note from the memo file for the current plane and scales the saved widths to
    ''' the given DPI. With no file, it only sets a default font.
    ''' </summary>
    Private Sub MemoRead(Dpi As SizeF)

        xReadBusy = True

        Dim bf As String
        Dim a() As String
        Dim i As Integer

        Dim FileName As String = GetFileName()
        ' Resets the count and shrinks the arrays to a single slot, so nothing from a previously
        ' loaded plane survives.
        xMemo.Max = 0
        ExpandMemo(0)

        xMemo.Dpi = Dpi.Width
        ' The default aligned minimum width is 192 pixels at 96 DPI, scaled to the current DPI; at
        ' 144 DPI it is 288.
        xMemo.WdMinA = 192 * (Dpi.Width / 96)
        xMemo.DpiWdA = xMemo.WdMinA
        xMemo.WdMinF = 0
        xMemo.DpiWdF = xMemo.WdMinF

        xMemo.StartY = 0
        xMemo.EndY = -1
        xMemo.OrgStyle = FontStyle.Regular
        xMemo.FontColor = Color.Black
        xMemo.LastColor = xColor.Yellow
        xTransparency.Memo = 0.75

        Dim wa As Boolean
        If File.Exists(FileName) Then
            xMemo.UpdateTime = File.GetLastWriteTime(FileName)
            Using sr As New StreamReader(FileName)
                ' The first line is a version and label header and is discarded. The second holds
                ' the font, the font colour and the custom colours separated by semicolons, with
                ' the colours separated by commas.
                bf = sr.ReadLine.Replace(vbCrLf, "")
                bf = sr.ReadLine.Replace(vbCrLf, "")
                a = bf.Split(";")
                xMemo.Font = New FontConverter().ConvertFromString(a(0))
                xMemo.FontColor = New ColorConverter().ConvertFromString(a(1))
                a = a(2).Split(",")
                For i = 0 To 15
                    xUserColor(i) = Integer.Parse(a(i))
                Next
                ' A seventeenth value, if present, is the last-used note colour as an ARGB
                ' integer, as written by MemoSave.
                If a.Count > 16 Then
                    xMemo.LastColor = Color.FromArgb(a(16))
                End If

                ' Skips the label line for the settings row. Field 0, the note count, is not used,
                ' because the count comes from reading records until the end of the file.
                sr.ReadLine()
                bf = sr.ReadLine.Replace(vbCrLf, "")
                a = bf.Split(",")
                xMemo.Dpi = Integer.Parse(a(1))
                xMemo.DpiWdA = Integer.Parse(a(2))
                xMemo.StartY = Integer.Parse(a(3))
                xMemo.EndY = Integer.Parse(a(4))
                If a.Count > 6 Then
                    xMemo.DpiWdF = Integer.Parse(a(6))
                End If

                ' When the saved DPI differs, the widths are scaled and padded. For example, saved
                ' at 96 with DpiWdA 192 and loaded at 144: 192 × 1.5 = 288, plus 4 because neither
                ' DPI is 120, giving 292. Loading at 120 adds 10 instead of 4.
                If Dpi.Width = xMemo.Dpi Then
                    xMemo.WdMinA = xMemo.DpiWdA
                    xMemo.WdMinF = xMemo.DpiWdF
                Else
                    xMemo.WdMinA = xMemo.DpiWdA * (Dpi.Width / xMemo.Dpi)
                    xMemo.WdMinF = xMemo.DpiWdF * (Dpi.Width / xMemo.Dpi)
                    If xMemo.Dpi <> 120 Then
                        xMemo.WdMinF += 4
                        If Dpi.Width = 120 Then
                            xMemo.WdMinA += 10
                        Else
                            xMemo.WdMinA += 4
                        End If
                    End If
                End If

                If a.Count > 7 Then
                    xTransparency.Memo = Double.Parse(a(7))
                End If

                ' wa records whether transparency was on when the file was saved, and stays False
                ' for older files. It decides below whether saved per-note opacities still apply.
                If a.Count > 8 Then
                    wa = Boolean.Parse(a(8))
                End If

                If a.Count > 9 Then
                    xMemo.OrgStyle = Integer.Parse(a(9))
                End If

                AdjustOffset()
                ' Skips the label line for the note records.
                sr.ReadLine()
                i = 0
                Do
                    bf = sr.ReadLine
                    ' End of file ends the loop, and i records became the note count.
                    If bf = Nothing Then
                        xMemo.Max = i
                        Exit Do
                    End If
                    ' Grows both arrays 20 slots past the current index, so that a resize is not
                    ' needed for every record.
                    If i >= xMemoAtr.Count Then
                        ExpandMemo(i + 20)
                    End If
                    bf = bf.Replace(vbCrLf, "")
                    a = bf.Split(",")

                    ' Record fields by position: X, Y, R, G, B, aligned, one-line, front start,
                    ' creation time, zoom, opacity and sort order. Records with fewer fields keep
                    ' the defaults for the missing ones.
                    xMemoAtr(i).Locate = New Point(Integer.Parse(a(0)), Integer.Parse(a(1)))
                    xMemoAtr(i).HidePos = xMemoAtr(i).Locate
                    xMemoAtr(i).Color = Color.FromArgb(Integer.Parse(a(2)), Integer.Parse(a(3)), Integer.Parse(a(4)))
                    xMemoAtr(i).Adjust = Boolean.Parse(a(5))
                    xMemoAtr(i).Hide = Boolean.Parse(a(6))
                    If a.Count > 8 Then
                        xMemoAtr(i).TopS = Boolean.Parse(a(7))
                        xMemoAtr(i).CreateTime = a(8)
                    End If
                    InitImage(i)
                    If a.Count > 9 Then
                        ' An empty or "0" zoom means no image path line follows. This matches
                        ' MemoSaveRecord, which writes ImgFile only when Zoom > 0.
                        If a(9) <> "" AndAlso a(9) <> "0" Then
                            GetImage(i, sr.ReadLine.Replace(vbCrLf, ""), Single.Parse(a(9)))
                        End If
                    End If
                    If a.Count > 11 Then
                        xMemoAtr(i).Sort = Integer.Parse(a(11))
                    End If

                    ' TopMost starts from the saved front-start flag and may be cleared by the
                    ' checkbox test below.
                    xMemoAtr(i).ShowFlg = False
                    xMemoAtr(i).TopMost = xMemoAtr(i).TopS
                    ' This undoes MemoSaveRecord's escaping in reverse order, so the two must be
                    ' changed together.
                    bf = sr.ReadLine.Replace(vbCrLf, "")
                    bf = bf.Replace("\r\n", vbCrLf)
                    bf = bf.Replace("\\", "\")
                    xMemoAtr(i).Text = bf
                    ' The leading line break lets the first line count as a line start.
                    ' Front-start is dropped only when some line begins with ☒ and no line begins
                    ' with ☐ or ☑.
                    If xMemoAtr(i).TopS Then
                        bf = vbCrLf & bf
                        If bf.Contains(vbCrLf & "☒") AndAlso
                        Not bf.Contains(vbCrLf & "☐") AndAlso
                        Not bf.Contains(vbCrLf & "☑") Then
                            xMemoAtr(i).TopMost = False
                        End If
                    End If

                    ' A window is created and shown for each record, in file order, so that form
                    ' index i matches attribute index i.
                    xMemoForm(i) = New Form2
                    xMemoForm(i).Show(i)
                    ' When transparency is on now and also was at save time, only a saved opacity
                    ' of exactly 1 is restored. When it is on now but was off at save time, the
                    ' note gets the default transparency.
                    If a.Count > 10 AndAlso xTransparency.Used Then
                        If wa = xTransparency.Used Then
                            If Double.Parse(a(10)) = 1 Then
                                xMemoForm(i).Opacity = 1
                            End If
                        Else
                            xMemoForm(i).Opacity = xTransparency.Memo
                        End If

                    End If
                    ' Aligned notes are stored by their right edge, so the window width is
                    ' subtracted once the form exists and its width is known.
                    If xMemoAtr(i).Adjust Then
                        xMemoAtr(i).Locate.X -= xMemoForm(i).Width
                        xMemoForm(i).Location = xMemoAtr(i).Locate
                    End If

                    i += 1

                Loop
                Application.DoEvents()
            End Using
            ' Refreshes the backup after a successful read. A copy is made when no .BAK exists, or
            ' when the backup was created before xTime and its write time differs from the memo
            ' file's. The creation time is then reset to now.
            MemoToFront()

            Dim BakFile As String = FileName & ".BAK"
            If Not File.Exists(BakFile) OrElse
               Date.Compare(File.GetCreationTime(BakFile), xTime) < 0 AndAlso
               Date.Compare(File.GetLastWriteTime(FileName), File.GetLastWriteTime(BakFile)) <> 0 Then
                File.Copy(FileName, BakFile, True)
                File.SetCreationTime(BakFile, Date.Now)
            End If
        Else
            ' A new plane gets a preferred UI font, falling back to a second font when the
            ' converter returns a font whose name lacks the expected family.
            xMemo.Font = New FontConverter().ConvertFromString("BIZ UDPゴシック, 10.5pt")
            If Not xMemo.Font.Name.Contains("BIZ UD") Then
                xMemo.Font = New FontConverter().ConvertFromString("Meiryo UI, 10.5pt")
            End If
            AdjustOffset()

        End If
        xReadBusy = False

    End Sub

    ''' <summary>
    ''' Plane 0 uses the bare file name and other planes append their number; for example, plane 2
    ''' becomes DirPath\garnetro2.
    ''' </summary>
    Friend Function GetFileName() As String
        Dim res As String
        If xMemo.Plane = 0 Then
            res = xMemo.DirPath & "\garnetro"
        Else
            res = xMemo.DirPath & "\garnetro" & xMemo.Plane
        End If
        Return res
    End Function

    Friend Overloads Function MemoSave() As Boolean
        Return MemoSave(True)
    End Function

    ''' <summary>
    ''' Builds the whole file as a string and writes it only when it differs from what is on disk.
    ''' cf set to True asks for confirmation before overwriting a file that changed since the last
    ''' read or write. The function returns True when the write succeeded or was skipped, and False
    ''' when a read is in progress or the retries are abandoned.
    ''' </summary>
    Friend Overloads Function MemoSave(cf As Boolean) As Boolean
        Dim bf As String
        Dim wd As Integer
        Dim dr As DialogResult

        Dim OK As Boolean = True

        If xReadBusy Then
            MsgBox("付箋データ読み込み中のため編集結果を保存できませんでした。")
            Return False
        End If

        bf = "3,フォント；色；作成した色(16)，初期色" & vbCrLf
        bf += New FontConverter().ConvertToString(xMemo.Font) & ";" & New ColorConverter().ConvertToString(xMemo.FontColor) & ";"
        For i As Integer = 0 To 15
            bf += xUserColor(i) & ","
        Next
        ' The last-used colour is written as a seventeenth value, which MemoRead accepts only when
        ' more than sixteen are present.
        bf += xMemo.LastColor.ToArgb & vbCrLf

        bf += "メモの数，DPI，整列最小幅，整列開始位置Y，終了位置Y，(未使用)，自由最小幅，透明度(0-1)，透明化，FontStyle" & vbCrLf

        ' The field order here must stay aligned with the indices MemoRead parses. The offset in
        ' field 5 is written but not read back.
        bf += xMemo.Max & "," & xMemo.Dpi & "," & xMemo.DpiWdA & "," & xMemo.StartY & "," & xMemo.EndY & "," & xMemo.Offset & "," & xMemo.DpiWdF & "," & xTransparency.Memo & "," & xTransparency.Used & "," & xMemo.OrgStyle & vbCrLf
        bf += "位置，色，自動整列，1行表示，前面起動，作成日時，倍率(\n画像)，透明度(終了時)，ソート順" & vbCrLf

        For i As Integer = 0 To xMemo.Max - 1
            wd = SavedWidth(i)
            ' A shown note that is aligned or one-line is saved at HidePos, the position it was
            ' loaded at. Any other note is saved at its current location. In both cases SavedWidth
            ' is added so that aligned notes store their right edge.
            If xMemoAtr(i).ShowFlg AndAlso (xMemoAtr(i).Adjust OrElse xMemoAtr(i).Hide) Then
                bf += xMemoAtr(i).HidePos.X + wd & "," & xMemoAtr(i).HidePos.Y & ","
            Else
                bf += xMemoAtr(i).Locate.X + wd & "," & xMemoAtr(i).Locate.Y & ","
            End If

            bf += MemoSaveRecord(i)
        Next

        Dim FileName As String = GetFileName()
        ' A note-less, non-zero plane with no existing file is not written, so switching to an
        ' empty plane creates nothing until a note exists.
        If xMemo.Max > 0 OrElse xMemo.Plane = 0 OrElse File.Exists(FileName) Then
            If File.Exists(FileName) Then

                Using sr As New StreamReader(FileName)
                    ' An identical file is left untouched, and in that case UpdateTime is not
                    ' refreshed either.
                    If sr.ReadToEnd = bf Then
                        Return True
                    End If
                End Using

                ' UpdateTime holds the write time seen at the last read or write. A different time
                ' on disk means another process has saved since then.
                If cf AndAlso
                   Date.Compare(xMemo.UpdateTime, File.GetLastWriteTime(FileName)) <> 0 Then
                    dr = MessageBox.Show("他のプロセスによりメモが更新されています" & vbLf & "上書きしますか？", "上書きの確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
                    If dr = DialogResult.No Then
                        Return True
                    End If
                End If

            End If
            ' Retries the write for as long as the user answers Yes after an IOException. A
            ' successful write leaves dr at No and ends the loop.
            Do
                dr = DialogResult.No
                Try
                    Using sw As New StreamWriter(FileName)
                        sw.Write(bf)
                        OK = True
                    End Using
                Catch ex As IOException
                    dr = MessageBox.Show("メモの保存に失敗しました。" & vbLf & "リトライしますか？", "やばいですね☆", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    OK = False
                End Try
            Loop Until dr = DialogResult.No
        End If

        If OK Then xMemo.UpdateTime = File.GetLastWriteTime(FileName)
        MemoSave = OK
    End Function

    ''' <summary>
    ''' The width the memo file adds to an X position: 0 for a free note, the form width for an
    ''' aligned one, and for an aligned image note the aligned minimum width instead.
    ''' </summary>
    Private Function SavedWidth(i As Integer) As Integer
        If Not xMemoAtr(i).Adjust Then Return 0
        Return If(xMemoAtr(i).ImgFlg, xMemo.WdMinA, xMemoForm(i).Width)
    End Function
    ''' <summary>
    ''' Serialises one note without its X,Y prefix: the comma fields, then an image-path line only
    ''' when Zoom is above 0, then the escaped text on a single line. Backslashes are doubled before
    ''' line breaks become \r\n; for example, a\b, a line break, then c is stored as a\\b\r\nc.
    ''' </summary>
    Friend Function MemoSaveRecord(i As Integer) As String
        Dim bf As String
        bf = xMemoAtr(i).Color.R & "," & xMemoAtr(i).Color.G & "," & xMemoAtr(i).Color.B & "," & xMemoAtr(i).Adjust & "," & xMemoAtr(i).Hide & "," & xMemoAtr(i).TopS & "," & xMemoAtr(i).CreateTime & "," & xMemoAtr(i).Zoom & "," & xMemoForm(i).Opacity & "," & xMemoAtr(i).Sort
        If xMemoAtr(i).Zoom > 0 Then
            bf += vbCrLf & xMemoAtr(i).ImgFile
        End If
        Dim tx As String = xMemoAtr(i).Text
        tx = tx.Replace("\", "\\")
        tx = tx.Replace(vbCrLf, "\r\n")
        bf += vbCrLf & tx & vbCrLf
        MemoSaveRecord = bf
    End Function

    ''' <summary>
    ''' Attributes and forms keep their contents, but xSortI is reallocated empty at the new size.
    ''' </summary>
    Private Sub ExpandMemo(ByVal i As Integer)
        ReDim Preserve xMemoAtr(i), xMemoForm(i)
        ReDim xSortI(i)
    End Sub

    ''' <summary>
    ''' Moves note i to the plane n steps away by appending its record to that plane's file, then
    ''' deletes it here. The target's count field does not need updating, because the reader counts
    ''' records by reading to the end.
    ''' </summary>
    Friend Sub MoveToMemo(i As Integer, n As Integer)

        Dim np As String = (xMemo.Plane + n).ToString

        If CheckEdit() Then
            MsgBox("メモの編集中は移動できません。")
            Exit Sub
        End If

        ' The check is made on the computed plane number, so going back from plane 0 stops here.
        If np = "-1" Then
            MsgBox("このメモが先頭です。")
            Exit Sub
        End If

        If np = "0" Then np = ""
        Dim NewFileName As String = "garnetro" & np
        Dim NewFullPath As String = xMemo.DirPath & "\" & NewFileName
        If Not File.Exists(NewFullPath) Then
            MsgBox("移動先のデータファイル「" & NewFileName & "」がありません" & vbLf & "メモを切り替えて付箋を作ることで作成されます。")
            Exit Sub
        End If

        ' The sort order is reset before the record is serialised, so the note carries no sort
        ' position into the other plane.
        xMemoAtr(i).Sort = 0

        Dim wd As Integer = SavedWidth(i)
        Dim v As String = xMemoAtr(i).Locate.X + wd & "," & xMemoAtr(i).Locate.Y & "," & MemoSaveRecord(i)
        Try
            Using sw As New StreamWriter(NewFullPath, True)
                sw.Write(v)
            End Using
        Catch ex As IOException
            MsgBox("ファイルが使用中です。" & vbLf & "保存できませんでした。")
            Exit Sub
        End Try

        ' The note is removed only after the append has succeeded, so a failed write leaves the
        ' note where it was.
        DeleteStick(i)

    End Sub

    ''' <summary>
    ''' Uses the first aligned note, in array order, as the left anchor, falling back to f0 when no
    ''' note is aligned.
    ''' </summary>
    Friend Sub Align(ByVal f0 As Form)

        Dim LeftForm As Form = f0
        For i As Integer = 0 To xMemo.Max - 1
            If xMemoAtr(i).Adjust Then
                LeftForm = xMemoForm(i)
                Exit For
            End If
        Next
        Align(LeftForm, False, False)

    End Sub

#End Region


End Class
End Namespace
