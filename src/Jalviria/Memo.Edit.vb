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
        AlignAndSave()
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
        If m <> "" Then Return FileExecuteCommandLine(m)
        m = Regex.Match(s.TrimEnd(), "(?<=Box://).+(?=$)").ToString
        If m <> "" Then Return DTM.DTM_Display(m)
        Return False
    End Function

    Friend Sub CopyToClipboard(i As Integer)
        ClipText(xMemoAtr(i).Text)
    End Sub

    ''' <summary>
    ''' Copies the first n lines.
    ''' </summary>
    Friend Sub CopyToClipboard(i As Integer, n As Integer)
        Dim lines() As String = xMemoAtr(i).Text.Split(New String() {vbCrLf}, StringSplitOptions.None)
        ClipText(String.Join(vbCrLf, lines, 0, Math.Min(n, lines.Length)))
    End Sub

    Friend Sub CopyToClipboard(i As Integer, p As Point)
        Dim n As Integer
        Dim lines() As String = LineAt(i, p, n)
        If n >= 0 Then ClipText(lines(n))
    End Sub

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
