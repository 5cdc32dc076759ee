' Reads the file chosen in xTarget into the form and shows it either as text in TextBox or as a
' generated HTML page in the Web control. Media and image files get a page built as a string and
' assigned to Web.DocumentText, while WebBrowserVisible and TextBoxVisible switch which control
' and which buttons are shown. Text files go through ReadTextFile, which branches to decryption or
' to ReadTextMojiCode and ReadText; for UTF-8 or unnamed encodings ReadTextUTF guesses the
' encoding from the raw bytes and sets MojiCodeBox to match. After a successful read ReadTextFile
' stores the loaded text in xRewText and clears TextBox.Modified. AvTagInsert and SetBaseUrl
' support HTML editing by inserting media tags and a BASE element that points at the current box
' folder.
Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Drawing

Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

#Region "HTML用テキスト"
    'XHTML1.0 Transitional
    '<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
    'HTML4.01 Transitional
    '<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.01 Transitional//EN" "http://www.w3.org/TR/html4/loose.dtd">
    'HTML5 
    '<!DOCTYPE html>
#End Region

#Region "指定フォルダ内のプレイリスト表示"
    ''' <summary>
    ''' Builds a page that embeds the current file in an object element chosen by class id, with
    ''' looping playback (PlayCount 999) and volume 70. FitCheck adds three parts that belong
    ''' together: the 100% CSS rule, the StretchToFit parameter and the resize script.
    ''' </summary>
    Private Sub NavigatePlayList()
        ' Backslashes become forward slashes so the Windows path can be used as the URL parameter
        ' value.
        Dim sFileName As String = xTarget.File.Replace("\", "/")
        Dim rText As String

        ' The page starts with the DOCTYPE text; STYLE follows straight after it and is closed
        ' with </HEAD> below.
        rText = DOCTYPE & vbCrLf & "<STYLE>" & vbCrLf & "body{-ms-overflow-style:none;margin:0;}"

        'フィットイン
        If FitCheck.Checked Then
            rText &= vbCrLf & "#MediaPlayer{" & vbCrLf & "width:100%;" & vbCrLf & "height:100%;" & vbCrLf & "}"
        End If
        rText &= vbCrLf & "</STYLE></HEAD>" & vbCrLf & "<BODY>" & vbCrLf &
            "<object id=MediaPlayer classid=CLSID:6BF52A52-394A-11D3-B153-00C04F79FAA6>" & vbCrLf &
            " <param name=URL value=""" & sFileName & """>" & vbCrLf &
            " <param name=AutoStart value=true>" & vbCrLf & " <param name=PlayCount value=999>" & vbCrLf &
            " <param name=Volume value=70>"

        'フィットイン
        If FitCheck.Checked = True Then
            rText &= vbCrLf & " <param name=StretchToFit value=true>"
        End If

        rText &= vbCrLf & "</object>"

        'フィットイン
        If FitCheck.Checked = True Then
            ' The script sets the player's width and height in pixels from the document's client
            ' size whenever the window loads or resizes, on top of the 100% CSS rule.
            rText &= vbCrLf & "<script>" & vbCrLf &
                "var mp7 = document.getElementById('MediaPlayer');" & vbCrLf &
                "function reSize() {" & vbCrLf &
                " mp7.style.width = document.documentElement.clientWidth + 'px';" & vbCrLf &
                " mp7.style.height = document.documentElement.clientHeight + 'px';" & vbCrLf & "}" & vbCrLf &
                "window.onresize = reSize;" & vbCrLf & "window.onload = reSize;" & vbCrLf & "</script>"
        End If
        rText &= vbCrLf & "</BODY>" & vbCrLf & "</HTML>"
        ' テキストをWebbrowserコントロールに設定
        Web.DocumentText = rText
    End Sub
#End Region

#Region "指定フォルダ内の動画・音楽の表示"
    ''' <summary>
    ''' Follows the same pattern as NavigatePlayList, with another class id, a Filename parameter
    ''' and volume -310, but has no FitCheck branch, so the fit option does not affect this page.
    ''' </summary>
    Private Sub NavigateAudio()
        Dim sFileName As String = xTarget.File.Replace("\", "/")
        Dim rText As String

        rText = DOCTYPE & vbCrLf & "<STYLE>" & vbCrLf & "body{margin:0;background-color:#white;}" & vbCrLf &
            "</STYLE></HEAD>" & vbCrLf & "<BODY>" & vbCrLf &
            "<object classid=CLSID:22D6F312-B0F6-11D0-94AB-0080C74C7E95>" & vbCrLf &
            " <param name=Filename value=""" & sFileName & """>" & vbCrLf &
            " <param name=AutoStart value=true>" & vbCrLf & " <param name=PlayCount value=999>" & vbCrLf &
            " <param name=Volume value=-310>" & vbCrLf & "</object>" & vbCrLf & "</BODY>" & vbCrLf & "</HTML>"

        ' テキストをWebbrowserコントロールに設定
        Web.DocumentText = rText
    End Sub
#End Region

#Region "指定フォルダ内の画像の表示"
    Private Sub NavigateImage()
        ' The quotes are part of the value, so it can go straight into url(...) or src=.
        Dim sFileName As String = """file:///" & xTarget.File.Replace("\", "/") & """"
        Dim rText As String

        rText = DOCTYPE & vbCrLf &
            "<STYLE>" & vbCrLf & "BODY{" & vbCrLf & "margin:0;" & vbCrLf &
            "background-Color:white;" & vbCrLf & "width:100vw;" & vbCrLf & 'IE5.5以降
            "height:100vh;" & vbCrLf & 'IE5.5以降
            "background-Size:contain;" & vbCrLf & 'CSS3 background size background-Size Safari 4.0+ Safari5Beta 3.0+ Chrome 4.0+ Opera 10.5+ IE9+ Firefox 3+ Android 2.1+ iOS 4.0+
            "background-repeat:no-repeat;" & vbCrLf
        ' With FitCheck on, the image becomes the BODY background; with background-size contain on
        ' a body of 100vw by 100vh it is scaled to fit the window without cropping. With FitCheck
        ' off, an img at natural size is added instead, so only one of the two is ever emitted.
        If FitCheck.Checked = True Then rText &= "background-Image:url(" & sFileName & ");" & vbCrLf
        rText &= "}" & vbCrLf & "</STYLE>" & vbCrLf & "</HEAD>" & vbCrLf & "<BODY>"
        If FitCheck.Checked = False Then rText &= "<img src=" & sFileName & ">"
        rText &= "</BODY>" & vbCrLf & "</HTML>"
        ' テキストをWebbrowserコントロールに設定
        Web.DocumentText = rText
    End Sub
#End Region

#Region "テキスト用 音声・動画タグ挿入"
    Private Sub AvTagInsert(ByVal html As Boolean, ByVal FileNames() As String)
        Dim pos As Integer
        Dim s As String
        Dim expectH As Integer
        Dim ratio As Double
        ' DefW is 512 and DefH is 600; they feed the height cap worked out below.
        Const DefW As Double = 512
        Const DefH As Double = 16 * 37.5

        For Each sFile In FileNames
            If Regex.IsMatch(sFile, "^" & Regex.Escape(xBox(xTarget.i).Path & "\")) Then
                s = Regex.Replace(sFile, "^" & Regex.Escape(xBox(xTarget.i).Path & "\"), "")
            Else
                s = "file:///" & sFile
            End If

            s = s.Replace("\", "/")
            ' The caret is saved because the Text assignment below resets the selection. It is
            ' then restored to just past the inserted text, so the next file lands after this one.
            pos = TextBox.SelectionStart

            If html Then

                Select Case Path.GetExtension(sFile).ToLower
                    Case ".jpg", ".png", ".gif", ".bmp", ".jpeg", ".jfif", ".ico"
                        '画像リサイズ
                        Using stream As New FileStream(sFile, FileMode.Open, FileAccess.Read), img As Image = Image.FromStream(stream)
                            ' The image is opened only to read its size, and Using closes it
                            ' again. Height cap from width/height: a ratio of 1 or more gives 512;
                            ' 0.8 gives 512 − 264×0.8 + 264 = 564.8, so 565; 0.6 gives 600 − 230.4
                            ' + 256 = 625.6, so 626; 0.5 gives 600 − 180 + 240 = 660. Taller
                            ' images therefore get a larger cap.
                            ratio = img.Width / img.Height
                            If ratio >= 1 Then
                                expectH = CInt(DefW)
                            ElseIf ratio >= 2 / 3 Then
                                expectH = CInt(DefW - (276 - 12) * ratio + 276 - 12)
                            ElseIf ratio >= 9 / 16 Then
                                expectH = CInt(DefH - 384 * ratio + 256)
                            Else
                                expectH = CInt(DefH - 360 * ratio + 240)
                            End If
                            ' A height attribute is written only when the image is taller than the
                            ' cap; smaller images keep their own size.
                            If img.Height > expectH Then
                                sFile = "<img src=""" & s & """ height=" & CStr(expectH) & ">" & vbCrLf
                            Else
                                sFile = "<img src=""" & s & """>" & vbCrLf
                            End If
                        End Using
                    Case ".mp4", ".mov"
                        sFile = "<video src=""" & s & """ controls width=""100%""></video>" & vbCrLf
                    Case ".mp3", ".m4a"
                        sFile = "<audio src=""" & s & """ controls></audio>" & vbCrLf
                    Case Else
                        ' Unlike the tags, this line uses the original path sFile, not the
                        ' relative s.
                        sFile = "file://" & sFile & vbCrLf
                End Select
            Else
                sFile = "file://" & sFile & vbCrLf
            End If

            TextBox.Text = TextBox.Text.Insert(TextBox.SelectionStart, sFile)
            TextBox.SelectionStart = pos + sFile.Length
        Next

        ' ScrollNowPos runs once after all the files are inserted.
        ScrollNowPos()

        ' Marks the insertion as an unsaved edit.
        TextBox.Modified = True
    End Sub
#End Region

#Region "BaseUrl挿入"
    Private Function SetBaseUrl(ByVal s As String) As String
        Dim BASE As String = "<HEAD>" & vbCrLf & "<BASE href=""file:///" & xBox(xTarget.i).Path & "\"">"

        ' Searches case-insensitively and across lines for a BASE tag between <HEAD> and a later
        ' </HEAD>. Only when none is found is every <HEAD>, in any case, replaced with the
        ' uppercase tag plus BASE.
        If Not Regex.IsMatch(s, "(?<=<HEAD>).*?<BASE .*?>(?=.*?</HEAD>)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
            s = Regex.Replace(s, "<HEAD>", BASE, RegexOptions.IgnoreCase)
        End If

        Return s

    End Function
#End Region

#Region "ナビゲート設定,テキストボックス読み取り禁止"
    ''' <summary>
    ''' Readies the form for HTML display: Web is shown, the tab is set to HTML, the text is
    ''' read-only and MojiCodeBox has no selection.
    ''' </summary>
    Private Sub NavigateSetting()
        WebBrowserVisible()
        MojiCodeTabColorSet("HTML")
        SetReadOnly(True)
        MojiCodeBox.SelectedIndex = -1
    End Sub
#End Region

#Region "指定ファイルなし表示"
    Private Sub NoTargetFileDisp()
        TitleDisp()
        NavigateFile()
        MojiCodeTabColorSet("None")
        SetReadOnly(True)
    End Sub
#End Region

#Region "Webbrowser表示"
    ''' <summary>
    ''' When Web is already visible it goes back and waits for completion before the caller assigns
    ''' a new page. TextBoxVisible sets these same controls the other way, so any new control must
    ''' be handled in both.
    ''' </summary>
    Private Sub WebBrowserVisible()
        If Web.Visible = True Then
            Web.GoBack()
            WaitWWWComplete()
        Else
            Web.Visible = True
        End If
        TrackBar.Visible = True
        Bt_Save.Visible = False
        FitCheck.Visible = True
        TextFN.Visible = False
        TextBox.Visible = False

        Web.BringToFront()
    End Sub
#End Region

#Region "Textbox表示"
    ''' <summary>
    ''' Hides Web only after going back and waiting; the text controls are then brought above it.
    ''' </summary>
    Private Sub TextBoxVisible()
        If Web.Visible = True Then
            Web.GoBack()
            WaitWWWComplete()
            Web.Visible = False
        End If
        TrackBar.Visible = False
        Bt_Save.Visible = True
        FitCheck.Visible = False
        TextFN.Visible = True
        TextBox.Visible = True

        TextFN.BringToFront()
        TextBox.BringToFront()
    End Sub
#End Region

#Region "テキストファイル読み取り"
    ''' <summary>
    ''' Clears xTarget.File so the empty view and the box file list are shown without a target.
    ''' </summary>
    Private Sub ReadFileNone()
        MsgBox("ファイルが見つかりません。")
        xTarget.File = ""
        NoTargetFileDisp()
        BoxFileListDisp()
    End Sub
    ''' <summary>
    ''' MojiCode names the encoding passed on to ReadText. The rewind reset at the end also runs for
    ''' an empty or missing target. It does not run on the early exits for oversize files or failed
    ''' reads, so xRewText keeps its previous value there.
    ''' </summary>
    Private Sub ReadTextFile(ByVal MojiCode As String)
        If xTarget.File = "" Then
            NoTargetFileDisp()
        ElseIf Not File.Exists(xTarget.File) Then
            ReadFileNone()
        Else
            Dim Sfile As New FileInfo(xTarget.File)
            ' Files over 1,024,000,000 bytes show a warning in TextBox instead of being loaded.
            If Sfile.Length > 1024000000 Then
                TextBox.Text = "ファイルが大き過ぎるため扱えません！"
                NavigateWarning()
                Exit Sub
            End If

            ' A file is treated as encrypted when the target's Crypt flag is set or its extension
            ' is .🔐.
            If xTarget.Crypt = True OrElse xTarget.Extension = ".🔐" Then
                If Not ReadCryptText(MojiCode) Then Exit Sub
            Else
                If Not ReadTextMojiCode(MojiCode) Then Exit Sub
            End If

            TextFN.Text = xTarget.Name

            TextBoxVisible()

            ' Only the listed extensions, plus files with none, stay editable; all others are
            ' read-only.
            Select Case xTarget.ExtLow
                Case "", ".txt", ".text", ".md", ".smt", ".htm", ".html", ".🔐", ".csv", ".css", ".asx", ".m3u", ".wpl"
                    SetReadOnly(False)
                Case Else
                    SetReadOnly(True)
            End Select
        End If

        ' Sets the rewind baseline: Modified is cleared, xRewText holds the loaded text and
        ' xRewUndo is emptied.
        TextBox.Modified = False
        Bt_Rew.BackColor = MyColor.Save
        xRewText = TextBox.Text
        xRewUndo = ""
    End Sub

    ''' <summary>
    ''' Returns False when nothing usable was shown. The key is kept per box in xBox(xTarget.i).Key,
    ''' so one entry serves every file in the box until it is cleared.
    ''' </summary>
    Private Function ReadCryptText(ByVal MojiCode As String) As Boolean
        MojiCodeTabColorSet("None")
        MojiCodeBox.SelectedIndex = -1

        ' With no stored key the user is asked; if the key is still empty, a warning is shown and
        ' reading stops.
        If xBox(xTarget.i).Key = "" Then
            xBox(xTarget.i).Key = InputCryptKey()
            If xBox(xTarget.i).Key = "" Then
                TextBox.Text = "暗号鍵が必要です！"
                NavigateWarning()
                Return False
            End If
        End If

        ' The whole file is read as UTF-8. An empty file gives empty text and True without any
        ' decryption.
        Using sr As New StreamReader(xTarget.File, Encoding.UTF8)
            Dim rText As String = sr.ReadToEnd
            If rText = "" Then
                TextBox.Text = ""
            Else
                TextBox.Text = DecryptString(rText, xBox(xTarget.i).Key)

                ' xResult is read after DecryptString. A "Password Error" result clears the stored
                ' key, so the next open prompts again; Crypt boxes get an extra hint line.
                If Not xResult Then
                    If TextBox.Text = "Password Error" Then
                        System.Threading.Thread.Sleep(100)
                        TextBox.Text = "暗号鍵が間違っています。"
                        If xTarget.Crypt = True Then TextBox.Text &= vbCrLf & "BOXをクリックして正しい鍵を入力してください！"
                        xBox(xTarget.i).Key = ""
                        NavigateWarning()

                        Return False
                    Else
                        ' On other decrypt failures the file is read as plain text in the
                        ' requested encoding, and the function returns whether that read worked.
                        If Not ReadTextMojiCode(MojiCode) Then Return False
                    End If
                End If
            End If
        End Using
        Return True
    End Function


    Private Function InputCryptKey() As String
        Using F4 As New Form4
            F4.Label.Text = "暗号鍵を入力してください。"
            F4.Bt_Change.Enabled = False
            Return F4.ShowDialog
        End Using
    End Function

    ''' <summary>
    ''' Calls ReadText. After an IO or access failure it waits one second and tries once more. A
    ''' second failure shows the access warning text and returns False.
    ''' </summary>
    Private Function ReadTextMojiCode(ByVal enCode As String) As Boolean
        If Not ReadText(enCode) Then
            System.Threading.Thread.Sleep(1000)
            If Not ReadText(enCode) Then
                TextBox.Text = "ファイルへのアクセスが禁止されています！" & vbCrLf &
"<DIV style=""font:16px ＭＳ Ｐゴシック;"">" & vbCrLf &
" 　　　　　　　 　 　 　 　 　 ／ ／: / / : : / |: : : : :|／:｀ヽ " & vbCrLf &
" 　　　　　　　　　　　 　 　 　 /: ,.:/ /:: : :/::/ : : : : }: : : : : ヽ " & vbCrLf &
" 　　　 　 　 　 　 　 　 　 　 / :/ ,!: !: : :厶/ !: : : :/:: : : : : : : ',　 " & vbCrLf &
" 　　　　　　　　　　　　　 　 i／ { |: | : /: : :/|:＼/ /:: : : : : : : ', " & vbCrLf &
" 　 　 　 　 　 ,‐---―　´￣｀ヽ `!: ! /フ⌒ヽ､/:X: : :/ : : : : : ｉ　　　　こんなのってないよ…  " & vbCrLf &
" .　　　 　 　 /　　￣｀ヽ　　 　 ﾄ<|: i/O(__ツ l/l/|: : / : : : : : : ｉ､ " & vbCrLf &
" 　　　 　 　 {　　　　　　|　　　 }./|从 ﾟｏ　 　 　 ﾉ: /: :/: : : : :/　＼　　　あんまりだよ… " & vbCrLf &
" .　　　　　　 Y⌒　　　ｉ　　 /∧ .川　　　　　　 - ､| ∧: : : : :|　 ／ " & vbCrLf &
" 　 　 　 　 ／ 　 　 　 |　　 } 　.i ｀i　ﾞヽ　′　(_ツ }/: :i : :/|/l／ " & vbCrLf &
" 　 　 ＿／　　　　/　厶-=´　 ﾉ／＼　　　　　0＜} /:|::/: : : :} " & vbCrLf &
" ￣￣／　　　　　 | ./ー-ｧ-=´ .厂＼ ﾞ＞-‐i´: /|: /: :|//| : /| " & vbCrLf &
" 　 ／　　　　　　　|/　 ／// !¨　　／―|　/l :/ ﾟ｡∧: :/ .|::/ " & vbCrLf &
" . /　　　　 　 　 　 }　　∨ .i .|＿ン　 　　＼|/　　０ |/　 |/ " & vbCrLf &
" /　 　 　 　 　 　 / 　 　 　.∨＿ -―　￣ / " & vbCrLf &
" =＝＝＝==､､　/　　ｱ‐-‐ ﾞ´＼　　　　 ./ " & vbCrLf &
" 　　　　　　　ヾ/　　/ 　 　 　 　 Y　　　/" & vbCrLf &
"</DIV>"
                NavigateWarning()

                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Maps an encoding name to a reader. SJIS, JIS and EUC use code pages 932, 50222 and 51932 and
    ''' set the combo box and tab. "UTF8" runs detection without the Japanese checks, and any other
    ''' name, empty included, runs it with them.
    ''' </summary>
    Private Function ReadText(ByVal enCode As String) As Boolean
        ' Only IOException and a denied access are caught; other exceptions reach the caller.
        Try
            Select Case enCode
                Case "UTF8"
                    ReadTextUTF(False)
                Case "SJIS"
                    Using sr As New StreamReader(xTarget.File, System.Text.Encoding.GetEncoding(932))
                        TextBox.Text = sr.ReadToEnd
                    End Using
                    MojiCodeBox.SelectedItem = "Shift-JIS"
                    MojiCodeTabColorSet("SJIS")
                Case "JIS"
                    Using sr As New StreamReader(xTarget.File, System.Text.Encoding.GetEncoding(50222))
                        TextBox.Text = sr.ReadToEnd
                    End Using
                    MojiCodeBox.SelectedItem = "JIS"
                    MojiCodeTabColorSet("JIS")
                Case "EUC"
                    Using sr As New StreamReader(xTarget.File, System.Text.Encoding.GetEncoding(51932))
                        TextBox.Text = sr.ReadToEnd
                    End Using
                    MojiCodeBox.SelectedItem = "EUC-JP"
                    MojiCodeTabColorSet("EUC")
                Case Else
                    ReadTextUTF(True)
            End Select

        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Guesses the encoding of the whole file from its raw bytes, loads the text through
    ''' ReadTextStream and labels MojiCodeBox. The tests run in order: BOM, no zero byte, odd
    ''' length, UTF-32, UTF-16 by newline, by first zero, then by counting. The first match wins, so
    ''' reordering changes results.
    ''' </summary>
    Private Sub ReadTextUTF(ByVal allowJIS As Boolean)
        Dim c, CNTsp, CNTdq As Integer
        MojiCodeTabColorSet("UTF8")
        Dim b() As Byte = File.ReadAllBytes(xTarget.File)

        If ReadBomText(b) Then
            Exit Sub
        End If

        '拡張文字コードの探索
        Dim I As Integer = b.Count
        ' J is the first zero byte. With none, UTF-16 and UTF-32 are ruled out and the UTF-8,
        ' UTF-7 and Japanese checks run. When those checks settle nothing, UTF-8 stands.
        Dim J As Integer = Array.IndexOf(b, CByte(0))

        If J < 0 Then
            MojiCodeBox.SelectedItem = "UTF-8N"
            ' The text is decoded as UTF-8 first. The checks below inspect this decoded text and
            ' reread b if another encoding fits better.
            ReadTextStream(b, System.Text.Encoding.UTF8)

            ' A line ending in "-" followed by a line starting with "+", as in "a-\r\n+b", selects
            ' UTF-7.
            If Regex.IsMatch(TextBox.Text, "-\r?\n\+") Then
                MojiCodeBox.SelectedItem = "UTF-7"
                ReadTextStream(b, System.Text.Encoding.UTF7)
                Exit Sub
            End If

            If allowJIS AndAlso Regex.IsMatch(TextBox.Text, "(\x0E|\x1B(\$|\(J|\(I))") Then
                MojiCodeBox.SelectedItem = "JIS"
                ReadTextStream(b, System.Text.Encoding.GetEncoding(50222))
                MojiCodeTabColorSet("JIS")
                Exit Sub
            End If

            ' A decode with no replacement character keeps UTF-8.
            If Not TextBox.Text.Contains("�") Then
                Exit Sub
            End If

            ' If the raw bytes contain 239, 191, 189 anywhere, CNTsp is set and UTF-8 is kept. The
            ' J < I − 2 test keeps J + 2 inside the array.
            CNTsp = 0
            J = Array.IndexOf(b, CByte(239))
            Do While J >= 0
                If J < (I - 2) Then
                    If (b(J + 1) = 191) AndAlso (b(J + 2) = 189) Then
                        CNTsp = 1
                        Exit Do
                    End If
                    J = Array.IndexOf(b, CByte(239), J + 1)
                Else
                    J = -1
                End If
            Loop

            If CNTsp > 0 Then
                Exit Sub
            End If

            ' Otherwise Shift-JIS is tried. If its text shows one of ､･｣, then halfwidth katakana,
            ' then one of ､･｣ again, EUC-JP is used instead. With allowJIS False the UTF-8 text is
            ' kept.
            If allowJIS Then
                MojiCodeBox.SelectedItem = "Shift-JIS"
                ReadTextStream(b, System.Text.Encoding.GetEncoding(932))
                MojiCodeTabColorSet("SJIS")

                If Regex.IsMatch(TextBox.Text, "[､･｣][\uFF66-\uFF9d][､･｣]") Then
                    MojiCodeBox.SelectedItem = "EUC-JP"
                    ReadTextStream(b, System.Text.Encoding.GetEncoding(51932))
                    MojiCodeTabColorSet("EUC")
                End If
                Exit Sub
            End If
            Exit Sub
        End If

        '文字数が奇数の時UTF-8
        If b.Count Mod 2 = 1 Then
            ' From here on the file contains zero bytes. An odd length cannot be whole UTF-16 or
            ' UTF-32 units, so UTF-8 is chosen.
            MojiCodeBox.SelectedItem = "UTF-8N"
            ReadTextStream(b, System.Text.Encoding.UTF8)
            Exit Sub
        End If

        '改行が4の倍数ごとにある時UTF-32
        CNTdq = 0
        ' Only lengths divisible by 4 are tested. The loop scans the first 40 bytes, or fewer for
        ' short files, four at a time. Two leading zeros mean big-endian (00 00 00 41), two
        ' trailing zeros mean little-endian (41 00 00 00); other units keep scanning.
        If I Mod 4 = 0 Then
            c = 39
            If I <= c Then
                c = I - 1
            End If
            For K As Integer = 0 To c Step 4
                If (b(K) = 0) And (b(K + 1) = 0) Then
                    CNTdq = 32
                    Exit For
                ElseIf (b(K + 2) = 0) And (b(K + 3) = 0) Then
                    CNTdq = -32
                    Exit For
                End If
            Next
            If CNTdq > 0 Then
                MojiCodeBox.SelectedItem = "UTF-32BE"
                ReadTextStream(b, System.Text.Encoding.GetEncoding(12001))
                Exit Sub
            ElseIf CNTdq < 0 Then
                MojiCodeBox.SelectedItem = "UTF-32"
                ReadTextStream(b, System.Text.Encoding.UTF32)
                Exit Sub
            End If
        End If

        '改行が2の倍数ごとにある時UTF-16
        CNTdq = 0
        ' Byte 10 at an even offset followed by 0 means little-endian; at an odd offset preceded
        ' by 0 it means big-endian. For example, 41 00 0A 00 has 10 at offset 2 with 0 after it,
        ' so UTF-16 is chosen.
        J = Array.IndexOf(b, CByte(10))
        Do While J >= 0
            If (J Mod 2) = 0 Then
                If b.Count > J + 1 Then
                    If b(J + 1) = 0 Then
                        CNTdq = -16
                        Exit Do
                    End If
                End If
            ElseIf J > 0 Then
                If b(J - 1) = 0 Then
                    CNTdq = 16
                    Exit Do
                End If
            End If
            ' The search stops once J is the last byte.
            If J + 1 < I Then
                J = Array.IndexOf(b, CByte(10), J + 1)
            Else
                J = -1
            End If
        Loop

        If CNTdq > 0 Then
            MojiCodeBox.SelectedItem = "UTF-16BE"
            ReadTextStream(b, System.Text.Encoding.BigEndianUnicode)
            Exit Sub
        ElseIf CNTdq < 0 Then
            MojiCodeBox.SelectedItem = "UTF-16"
            ReadTextStream(b, System.Text.Encoding.Unicode)
            Exit Sub
        End If

        ' If no newline settled it, the first zero byte decides: an odd offset (41 00) means
        ' little-endian and an even offset above 0 means big-endian. A zero at offset 0 is left to
        ' the count below.
        J = Array.IndexOf(b, CByte(0))
        If J > 0 Then
            If (J Mod 2) = 0 Then
                MojiCodeBox.SelectedItem = "UTF-16BE"
                ReadTextStream(b, System.Text.Encoding.BigEndianUnicode)
            Else
                MojiCodeBox.SelectedItem = "UTF-16"
                ReadTextStream(b, System.Text.Encoding.Unicode)
            End If
            Exit Sub
        End If

        '0がループする時UTF-16
        CNTdq = 0
        ' Counts the byte 48 ("0") at even and odd offsets over the first 200 bytes. Because the
        ' length is even, K + 1 never passes the end. More hits at odd offsets ("0" is 00 30 in
        ' UTF-16BE) pick UTF-16BE; a tie or fewer picks UTF-16LE.
        c = 199
        If I <= c Then
            c = I - 1
        End If
        For K As Integer = 0 To c Step 2
            If b(K) = 48 Then
                CNTdq -= 1
            End If
            If b(K + 1) = 48 Then
                CNTdq += 1
            End If
        Next

        If CNTdq > 0 Then
            MojiCodeBox.SelectedItem = "UTF-16BE"
            ReadTextStream(b, System.Text.Encoding.BigEndianUnicode)
        Else
            MojiCodeBox.SelectedItem = "UTF-16"
            ReadTextStream(b, System.Text.Encoding.Unicode)
        End If
    End Sub

    ''' <summary>
    ''' Returns True after loading when the array is shorter than two bytes or starts with a
    ''' recognised BOM. False leaves the guessing to ReadTextUTF.
    ''' </summary>
    Private Function ReadBomText(ByRef bs() As Byte) As Boolean
        Dim bom As Integer = bs.Count
        Select Case bom
            ' Empty and one-byte files are read as UTF-8.
            Case Is < 2 'UTF-8
                MojiCodeBox.SelectedItem = "UTF-8"
                ReadTextStream(bs, System.Text.Encoding.UTF8)
                Return True
            ' A two-byte file holding only a UTF-16 BOM gives empty text; any other two bytes
            ' return False.
            Case 2
                'UTF-16-LE/FF-FE
                'UTF-16-BE/FE-FF
                If (bs(0) = 255) AndAlso (bs(1) = 254) Then
                    MojiCodeBox.SelectedItem = "UTF-16"
                    TextBox.Text = ""
                    Return True
                End If
                If (bs(0) = 254) AndAlso (bs(1) = 255) Then
                    MojiCodeBox.SelectedItem = "UTF-16BE"
                    TextBox.Text = ""
                    Return True
                End If
            ' Exactly three bytes that form the UTF-8 BOM give empty text.
            Case 3
                'UTF-8/0xEFBBBF/EF-BB-BF ヘッダーあり
                If (bs(0) = 239) AndAlso (bs(1) = 187) AndAlso (bs(2) = 191) Then
                    MojiCodeBox.SelectedItem = "UTF-8"
                    TextBox.Text = ""
                    Return True
                End If
            Case Else
                'BOM検出
                Dim flag As Boolean = True
                ' Four or more bytes: for FF FE, the next two bytes tell UTF-32 from UTF-16.
                If (bs(0) = 239) AndAlso (bs(1) = 187) AndAlso (bs(2) = 191) Then
                    'UTF-8/0xEFBBBF/EF-BB-BF
                    MojiCodeBox.SelectedItem = "UTF-8"
                ElseIf (bs(0) = 255) AndAlso (bs(1) = 254) Then
                    'UTF-16-LE/FF-FE
                    'UTF-32-LE/FF-FE-00-00
                    If (bs(2) = 0) AndAlso (bs(3) = 0) Then
                        MojiCodeBox.SelectedItem = "UTF-32"
                    Else
                        MojiCodeBox.SelectedItem = "UTF-16"
                    End If
                ElseIf (bs(0) = 254) AndAlso (bs(1) = 255) Then
                    'UTF-16-BE/FE-FF
                    MojiCodeBox.SelectedItem = "UTF-16BE"
                ElseIf (bs(0) = 0) AndAlso (bs(1) = 0) AndAlso (bs(2) = 254) AndAlso (bs(3) = 255) Then
                    'UTF-32-BE/00-00-FE-FF
                    MojiCodeBox.SelectedItem = "UTF-32BE"
                Else
                    flag = False
                End If
                ' For every BOM matched above, ReadTextStream receives Encoding.UTF8; only the
                ' MojiCodeBox label differs.
                If flag Then
                    ReadTextStream(bs, System.Text.Encoding.UTF8)
                    Return True
                End If

                If (bs(0) = 43) AndAlso (bs(1) = 47) AndAlso (bs(2) = 118) Then
                    If (bs(3) = 56) OrElse (bs(3) = 57) OrElse (bs(3) = 43) OrElse (bs(3) = 47) Then
                        'UTF-7/0x2B2F7638/2B-2F-76-38
                        'UTF-7/0x2B2F7639/2B-2F-76-39
                        'UTF-7/0x2B2F762B/2B-2F-76-2B
                        'UTF-7/0x2B2F762F/2B-2F-76-2F
                        MojiCodeBox.SelectedItem = "UTF-7"
                        ReadTextStream(bs, System.Text.Encoding.UTF7)
                        Return True
                    End If
                End If
        End Select
        ' Reached for two- or three-byte files without a BOM and for longer files without any of
        ' these signatures.
        Return False
    End Function

#End Region


End Class
End Namespace
