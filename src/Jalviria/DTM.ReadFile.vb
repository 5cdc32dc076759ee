' Displays a selected file either in a WebBrowser control or in a text box, works out the
' character encoding of text files, and asks whether to save edits. TargetFileDisplay routes each
' file by extension: HTML and media files go to NavigateFile, which builds small inline pages for
' pictures, video and audio, and other files go to ReadTextFile. ReadTextFile decrypts encrypted
' targets through ReadCryptText; otherwise ReadTextMojiCode picks an encoding, and ReadTextUTF
' infers one from byte-order marks, NUL bytes and line-feed positions. Shared state lives in
' xTarget, xBox, xResult and xReadOnly, and the Bt_ button colours and the MojiCode selector are
' kept in step with whichever encoding was used.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Jalviria
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

#Region "Disp"

    '// Disp //

    Private Sub TargetFileDisplay()
        ' With no file selected, the empty view is shown and nothing else runs.
        If xTarget.File = "" Then
            NoTargetFileDisp()
            Exit Sub
        End If
        TitleDisp()
        If File.Exists(xTarget.File) = True Then
            '選択したテキストファイルを読み込む
            Select Case xTarget.ExtLow
                ' While xInSearch is set, HTML files are shown as raw text instead of rendered;
                ' "Unkown" matches no case in ReadTextMojiCode, so it falls through to automatic
                ' detection in ReadTextUTF.
                Case ".htm", ".html"
                    If xInSearch Then
                        ReadTextFile("Unkown")
                    Else
                        ReadHtmlFile()
                    End If
                ' Pictures, documents and media go to the browser, and NavigateFile decides how
                ' each kind is shown.
                Case ".jpg", ".png", ".gif", ".bmp", ".jpeg", ".jfif", ".pdf", ".xps", ".mht", ".mhtml", ".swf", ".mp4", ".mov", ".mp3", ".aac", ".m4a"
                    NavigateFile()
                Case Else
                    ReadTextFile("Unkown")
            End Select

        Else
            ' A selected path that no longer exists clears the selection and refreshes the box
            ' list through ReadFileNone.
            ReadFileNone()
        End If
    End Sub

    ''' <summary>
    ''' Renders an HTML target; an encrypted file is read whole as UTF-8 text, decrypted with the
    ''' key of box xTarget.i, and the plain result is handed to the browser as DocumentText.
    ''' </summary>
    Private Sub ReadHtmlFile()
        ' With no file (as when called from NoTargetFileDisp) or an unencrypted file, the browser
        ' navigates straight to the path.
        If xTarget.File = "" OrElse xTarget.Crypt = False Then
            NavigateFile()
        Else
            Using SR As New StreamReader(xTarget.File, System.Text.Encoding.UTF8)
                Dim v As String = SR.ReadToEnd
                ' An empty encrypted file has nothing to decrypt, so it is navigated like a plain
                ' file.
                If v = "" Then
                    NavigateFile()
                    Exit Sub
                End If
                Dim d As String = DecryptString(v, xBox(xTarget.i).Key)
                ' DecryptString sets xResult, and on failure its return text is a marker string
                ' that is compared below.
                If Not xResult Then
                    ' On a wrong key the message replaces the page, the selection is cleared and
                    ' the stored key is blanked so the next click asks again; the short sleep
                    ' delays each failed attempt.
                    If d = "Password Error" Then
                        Threading.Thread.Sleep(100)
                        d = "暗号鍵が間違っています。<BR>BOXをクリックして正しい暗号鍵を再入力してください！"
                        xTarget.File = ""
                        xBox(xBoxNum).Key = ""
                    ElseIf d = "Not Base64" Then
                        NavigateFile()
                        Exit Sub
                    End If
                End If
                ' Any other failure text is not caught above and is displayed as the page itself.
                NavigateSetting()
                WebBrowser.DocumentText = d
            End Using
        End If
    End Sub

    ''' <summary>
    ''' WebBrowserで表示
    ''' </summary>
    Private Sub NavigateFile()
        ' NavigateSetting switches to the browser view first, so each branch below only has to
        ' fill the browser.
        NavigateSetting()
        ' An empty path navigates to an empty address, which leaves a blank page.
        If xTarget.File = "" Then
            WebBrowser.Navigate(xTarget.File)
            Exit Sub
        End If
        Select Case xTarget.ExtLow
            Case ".jpg", ".png", ".gif", ".bmp", ".jpeg", ".jfif"
                ' With FitCheck on, pictures are wrapped in a page that scales them to the window;
                ' otherwise the browser shows them at their own size.
                If FitCheck.Checked Then
                    NavigatePicture()
                Else
                    WebBrowser.Navigate(xTarget.File)
                End If

            Case ".mp4", ".mov"
                NavigateMovie()

            Case ".mp3", ".aac", ".m4a"
                NavigateAudio()

            Case Else
                ' Files with an extension are navigated directly; extensionless files are
                ' navigated only when non-empty, so a zero-length file gives a blank page.
                If xTarget.Extension <> "" Then
                    WebBrowser.Navigate(xTarget.File)
                Else
                    Dim v As New FileInfo(xTarget.File)
                    If v.Length > 0 Then
                        WebBrowser.Navigate(xTarget.File)
                    Else
                        WebBrowser.Navigate("")
                    End If
                End If
        End Select
    End Sub

    Private Sub NavigateAudio()
        Dim p As String = xTarget.File.Replace("\", "/")
        Dim v As String
        ' The X-UA-Compatible meta asks the WebBrowser control for IE11 document mode, under which
        ' HTML5 media elements are supported.
        v = "<HTML>" & vbCrLf & "<HEAD>" & vbCrLf &
            "<meta http-equiv=""X-UA-Compatible"" content=""IE=EmulateIE11"">" & vbCrLf &
            "<STYLE>" & vbCrLf &
            "body{" & vbCrLf &
            "margin: 0;" & vbCrLf &
            "background-color: #ffffff;" & vbCrLf &
            "}</STYLE></HEAD>" & vbCrLf &
            "<BODY>" & vbCrLf &
            "<audio src=""file:///" & p & """ autoplay=""autoplay"" controls=""controls""></audio>" & vbCrLf &
            "</BODY>" & vbCrLf & "</HTML>"
        WebBrowser.DocumentText = v
    End Sub

    ''' <summary>
    ''' Builds the same kind of page as NavigateAudio, but with a video element.
    ''' </summary>
    Private Sub NavigateMovie()
        Dim p As String = xTarget.File.Replace("\", "/")
        Dim v As String
        v = "<HTML>" & vbCrLf & "<HEAD>" & vbCrLf &
            "<meta http-equiv=""X-UA-Compatible"" content=""IE=EmulateIE11"">" & vbCrLf &
            "<STYLE>" & vbCrLf &
            "body{" & vbCrLf &
            "margin: 0;" & vbCrLf &
            "background-color: #ffffff;" & vbCrLf &
            "}</STYLE></HEAD>" & vbCrLf &
            "<BODY>" & vbCrLf &
            "<video src=""file:///" & p & """ autoplay=""autoplay"" controls=""controls"""
        ' With FitCheck on, the video is stretched to the full window width.
        If FitCheck.Checked Then v = v & " Width = ""100%"""
        v = v & "></video>" & vbCrLf & "</BODY>" & vbCrLf & "</HTML>"
        WebBrowser.DocumentText = v
    End Sub

    ''' <summary>
    ''' Shows a picture as the body background so CSS can fit it: contain scales it to fit within
    ''' the 100vw by 100vh body while keeping its aspect ratio, and no-repeat prevents tiling.
    ''' </summary>
    Private Sub NavigatePicture()
        Dim p As String = xTarget.File.Replace("\", "/")
        Dim v As String
        v = "<HTML>" & vbCrLf & "<HEAD>" & vbCrLf &
            "<meta http-equiv=""X-UA-Compatible"" content=""IE=EmulateIE11"">" & vbCrLf &
            "<STYLE>" & vbCrLf &
            "body{" & vbCrLf &
            "background-Image: url(""file:///" & p & """);" & vbCrLf &
            "background-repeat: no-repeat;" & vbCrLf &
            "margin: 0;" & vbCrLf &
            "width: 100vw;" & vbCrLf &
            "height: 100vh;" & vbCrLf &
            "background-Size: contain;" & vbCrLf &
            "background-Color:  #ffffff;" & vbCrLf &
            "}</STYLE></HEAD>" & vbCrLf &
            "<BODY></BODY>" & vbCrLf & "</HTML>"
        WebBrowser.DocumentText = v
    End Sub

    ''' <summary>
    ''' Prepares the browser view: both text boxes are emptied so no stale text sits behind it, the
    ''' HTML button is lit and editing is locked.
    ''' </summary>
    Private Sub NavigateSetting()
        TextBoxFN.Clear()
        TextBox.Clear()
        WebBrowserVisible()
        WebBrowser.GoBack()
        ' DoEvents lets pending window messages run before the caller sets new browser content.
        Application.DoEvents()
        MojiCodeTabColorSet("HTML")
        SetReadOnly(True)
        ' Clearing the selection shows that no text encoding applies to browser content.
        MojiCode.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Shows the empty state; ReadHtmlFile with an empty path ends in a blank page, and all
    ''' encoding buttons are reset to idle.
    ''' </summary>
    Private Sub NoTargetFileDisp()
        TitleDisp()
        ReadHtmlFile()
        MojiCodeTabColorSet("None")
        SetReadOnly(True)
    End Sub

    ''' <summary>
    ''' The browser view and the text view share one area, and this helper and TextBoxVisible swap
    ''' which group is shown and in front.
    ''' </summary>
    Private Sub WebBrowserVisible()
        WebBrowser.Visible = True
        TrackBar.Visible = True
        FitCheck.Visible = True
        TextBoxFN.Visible = False
        TextBox.Visible = False
        WebBrowser.BringToFront()
    End Sub

    ''' <summary>
    ''' TrackBar and FitCheck belong to the browser view, so they are hidden together with it.
    ''' </summary>
    Private Sub TextBoxVisible()
        WebBrowser.Visible = False
        TrackBar.Visible = False
        FitCheck.Visible = False
        TextBoxFN.Visible = True
        TextBox.Visible = True
        TextBoxFN.BringToFront()
        TextBox.BringToFront()
    End Sub

    ''' <summary>
    ''' Called whenever a selected path is missing; after the not-found message the form returns to
    ''' the empty state.
    ''' </summary>
    Private Sub ReadFileNone()
        MsgBox("ファイルが見つかりません。")
        xTarget.File = ""
        NoTargetFileDisp()
        BoxFileListDisp()
    End Sub

    ''' <summary>
    ''' Replaces the text with a warning that the file is too large and that editing or saving will
    ''' corrupt it, then locks editing and marks the box unmodified so the warning is never offered
    ''' for saving.
    ''' </summary>
    Private Sub TextSizeOverflow()
        TextBox.Text = vbCrLf & "ファイルサイズが大き過ぎるため扱えません！！" & vbCrLf &
            "（編集やSaveをするとファイルが壊れるのでご注意ください）" & vbCrLf
        MojiCodeTabColorSet("None")
        SetReadOnly(True)
        TextBoxFN.Text = xTarget.Name
        TextBoxVisible()
        TextBox.Modified = False
    End Sub

#End Region

#Region "Read"

    '// Read //

    ''' <summary>
    ''' テキストファイルの読込
    ''' </summary>
    ''' <param name="MojiCode">読込文字コード（HTMLファイルの場合は空文字）</param>
    Private Sub ReadTextFile(ByVal MojiCode As String)
        ' Reads the target as text, decrypting it first when it is flagged as encrypted, then sets
        ' the name box and whether editing is allowed.
        If xTarget.File = "" Then
            NoTargetFileDisp()
        ElseIf File.Exists(xTarget.File) = False Then
            ReadFileNone()
        Else
            Dim fi As FileInfo = New FileInfo(xTarget.File)
            ' A file of 1,024,000,001 bytes or more goes to the size warning; a file of exactly
            ' 1,024,000,000 bytes is still read.
            If fi.Length > 1024000000 Then '約1GB以上だとメモリ不足(SJIS-UTF-8変換時1GBを大きく越える)
                Call TextSizeOverflow()
                Exit Sub
            Else
                ' Files flagged as encrypted, or with the lock-symbol extension, are decrypted
                ' first; when ReadCryptText returns False the content is not decryptable and is
                ' read as ordinary text.
                If xTarget.Crypt = True OrElse xTarget.Extension = ".🔐" Then
                    If ReadCryptText() = False Then
                        ReadTextMojiCode(MojiCode)
                    End If
                Else
                    ReadTextMojiCode(MojiCode)
                End If
                TextBoxFN.Text = xTarget.Name
                TextBoxVisible()
                ' ReadCryptText clears xTarget.File on a missing or wrong key, so the text box
                ' then holds a message and stays read-only.
                If xTarget.File = "" Then
                    SetReadOnly(True)
                Else
                    Select Case xTarget.ExtLow
                        ' Only extensionless, plain text, HTML and encrypted files are editable;
                        ' every other type opens read-only, and CheckTextBoxChanged uses the same
                        ' list.
                        Case "", ".txt", ".htm", ".html", ".🔐"
                            SetReadOnly(False)
                        Case Else
                            SetReadOnly(True)
                    End Select
                End If
            End If
        End If
        ' Loading text sets Modified, so it is reset here so that CheckTextBoxChanged sees only
        ' the user's edits.
        TextBox.Modified = False
    End Sub

    ''' <summary>
    ''' Returns True when the text box holds the final result (decrypted text, empty text or a key
    ''' message), and False only when decryption fails for a reason other than a wrong key, which
    ''' tells ReadTextFile to read the file as plain text.
    ''' </summary>
    Private Function ReadCryptText() As Boolean
        ' A box without a stored key prompts for one, and the entered key is kept on the box for
        ' later files.
        If xBox(xTarget.i).Key = "" Then
            xBox(xTarget.i).Key = InputCryptKey()
            ' Cancelling the prompt, which yields an empty key, clears the selection and returns
            ' True so no plain read follows.
            If xBox(xTarget.i).Key = "" Then
                TextBox.Text = "暗号鍵が必要です！"
                xTarget.File = ""
                TitleDisp()
                Return True
            End If
        End If

        Using SR As New StreamReader(xTarget.File, System.Text.Encoding.UTF8)
            Dim v As String = SR.ReadToEnd
            If v = "" Then
                TextBox.Text = ""
            Else
                TextBox.Text = DecryptString(v, xBox(xTarget.i).Key)
                If Not xResult Then
                    If TextBox.Text = "Password Error" Then
                        Threading.Thread.Sleep(100)
                        TextBox.Text = "暗号鍵が間違っています。"
                        If xTarget.Crypt Then '暗号化拡張子ではないファイルの場合
                            TextBox.Text &= vbCrLf & "BOXをクリックして正しい暗号鍵を再入力してください！"
                        End If
                        ' Blanking the key forces a new prompt next time, and clearing the file
                        ' makes ReadTextFile lock the box.
                        xBox(xTarget.i).Key = ""
                        xTarget.File = ""
                    Else
                        ' Other failures, such as non-Base64 content, mean the file is not
                        ' encrypted text.
                        Return False
                    End If
                End If
            End If
        End Using
        ' Decrypted content has no detected encoding, so the buttons and the selector are cleared.
        MojiCodeTabColorSet("None")
        MojiCode.SelectedIndex = -1
        Return True

    End Function

    ''' <summary>
    ''' 暗号鍵の入力
    ''' </summary>
    ''' <returns>暗号鍵</returns>
    Private Function InputCryptKey() As String
        ' Shows the key dialog modally with its change button disabled; the Using block disposes
        ' the form after the result is returned.
        Using f4 As New Form4
            f4.Label.Text = "暗号鍵を入力してください。"
            f4.Bt_Change.Enabled = False
            Return f4.ShowDialog()
        End Using
    End Function

    ''' <summary>
    ''' Reads with the encoding the caller names; the three Japanese encodings use code pages 932,
    ''' 50222 and 51932, matching the selector items set after each read. Any other name runs
    ''' detection with JIS allowed, while "UTF8" runs it with the JIS and Shift-JIS fallbacks
    ''' disabled.
    ''' </summary>
    Private Sub ReadTextMojiCode(ByVal MojiCode As String)
        Select Case MojiCode
            Case "UTF8"
                ReadTextUTF(False)
            Case "SJIS"
                Using SR As New StreamReader(xTarget.File, System.Text.Encoding.GetEncoding(932))
                    TextBox.Text = SR.ReadToEnd
                End Using
                Me.MojiCode.SelectedItem = "Shift-JIS"
                MojiCodeTabColorSet("SJIS")
            Case "JIS"
                Using SR As New StreamReader(xTarget.File, System.Text.Encoding.GetEncoding(50222))
                    TextBox.Text = SR.ReadToEnd
                End Using
                Me.MojiCode.SelectedItem = "JIS"
                MojiCodeTabColorSet("JIS")
            Case "EUC"
                Using SR As New StreamReader(xTarget.File, System.Text.Encoding.GetEncoding(51932))
                    TextBox.Text = SR.ReadToEnd
                End Using
                Me.MojiCode.SelectedItem = "EUC-JP"
                MojiCodeTabColorSet("EUC")
            Case Else
                ReadTextUTF(True)
        End Select
    End Sub

    ''' <summary>
    ''' Reads the whole file and infers its encoding in this order: BOM, absence of NUL bytes (UTF-8
    ''' with UTF-7, JIS or Shift-JIS checks), odd length, UTF-32 pattern, UTF-16 by line-feed
    ''' position, then by NUL or digit position.
    ''' </summary>
    Private Sub ReadTextUTF(ByVal allowJIS As Boolean)
        ' The UTF button is lit first; the JIS and Shift-JIS branches relight their own button
        ' afterwards.
        MojiCodeTabColorSet("UTF8")
        Dim i, e, j As Integer

        Dim bs As Byte() = File.ReadAllBytes(xTarget.File)
        ' A recognised BOM settles the encoding, and the text is already loaded.
        If ReadBomText(bs) Then Exit Sub

        Dim bc As Integer = bs.Count

        'nullがない場合、UTF8とみなす
        i = Array.IndexOf(bs, CType(0, Byte))
        If i < 0 Then
            Me.MojiCode.SelectedItem = "UTF-8N"
            ReadTextStream(bs, System.Text.Encoding.UTF8)
            ' A hyphen ending a line followed by a plus starting the next is taken as UTF-7 shift
            ' sequences, so the bytes are decoded again as UTF-7.
            If Regex.IsMatch(TextBox.Text, "-\r?\n\+") Then
                Me.MojiCode.SelectedItem = "UTF-7"
                ReadTextStream(bs, System.Text.Encoding.UTF7)
                Exit Sub
            ElseIf allowJIS AndAlso Regex.IsMatch(TextBox.Text, "(\x0E|\x1B(\$|\(J|\(I))") Then
                Me.MojiCode.SelectedItem = "JIS"
                ReadTextStream(bs, System.Text.Encoding.GetEncoding(50222))
                MojiCodeTabColorSet("JIS")
                Exit Sub
            ElseIf TextBox.Text.Contains("�") Then

                '文字化け対応
                j = 0
                ' A replacement character after UTF-8 decoding may be genuine or may come from
                ' invalid bytes, so the raw bytes are searched for EF BF BD, the UTF-8 form of
                ' U+FFFD. Example: bytes 41 EF BF BD match at index 1, setting j so the UTF-8 text
                ' is kept.
                i = Array.IndexOf(bs, CType(239, Byte))
                Do While i >= 0
                    ' The i < bc - 2 guard keeps i+2 in range, and a 239 among the last two bytes
                    ' ends the search.
                    If i < bc - 2 Then
                        If bs(i + 1) = 191 AndAlso bs(i + 2) = 189 Then
                            j = 1
                            Exit Do
                        Else
                            i = Array.IndexOf(bs, CType(239, Byte), i + 1)
                        End If
                    Else
                        i = -1
                    End If
                Loop

                ' A genuine replacement character keeps the UTF-8 reading; otherwise the invalid
                ' UTF-8 is read again as Shift-JIS when allowed.
                If j > 0 Then
                    Exit Sub
                ElseIf allowJIS Then
                    Me.MojiCode.SelectedItem = "Shift-JIS"
                    ReadTextStream(bs, System.Text.Encoding.GetEncoding(932))
                    MojiCodeTabColorSet("SJIS")
                    Exit Sub
                End If
                ' With allowJIS False (UTF-8 chosen), the UTF-8 reading stands.
                Exit Sub
            Else
                Exit Sub
            End If
        End If

        ' Only files containing a NUL reach here; an odd byte count cannot be UTF-16 or UTF-32, so
        ' UTF-8 is used.
        If bs.Count Mod 2 = 1 Then 'バイト数が奇数の場合、UTF16はない（nullはUTF8のみの可能性あり）
            Me.MojiCode.SelectedItem = "UTF-8N"
            ReadTextStream(bs, System.Text.Encoding.UTF8)
            Exit Sub
        End If

        'UTF32
        If bc Mod 4 = 0 Then
            ' Checks up to the first ten 4-byte units: two leading zeros in a unit mean big-endian
            ' UTF-32, and two trailing zeros mean little-endian. For example, A as 00 00 00 41
            ' gives j=32, and as 41 00 00 00 gives j=-32.
            j = 0
            e = 39 '先頭10文字(40バイト)だけで判断
            ' Files shorter than 40 bytes cap e at the last index; because bc is a multiple of 4,
            ' i+3 stays in range (bc=8 gives e=7 and i of 0 and 4).
            If bc <= e Then e = bc - 1
            For i = 0 To e Step 4
                If bs(i) = 0 And bs(i + 1) = 0 Then
                    j = 32
                    Exit For
                ElseIf bs(i + 2) = 0 And bs(i + 3) = 0 Then
                    j = -32
                    Exit For
                End If
            Next

            ' When no unit matches, UTF-32 is ruled out and UTF-16 is tried next.
            If j > 0 Then
                Me.MojiCode.SelectedItem = "UTF-32BE"
                ReadTextStream(bs, System.Text.Encoding.GetEncoding(12001))
                Exit Sub
            ElseIf j < 0 Then
                Me.MojiCode.SelectedItem = "UTF-32"
                ReadTextStream(bs, System.Text.Encoding.UTF32)
                Exit Sub
            End If
        End If

        'UTF16（先頭の"LF"に0があればLE(BE→)  "LF"の後に0があればBE(LE→)）
        j = 0
        ' Checks each LF byte: at an even index followed by 0 it is the low byte of a
        ' little-endian unit, and at an odd index preceded by 0 it ends a big-endian unit.
        ' Example: 41 00 0A 00 has its LF at index 2 with 0 after it, giving LE.
        i = Array.IndexOf(bs, CType(10, Byte))
        Do While i >= 0
            If i Mod 2 = 0 Then 'UTF16LEは先頭
                If bs.Count > i + 1 AndAlso bs(i + 1) = 0 Then
                    j = -16
                    Exit Do
                End If
            ElseIf i > 0 Then 'UTF16BEは"LF"の後
                If bs(i - 1) = 0 Then
                    j = 16
                    Exit Do
                End If
            End If

            ' The search stops once an LF is found at the final byte.
            If i + 1 < bc Then
                i = Array.IndexOf(bs, CType(10, Byte), i + 1)
            Else
                i = -1
            End If

        Loop

        If j > 0 Then
            Me.MojiCode.SelectedItem = "UTF-16BE"
            ReadTextStream(bs, System.Text.Encoding.BigEndianUnicode)
        ElseIf j < 0 Then
            Me.MojiCode.SelectedItem = "UTF-16"
            ReadTextStream(bs, System.Text.Encoding.Unicode)
        Else 'それ以外(改行がない場合含む)
            ' Without a telling LF, the first NUL decides: at an even index it begins a big-endian
            ' unit, at an odd index it ends a little-endian one, e.g. 41 00 gives index 1 and LE.
            ' A NUL at index 0 cannot be told apart this way and goes to the digit count.
            i = Array.IndexOf(bs, CType(0, Byte))
            If i > 0 Then
                If i Mod 2 = 0 Then
                    Me.MojiCode.SelectedItem = "UTF-16BE"
                    ReadTextStream(bs, System.Text.Encoding.BigEndianUnicode)
                Else
                    Me.MojiCode.SelectedItem = "UTF-16"
                    ReadTextStream(bs, System.Text.Encoding.Unicode)
                End If
            Else '"0"(0x30)=16
                j = 0
                e = 199 '先頭100文字(200バイト)だけで判断
                If bc <= e Then e = bc - 1
                For i = 0 To e Step 2
                    ' Counts 0x30 bytes at odd positions ("0" is 00 30 in BE) against even
                    ' positions in the first 200 bytes. A positive balance picks BE, and zero or
                    ' negative picks LE.
                    If bs(i) = 48 Then j -= 1
                    If bs(i + 1) = 48 Then j += 1
                Next
                If j > 0 Then
                    Me.MojiCode.SelectedItem = "UTF-16BE"
                    ReadTextStream(bs, System.Text.Encoding.BigEndianUnicode)
                Else
                    Me.MojiCode.SelectedItem = "UTF-16"
                    ReadTextStream(bs, System.Text.Encoding.Unicode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks for a byte-order mark and, when one is found, loads the text and returns True; False
    ''' sends ReadTextUTF on to its heuristics. Files of 0 or 1 byte are always read as UTF-8, and
    ''' 2- or 3-byte files that are only a BOM give an empty text box.
    ''' </summary>
    Private Function ReadBomText(ByRef bs As Byte()) As Boolean
        Dim c As Integer = bs.Count
        Select Case c
            Case Is < 2 'バイト数が奇数の場合、UTF16にはBOMがない
                Me.MojiCode.SelectedItem = "UTF-8"
                ReadTextStream(bs, System.Text.Encoding.UTF8)
                Return True

            Case 2
                If bs(0) = 255 AndAlso bs(1) = 254 Then
                    Me.MojiCode.SelectedItem = "UTF-16"
                    TextBox.Text = ""
                    Return True
                ElseIf bs(0) = 254 AndAlso bs(1) = 255 Then
                    Me.MojiCode.SelectedItem = "UTF-16BE"
                    TextBox.Text = ""
                    Return True
                End If

            Case 3 'UTF8
                If bs(0) = 239 AndAlso bs(1) = 187 AndAlso bs(2) = 191 Then
                    Me.MojiCode.SelectedItem = "UTF-8"
                    TextBox.Text = ""
                    Return True
                End If

            Case Else
                Dim b As Boolean = True
                If bs(0) = 239 AndAlso bs(1) = 187 AndAlso bs(2) = 191 Then '{0xEF,0xBB,0xBF   'UTF-8 }
                    Me.MojiCode.SelectedItem = "UTF-8"
                ElseIf bs(0) = 255 AndAlso bs(1) = 254 Then
                    '{0xFF,0xFE, 0x00, 0x00            'UTF-32LE }  
                    '{0xFF,0xFE                        'UTF-16LE }  
                    If (bs(2) = 0 AndAlso bs(3) = 0) Then
                        Me.MojiCode.SelectedItem = "UTF-32"
                    Else
                        Me.MojiCode.SelectedItem = "UTF-16"
                    End If
                ElseIf bs(0) = 254 AndAlso bs(1) = 255 Then '{0xFE,0xFF                        'UTF-16BE }  
                    Me.MojiCode.SelectedItem = "UTF-16BE"
                ElseIf bs(0) = 0 AndAlso bs(1) = 0 AndAlso bs(2) = 254 AndAlso bs(3) = 255 Then '{ 0x00,0x00,0xFE,0xFF            'UTF-32BE }   
                    Me.MojiCode.SelectedItem = "UTF-32BE"
                Else
                    b = False
                End If

                If b Then
                    ' StreamReader detects a byte-order mark by default, so the BOM, not the UTF-8
                    ' argument, decides how these four cases are decoded.
                    ReadTextStream(bs, System.Text.Encoding.UTF8)
                    Return True
                Else

                    'UTF7(+という文字をいれることはないのでBOM判別式)
                    If bs(0) = 43 AndAlso bs(1) = 47 AndAlso bs(2) = 118 AndAlso
                  (bs(3) = 56 OrElse bs(3) = 57 OrElse bs(3) = 43 OrElse bs(3) = 47) Then
                        ' The bytes +/v followed by 8, 9, + or / form the UTF-7 signature.
                        Me.MojiCode.SelectedItem = "UTF-7"
                        ReadTextStream(bs, System.Text.Encoding.UTF7)
                        Return True
                    Else
                        Return False
                    End If
                End If
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Decodes an in-memory byte array into the text box through a read-only MemoryStream, so the
    ''' file is not read again.
    ''' </summary>
    Private Sub ReadTextStream(ByVal bs As Byte(), ByVal en As Text.Encoding)
        Using MS As New MemoryStream(bs, False)
            Using SR As New StreamReader(MS, en)
                TextBox.Text = SR.ReadToEnd
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Resets every encoding button to the idle colour, then highlights the one named by tn; any
    ''' other name, such as "None", leaves all of them idle.
    ''' </summary>
    Private Sub MojiCodeTabColorSet(ByVal tn As String)

        Bt_UTF.BackColor = Color.LightYellow
        Bt_JIS.BackColor = Color.LightYellow
        Bt_SJIS.BackColor = Color.LightYellow
        Bt_EUC.BackColor = Color.LightYellow
        Bt_Html.BackColor = Color.LightYellow
        Select Case tn
            Case "UTF8"
                Bt_UTF.BackColor = Color.MistyRose
            Case "JIS"
                Bt_JIS.BackColor = Color.MistyRose
            Case "SJIS"
                Bt_SJIS.BackColor = Color.MistyRose
            Case "EUC"
                Bt_EUC.BackColor = Color.MistyRose
            Case "HTML"
                Bt_Html.BackColor = Color.MistyRose
        End Select
    End Sub

#End Region

#Region "Save"

    '// Save //

    ''' <summary>
    ''' ファイルの保存確認
    ''' </summary>
    Private Sub CheckTextBoxChanged()
        ' Runs only when a file is selected and either the content or the file-name box has been
        ' edited.
        If xTarget.File = "" OrElse (TextBox.Modified = False AndAlso TextBoxFN.Modified = False) Then Exit Sub

        ' While the file is missing, for example on a disconnected network drive, the user is
        ' asked to retry; answering No attempts SaveText, and a failed save leaves the method
        ' without checking the name.
        Do Until File.Exists(xTarget.File)
            If MessageBox.Show(xTarget.File & " が見つかりません！" & vbLf & vbLf &
                                "ネットワークドライブの場合はLAN接続を確認してください。" & vbLf & vbLf &
                                "リトライしますか？",
                                        "変更を保存", MessageBoxButtons.YesNo,
                                        MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                If SaveText() = False Then Exit Sub
                Exit Do
            End If
        Loop

        If TextBox.Modified Then
            Dim bc As Boolean
            ' Read-only content is never written back, even if it was modified.
            If xReadOnly = True Then
                bc = False
            Else
                ' Uses the same editable list as ReadTextFile; other types are overwritten only
                ' after explicit confirmation.
                Select Case xTarget.ExtLow
                    Case "", ".txt", ".htm", ".html", ".🔐"
                        bc = True
                    Case Else
                        If MessageBox.Show("ファイルが変更されています。" & vbLf & xTarget.Name & " を上書きしますか？",
                                    "テキストファイルでない可能性", MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            bc = True
                        Else
                            bc = False
                        End If
                End Select
            End If
            If bc = True Then
                Call SaveTextKeepTime()
            End If
        End If
        ' The file-name check runs whether or not the content was saved.
        CheckFileNameChanged()
    End Sub

    ''' <summary>
    ''' ファイルの保存 （編集時刻を保存）
    ''' </summary>
    Private Sub SaveTextKeepTime()
        ' Saves while keeping the previous last-write time; the time is read before writing and
        ' restored only when SaveText reports success.
        Try
            Dim k As DateTime = File.GetLastWriteTime(xTarget.File)
            If SaveText() Then System.IO.File.SetLastWriteTime(xTarget.File, k)
        Catch ex As IO.IOException '万一エラーが起こった時に備えた対策
            ' An IOException from either timestamp call or from the save shows the error and
            ' copies the edited text to the clipboard so the edits are not lost.
            SaveTextError()
        End Try
    End Sub

    ''' <summary>
    ''' Tells the user the save failed and copies the whole text box content to the clipboard
    ''' through ClipText.
    ''' </summary>
    Private Sub SaveTextError()
        MessageBox.Show("ファイルを保存できませんでした！" & vbLf &
                        "編集内容はクリップボードにコピーしました。", "やばいですね☆",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Call ClipText(TextBox.Text)
    End Sub

#End Region

End Class
End Namespace
