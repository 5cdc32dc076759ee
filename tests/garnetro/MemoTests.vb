Imports System.Globalization
Imports System.Reflection
Imports garnetro

''' <summary>
''' The sticky-note operations, run on the program's default DTM (the one Form2 and Form3 reach) with a
''' fresh memo folder for each test.
''' </summary>
Public Class MemoTests
    ''' <summary>
    ''' The program's default DTM is shared by every test here, so its memo state carries over.
    ''' Restart in the constructor is what resets it.
    ''' </summary>
    Private ReadOnly Dtm As DTM = Global.My.MyProject.Forms.DTM
    ''' <summary>
    ''' The GUID in "N" format makes a new folder for each test instance.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "garnetro-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(Dir)
        ' The folder is empty here, so after Restart the tests start with xMemo.Max at 0.
        Restart()
    End Sub

    ''' <summary>
    ''' Closes the memo windows and reads the memo file again, as a new start does.
    ''' </summary>
    Private Sub Restart(Optional plane As Integer = 0)
        ' Closes the forms in slots 0 to Max - 1 before DirPath and Plane change and the memo file
        ' is read again.
        For k As Integer = 0 To Dtm.xMemo.Max - 1
            Dtm.xMemoForm(k).Close()
        Next
        Dtm.xMemo.DirPath = Dir
        Dtm.xMemo.Plane = plane
        Invoke("MemoLoad")
        Invoke("MemoRead", New SizeF(96, 96))
    End Sub

    Private Function Invoke(name As String, ParamArray args() As Object) As Object
        ' Unlike the helper in BoxTests, this one also matches public methods. The overload is
        ' still chosen by the exact runtime types of args.
        Dim m As MethodInfo = GetType(DTM).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
                                                     Nothing, args.Select(Function(a) a.GetType()).ToArray(), Nothing)
        Return m.Invoke(Dtm, args)
    End Function

    ''' <summary>
    ''' Tray menu 新規作成: the editor opens, the text is typed and OK is pressed.
    ''' </summary>
    Private Function NewMemo(text As String) As Integer
        Dtm.NewStick()
        ' The new memo is in the last slot, Max - 1. Its text goes into its editor form fm3 before
        ' OK is pressed.
        Dim i As Integer = Dtm.xMemo.Max - 1
        Dtm.xMemoAtr(i).fm3.TextBox.Text = text
        Dtm.xMemoAtr(i).fm3.Bt_OK.PerformClick()
        Return i
    End Function

    Private Function MemoFile() As String
        ' The tests read the memo file garnetro in the memo folder, and they copy it to garnetro1
        ' to make a second set.
        Return File.ReadAllText(Path.Combine(Dir, "garnetro"))
    End Function

    ''' <summary>
    ''' A point on the label in line n of a memo.
    ''' </summary>
    Private Function OnLine(n As Integer) As Point
        ' Lines are xCheckboxSize.Height apart, and the y is set one pixel inside line n. For
        ' example, a height of 20 and n = 1 give y = 21.
        Return New Point(1, Dtm.xCheckboxSize.Height * n + 1)
    End Function

    <Fact>
    Public Sub NewMemoIsShownAndSaved()
        Dim i As Integer = NewMemo("Hello" & vbCrLf & "World")
        Assert.Equal(1, Dtm.xMemo.Max)
        Assert.Equal("Hello" & vbCrLf & "World", Dtm.xMemoForm(i).Label.Text)
        Assert.False(Dtm.xMemoAtr(i).Edit)
        Assert.NotEqual("", Dtm.xMemoAtr(i).CreateTime)
        ' In the file, the memo's own CrLf is written as the four characters \r\n, and a real CrLf
        ' ends the text.
        Assert.Contains("Hello\r\nWorld" & vbCrLf, MemoFile())
    End Sub

    <Fact>
    Public Sub CancelledNewMemoIsRemoved()
        Dtm.NewStick()
        Assert.Equal(1, Dtm.xMemo.Max)
        ' Closing the editor of a new memo without OK removes it, and Max drops from 1 to 0.
        Dtm.xMemoAtr(0).fm3.Close()
        Assert.Equal(0, Dtm.xMemo.Max)
    End Sub

    <Fact>
    Public Sub EditChangesTextAndColour()
        Dim i As Integer = NewMemo("old")
        Dtm.EditStick(i)
        Dim f3 = Dtm.xMemoAtr(i).fm3
        Assert.Equal("old", f3.TextBox.Text)
        ' ColorSel index 5 is expected to give xColor.Orange, which the file records as
        ' 255,216,149.
        f3.ColorSel.SelectedIndex = 5
        f3.TextBox.Text = "new"
        f3.Bt_OK.PerformClick()
        Assert.Equal(Dtm.xColor.Orange, Dtm.xMemoAtr(i).Color)
        Assert.Equal("new", Dtm.xMemoForm(i).Label.Text)
        Assert.Contains(",255,216,149,", MemoFile())
        Assert.DoesNotContain("old", MemoFile())
    End Sub

    <Fact>
    Public Sub DuplicateAddsACopy()
        Dim i As Integer = NewMemo("twin")
        Dtm.DuplicateStick(i)
        Assert.Equal(2, Dtm.xMemo.Max)
        Assert.Equal("twin", Dtm.xMemoForm(1).Label.Text)
        ' Splitting on CrLf + twin + CrLf gives one more piece than there are records with that
        ' text, so 2 records must be saved.
        Assert.Equal(2, MemoFile().Split({vbCrLf & "twin" & vbCrLf}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub DeleteShiftsTheOthersDown()
        NewMemo("first")
        NewMemo("second")
        ' After slot 0 is deleted, second moves to slot 0 and its window title is expected to read
        ' Memo 1.
        Dtm.DelStick(0)
        Assert.Equal(1, Dtm.xMemo.Max)
        Assert.Equal("second", Dtm.xMemoAtr(0).Text)
        Assert.Equal("Memo 1", Dtm.xMemoForm(0).Text)
        Assert.DoesNotContain("first", MemoFile())
    End Sub

    <Fact>
    Public Sub MemosComeBackAfterARestart()
        Dim i As Integer = NewMemo("keep")
        ' The location must survive the save and the reload done by Restart.
        Dim where As Point = Dtm.xMemoForm(i).Location
        Restart()
        Assert.Equal(1, Dtm.xMemo.Max)
        Assert.Equal("keep", Dtm.xMemoForm(0).Label.Text)
        Assert.Equal(where, Dtm.xMemoForm(0).Location)
    End Sub

    <Fact>
    Public Sub CheckboxClickCyclesTheMarkOnThatLine()
        Dim i As Integer = NewMemo("☐one" & vbCrLf & "☐two" & vbCrLf & "three")
        Assert.True(Dtm.MemoCheckbox(i, OnLine(1)))
        Assert.Equal("☐one" & vbCrLf & "☑two" & vbCrLf & "three", Dtm.xMemoAtr(i).Text)
        Assert.True(Dtm.MemoCheckbox(i, OnLine(1)))
        Assert.StartsWith("☒two", Dtm.xMemoAtr(i).Text.Split({vbCrLf}, StringSplitOptions.None)(1))
        Assert.True(Dtm.MemoCheckbox(i, OnLine(1)))
        Assert.False(Dtm.MemoCheckbox(i, OnLine(2)))
        Assert.False(Dtm.MemoCheckbox(i, OnLine(5)))
        Assert.Contains("☐one\r\n☐two\r\nthree", MemoFile())
        Dtm.MemoCheckbox(i, OnLine(0))
        Dtm.MemoCheckBoxClear(i)
        Assert.StartsWith("☐one", Dtm.xMemoAtr(i).Text)
    End Sub

    <Fact>
    Public Sub DateTokensAreFilledInAndRefreshed()
        Dim nw As DateTime = DateTime.Now
        ' The date is written in yy/M/d with the invariant culture, three days ahead. It is
        ' expected to render as あと3日 beside $DATE$'s full date. The timer is then expected to run
        ' at intervals longer than 1 s.
        Dim i As Integer = NewMemo("$DATE$" & vbCrLf &
                                   "$X-Day=" & nw.AddDays(3).ToString("yy/M/d", CultureInfo.InvariantCulture) & "$")
        Assert.Equal(nw.ToString("yyyy年M月d日(ddd)") & vbCrLf & "あと3日", Dtm.xMemoForm(i).Label.Text)
        Assert.True(Dtm.xMemoForm(i).UpdateTimer.Enabled)
        Assert.True(Dtm.xMemoForm(i).UpdateTimer.Interval > 1000)

        ' A target 30 minutes away, given with H:mm, shows minutes and seconds and ticks every
        ' 1000 ms. Both 29 and 30 are accepted because time passes before the render.
        Dim soon As String = nw.AddMinutes(30).ToString("yy/M/d H:mm", CultureInfo.InvariantCulture)
        Dim j As Integer = NewMemo("$X-Day=" & soon & "$" & vbCrLf & "$time-0130$")
        Dim lines() As String = Dtm.xMemoForm(j).Label.Text.Split({vbCrLf}, StringSplitOptions.None)
        Assert.Matches("^あと(29|30)分\d+秒$", lines(0))
        ' $time-0130$ is expected to show UTC minus 1 h 30 min as H:mm.
        Assert.Equal(DateTime.UtcNow.AddMinutes(-90).ToString("H:mm"), lines(1))
        Assert.Equal(1000, Dtm.xMemoForm(j).UpdateTimer.Interval)

        ' A date that cannot be read stays as literal text, and no timer may be running.
        Dim k As Integer = NewMemo("$X-Day=not a date$")
        Assert.Equal("$X-Day=not a date$", Dtm.xMemoForm(k).Label.Text)
        Assert.False(Dtm.xMemoForm(k).UpdateTimer IsNot Nothing AndAlso Dtm.xMemoForm(k).UpdateTimer.Enabled)
    End Sub

    <Fact>
    Public Sub CopyFromALineStopsAtEnd()
        Dim i As Integer = NewMemo("a" & vbCrLf & "b" & vbCrLf & "c" & vbCrLf & "__END__" & vbCrLf & "d")
        Dtm.CopyToClipboard(i, OnLine(1), True)
        Assert.Equal("b" & vbCrLf & "c", Clipboard.GetText())
        Dtm.CopyToClipboard(i, OnLine(4), False)
        Assert.Equal("d", Clipboard.GetText())
        ' The integer overload with 2 is expected to give the first two lines, a and b.
        Dtm.CopyToClipboard(i, 2, False)
        Assert.Equal("a" & vbCrLf & "b", Clipboard.GetText())
    End Sub

    ''' <summary>
    ''' A 40 x 20 PNG in the memo folder.
    ''' </summary>
    Private Function Picture() As String
        Dim png As String = Path.Combine(Dir, "pic.png")
        ' The Using block disposes the 40 x 20 bitmap once the PNG is written.
        Using bm As New Bitmap(40, 20)
            bm.Save(png, Imaging.ImageFormat.Png)
        End Using
        Return png
    End Function

    <Fact>
    Public Sub DroppedPictureIsShownSavedAndRemoved()
        Dim png As String = Picture()
        Dim i As Integer = NewMemo("pic")
        Dtm.SetPicture(i, png)
        Assert.True(Dtm.xMemoAtr(i).ImgFlg)
        ' After SetPicture, the record holds ,100,1, and the picture path on the line before the
        ' memo text.
        Assert.Contains(",100,1,", MemoFile())
        Assert.Contains(png & vbCrLf & "pic", MemoFile())
        ' Giving the memo file itself, which is not an image, keeps the picture already set and
        ' its record.
        Dtm.SetPicture(i, Path.Combine(Dir, "garnetro"))
        Assert.True(Dtm.xMemoAtr(i).ImgFlg)
        Assert.Contains(png & vbCrLf & "pic", MemoFile())
        Dtm.DelPicture(i)
        Assert.False(Dtm.xMemoAtr(i).ImgFlg)
        Assert.DoesNotContain(png, MemoFile())

        ' With no picture set, the same non-image leaves ImgFlg False and Zoom at 0.
        Dtm.SetPicture(i, Path.Combine(Dir, "garnetro"))
        Assert.False(Dtm.xMemoAtr(i).ImgFlg)
        Assert.Equal(0.0F, Dtm.xMemoAtr(i).Zoom)
    End Sub

    <Fact>
    Public Sub MissingPictureKeepsItsRecord()
        NewMemo("gone")
        Dim gone As String = Path.Combine(Dir, "gone.png")
        ' The record's ,0,1,1 ending becomes ,50,1,1, followed by a line with the path of a file
        ' that does not exist. The file is then reloaded.
        File.WriteAllText(Path.Combine(Dir, "garnetro"), MemoFile().Replace(",0,1,1" & vbCrLf, ",50,1,1" & vbCrLf & gone & vbCrLf))
        Restart()
        Assert.False(Dtm.xMemoAtr(0).ImgFlg)
        Assert.Equal("gone", Dtm.xMemoForm(0).Label.Text)
        ' The picture cannot be shown, but MemoSave writes the ,50,1,1 fields and the path back,
        ' so the record is kept.
        Dtm.MemoSave()
        Assert.Contains(",50,1,1" & vbCrLf & gone & vbCrLf & "gone", MemoFile())
    End Sub

    <Fact>
    Public Sub BoxButtonsFillTheScreenWidth()
        ' A DTM of its own is used here, so the buttons made do not touch the shared instance.
        Using d As New DTM
            Dim w As Integer = d.BOX00.Width
            GetType(DTM).GetMethod("MakeBoxButton", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, Nothing)
            ' Buttons of BOX00's width must cover the screen width, rounded up. For example, 1920
            ' / 100 = 19.2 gives 20 buttons.
            Dim n As Integer = CInt(Math.Ceiling(Screen.FromControl(d).Bounds.Width / w))
            Dim boxes = d.Controls.OfType(Of Button).Where(Function(b) b.Name.StartsWith("BOX")).ToList()
            Assert.Equal(n, boxes.Count)
            Assert.Equal("BOX 02", boxes(1).Text)
            ' The second button sits one button width from the left, so the buttons are laid side
            ' by side.
            Assert.Equal(w, boxes(1).Left)
            ' 移動MI is expected to get one drop-down item per button.
            Assert.Equal(n, d.移動MI.DropDownItems.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ColoursConvertOnTheDegreeAnd255Scale()
        ' Hue is in degrees, and S and V run from 0 to 255. -120 must give blue, like 240. 480
        ' must give green, like 120, even with S at 300.
        Assert.Equal(Color.FromArgb(255, 0, 0), Dtm.HSVtoRGB(0, 255, 255))
        Assert.Equal(Color.FromArgb(0, 0, 255), Dtm.HSVtoRGB(-120, 255, 255))
        Assert.Equal(Color.FromArgb(0, 255, 0), Dtm.HSVtoRGB(480, 300, 255))
        Dim c As Color = Color.FromArgb(255, 216, 149)
        Dim hsv As ColorHSV = Dtm.RGBtoHSV(c)
        Dim back As Color = Dtm.HSVtoRGB(hsv.H, hsv.S, hsv.V)
        ' Orange's round trip through HSV may drift, but G and B together may differ by at most 3.
        Assert.InRange(Math.Abs(CInt(back.G) - c.G) + Math.Abs(CInt(back.B) - c.B), 0, 3)
        ' PenColor gives white for Navy and Olive, and the memo font colour for Yellow.
        Assert.Equal(Color.White, Dtm.PenColor(Dtm.xColor.Navy))
        Assert.Equal(Color.White, Dtm.PenColor(Dtm.xColor.Olive))
        Assert.Equal(Dtm.xMemo.FontColor, Dtm.PenColor(Dtm.xColor.Yellow))
    End Sub
    <Fact>
    Public Sub HeadingDialogGivesALevelFromOneToSix()
        Using f As New Form9h
            f.Show()
            ' Num1 tops out at 6 and Num2 stays hidden. OK stores the chosen level, 3, in the
            ' shared DTM's xInt1.
            Assert.Equal(6D, f.Num1.Maximum)
            Assert.False(f.Num2.Visible)
            f.Num1.Value = 3
            f.Bt_OK.PerformClick()
        End Using
        Assert.Equal(3, Dtm.xInt1)
    End Sub
    ''' <summary>
    ''' The window manager minimises and restores a window in its own time.
    ''' </summary>
    Private Function Settled(f As Form, state As FormWindowState) As FormWindowState
        ' DoEvents runs until the state is reached or 5 s pass, and the state reached is returned
        ' so a timeout reports it.
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        Do While f.WindowState <> state AndAlso DateTime.Now < until
            Application.DoEvents()
        Loop
        Return f.WindowState
    End Function

    <Fact>
    Public Sub ShowDesktopMinimisesThenRestoresTheWindows()
        Using f As New Form
            f.Show()
            Dim toggle As MethodInfo = GetType(DTM).GetMethod("デスクトップ表示_Click", BindingFlags.Instance Or BindingFlags.NonPublic)
            ' The same handler is called twice: the first call must minimise the open form, and
            ' the second must restore it to Normal.
            toggle.Invoke(Dtm, {Nothing, EventArgs.Empty})
            Assert.Equal(FormWindowState.Minimized, Settled(f, FormWindowState.Minimized))
            toggle.Invoke(Dtm, {Nothing, EventArgs.Empty})
            Assert.Equal(FormWindowState.Normal, Settled(f, FormWindowState.Normal))
        End Using
    End Sub
    Private Sub Key(i As Integer, k As Keys)
        ' Calls Form2's private KeyIn as if key k had been pressed on memo i's form.
        GetType(Form2).GetMethod("KeyIn", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Dtm.xMemoForm(i), {Dtm.xMemoForm(i), New KeyEventArgs(k)})
    End Sub

    <Fact>
    Public Sub EnterInThePasswordDialogKeepsTheKeyAsOkDoes()
        ' 鍵保持MI is cleared first, so the check only passes if Enter, with CB鍵 checked, sets it.
        Dtm.鍵保持MI.Checked = False
        Using f As New Form4
            f.Show()
            f.TextBox.Text = "secret"
            f.CB鍵.Checked = True
            ' vbCr as the KeyPress character stands for the Enter key.
            GetType(Form4).GetMethod("TextBox_KeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f.TextBox, New KeyPressEventArgs(vbCr)})
        End Using
        Assert.True(Dtm.鍵保持MI.Checked)
    End Sub

    <Fact>
    Public Sub DoubleClickFlipsOnlyAMarkOnItsOwnLine()
        Using t As New TextBox With {.Text = "☐a" & vbCrLf & "plain"}
            ' "☐a" and CrLf take 4 characters, so position 7 lies inside plain and changes
            ' nothing. Position 1 follows the ☐ on the first line.
            Assert.False(Dtm.TextCheckBox(t, 7))
            Assert.Equal("☐a" & vbCrLf & "plain", t.Text)
            Assert.True(Dtm.TextCheckBox(t, 1))
            Assert.Equal("☑a" & vbCrLf & "plain", t.Text)
            ' The mark at the start of a 60001-character line must still flip from position 60000.
            t.Text = "☐" & New String("a"c, 60000)
            Assert.True(Dtm.TextCheckBox(t, 60000))
            Assert.StartsWith("☑", t.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyLineRemovalLeavesNoBlankLine()
        Dtm.NewStick()
        Dim f3 = Dtm.xMemoAtr(0).fm3
        f3.TextBox.Text = vbCrLf & vbCrLf & "a" & vbCrLf & vbCrLf & " " & vbCrLf & "b"
        ' The lines are empty, empty, a, empty, a space, and b. With CheckList item 3 checked,
        ' only a and b may remain, with no blank line between them.
        f3.CheckList.SetItemChecked(3, True)
        f3.Bt_OK.PerformClick()
        Assert.Equal("a" & vbCrLf & "b", Dtm.xMemoAtr(0).Text)
    End Sub

    <Fact>
    Public Sub MemoMovedToTheNextSetKeepsItsPlace()
        NewMemo("stay")
        ' Set 1's file starts as a copy holding stay, so the moved memo is expected in slot 1
        ' there.
        File.Copy(Path.Combine(Dir, "garnetro"), Path.Combine(Dir, "garnetro1"))
        Dim i As Integer = NewMemo("go" & vbCrLf & "far")
        Dim where As Point = Dtm.xMemoForm(i).Location
        Dtm.MoveToMemo(i, 1)
        Assert.DoesNotContain("go", MemoFile())
        ' Reloading with plane 1 reads set 1. The moved memo must keep its X position.
        Restart(1)
        Assert.Equal("go\r\nfar", Dtm.xMemoAtr(1).Text.Replace(vbCrLf, "\r\n"))
        Assert.Equal(where.X, Dtm.xMemoForm(1).Location.X)
    End Sub

    <Fact>
    Public Sub SetListCountsTheFilesInTheMemoFolder()
        NewMemo("one")
        ' With garnetro and garnetro1 present, opening メモ切替MI must list three items, the last
        ' being 2 *new.
        File.Copy(Path.Combine(Dir, "garnetro"), Path.Combine(Dir, "garnetro1"))
        GetType(DTM).GetMethod("メモ切替MI_DropDownOpening", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Dtm, {Nothing, EventArgs.Empty})
        Assert.Equal(3, Dtm.メモ切替MI.DropDownItems.Count)
        Assert.Equal("2 *new", Dtm.メモ切替MI.DropDownItems(2).Text)
    End Sub

    <Fact>
    Public Sub TaskbarMemoKeepsTickingAfterItsCloseAndGoesOnASetSwitch()
        Dim i As Integer = NewMemo("$time$")
        Dim f As Form2 = Dtm.xMemoForm(i)
        ' After ToggleTaskBar, Close must leave the form undisposed with its timer running.
        ' Switching to set 1 must then dispose it and empty the set.
        Dtm.ToggleTaskBar(i)
        f.Close()
        Assert.False(f.IsDisposed)
        Assert.True(f.UpdateTimer IsNot Nothing AndAlso f.UpdateTimer.Enabled)
        GetType(DTM).GetMethod("MemoSetSelect", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Dtm, {1})
        Assert.True(f.IsDisposed)
        Assert.Equal(0, Dtm.xMemo.Max)
    End Sub

    <Fact>
    Public Sub DeleteKeyLeavesTheNextFreeMemoInPlace()
        NewMemo("first")
        NewMemo("second")
        ' Memo 1 has Adjust off and gets a Down key. Deleting memo 0 with the Delete key must
        ' leave it in slot 0, with Locate equal to its position after Down.
        Dtm.xMemoAtr(1).Adjust = False
        Key(1, Keys.Down)
        Dim where As Point = Dtm.xMemoForm(1).Location
        Key(0, Keys.Delete)
        Assert.Equal("second", Dtm.xMemoAtr(0).Text)
        Assert.Equal(where, Dtm.xMemoAtr(0).Locate)
    End Sub

    <Fact>
    Public Sub PinchZoomLeavesAPlainWheelTurnAlone()
        Dim png As String = Picture()
        Dim i As Integer = NewMemo("pic")
        Dtm.SetPicture(i, png)
        Dtm.透明化MI.Checked = False
        Dtm.透明化MI.PerformClick()
        ' With PinchZoomMI checked, a plain wheel turn of -240 leaves Zoom at 100 and Opacity at
        ' xTransparency.Memo. Unchecked, the same turn is expected to give Zoom 90 and full
        ' opacity.
        Dtm.PinchZoomMI.Checked = True
        Wheel(i, -240)
        Assert.Equal(100.0F, Dtm.xMemoAtr(i).Zoom)
        Assert.Equal(Dtm.xTransparency.Memo, Dtm.xMemoForm(i).Opacity, 2)
        Dtm.PinchZoomMI.Checked = False
        Wheel(i, -240)
        Assert.Equal(90.0F, Dtm.xMemoAtr(i).Zoom)
        Assert.Equal(1.0, Dtm.xMemoForm(i).Opacity)
        Dtm.透明化MI.PerformClick()
    End Sub

    Private Sub Wheel(i As Integer, delta As Integer)
        Dim f As Form2 = Dtm.xMemoForm(i)
        ' Calls Form2's private wheel handler with Delta set to delta. -240 is two notches of 120.
        GetType(Form2).GetMethod("Label_MouseWheel", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {f.Label, New MouseEventArgs(MouseButtons.None, 0, 0, 0, delta)})
    End Sub

    <Fact>
    Public Sub ThisWidthTwiceKeepsTheWidth()
        Dim i As Integer = NewMemo("wide")
        Dim w As Integer = Dtm.xMemoForm(i).Label.Width
        ' The form is wider than its label, as with the border Windows draws round it.
        Dtm.xMemoForm(i).Width = w + 6
        ' Two calls in a row must keep the label at its first width, even though the form is 6
        ' pixels wider than the label.
        Dtm.ThisWidth(i)
        Dtm.ThisWidth(i)
        Assert.Equal(w, Dtm.xMemoForm(i).Label.Width)
    End Sub
End Class
