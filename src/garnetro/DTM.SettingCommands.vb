' Menu and event handlers for the DTM form. Most settings handlers keep a menu's check marks in
' step with a stored value, such as xMemo.URILen, xMemo.MarginT/MarginB or the Tab field of xBox
' and xBoxIni. After changing a value they redraw through LabelDraw, Align or SetTAB. The editing
' handlers build HTML-like markup and splice it into TextBox at the caret, then set Modified. The
' file-watch handlers share the LastCall and Busy fields of xWatchDir and xWatchFLB to merge
' bursts of events into a single reload.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace garnetro
Partial Public Class DTM
    Inherits Form

    '-----REG-----
    '-----EXF-----
    '-----INT-----

    '-----[ P C 管理 ]-----------------------------------------------
    Private Sub ForceEffectMI_Click(sender As Object, e As EventArgs) Handles ForceEffectMI.Click
        ' Flips the check mark, then writes it under the xRegForce key as a DWORD, 1 when checked
        ' and 0 when not; Registry.SetValue creates the key if it is missing.
        ForceEffectMI.Checked = Not (ForceEffectMI.Checked)
        If ForceEffectMI.Checked Then
            My.Computer.Registry.SetValue(xRegForce, "ForceEffectMode", 1, Microsoft.Win32.RegistryValueKind.DWord)
        Else
            My.Computer.Registry.SetValue(xRegForce, "ForceEffectMode", 0, Microsoft.Win32.RegistryValueKind.DWord)
        End If
    End Sub

    Private Sub UseOLEDMI_Click(sender As Object, e As EventArgs) Handles UseOLEDMI.Click
        UseOLEDMI.Checked = Not (UseOLEDMI.Checked)
        If UseOLEDMI.Checked Then
            My.Computer.Registry.SetValue(xRegUseOLED, "UseOLEDTaskbarTransparency", 1, Microsoft.Win32.RegistryValueKind.DWord)
        Else
            My.Computer.Registry.SetValue(xRegUseOLED, "UseOLEDTaskbarTransparency", 0, Microsoft.Win32.RegistryValueKind.DWord)
        End If
    End Sub

    Private Sub メモリンク_Click(sender As Object, e As EventArgs) Handles メモリンクMI.Click
        ' Does nothing when no target file is open; a clipboard failure is ignored, so the copy
        ' may silently not happen.
        If xTarget.File = "" Then Exit Sub
        CheckTextBoxChanged()
        Try
            Clipboard.SetText("Box://" & xTarget.File)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the path's folder exactly matches the Path of one of the first
    ''' BOX_MAX boxes; that box is then selected and the file is reselected in the list.
    ''' </summary>
    Friend Function DTM_Display(path As String) As Boolean
        Dim i As Integer

        ' Splits at the last backslash, so "C:\a\b.txt" gives folder "C:\a" and name "b.txt"; a
        ' path with no backslash returns False at once.
        i = path.LastIndexOf("\")
        If (i < 0) Then Return False
        Dim xn As String = path.Substring(i + 1)
        Dim xd As String = path.Substring(0, i)
        Dim row As Integer = -1
        For i = 0 To BOX_MAX - 1
            If (xBox(i).Path = xd) Then
                row = i
                Exit For
            End If
        Next
        If (row < 0) Then Return False

        ' Shows and un-minimizes the form before selecting, so the result is visible when it is
        ' brought to the front.
        If Not Visible Then Visible = True
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        BoxXX_Click(row, &H100000)
        FileListReselect(xn, False)
        BringToFront()
        Return True
    End Function
    '-----[ U R L ]--------------------------------------------------------
    Private Sub URL_Click(sender As Object, e As EventArgs) Handles URL0.Click, URL1.Click, URL2.Click, URL3.Click
        With CType(sender, ToolStripMenuItem)
            ' The level is the digit after "URL" in the item name, so URL2 sets level 2.
            SetURLlevel(Int32.Parse(.Name.Replace("URL", "")))
        End With
    End Sub

    Private Sub URL表示MI_Open(sender As Object, e As EventArgs) Handles URL表示MI.DropDownOpening
        URL0.Checked = False
        URL1.Checked = False
        URL2.Checked = False
        URL3.Checked = False

        ' Values outside 0 to 3 leave every item unchecked.
        Select Case xMemo.URILen
            Case 0
                URL0.Checked = True
            Case 1
                URL1.Checked = True
            Case 2
                URL2.Checked = True
            Case 3
                URL3.Checked = True
            Case Else
                Exit Sub
        End Select
    End Sub

    Private Sub SetURLlevel(v As Integer)
        Dim i As Integer

        xMemo.URILen = v
        ' Each memo label is redrawn so the new URL length takes effect before the layout is
        ' recomputed.
        For i = 0 To xMemo.Max - 1
            LabelDraw(i)
        Next
        Align(Me)
    End Sub
    '-----[マ－ジ］----------------------------------------------------------------------------------：
    Private Sub 上限MI_Click(sender As Object, e As EventArgs) Handles 上限0.Click, 上限1.Click, 上限2.Click, 上限3.Click
        With CType(sender, ToolStripMenuItem)
            ' The item name supplies the level, so 上限3 gives 3; the 下限 handler below works the
            ' same way.
            SetMarginT(Int32.Parse(.Name.Replace("上限", "")))
        End With
    End Sub

    Private Sub 下限MI_Click(sender As Object, e As EventArgs) Handles 下限0.Click, 下限1.Click, 下限2.Click, 下限3.Click
        With CType(sender, ToolStripMenuItem)
            SetMarginB(Int32.Parse(.Name.Replace("下限", "")))
        End With
    End Sub

    Private Sub 上限MI_Open(sender As Object, e As EventArgs) Handles 上限MI.DropDownOpening
        ' Opening the menu reapplies the stored value only to refresh the check marks; this also
        ' calls Align again.
        SetMarginT(xMemo.MarginT)
    End Sub

    Private Sub 下限MI_Open(sender As Object, e As EventArgs) Handles 下限MI.DropDownOpening
        SetMarginB(xMemo.MarginB)
    End Sub

    Private Sub SetMarginT(v As Integer)
        上限0.Checked = False
        上限1.Checked = False
        上限2.Checked = False
        上限3.Checked = False

        ' Only 0 to 3 get a check mark, but any value is still stored and applied.
        Select Case v
            Case 0
                上限0.Checked = True
            Case 1
                上限1.Checked = True
            Case 2
                上限2.Checked = True
            Case 3
                上限3.Checked = True
        End Select

        xMemo.MarginT = v
        Align(Me)
    End Sub

    Private Sub SetMarginB(v As Integer)
        下限0.Checked = False
        下限1.Checked = False
        下限2.Checked = False
        下限3.Checked = False

        Select Case v
            Case 0
                下限0.Checked = True
            Case 1
                下限1.Checked = True
            Case 2
                下限2.Checked = True
            Case 3
                下限3.Checked = True
        End Select

        xMemo.MarginB = v
        Align(Me)
    End Sub

    '----[メモメニュー]-----------------------------------------------------：
    Private Sub メモフォントMI_Click(sender As Object, e As EventArgs) Handles メモフォントMI.Click
        ' Layout is recomputed because a new memo font can change item sizes.
        MemoSelectFont()
        Align(Me)
    End Sub

    Private Sub 背景色初期化MI_Click(sender As Object, e As EventArgs) Handles 背景色初期化MI.Click
        InitBgColor()
    End Sub

    '------------------------------------------------------------------------：
    Private Sub 別窓MI_Click(sender As Object, e As EventArgs) Handles 別窓MI.Click
        Dim frm As FormV
        If (xTarget.File = "") Then Exit Sub

        ' The viewer copies the editor's size, font and tab width, but its foreground and
        ' background colours are swapped.
        frm = New FormV With {
            .Size = TextBox.Size,
            .Icon = Icon,
            .xTitle = xTarget.Name,
            .xTargetFile = xTarget.File
        }
        frm.TextBox.Font = TextBox.Font
        frm.TextBox.ForeColor = TextBox.BackColor
        frm.TextBox.BackColor = TextBox.ForeColor

        ' When 折返MI is checked the viewer turns word wrap off and shows both scroll bars.
        If (折返MI.Checked = True) Then
            frm.TextBox.WordWrap = False
            frm.TextBox.ScrollBars = ScrollBars.Both
        End If

        ' While the web view is showing, the viewer gets its HTML source instead of the editor
        ' text.
        If Web.Visible Then
            frm.xWeb = True
            frm.TextBox.Text = Web.DocumentText
        Else
            frm.xWeb = False
            ' Text containing "://" is percent-decoded first, so "a%20b" is shown as "a b".
            If TextBox.Text.Contains("://") Then
                frm.TextBox.Text = System.Uri.UnescapeDataString(TextBox.Text)
            Else
                frm.TextBox.Text = TextBox.Text
            End If
        End If

        frm.TextBox.SelectionStart = 0
        frm.TextBox.ReadOnly = True

        SetTAB(frm.TextBox, xBox(xBoxNum).Tab)
        frm.Show()
    End Sub

    '-----BOXMemoメニュー------------------------------------------------------------------------------------
    Private Sub SleepMI_Click(sender As Object, e As EventArgs) Handles スリープMI.Click
        ' Requests suspend without forcing it and without disabling wake events.
        Application.SetSuspendState(PowerState.Suspend, False, False)
    End Sub

    Private Sub ロックMI_Click(sender As Object, e As EventArgs) Handles ロックMI.Click
        FileExecute("rundll32.exe", "user32.dll,LockWorkStation")
    End Sub

    Private Sub ログアウトMI_Click(sender As Object, e As EventArgs) Handles ログアウトMI.Click
        ' Cancel is the default button, so pressing Enter does not sign out.
        If MessageBox.Show("サインアウトしますか？", "ログオフ", MessageBoxButtons.OKCancel _
            , MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
            FileExecute("shutdown.exe", "/l")
        End If
    End Sub

    Private Sub シャットダウンMI_Click(sender As Object, e As EventArgs) Handles シャットダウンMI.Click
        If MessageBox.Show("シャットダウンしますか？", "電源オフ", MessageBoxButtons.OKCancel _
            , MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
            ' "/t 0" shuts down with no delay once confirmed.
            FileExecute("shutdown.exe", "/s /t 0")
        End If
    End Sub

    Private Sub CmdMI_Click(sender As Object, e As EventArgs) Handles DOSMI.Click
        ' Opens a console with /t:0A colours, kept open by /k, in the user's home drive and
        ' folder.
        FileExecute("cmd.exe", "/t:0A /k %HOMEDRIVE% & CD %HOMEPATH%")
    End Sub

    Private Sub PC管理MI_Click(sender As Object, e As EventArgs) Handles PC管理MI.Click, 電源MI.Click, 電源詳細MI.Click, デバイスMI.Click, ディスクMI.Click, タスクMI.Click
        ' Dispatches on the clicked item's name; a name not listed does nothing.
        Select Case CType(sender, ToolStripMenuItem).Name
            Case "タスクMI"
                FileExecute("taskmgr.exe")
            Case "PC管理MI"
                FileExecute("compmgmt.msc")
            Case "電源MI"
                FileExecute("powercfg.cpl")
            Case "電源詳細MI"
                FileExecute("powercfg.cpl", ",1")
            Case "デバイスMI"
                FileExecute("hdwwiz.cpl")
            Case "ディスクMI"
                FileExecute("diskmgmt.msc")
        End Select
    End Sub

    Private Sub パレット初期化MI_Click(sender As Object, e As EventArgs) Handles パレット初期化MI.Click
        InitUserColor()
    End Sub

    Private Sub TAB_Click(sender As Object, e As EventArgs) Handles TAB2.Click, TAB4.Click, TAB6.Click, TAB8.Click
        ' The width is the number after "TAB" in the name, and Tab values are stored as width
        ' times 4, so TAB4 gives 16.
        Dim w As Integer = Int32.Parse(CType(sender, ToolStripMenuItem).Name.Replace("TAB", ""))
        ' With no box selected the default changes, and every box still using the old default
        ' follows it; boxes with their own width are left alone.
        If (xBoxNum < 0) Then
            Dim o = xBoxIni.Tab
            Dim n = w * 4
            xBoxIni.Tab = n
            For i = 0 To BOXAMAX - 1
                If (xBox(i).Tab = o) Then
                    xBox(i).Tab = n
                End If
            Next
        End If
        ' Setting NumTAB raises ValueChanged when the value differs, which runs Bt_TAB_Click to
        ' apply the width to the selected box.
        NumTAB.Value = w
    End Sub

    Private Sub TAB幅MI_Open(sender As Object, e As EventArgs) Handles TAB幅MI.DropDownOpening
        TAB2.Checked = False
        TAB4.Checked = False
        TAB6.Checked = False
        TAB8.Checked = False

        ' The selected box's width is shown if there is one, otherwise the default; 8, 16, 24 and
        ' 32 map to TAB2, TAB4, TAB6 and TAB8.
        Dim n As Integer = xBoxIni.Tab
        If (xBoxNum >= 0) Then
            n = xBox(xBoxNum).Tab
        End If

        Select Case n
            Case 8
                TAB2.Checked = True
            Case 16
                TAB4.Checked = True
            Case 24
                TAB6.Checked = True
            Case 32
                TAB8.Checked = True
            Case Else
                Exit Sub
        End Select
    End Sub

    Private Sub Bt_TAB_Click(sender As Object, e As EventArgs) Handles NumTAB.ValueChanged
        Dim n As Integer = xBoxNum
        ' The control holds the width in characters, so 6 becomes a stored Tab of 24.
        Dim t As Integer = CInt(NumTAB.Value * 4)

        If (n >= 0) Then
            xBox(n).Tab = t
            ' The editor's tab stops change only when the box's SetFont flag is on.
            If xBox(n).SetFont Then
                SetTAB(Me.TextBox, t)
            End If
        Else
            ' With no box selected, the control is reset to the default, such as 16 back to 4; the
            ' default itself is only changed through TAB_Click.
            NumTAB.Value = CDec(xBoxIni.Tab) / 4
        End If
    End Sub

    '-----[ E x F i l e ]------------------------------------------------------------------------------------
    Private Sub ExFileChanged(sender As Object, e As FileSystemEventArgs)
        ' While a reload wait is running, any call within 0.25 s pushes LastCall forward and
        ' extends that wait; otherwise calls within 1 s of the last one are dropped.
        If xWatchDir.Busy Then
            If ((DateTime.Now - xWatchDir.LastCall).TotalSeconds < 0.25) Then
                xWatchDir.LastCall = DateTime.Now
                Exit Sub
            End If
        Else
            If ((DateTime.Now - xWatchDir.LastCall).TotalSeconds < 1.0) Then
                xWatchDir.LastCall = DateTime.Now
                Exit Sub
            End If
        End If

        ' Only a change to the open file leads to a reload; every other path just updates
        ' LastCall.
        If xTarget.File = e.FullPath Then
            xWatchDir.LastCall = DateTime.Now
            xWatchDir.Busy = True
            ' Pumps messages until 0.25 s pass with no new call, so a burst of writes leads to one
            ' reload.
            While ((DateTime.Now - xWatchDir.LastCall).TotalSeconds < 0.25)
                Threading.Thread.Sleep(100)
                Application.DoEvents()
            End While
            xWatchDir.Busy = False
            ' The file is reloaded into whichever view is showing.
            If Web.Visible Then
                NavigateFile()
            Else
                ReadTextFile("Unkown")
            End If
        End If
        xWatchDir.LastCall = DateTime.Now
    End Sub

    Private Sub ExFileListChanged()
        ' A call within 0.5 s of the last one only pushes LastCall forward, which also lengthens a
        ' wait already running below.
        If ((DateTime.Now - xWatchFLB.LastCall).TotalSeconds < 0.5) Then
            xWatchFLB.LastCall = DateTime.Now
            Exit Sub
        End If
        xWatchFLB.LastCall = DateTime.Now
        ' The list is reselected only after 0.5 s pass with no further call.
        While ((DateTime.Now - xWatchFLB.LastCall).TotalSeconds < 0.5)
            Threading.Thread.Sleep(100)
            Application.DoEvents()
        End While
        FileListReselect()
        xWatchFLB.LastCall = DateTime.Now
    End Sub

    Private Sub ExFileListCreated(sender As Object, e As FileSystemEventArgs)
        ExFileListChanged()
        ' Updating xWatchDir.LastCall makes a Changed event that follows a creation fall inside
        ' ExFileChanged's 1 s window.
        xWatchDir.LastCall = DateTime.Now
    End Sub

    Private Sub ExFileListDeleted(sender As Object, e As FileSystemEventArgs)
        ExFileListChanged()
        ' If the open file is deleted, the editor text is marked as modified.
        If (e.FullPath = xTarget.File) Then
            TextBox.Modified = True
        End If
    End Sub

    Private Sub ExFileListRenamed(sender As Object, e As RenamedEventArgs)
        ExFileListChanged()
        ' When the open file is renamed, the target's file, folder and name follow it, and the
        ' name box is reset as unedited.
        If (e.OldFullPath = xTarget.File) Then
            xTarget.File = e.FullPath
            xTarget.Path = Path.GetDirectoryName(e.FullPath)
            xTarget.Name = Path.GetFileName(e.FullPath)
            TextFN.Text = xTarget.Name
            TextFN.Modified = False
            FileListReselect(xTarget.Name, True)
        End If
    End Sub

    '-----メニュー操作-----------------------------------------------------------------------------------
    Private Sub 画像挿入MI_Click(sender As Object, e As EventArgs) Handles 画像挿入MI.Click
        Using ofd = New OpenFileDialog()
            With ofd
                .Title = "挿入するメディアファイルを選択してください。"
                ' The dialog starts in the folder of the target's box; every selected file is
                ' passed to AvTagInsert together.
                .InitialDirectory = xBox(xTarget.i).Path
                .Filter = "SMT挿入用|*.jpg;*.mp4;*.mp3;*.png;*.gif;*.bmp;*.m4a;*.mov;*.jpeg;*.jfif;*.ico"
                .Multiselect = True
                If .ShowDialog() = DialogResult.OK Then
                    AvTagInsert(True, .FileNames)
                End If
            End With
        End Using
    End Sub

    Private Sub 表の挿入MI_Click(sender As Object, e As EventArgs) Handles 表挿入MI.Click
        Dim pos As Integer = TextBox.SelectionStart
        Dim b0 As String
        Dim ss As String

        ' xInt1 is zeroed before the dialog, so if it is still below 1 afterwards nothing is
        ' inserted.
        xInt1 = 0
        Using form = New Form9
            form.ShowDialog()
        End Using

        ' xInt1 is the column count and xInt2 the row count.
        If xInt1 < 1 OrElse xInt2 < 1 Then Exit Sub

        ' For 2 columns, 1 row and headers, the result is "<TABLE>", "<TH>見出し1</TH><TH>見出し2</TH>",
        ' "<TR><TD>1-1</TD><TD>2-1</TD></TR>" and "</TABLE>", each on its own line; cells are
        ' numbered column-row.
        b0 = "<TABLE>" + vbCrLf
        If (xCheck1 = True) Then
            For j = 1 To xInt1
                b0 = b0 + "<TH>見出し" + j.ToString() + "</TH>"
            Next
            b0 = b0 + vbCrLf
        End If
        For k = 1 To xInt2
            b0 = b0 + "<TR>"
            For j = 1 To xInt1
                b0 = b0 + "<TD>" + j.ToString() + "-" + k.ToString() + "</TD>"
            Next
            b0 = b0 + "</TR>" + vbCrLf
        Next
        b0 = b0 + "</TABLE>" + vbCrLf

        ' The block goes in at the caret without replacing any selection, and the caret moves to
        ' the end of the block.
        ss = TextBox.Text
        TextBox.Text = ss.Insert(pos, b0)
        TextBox.SelectionStart = pos + b0.Length
        ScrollNowPos()
        TextBox.Modified = True
    End Sub

    Private Sub リスト挿入MI_Click(sender As Object, e As EventArgs) Handles リスト挿入MI.Click
        Dim pos As Integer = TextBox.SelectionStart
        Dim b0, b1, b2, ss As String

        xInt1 = 0
        Using form = New Form9l
            form.ShowDialog()
        End Using

        ' xInt1 is the item count; xInt2 chooses the list type.
        If xInt1 < 1 Then Exit Sub

        ' 1 gives UL and 2 gives OL, both with LI items; any other value gives DL with DD items.
        Select Case xInt2
            Case 1
                b0 = "UL"
                b1 = "LI"
            Case 2
                b0 = "OL"
                b1 = "LI"
            Case Else
                b0 = "DL"
                b1 = "DD"
        End Select

        b2 = "<" + b0 + ">" + vbCrLf
        For j = 1 To xInt1
            ' DT term lines are added only for a definition list, and only when xCheck1 is set.
            If xInt2 = 3 AndAlso xCheck1 Then
                b2 = b2 + "<DT>用語" + j.ToString() + vbCrLf
            End If
            ' Items are written without closing tags.
            b2 += "<" + b1 + ">説明" + j.ToString() + vbCrLf
        Next
        b2 = b2 + "</" + b0 + ">" + vbCrLf

        ss = TextBox.Text
        TextBox.Text = ss.Insert(pos, b2)
        TextBox.SelectionStart = pos + b2.Length
        ScrollNowPos()
        TextBox.Modified = True
    End Sub

    Private Sub 区切り線挿入MI_Click(sender As Object, e As EventArgs) Handles 区切線挿入MI.Click
        Dim pos As Integer = TextBox.SelectionStart
        Dim s0 As String = "<HR>" + vbCrLf
        ' Inserted at the caret; any selected text is kept, not replaced.
        TextBox.Text = TextBox.Text.Insert(TextBox.SelectionStart, s0)
        TextBox.SelectionStart = pos + s0.Length
        ScrollNowPos()
        TextBox.Modified = True
    End Sub

    Private Sub 見出し挿入MI_Click(sender As Object, e As EventArgs) Handles 見出しMI.Click
        Dim pos As Integer = TextBox.SelectionStart

        xInt1 = 0
        Using form = New Form9h
            form.ShowDialog()
        End Using

        ' The level chosen in the dialog becomes the tag, so 2 wraps the selection in <H2> and
        ' </H2>.
        If (xInt1 > 0) Then
            TagInsert("<H" + xInt1.ToString() + ">")
        End If
    End Sub

    Private Sub 文字色MI_Click(sender As Object, e As EventArgs) Handles 文字色MI.Click
        Dim cd As New ColorDialog()

        ' Custom colours are kept in xBGColor so the palette carries over between uses of the
        ' dialog.
        cd.CustomColors = xBGColor
        cd.Color = Color.Red

        Using dialog = cd
            If dialog.ShowDialog() = DialogResult.OK Then
                xBGColor = dialog.CustomColors
                ' ColorTranslator.ToHtml gives a name for a known colour and "#RRGGBB" otherwise,
                ' so the default gives "<FONT COLOR=Red>".
                TagInsert("<FONT COLOR=" + ColorTranslator.ToHtml(dialog.Color) + ">")
            End If
        End Using
    End Sub

    Private Sub 太字MI_Click(sender As Object, e As EventArgs) Handles 太字MI.Click
        TagInsert("<B>")
    End Sub

    Private Sub 下線MI_Click(sender As Object, e As EventArgs) Handles 下線MI.Click
        TagInsert("<U>")
    End Sub

    Private Sub 打消線MI_Click(sender As Object, e As EventArgs) Handles 打消線MI.Click
        TagInsert("<S>")
    End Sub

    ''' <summary>
    ''' Wraps the current selection in the opening tag and its matching closing tag; with no
    ''' selection nothing happens.
    ''' </summary>
    Private Sub TagInsert(st As String)
        Dim i As Integer = TextBox.SelectionLength

        If i < 1 Then Exit Sub

        ' Builds the closing tag from the first word in the opening tag, so "<FONT COLOR=Red>"
        ' gives "</FONT>".
        Dim s As String = Regex.Replace(st, "<(\w+)[^>]*>", "</$1>")
        Dim n As Integer = TextBox.SelectionStart
        Dim ss As String = TextBox.Text

        ' For "abcdef" with "cd" selected, inserting <B> at 2 gives "ab<B>cdef", the caret moves
        ' to 2+2+3=7, "</B>" goes there, and the caret ends at 11 after "ab<B>cd</B>".
        TextBox.Text = ss.Insert(n, st)
        TextBox.SelectionStart = n + i + st.Length
        n = TextBox.SelectionStart
        ss = TextBox.Text
        TextBox.Text = ss.Insert(n, s)
        TextBox.SelectionStart = n + s.Length

        ScrollNowPos()
        TextBox.Modified = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on an explicit dispose; the base class is disposed in
            ' all cases through Finally.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
