Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace garnetro
Partial Public Class DTM
    Inherits Form

#Region "付箋の作成・編集・削除"
    Friend Sub NewStick()
        Dim i As Integer = xMemo.Max
        If i >= xMemoAtr.Count Then ExpandMemo(i + 20)
        Dim wa As Rectangle = Screen.GetWorkingArea(Me)
        With xMemoAtr(i)
            .Text = ""
            .Color = xMemo.LastColor
            .CreateTime = ""
            .Adjust = True
            .Hide = False
            .TopS = False
            .TopMost = False
            .ShowFlg = False
            .Edit = False
            .Sort = 0
            .Locate = New Point(wa.Right - xMemo.WdMinA, wa.Top)
            .HidePos = .Locate
        End With
        InitImage(i)
        xMemoForm(i) = New Form2
        xMemoForm(i).Show(i)
        ' Form3 takes i = Max as a new memo, so Max grows only after the editor is open.
        xMemoAtr(i).fm3 = New Form3
        xMemoAtr(i).fm3.Show(i, 0, 0)
        xMemo.Max += 1
        LabelDraw(i)
    End Sub

    Friend Sub EditStick(i As Integer)
        If xMemoAtr(i).Edit Then
            xMemoAtr(i).fm3.WindowState = FormWindowState.Normal
            xMemoAtr(i).fm3.BringToFront()
            Exit Sub
        End If
        Dim sz As Size = TextRenderer.MeasureText(xMemoAtr(i).Text, xMemo.Font)
        xMemoAtr(i).fm3 = New Form3
        xMemoAtr(i).fm3.Show(i, sz.Width, sz.Height)
        LabelDraw(i)
    End Sub

    Friend Sub MemoToFront()
        For k As Integer = 0 To xMemo.Max - 1
            If xMemoAtr(k).Adjust Then xMemoForm(k).BringToFront()
        Next
    End Sub

    Friend Sub MemoToggleTopMost(i As Integer)
        xMemoAtr(i).TopMost = Not xMemoAtr(i).TopMost
        LabelDraw(i)
    End Sub

    Friend Sub DisplayCreateTime(i As Integer)
        MessageBox.Show("作成日：" & xMemoAtr(i).CreateTime, "Memo " & (i + 1).ToString, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

#Region "整列の設定"
    ''' <summary>
    ''' Offset is the blank rows above the ink of the memo font, which LabelDraw hides above the
    ''' label's top edge.
    ''' </summary>
    Private Sub AdjustOffset()
        xMemo.Offset = CalcSmtMargin(xMemo.Font, "☐☑あ漢Ag").Y
        MeasuringCheckbox()
    End Sub

    Private Sub MemoSelectFont()
        xFont.Font = xMemo.Font
        xFont.Color = xMemo.FontColor
        xFont.OrgStyle = xMemo.OrgStyle
        If SelectFontDialog(True) Then
            xMemo.Font = xFont.Font
            xMemo.FontColor = xFont.Color
            xMemo.OrgStyle = xFont.OrgStyle
            AdjustOffset()
            For k As Integer = 0 To xMemo.Max - 1
                LabelDraw(k)
            Next
            MemoSave()
        End If
    End Sub
#End Region

#Region "付箋の文字：チェック・リンク・コピー・日時"
    Friend Function MemoClickURL(i As Integer, p As Point) As Boolean
        Dim n As Integer
        Dim lines() As String = LineAt(i, p, n)
        If n < 0 Then Return False
        Return ClickURL(lines(n))
    End Function

    ''' <summary>
    ''' Opens the link in one line of text: a web address, a file:// path or a Box:// note.
    ''' </summary>
    Private Function ClickURL(s As String) As Boolean
        Dim m As String = Regex.Match(s, "(http|https|ftp)://.+?(?=\s|$)").ToString
        If m <> "" Then Return FileExecute(m)
        m = Regex.Match(s.TrimEnd(), "(?<=file://).+(?=$)").ToString
        If m <> "" Then Return FileExecuteCommandLine(m)
        m = Regex.Match(s.TrimEnd(), "(?<=Box://).+(?=$)").ToString
        If m <> "" Then Return DTM_Display(m)
        Return False
    End Function

    ''' <summary>
    ''' fmt copies the text as it is displayed, with the date and time tokens filled in.
    ''' </summary>
    Friend Sub CopyToClipboard(i As Integer, fmt As Boolean)
        Dim s As String = xMemoAtr(i).Text
        If fmt Then ExpandDT(s, False)
        ClipText(s)
    End Sub

    Friend Sub CopyToClipboard(i As Integer, n As Integer, fmt As Boolean)
        Dim s As String = xMemoAtr(i).Text
        If fmt Then ExpandDT(s, False)
        Dim lines() As String = s.Split(New String() {vbCrLf}, StringSplitOptions.None)
        ClipText(String.Join(vbCrLf, lines, 0, Math.Min(n, lines.Length)))
    End Sub

    ''' <summary>
    ''' Copies the line under p, or with toEnd every line from it up to a line __END__.
    ''' </summary>
    Friend Sub CopyToClipboard(i As Integer, p As Point, toEnd As Boolean)
        Dim n As Integer
        Dim lines() As String = LineAt(i, p, n)
        If n < 0 Then Exit Sub
        Dim k As Integer = n + 1
        If toEnd Then
            k = Array.IndexOf(lines, "__END__", n)
            If k < 0 Then k = lines.Length
        End If
        ClipText(String.Join(vbCrLf, lines, n, k - n))
    End Sub

    ''' <summary>
    ''' Fills in $DATE$, $TIME$, $TIME±hhmm$ and $X-Day=…$ (lower case for the short form) and
    ''' returns whether any was found. up1s is set when an X-Day is less than an hour away.
    ''' </summary>
    Private Function ExpandDT(ByRef S As String, ByRef up1s As Boolean) As Boolean
        If Not S.Contains("$") Then Return False
        Dim s0 As String = S
        Dim nw As DateTime = DateTime.Now
        S = S.Replace("$DATE$", nw.ToString("yyyy年M月d日(ddd)")).Replace("$date$", nw.ToString("M/d"))
        S = S.Replace("$TIME$", nw.ToString("H時mm分")).Replace("$time$", nw.ToString("H:mm"))
        S = Regex.Replace(S, xWtimeUp, Function(m) WorldTime(m).ToString("H時mm分"))
        S = Regex.Replace(S, xWtimeLo, Function(m) WorldTime(m).ToString("H:mm"))
        Dim near As Boolean = False
        S = Regex.Replace(S, xXDayPat, Function(m) XDay(m, nw, near))
        up1s = near
        Return S <> s0
    End Function

    Private Function WorldTime(m As Match) As DateTime
        Dim d As New TimeSpan(Integer.Parse(m.Groups(2).Value), Integer.Parse(m.Groups(3).Value), 0)
        If m.Groups(1).Value = "-" Then d = d.Negate()
        Return DateTime.UtcNow + d
    End Function

    Private Function XDay(m As Match, nw As DateTime, ByRef near As Boolean) As String
        Dim t As DateTime
        Dim v As String = m.Groups(1).Value.Trim
        If Not DateTime.TryParseExact(v, {"yy/M/d", "yyyy/M/d", "yy/M/d H:mm", "yyyy/M/d H:mm"},
                                      CultureInfo.InvariantCulture, DateTimeStyles.None, t) Then
            Return m.Value
        End If
        If Not v.Contains(":") Then Return "あと" & (t - nw.Date).Days & "日"
        Dim ts As TimeSpan = t - nw
        If ts.Ticks > 0 AndAlso ts.TotalHours < 1 Then
            near = True
            Return "あと" & ts.Minutes & "分" & ts.Seconds & "秒"
        End If
        Return "あと" & ts.Days & "日" & ts.Hours & "時間" & ts.Minutes & "分"
    End Function

    ''' <summary>
    ''' Runs from SetLabelText. A memo with tokens gets an UpdateTimer that redraws it at the next
    ''' minute, or every second in the last hour before an X-Day.
    ''' </summary>
    Private Sub InitDT(ByRef S As String, i As Integer)
        Dim f As Form2 = xMemoForm(i)
        If Not ExpandDT(S, xMemoAtr(i).Up1s) Then
            If f.UpdateTimer IsNot Nothing Then f.UpdateTimer.Stop()
            Exit Sub
        End If
        If f.UpdateTimer Is Nothing Then f.UpdateTimer = New Timer
        Dim nw As DateTime = DateTime.Now
        If xMemoAtr(i).Up1s Then
            f.UpdateTimer.Interval = 1000
        Else
            f.UpdateTimer.Interval = Math.Max(1, (60 - nw.Second) * 1000 - nw.Millisecond)
        End If
        f.UpdateTimer.Start()
    End Sub

    Friend Sub UpdateDT(i As Integer)
        If Not xMemoAtr(i).Edit Then LabelDraw(i)
    End Sub
#End Region

#Region "付箋の画像"
#End Region

End Class
End Namespace
