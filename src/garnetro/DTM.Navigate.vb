Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Drawing.Text
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Data.SqlTypes

Namespace garnetro
Partial Public Class DTM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks how the selected file is shown in the embedded browser and builds a page for each
    ''' kind. NavigateFile first switches the view to the browser through NavigateSetting, then
    ''' dispatches on the lowercase extension. Text formats are read into the text box, decoded by
    ''' WebDecodeTextBox and wrapped by GetSmtHtml. Encrypted HTML is shown from the decrypted text
    ''' box with a BASE tag added, while images, webp, audio, video and playlists get generated
    ''' pages and anything unlisted is navigated to directly. The generated pages start from the
    ''' shared DOCTYPE string and are written into DocumentText, and several read FitCheck to switch
    ''' between natural size and a fit-to-window layout.
    ''' </summary>
    Private Sub NavigateFile()
        NavigateSetting()
        If Me.xTarget.File = "" Then
            Me.Web.Navigate(Me.xTarget.File)
            Exit Sub
        End If

        ' xNavigate is cleared here and set to True only on the two paths that point the browser
        ' at the file itself instead of giving it generated text.
        Me.xNavigate = False
        Select Case Me.xTarget.ExtLow
            Case "", ".txt", ".text", ".md", ".smt"
                ' ReadTextFile ends by showing the text box and hiding the browser, so
                ' NavigateSetting runs again to bring the browser back in front before the page is
                ' set. With no encoding named, ReadTextFile detects it.
                ReadTextFile("")
                NavigateSetting()
                Me.Web.DocumentText = GetSmtHtml(WebDecodeTextBox())
            Case ".htm", ".html"
                ' An encrypted HTML file cannot be opened from disk, so it is decrypted into the
                ' text box and shown from there, with SetBaseUrl making its relative links resolve
                ' against the box folder.
                If Me.xTarget.Crypt Then
                    ReadTextFile("")
                    NavigateSetting()
                    Me.TextBox.Text = SetBaseUrl(Me.TextBox.Text)
                    Me.Web.DocumentText = Me.TextBox.Text
                Else
                    Me.Web.Navigate(Me.xTarget.File)
                    Me.xNavigate = True
                End If
            Case ".jpg", ".png", ".gif", ".bmp",
                ".jpeg", ".jfif"
                NavigateImage()
            Case ".webp"
                NavigateWebp()
            Case ".wav", ".wma", ".mp2", ".mp3",
                 ".aac", ".m4a", ".adts", ".flac",
                 ".aif", ".aiff", ".mid", ".midi",
                 ".ra", ".amr", ".ogg", ".wv",
                 ".weba"
                ' WMPMI picks between the object-based player page and a page with an HTML5 media
                ' element; the video case below makes the same choice.
                If Me.WMPMI.Checked Then
                    NavigateAudio()
                Else
                    NavigateMusic()
                End If
            Case ".avi", ".wmv", ".asf", ".mpg",
                 ".mpeg", ".mov", ".mp4", ".m4v",
                 ".3gp", ".m2ts", ".ts", ".vob",
                 ".iso", ".rm", ".flv", ".divx",
                 ".mkv", ".webm"
                If Me.WMPMI.Checked Then
                    NavigateVideo()
                Else
                    NavigateMovie()
                End If
            Case ".asx", ".m3u", ".wpl", ".cda",
                 ".ram"
                NavigatePlayList()
            Case Else
                ' Unlisted extensions are left to the browser to open or offer.
                Me.Web.Navigate(Me.xTarget.File)
                Me.xNavigate = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns the text box contents percent-decoded, with punycode hosts shown in Unicode, and
    ''' leaves the text box itself unchanged. Each pass takes the first URL whose host starts with
    ''' "xn--", converts that host through IdnMapping and replaces it throughout the text.
    ''' </summary>
    Private Function WebDecodeTextBox() As String
        'IDNエンコード解除によるセキュリティリスク低下
        Dim urlPtn As New Regex("(http|https|ftp)://xn--" &
                                "[^ \t!""#$%&'()\*\+\-\.,\/:;<=>?@\[\\\]^_`{|}~].+?(?=\s|$)")
        Dim idn As New System.Globalization.IdnMapping
        Dim rtStr As String =
            System.Uri.UnescapeDataString(Me.TextBox.Text)
        ' The test is case-sensitive, so a prefix rewritten as "Xn--" or "XN--" no longer counts
        ' and the loop moves on to the next one.
        While rtStr.Contains("://xn--")
            Dim url As String = urlPtn.Match(rtStr).ToString
            Try
                Dim uri As New Uri(url)
                Dim uriHost As String = uri.Host
                Dim decodeHost As String = idn.GetUnicode(uriHost)
                ' Any "xn--" left in the decoded host is upper-cased so that it is not taken for a
                ' prefix that still needs converting.
                If decodeHost.Contains("xn--") Then
                    decodeHost = decodeHost.Replace("xn--", "XN--")
                End If
                ' The replacement is ordinal and case-sensitive, so every copy of this host in the
                ' text changes, not only the one inside the matched URL.
                Dim decodeUrl As String = rtStr.Replace(uriHost, decodeHost)
                ' A host the text does not hold as parsed (capitals, or user info before it) is
                ' marked as an unconverted one is, so the loop moves on.
                If decodeUrl = rtStr Then decodeUrl = rtStr.Replace(url, url.Replace("://xn--", "://Xn--"))
                rtStr = decodeUrl
            Catch ex As Exception
                ' When nothing matches or the match will not parse, Uri throws and every remaining
                ' "://xn--" is marked at once, which ends the loop.
                rtStr = rtStr.Replace("://xn--", "://Xn--")
            End Try
        End While
        Return rtStr
    End Function

    ''' <summary>
    ''' Shows the text box contents as wrapped preformatted body text. The text is inserted as it
    ''' is, so markup in it renders, such as the DIV in the access warning. DOCTYPE is followed
    ''' directly by head content or "&lt;/HEAD&gt;" here and in the other builders, so it ends with
    ''' the head still open.
    ''' </summary>
    Private Sub NavigateBody()
        Dim html As String =
            Me.DOCTYPE & "</HEAD>" & vbCrLf &
            "<BODY style=" & Chr(34) &
            " white-space:pre-wrap;" & Chr(34) & ">" &
            Me.TextBox.Text & "</BODY>" & vbCrLf & "</HTML>"
        NavigateSetting()
        ' Set only after NavigateSetting, whose WebBrowserVisible step may go back a page and
        ' wait, so that the new document is the one that stays.
        Me.Web.DocumentText = html
    End Sub

    Private Sub NavigateWarning()
        NavigateBody()
        SetReadOnly(True)
        ' Runs after NavigateBody so that "None" replaces the "HTML" tab color that
        ' NavigateSetting applied.
        MojiCodeTabColorSet("None")
        ' Cleared before TitleDisp, so the title and later reads treat no file as selected.
        Me.xTarget.File = ""
        TitleDisp()
    End Sub

    Private Function GetSmtHtml(smt As String) As String
        ' Points times 16/12 gives pixels; for example, 12 pt gives 16 px and 9 pt gives 12 px.
        ' This value is also the root size behind every rem in the stylesheet.
        Dim fontSize As Decimal = Decimal.Parse(CStr(Me.TextBox.Font.Size)) * 16D / 12D
        ' A negative X marks the margin as not yet measured. It is measured once per box from a
        ' bold font 1.5 times the box font size, the same scale as H1, and then kept on the box.
        If Me.xBox(Me.xBoxNum).FontMargin.X < 0 Then
            Dim largeFont As New Font(
                Me.xBox(Me.xBoxNum).Font.FontFamily,
                Me.xBox(Me.xBoxNum).Font.Size * 1.5F,
                FontStyle.Bold)
            Me.xBox(Me.xBoxNum).FontMargin =
                CalcSmtMargin(largeFont, "10O%")
        End If

        Dim fontAdjV As Single = -0.5F
        Dim fontMargin As Point =
            Me.xBox(Me.xBoxNum).FontMargin
        Dim marginLeft As Integer = fontMargin.X
        Dim marginTop As Integer = fontMargin.Y

        ' Per-font vertical nudges. The "BIZ UD" test comes second, so it wins when a name matches
        ' both. At 16 px, "游" gives 3.2, "BIZ UD" gives 1, and other fonts keep -0.5.
        If Me.xBox(Me.xBoxNum).Font.Name.Contains("游") Then
            fontAdjV = CSng(fontSize) * 0.2F
        End If
        If Me.xBox(Me.xBoxNum).Font.Name.Contains("BIZ UD") Then
            fontAdjV = CSng(fontSize) * 0.0625F
        End If

        ' Half of what is left after the measured margins goes to each side. At 16 px with margin
        ' X 2 and Y 4, textMargin is (16 - 2 - 4) / 2 = 5, so with an adjustment of -0.5 the H1
        ' top padding is 8.5 px and the left padding is 7.5 px.
        Dim textMargin As Decimal =
                (fontSize - marginLeft - marginTop) / 2D
        Dim marginTopV As Single =
            CSng(marginTop + textMargin) + fontAdjV
        Dim marginLeftV As Single =
            CSng(marginLeft + textMargin) - fontAdjV
        Dim fontT As String = "normal "
        Dim fontW As String = "normal "
        If Me.TextBox.Font.Bold Then
            fontW = "bold "
        End If
        If Me.TextBox.Font.Italic Then
            fontT = "italic "
        End If
        Dim headerBG As String =
            ColorTranslator.ToHtml(Me.TextBox.BackColor)
        ' BASE points at the folder of the box at xTarget.i, so relative image and link paths in
        ' the page resolve there. The text box background color is reused for the H1 fill, the H2
        ' underline, TH and HR.
        Dim html As String =
            DOCTYPE & vbCrLf &
            "<BASE href=" & Chr(34) & "file:///" &
            Me.xBox(Me.xTarget.i).Path.Replace("\", "/") &
            "/" & Chr(34) & ">" & vbCrLf &
            "<TITLE>" &
            IO.Path.GetFileNameWithoutExtension(Me.xTarget.Name) &
            "</TITLE>" & vbCrLf &
            "<STYLE>" & vbCrLf &
            "HTML{font-size:" & fontSize & "px;}" & vbCrLf &
            "BODY{" & vbCrLf &
            "color:black;" & vbCrLf &
            "background-color:white;" & vbCrLf &
            "font:" & fontT & fontW & fontSize & "px " & Chr(34) &
            Me.TextBox.Font.Name & Chr(34) & ";" & vbCrLf &
            "line-height:1.5rem;" & vbCrLf &
            "white-space:pre-wrap;" & vbCrLf & "}" & vbCrLf &
            "H1{" & vbCrLf &
            "font-size:1.5rem;" & vbCrLf &
            "border:silver solid 1px;" & vbCrLf &
            "border-left:silver solid 1rem;" & vbCrLf &
            "padding:" & marginTopV & "px " &
            "0.75rem " & marginLeftV & "px;" & vbCrLf &
            "background:" & headerBG & ";" & vbCrLf &
            "text-shadow:3px 3px 2px #d8d8c8;" & vbCrLf & "}" & vbCrLf &
            "H2{" & vbCrLf &
            "padding:3px 0px;" & vbCrLf &
            "border-bottom:solid 0.4rem " & headerBG & ";" & vbCrLf &
            "text-shadow:3px 3px 2px #d0d0c0;" & vbCrLf & "}" & vbCrLf &
            "H3{" & vbCrLf &
            "font-size:1.25rem;" & vbCrLf &
            "text-shadow:3px 3px 2px #d0d0c0;" & vbCrLf & "}" & vbCrLf &
            "H4{" & vbCrLf &
            "font-size:1.1rem;" & vbCrLf &
            "text-shadow:3px 3px 2px #d0d0c0;" & vbCrLf & "}" & vbCrLf &
            "H5{" & vbCrLf &
            "font-size:1rem;" & vbCrLf &
            "font-weight:600;" & vbCrLf &
            "text-shadow:3px 3px 2px #d0d0c0;" & vbCrLf & "}" & vbCrLf &
            "H6{" & vbCrLf &
            "font-size:0.9rem;" & vbCrLf &
            "font-weight:500;" & vbCrLf &
            "text-shadow:3px 3px 2px #d0d0c0;" & vbCrLf & "}" & vbCrLf &
            "IMG{-ms-interpolation-mode:bicubic;}" & vbCrLf &
            "TABLE{" & vbCrLf &
            "border:1px solid;" & vbCrLf &
            "border-color:#f0f0f0 #a0a0a0 #a0a0a0 #f0f0f0;" & vbCrLf &
            "font-size:0.9375rem;" & vbCrLf &
            "line-height:1.25rem;" & vbCrLf & "}" & vbCrLf &
            "TH,TD{" & vbCrLf &
            "border:1px solid;" & vbCrLf &
            "border-color:#a0a0a0 #f0f0f0 #f0f0f0 #a0a0a0;" & vbCrLf &
            "padding:0.175rem 0.25rem 0rem;" & vbCrLf & "}" & vbCrLf &
            "TH{" & vbCrLf &
            "font-weight:" & fontW & ";" & vbCrLf &
            "background-color:" & headerBG & ";" & vbCrLf & "}" & vbCrLf &
            "UL,OL,DL{" & vbCrLf &
            "white-space:pre-line;" & vbCrLf & "}" & vbCrLf &
            "HR{" & vbCrLf &
            "height:0.2rem;" & vbCrLf &
            "background-color:" & headerBG & ";" & vbCrLf & "}" & vbCrLf &
            "</STYLE>" & vbCrLf &
            "</HEAD>" & vbCrLf &
            "<BODY>" & smt & "</BODY>" & vbCrLf & "</HTML>"
        ' Removes the CRLF right after closing headings, HR, list, item and table tags. Because
        ' BODY uses pre-wrap, those line breaks would otherwise show as extra blank lines next to
        ' the block elements.
        Return Regex.Replace(
            html,
            "(</H[1-6]>|<HR *[^>]*>|" &
            "<UL *[^>]*>|</UL>|" &
            "<OL *[^>]*>|</OL>|" &
            "<DL *[^>]*>|</DL>|" &
            "</LI>|</DT>|</DD>|</TABLE>)\r\n",
            "$1", RegexOptions.IgnoreCase)
    End Function

    Private Sub NavigateMusic()
        Dim pathNamae As String =
            Me.xTarget.File.Replace("\", "/")
        Dim html As String =
            DOCTYPE & vbCrLf &
            "<STYLE>" & vbCrLf &
            "body{margin:0;background-color:#white;}" & vbCrLf &
            "</STYLE></HEAD>" & vbCrLf &
            "<BODY>" & vbCrLf &
            "<audio src=""file:///" & pathNamae &
            """ autoplay=""autoplay"" controls=""controls""></audio>" & vbCrLf &
            "</BODY>" & vbCrLf & "</HTML>"
        Me.Web.DocumentText = html
    End Sub

    Private Sub NavigateMovie()
        Dim pathNamae As String =
            Me.xTarget.File.Replace("\", "/")
        Dim html As String =
            DOCTYPE & vbCrLf &
            "<STYLE>" & vbCrLf &
            "body{margin:0;background-color:#white;}" & vbCrLf &
            "</STYLE></HEAD>" & vbCrLf &
            "<BODY>" & vbCrLf &
            "<video src=""file:///" & pathNamae &
            """ autoplay=""autoplay"" controls=""controls"""
        If Me.FitCheck.Checked Then
            ' In fit mode, the video scales to the full browser width.
            html &= " Width = ""100%"""
        End If
        html &= "></video>" & vbCrLf &
            "</BODY>" & vbCrLf & "</HTML>"
        Me.Web.DocumentText = html
    End Sub

    ''' <summary>
    ''' Plays the file in an embedded object player. In fit mode, the object sits in a container
    ''' that starts at 480 by 320 with AutoStart off, and a script sizes the container and starts
    ''' playback.
    ''' </summary>
    Private Sub NavigateVideo()
        Dim pathNamae As String =
            Me.xTarget.File.Replace("\", "/")
        Dim html As String = DOCTYPE &
            vbCrLf &
            "<STYLE>" & vbCrLf &
            "body{-ms-overflow-style:none;margin:0;}"
        If Me.FitCheck.Checked Then
            html &= vbCrLf &
                "#MediaPlayer{" & vbCrLf &
                "width:100%;" & vbCrLf &
                "height:100%;" & vbCrLf & "}"
        End If
        html &=
            vbCrLf & "</STYLE></HEAD>" &
            vbCrLf & "<BODY>"
        If Me.FitCheck.Checked Then
            html &= vbCrLf &
                "<div id=playerContainer6 style=width:480px;height:320px;>" & vbCrLf &
                "<object id=MediaPlayer classid=CLSID:" &
                "22D6F312-B0F6-11D0-94AB-0080C74C7E95>" & vbCrLf &
                " <param name=AutoStart value=false>"
        Else
            html &= vbCrLf &
                "<object classid=CLSID:" &
                "22D6F312-B0F6-11D0-94AB-0080C74C7E95>" & vbCrLf &
                " <param name=AutoStart value=true>"
        End If
        ' PlayCount and Volume apply to both layouts.
        html &= vbCrLf &
            " <param name=Filename value=""" & pathNamae & """>" & vbCrLf &
            " <param name=PlayCount value=999>" & vbCrLf &
            " <param name=Volume value=-310>" & vbCrLf &
            "</object>"
        If Me.FitCheck.Checked Then
            ' On a play state change, once the source width is known, startPlayer stores height
            ' over width once, sizes the container and calls Play after 600 ms, at most three
            ' times. The 45 px is room for the controls. At a client width of 800 and a 640 by 360
            ' source, the aspect is 0.5625 and h is 495. If the client height is 400, the
            ' container becomes (400 - 45 - 4) / 0.5625 = 624 px wide and 396 px high.
            html &= vbCrLf &
                "</div>" & vbCrLf &
                "<script>" & vbCrLf &
                "var mp6 = document.getElementById('MediaPlayer');" & vbCrLf &
                "var pc6 = document.getElementById('playerContainer6');" & vbCrLf &
                "var plc = 0;" & vbCrLf &
                "var aspect = -1;" & vbCrLf &
                "function resizePlayer() {" & vbCrLf &
                " var h = Math.ceil(document.documentElement.clientWidth * aspect + 45);" & vbCrLf &
                " if (document.documentElement.clientHeight >= h) {" & vbCrLf &
                "   pc6.style.width = document.documentElement.clientWidth + 'px';" & vbCrLf &
                "   pc6.style.height = h + 'px';" & vbCrLf &
                " } else {" & vbCrLf &
                "   pc6.style.width = (document.documentElement.clientHeight - 45 -4) / aspect + 'px';" & vbCrLf &
                "   pc6.style.height = document.documentElement.clientHeight - 4 + 'px';" & vbCrLf &
                " }" & vbCrLf &
                "}" & vbCrLf &
                "function startPlayer() {" & vbCrLf &
                " if (aspect < 0) {" & vbCrLf &
                "  if (mp6.imageSourceWidth > 0){" & vbCrLf &
                "   aspect = mp6.imageSourceHeight / mp6.imageSourceWidth;" & vbCrLf &
                "   resizePlayer();" & vbCrLf &
                "   if (plc < 3) {" & vbCrLf &
                "    setTimeout(function(){mp6.Play();},600);" & vbCrLf &
                "    plc++;" & vbCrLf &
                "}}}}" & vbCrLf &
                "window.onresize = resizePlayer;" & vbCrLf &
                "mp6.attachEvent(""PlayStateChange"",startPlayer);" & vbCrLf &
                "</script>"
        End If
        html &= vbCrLf &
            "</BODY>" & vbCrLf & "</HTML>"
        Me.Web.DocumentText = html
    End Sub

    ''' <summary>
    ''' Shows a webp through the same object player with its controls hidden. The script pauses
    ''' playback 1 second after a play state change, so a frame stays on screen as a still image.
    ''' </summary>
    Private Sub NavigateWebp()
        Dim pathNamae As String =
            Me.xTarget.File.Replace("\", "/")
        Dim html As String = DOCTYPE &
            vbCrLf &
            "<STYLE>" & vbCrLf &
            "body{-ms-overflow-style:none;margin:0;}"
        If Me.FitCheck.Checked Then
            html &= vbCrLf &
                "#MediaPlayer{" & vbCrLf &
                "width:100%;" & vbCrLf &
                "height:100%;" & vbCrLf & "}"
        End If
        html &=
            vbCrLf & "</STYLE></HEAD>" &
            vbCrLf & "<BODY>"
        If Me.FitCheck.Checked Then
            html &= vbCrLf &
                "<div id=playerContainer6 " &
                "style=width:320px;height:480px;>"
        End If
        html &= vbCrLf &
            "<object id=MediaPlayer classid=CLSID:" &
            "22D6F312-B0F6-11D0-94AB-0080C74C7E95>" & vbCrLf &
            " <param name=Filename value=""" & pathNamae & """>" & vbCrLf &
            " <param name=ShowControls value=false>" & vbCrLf &
            "</object>"
        If Me.FitCheck.Checked Then
            html &= vbCrLf &
                "</div>"
        End If
        ' In fit mode, the container takes the window width and a height of width times aspect,
        ' with no allowance for controls. For example, 1000 px wide with a 1200 by 800 source
        ' gives a height of 667. Because aspect is set only once, only the first event with a
        ' known width pauses the player there.
        html &= vbCrLf &
            "<script>" & vbCrLf &
            "var mp6 = document.getElementById('MediaPlayer');"
        'フィットチェックの有無によるスクリプトの切り替え
        If Me.FitCheck.Checked Then
            'フィットあったほう
            html &= vbCrLf &
                "var pc6 = document.getElementById('playerContainer6');" & vbCrLf &
                "var aspect = -1;" & vbCrLf &
                "function resizePlayer() {" & vbCrLf &
                " var h = Math.ceil(document.documentElement.clientWidth * aspect);" & vbCrLf &
                " if (document.documentElement.clientHeight >= h) {" & vbCrLf &
                "   pc6.style.width = document.documentElement.clientWidth + 'px';" & vbCrLf &
                "   pc6.style.height = h + 'px';" & vbCrLf &
                " } else {" & vbCrLf &
                "   pc6.style.width = (document.documentElement.clientHeight) / aspect + 'px';" & vbCrLf &
                "   pc6.style.height = document.documentElement.clientHeight + 'px';" & vbCrLf &
                " }" & vbCrLf &
                "}" & vbCrLf &
                "function startPlayer() {" & vbCrLf &
                " if (aspect < 0) {" & vbCrLf &
                "  if (mp6.imageSourceWidth > 0){" & vbCrLf &
                "   aspect = mp6.imageSourceHeight / mp6.imageSourceWidth;" & vbCrLf &
                "   resizePlayer();" & vbCrLf &
                "   setTimeout(function(){mp6.Pause();},1000);" & vbCrLf &
                "}}}" & vbCrLf &
                "window.onresize = resizePlayer;"
        Else
            'フィットなかったほう
            html &= vbCrLf &
                "function startPlayer() {" & vbCrLf &
                "   setTimeout(function(){mp6.Pause();},1000);" & vbCrLf &
                "}"
        End If
        'ここまで
        html &= vbCrLf &
            "mp6.attachEvent(""PlayStateChange"",startPlayer);" & vbCrLf &
            "</script>" & vbCrLf &
            "</BODY>" & vbCrLf & "</HTML>"
        Me.Web.DocumentText = html
    End Sub
End Class
End Namespace
