' Manages memo "boxes" and the file list of the selected box. Each box is a folder slot, with a
' record in xBox and a button in BOX kept in step by index. Picking a folder fills a slot, and a
' folder ending in .key marks it encrypted. Selecting a box lists its files in the box's sort
' order, and choosing an entry fills the shared xTarget record, which the display, encoding and
' HTML handlers then read. Two watchers follow the current folders: xWatchFLB for the box's file
' list and xWatchDir for the target file's folder.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.IO.Directory
Imports System.IO.File
Imports System.IO.Path
Imports System.ComponentModel

Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

#Region "メンバー変数宣言"

#End Region

    Private Sub BoxPathSelect(ByVal i As Integer)
        ' Falls back to xMyDoc so the dialog never opens on a folder that has gone away.
        If Not Directory.Exists(xSelectDir) Then xSelectDir = xMyDoc

        Using dlg As New FolderBrowserDialog
            With dlg
                .Description = "メモを保存するフォルダを指定してください。" & vbCrLf &
                                "フォルダ名が.keyで終わるフォルダを指定すると鍵付になります。"
                .SelectedPath = xSelectDir
                If .ShowDialog() = DialogResult.OK Then
                    ' Resets the slot to xBoxIni first, so nothing from the box's previous folder
                    ' carries over.
                    xBox(i) = xBoxIni
                    BOX(i).ForeColor = Color.Black
                    Dim folderList As String() = .SelectedPath.Split("\"c) 'フォルダ名を取得
                    ' For a drive root such as "D:\", the split gives {"D:", ""}, so the last
                    ' segment is empty and the whole path becomes the name.
                    If folderList(folderList.Count - 1) <> "" Then
                        xBox(i).Path = .SelectedPath
                        xBox(i).Name = folderList(folderList.Count - 1)
                    Else
                        xBox(i).Path = .SelectedPath
                        xBox(i).Name = .SelectedPath
                    End If
                    xBox(i).TopDir = xBox(i).Path
                    xSelectDir = .SelectedPath

                    ' A folder ending in ".key" marks the box encrypted: the key is cleared, the
                    ' button turns blue, and the suffix is stripped from the shown name.
                    If xBox(i).Path.EndsWith(".key") Then
                        xBox(i).Crypt = True
                        xBox(i).Key = ""
                        BOX(i).ForeColor = Color.Blue
                        xBox(i).Name = Regex.Replace(xBox(i).Name, "\.key$", "")
                        If xOSver >= 10 Then xBox(i).Name &= "🔐"
                    End If
                    Me.BOX(i).Text = xBox(i).Name
                    ' Saves the configuration so the new slot survives a restart.
                    SaveConfig()
                End If
            End With
        End Using
    End Sub

    Private Sub BoxFileListDisp() 'BOXに応じたファイルリストを表示
        'Show a file list in the BOX according to the selection
        If xBoxNum >= 0 Then
            Dim TopDir As String = xBox(xBoxNum).Path
            If TopDir <> "" Then
                If Directory.Exists(TopDir) Then

                    Dim Files() As FileInfo

                    ' A failed listing is reported and the box deselected, rather than left
                    ' half-shown.
                    Try 'MacPro用処置
                        Select Case xBox(xBoxNum).Sort
                            Case SORT.番号順
                                Files = GetFilesOrderFilename(TopDir, False)
                            Case SORT.番号逆順
                                Files = GetFilesOrderFilename(TopDir, True)
                            Case SORT.拡張子順
                                Files = GetFilesOrderExtension(TopDir)
                            Case Else
                                Files = GetFilesOrderDate(TopDir)
                        End Select
                    Catch e As Exception
                        MsgBox(e.Message)
                        ' Setting xBoxNum to -1 before recursing sends the second call into the
                        ' clearing branch, so the recursion stops after one step.
                        xBoxNum = -1
                        BoxFileListDisp()
                        Exit Sub
                    End Try

                    FileList.Items.Clear()

                    Dim Fn(Files.Count - 1) As String
                    With FileList
                        .BeginUpdate()
                        For i = 0 To Files.Count - 1
                            ' System files and names starting with "." are left out of the list
                            ' but still count in Files.
                            If (Files(i).Attributes And FileAttributes.System) = 0 AndAlso Files(i).Name(0) <> "." Then
                                .Items.Add(Files(i).Name)
                            End If
                        Next
                        .EndUpdate()
                    End With
                    ' Point the folder watcher at this box so creates, deletes and renames refresh
                    ' the list.
                    SetWatcherFLB()
                Else
                    MsgBox("フォルダ " & TopDir & " が見つかりません。" & ControlChars.Lf &
                            "（ネットワークドライブの場合はLANを確認してください）")
                    xBoxNum = -1
                    BoxFileListDisp()
                End If
            End If
        Else
            FileList.Items.Clear()
        End If
        ' Stamped on every path, including the cleared and failed ones.
        xWatchFLB.LastCall = Now
    End Sub

    Private Sub SetFLBWatcher()
        If xWatchDir.Watcher.Path = xTarget.Path Then Exit Sub
        xWatchDir.Watcher.EnableRaisingEvents = False
        xWatchDir.Watcher.Path = xTarget.Path
        Try
            xWatchDir.Watcher.EnableRaisingEvents = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Most recent first: Array.Sort orders the FileInfo array by ascending LastWriteTime keys, and
    ''' Reverse flips it. For example, files written at 10:00, 12:00 and 11:00 come out as 12:00,
    ''' 11:00, 10:00.
    ''' </summary>
    Private Function GetFilesOrderDate(ByVal Path As String) As FileInfo() '更新日順
        Dim dirInfo As DirectoryInfo = New DirectoryInfo(Path)
        Dim fi As FileInfo() = dirInfo.GetFiles()
        Dim tStamp(fi.Length - 1) As DateTime

        For i = 0 To fi.Length - 1
            tStamp(i) = fi(i).LastWriteTime
        Next

        Array.Sort(tStamp, fi)
        Array.Reverse(fi)
        Return fi
    End Function

    ''' <summary>
    ''' Sorts by file name using the default string comparer, with Reverse giving the descending
    ''' order used for SORT.番号逆順.
    ''' </summary>
    Private Function GetFilesOrderFilename(ByVal Path As String, ByVal Reverse As Boolean) As FileInfo() 'ファイル名順
        Dim dirInfo As DirectoryInfo = New DirectoryInfo(Path)
        Dim fi As FileInfo() = dirInfo.GetFiles()
        Dim Fn(fi.Length - 1) As String

        For i = 0 To fi.Length - 1
            Fn(i) = fi(i).Name
        Next

        Array.Sort(Fn, fi)
        If Reverse Then Array.Reverse(fi)

        Return fi
    End Function

    ''' <summary>
    ''' Files with no extension get the key "_" so they sort as a group. Array.Sort is unstable, so
    ''' files sharing an extension have no guaranteed order among themselves.
    ''' </summary>
    Private Function GetFilesOrderExtension(ByVal Path As String) As FileInfo() '拡張子順
        Dim dirInfo As DirectoryInfo = New DirectoryInfo(Path)
        Dim fi As FileInfo() = dirInfo.GetFiles()
        Dim Ext(fi.Length - 1) As String

        For i = 0 To fi.Length - 1
            If fi(i).Extension = "" Then
                Ext(i) = "_"
            Else
                Ext(i) = fi(i).Extension
            End If
        Next

        Array.Sort(Ext, fi)

        Return fi
    End Function

    Private Sub BOX00_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BOX00.KeyDown
        ' The digits after "BOX" in the button's name, minus one, give the zero-based slot, e.g.
        ' "BOX03" gives 2.
        Dim i As Integer = Integer.Parse(CType(sender, Button).Name.Replace("BOX", "")) - 1
        BoxXX_KeyDown(i, e)
    End Sub

    Private Sub BoxXX_KeyDown(ByVal i As Integer, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' Ctrl+Left moves the box one slot left and Ctrl+Right one slot right. Box_Swap ignores
        ' moves past either end.
        If (e.Modifiers And Keys.Control) = Keys.Control Then
            If (e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.Right) Then
                If e.KeyCode = Keys.Left Then
                    Box_Swap(i, i - 1)
                Else
                    Box_Swap(i, i + 1)
                End If
            End If
        End If

    End Sub

    Private Sub Box_Swap(ByVal x As Integer, ByVal y As Integer)
        ' Both indices must lie in 0 to BOX_MAX-1, or nothing is swapped.
        If (x < 0) Or (x >= BOX_MAX) Then Exit Sub
        If (y < 0) Or (y >= BOX_MAX) Then Exit Sub

        Dim tmpBox As BoxAtr
        tmpBox = xBox(x) : xBox(x) = xBox(y) : xBox(y) = tmpBox
        ' A slot with no folder gets its default label from its new position, e.g. slot 2 becomes
        ' "BOX 03".
        If xBox(x).Path = "" Then xBox(x).Name = "BOX " & (x + 1).ToString("00")
        If xBox(y).Path = "" Then xBox(y).Name = "BOX " & (y + 1).ToString("00")
        BOX(x).Text = xBox(x).Name : BOX(y).Text = xBox(y).Name

        Dim tmpColor As Color
        tmpColor = BOX(x).ForeColor
        BOX(x).ForeColor = BOX(y).ForeColor : BOX(y).ForeColor = tmpColor
        tmpColor = BOX(x).BackColor
        BOX(x).BackColor = BOX(y).BackColor : BOX(y).BackColor = tmpColor

        BOX(y).Select() 'これだけBOXを選択しないと結局色が変わらない

        ' The selected box and the target's box index follow the moved record, so later lookups
        ' through xBoxNum and xTarget.i still reach the same folder.
        If xBoxNum = x Then
            xBoxNum = y
        ElseIf xBoxNum = y Then
            xBoxNum = x
        End If
        ' Clearing SetFont makes the next file selection in this box reapply the memo font.
        If xBoxNum >= 0 Then xBox(xBoxNum).SetFont = False
        If xTarget.i = x Then
            xTarget.i = y
        ElseIf xTarget.i = y Then
            xTarget.i = x
        End If
    End Sub

    Private Sub Bt_NewFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_New.Click
        If x検索中 Then Exit Sub

        If xBoxNum < 0 Then Exit Sub
        If xBox(xBoxNum).Path = "" Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        ' Pending edits in the current memo are handled before xTarget is pointed at the new file.
        CheckTextBoxChanged()

        Dim dt As DateTime = Now

        xTarget.Path = xBox(xBoxNum).Path
        ' The name is a two-digit year plus MMdd (six characters), a space at index 6, then HHmmss
        ' at indices 7 to 12. This is why the time part is selected below with start 7 and length
        ' 6.
        xTarget.Name = (dt.Year - 2000).ToString() & dt.ToString("MMdd HHmmss")
        If 拡張子MI.Checked Then xTarget.Name &= ".txt"
        xTarget.Extension = Path.GetExtension(xTarget.Name)
        xTarget.ExtLow = xTarget.Extension.ToLower
        xTarget.File = xTarget.Path & "\" & xTarget.Name '絶対パス
        xTarget.Crypt = xBox(xBoxNum).Crypt
        xTarget.i = xBoxNum

        Try
            ' Opening in append mode creates an empty file if none exists and leaves an existing
            ' one untouched.
            Using write As StreamWriter = New StreamWriter(xTarget.File, True)
            End Using
        Catch ex As IOException
            MsgBox("新規作成失敗！")
            ' On failure xTarget.File is cleared, so the encoding and HTML buttons exit at once.
            xTarget.File = ""
        End Try

        ' Rebuild the list so the new file can be selected by name.
        BoxFileListDisp()

        FileList.SelectedItem = xTarget.Name
        TextFN.Select()
        TextFN.SelectionStart = 7
        TextFN.SelectionLength = 6

        xWatchFLB.LastCall = Now
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Bt_Text_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_UTF8.Click, Bt_SJIS.Click, Bt_EUC.Click, Bt_JIS.Click
        If xTarget.File = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        CheckTextBoxChanged()

        ' The button name without "Bt_" gives the encoding label, e.g. "Bt_SJIS" gives "SJIS".
        Dim str As String = CType(sender, Button).Name.Replace("Bt_", "")

        ' When the Web view is showing, the UTF8 button passes an empty label instead of "UTF8".
        If Web.Visible AndAlso str = "UTF8" Then
            ReadTextFile("")
        Else
            ReadTextFile(str)
        End If

        ' Restores the caret position saved in xTarget.LastPos after reloading.
        SetLastPos(xTarget.LastPos)

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Bt_Html_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_Htm.Click
        If xTarget.File = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        ' The caret is saved before the view switches, so the text buttons can restore it later.
        xTarget.LastPos = TextBox.SelectionStart
        CheckTextBoxChanged()
        NavigateFile()

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub FileListBox_SelectedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileList.SelectedIndexChanged
        Cursor.Current = Cursors.WaitCursor

        ' xReselecting suppresses reloading when the selection is changed by code rather than by
        ' the user.
        If xReselecting = False AndAlso Me.FileList.SelectedIndex >= 0 Then
            CheckTextBoxChanged()
            xTarget.Path = xBox(xBoxNum).Path
            xTarget.Name = CStr(Me.FileList.Items(Me.FileList.SelectedIndex))
            xTarget.OrgName = xTarget.Name
            xTarget.Extension = Path.GetExtension(xTarget.Name)
            xTarget.ExtLow = xTarget.Extension.ToLower
            xTarget.File = xTarget.Path & "\" & xTarget.Name '絶対パス
            xTarget.Crypt = xBox(xBoxNum).Crypt
            xTarget.i = xBoxNum
            ' A newly chosen file always opens at position 0.
            xTarget.LastPos = 0

            ' The memo font is applied once per box, until Box_Swap clears the flag.
            If xBox(xBoxNum).SetFont = False Then
                SetMemoFont(xBoxNum)
                xBox(xBoxNum).SetFont = True
            End If
            xHtSearched = False

            TargetFileDisplay()
            SetWatcher()

            FileList.Select()
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub SetWatcher()
        ' The watcher is repointed only when the folder differs, with events turned off during the
        ' change. Errors from re-enabling are swallowed, so an unreachable folder leaves it off.
        If xWatchDir.Watcher.Path <> xTarget.Path Then
            xWatchDir.Watcher.EnableRaisingEvents = False
            xWatchDir.Watcher.Path = xTarget.Path
            Try
                xWatchDir.Watcher.EnableRaisingEvents = True
            Catch ex As Exception
            End Try
        End If
        xWatchDir.LastCall = Now
    End Sub

    Private Sub ReleaseWatcher()
        ' Handlers are detached before disposal, so no event reaches a disposed watcher.
        xWatchDir.Watcher.EnableRaisingEvents = False
        RemoveHandler xWatchDir.Watcher.Changed, AddressOf ExFileChanged
        xWatchDir.Watcher.Dispose()

        xWatchFLB.Watcher.EnableRaisingEvents = False
        RemoveHandler xWatchFLB.Watcher.Created, AddressOf ExFileListCreated
        RemoveHandler xWatchFLB.Watcher.Deleted, AddressOf ExFileListDeleted
        RemoveHandler xWatchFLB.Watcher.Renamed, AddressOf ExFileListRenamed
        xWatchFLB.Watcher.Dispose()
    End Sub

    Private Sub SetWatcherFLB() 'フォルダの変更を監視
        ' Repoints only when the box folder changed; as in SetWatcher, an enable failure leaves
        ' the watcher off.
        If xWatchFLB.Watcher.Path <> xBox(xBoxNum).Path Then
            xWatchFLB.Watcher.EnableRaisingEvents = False
            xWatchFLB.Watcher.Path = xBox(xBoxNum).Path
            Try
                xWatchFLB.Watcher.EnableRaisingEvents = True
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub TargetFileDisplay()
        ' With no target, the empty-state display is shown and nothing is read.
        If xTarget.File = "" Then
            NoTargetFileDisp()
            Exit Sub
        Else
            TitleDisp()
        End If

        If [File].Exists(xTarget.File) Then
            Select Case xTarget.ExtLow
                Case ".htm", ".html", ".smt"
                    ' During a search, HTML-type files are read as text instead of being
                    ' navigated.
                    If xInSearch Then
                        ReadTextFile("Unkown")
                    Else
                        NavigateFile()
                    End If
                ' Image, audio, video, playlist, PDF, XPS, MHT and SWF files are handed to
                ' NavigateFile instead of being read as text.
                Case ".jpg", ".jpeg", ".jfif",
                    ".ico", ".webp", ".png", ".gif", ".bmp",
                    ".wav", ".wma",
                    ".mp2", ".mp3",
                    ".aac", ".m4a", ".adts", ".flac",
                    ".aif", ".aiff", ".mid", ".midi", ".ra", ".amr",
                    ".ogg", ".wv", ".weba",
                    ".avi", ".wmv", ".asf",
                    ".mpg", ".mpeg", ".mov",
                    ".mp4", ".m4v", ".3gp", ".m2ts", ".ts", ".vob",
                    ".iso", ".rm", ".flv",
                    ".divx", ".mkv", ".webm",
                    ".asx", ".m3u", ".wpl", ".cda", ".ram",
                    ".pdf",
                    ".xps",
                    ".mht", ".mhtml",
                    ".swf"
                    NavigateFile()
                Case Else
                    ' Any other extension, including none, is read as text with the label
                    ' "Unkown".
                    ReadTextFile("Unkown")
            End Select
        Else
            ' The path is set but the file is gone, for example deleted since the list was built.
            ReadFileNone()
        End If
    End Sub

End Class
End Namespace
