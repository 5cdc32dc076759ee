Imports Jalviria

''' <summary>
''' Jalviria's sticky-note operations through its Memo module, with a fresh memo folder for each test.
''' </summary>
Public Class MemoTests
    ''' <summary>
    ''' The default-instance DTM is shared by every test in this class. Memo's state is module-wide
    ''' too, which is why the constructor resets it.
    ''' </summary>
    Private ReadOnly Main As DTM = Global.My.MyProject.Forms.DTM
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "jalviria-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(Dir)
        ' The order here is clear the old notes, point DirPath and Plane at the fresh folder, then
        ' Load and Read, so nothing from earlier tests or real data is shown.
        Memo.ClearAll()
        Memo.xMemo.DirPath = Dir
        Memo.xMemo.Plane = 0
        Memo.Load()
        Memo.Read(New SizeF(96, 96))
    End Sub

    ''' <summary>
    ''' Restart clears the notes and reads them back from the same folder and plane without Load.
    ''' What reappears is only what was saved.
    ''' </summary>
    Private Sub Restart()
        Memo.ClearAll()
        Memo.Read(New SizeF(96, 96))
    End Sub

    ''' <summary>
    ''' Tray menu 新規作成: the editor opens, the text is typed and OK is pressed.
    ''' </summary>
    Private Function NewMemo(text As String) As Integer
        Memo.NewStick()
        ' NewStick appends, so the new note is always the last index.
        Dim i As Integer = Memo.xMemo.Max - 1
        Memo.xMemoAtr(i).fm3.TextBox.Text = text
        Memo.xMemoAtr(i).fm3.Btn_OK.PerformClick()
        Return i
    End Function

    ''' <summary>
    ''' With no name given this reads the plane-0 file. The set-move test copies it to garnetro1 and
    ''' switches to Plane 1 to read that file.
    ''' </summary>
    Private Function MemoFile(Optional name As String = "garnetro") As String
        Return File.ReadAllText(Path.Combine(Dir, name))
    End Function

    <Fact>
    Public Sub NewMemoIsShownAndSaved()
        Dim i As Integer = NewMemo("Hello" & vbCrLf & "World")
        Assert.Equal(1, Memo.xMemo.Max)
        Assert.Equal("Hello" & vbCrLf & "World", Memo.xMemoForm(i).Label.Text)
        Assert.Contains(",255,255,170,True,False,False,", MemoFile())
        ' Line breaks inside a note are saved as the literal text \r\n, so each note's text ends
        ' on a single CRLF-terminated line.
        Assert.Contains("Hello\r\nWorld" & vbCrLf, MemoFile())
    End Sub

    <Fact>
    Public Sub CancelledNewMemoIsRemoved()
        Memo.NewStick()
        ' For a note that is still new, Cancel is disabled. Closing the editor drops the note,
        ' bringing Max back to 0.
        Assert.False(Memo.xMemoAtr(0).fm3.Btn_CANCEL.Enabled)
        Memo.xMemoAtr(0).fm3.Close()
        Assert.Equal(0, Memo.xMemo.Max)
    End Sub

    <Fact>
    Public Sub EditFillsTheEditorAndSavesTextAndColour()
        Dim i As Integer = NewMemo("old")
        Memo.EditStick(i, False)
        Dim f3 = Memo.xMemoAtr(i).fm3
        Assert.Equal("old", f3.TextBox.Text)
        Assert.True(f3.CheckList.GetItemChecked(0))
        ' Index 2 of the colour list maps to xColor.Green, which is saved as 208,255,202.
        f3.ColorSel.SelectedIndex = 2
        f3.TextBox.Text = "new"
        f3.Btn_OK.PerformClick()
        Assert.Equal(Memo.xColor.Green, Memo.xMemoAtr(i).Color)
        Assert.Equal("new", Memo.xMemoForm(i).Label.Text)
        Assert.Contains(",208,255,202,", MemoFile())
    End Sub

    <Fact>
    Public Sub DuplicateAndDelete()
        NewMemo("first")
        ' The duplicate sits at index 1, after its source, and the next new note becomes index 2.
        Memo.DuplicateStick(0)
        NewMemo("third")
        Assert.Equal(3, Memo.xMemo.Max)
        Assert.Equal("first", Memo.xMemoForm(1).Label.Text)
        ' Deleting index 0 shifts the later notes down. Their window titles are renumbered as
        ' "Memo " & index + 1, so index 1 reads "Memo 2".
        Memo.DelStick(0)
        Assert.Equal(2, Memo.xMemo.Max)
        Assert.Equal("third", Memo.xMemoAtr(1).Text)
        Assert.Equal("Memo 2", Memo.xMemoForm(1).Text)
        ' Splitting on either text line and subtracting one counts how often they occur: one
        ' "first" and one "third" are left in the file.
        Assert.Equal(2, MemoFile().Split({vbCrLf & "first" & vbCrLf, vbCrLf & "third" & vbCrLf}, StringSplitOptions.None).Length - 1)
    End Sub

    <Fact>
    Public Sub MemosComeBackAfterARestart()
        Dim i As Integer = NewMemo("keep")
        Dim where As Point = Memo.xMemoForm(i).Location
        Dim j As Integer = NewMemo("☒done")
        Memo.EditStick(j, False)
        ' Check item 2 is stored as the note's TopMost attribute.
        Memo.xMemoAtr(j).fm3.CheckList.SetItemChecked(2, True)
        Memo.xMemoAtr(j).fm3.Btn_OK.PerformClick()
        Restart()
        Assert.Equal(2, Memo.xMemo.Max)
        Assert.Equal("keep", Memo.xMemoForm(0).Label.Text)
        Assert.Equal(where, Memo.xMemoForm(0).Location)
        ' Saved as 前面起動, but a memo whose check lines are all ☒ does not start in front.
        Assert.True(Memo.xMemoAtr(1).TopMost)
        Assert.False(Memo.xMemoAtr(1).Top)
    End Sub

    <Fact>
    Public Sub AlignedMemosStackAtTheRightEdge()
        NewMemo("one")
        NewMemo("two" & vbCrLf & "lines")
        ' Aligned notes start at the top-right corner of the working area and stack downward
        ' without gaps. The second note has the minimum width WdMinA.
        Dim wa As Rectangle = Screen.GetWorkingArea(Memo.xMemoForm(0))
        Assert.Equal(wa.Right, Memo.xMemoForm(0).Right)
        Assert.Equal(wa.Top, Memo.xMemoForm(0).Top)
        Assert.Equal(Memo.xMemoForm(0).Bottom, Memo.xMemoForm(1).Top)
        Assert.Equal(Memo.xMemo.WdMinA, Memo.xMemoForm(1).Width)
    End Sub

    <Fact>
    Public Sub CheckboxClickCyclesTheMarkOnThatLine()
        Dim i As Integer = NewMemo("☐one" & vbCrLf & "two")
        ' (1,1) falls in the checkbox of the first line. Three clicks bring ☐ back, so the mark
        ' has three states. One checkbox height lower hits "two", which has no mark, so Checkbox
        ' returns False.
        Dim p As New Point(1, 1)
        Assert.True(Memo.Checkbox(i, p))
        Assert.StartsWith("☑one", Memo.xMemoAtr(i).Text)
        Assert.True(Memo.Checkbox(i, p))
        Assert.True(Memo.Checkbox(i, p))
        Assert.StartsWith("☐one", Memo.xMemoAtr(i).Text)
        Assert.False(Memo.Checkbox(i, New Point(1, Memo.xCheckboxSize.Height + 1)))
        Assert.Contains("☐one\r\ntwo", MemoFile())
    End Sub

    <Fact>
    Public Sub MoveToNextMemoSetAppendsAndRemoves()
        NewMemo("stay")
        ' Plane 1 starts as a copy holding "stay". MoveToNextMemo appends "go" there and removes
        ' it from plane 0.
        File.Copy(Path.Combine(Dir, "garnetro"), Path.Combine(Dir, "garnetro1"))
        NewMemo("go")
        Memo.MoveToNextMemo(1)
        Assert.Equal(1, Memo.xMemo.Max)
        Assert.DoesNotContain("go", MemoFile())
        Memo.xMemo.Plane = 1
        Restart()
        Assert.Equal(2, Memo.xMemo.Max)
        Assert.Equal("go", Memo.xMemoAtr(1).Text)
    End Sub

    <Fact>
    Public Sub GuideLineSpansTheScreenAndCloses()
        ' The guide line takes slot 0, is as wide as Main.ScrSize, and DelAllLine frees the slot
        ' again.
        Main.AddLine(True, Color.DeepPink)
        Dim line As FormL = Memo.xLine(0).Form
        Assert.True(Memo.xLine(0).Used)
        Assert.Equal(Main.ScrSize.Width, line.Width)
        Assert.Equal(Color.DeepPink, line.PicBox.BackColor)
        Main.DelAllLine()
        Assert.False(Memo.xLine(0).Used)
    End Sub

    <Fact>
    Public Sub ViewerDoubleClickCyclesAMark()
        Using t As New TextBox With {.Text = "a" & vbLf & "☐b"}
            ' Position 2 is just after "a" and the LF, on the mark, so the mark advances. Position
            ' 3 is past it, so nothing changes and the call returns False.
            Assert.True(Main.TextBoxDoubleClick(t, 2))
            Assert.Equal("a" & vbLf & "☑b", t.Text)
            Assert.False(Main.TextBoxDoubleClick(t, 3))
        End Using
    End Sub

    <Fact>
    Public Sub TimerTakesASlotAndASaturatedColour()
        Dim t As New FormT
        t.Show()
        ' A shown FormT claims a used xTimer slot. Its colour has one component at 0 and its
        ' largest component between 190 and 230.
        Assert.Contains(Memo.xTimer, Function(s) s.Used AndAlso s.Form Is t)
        Dim c As Color = t.BackColor
        Assert.Equal(0, Math.Min(c.R, Math.Min(c.G, c.B)))
        Assert.InRange(CInt(Math.Max(c.R, Math.Max(c.G, c.B))), 190, 230)
        t.Dispose()
    End Sub
    <Fact>
    Public Sub EmptyLineRemovalLeavesNoBlankLine()
        Memo.NewStick()
        Dim f3 = Memo.xMemoAtr(0).fm3
        f3.TextBox.Text = vbCrLf & vbCrLf & "a" & vbCrLf & vbCrLf & vbCrLf & "b"
        ' Check item 3 removes empty lines: the leading ones and the runs between "a" and "b" all
        ' go.
        f3.CheckList.SetItemChecked(3, True)
        f3.Btn_OK.PerformClick()
        Assert.Equal("a" & vbCrLf & "b", Memo.xMemoAtr(0).Text)
    End Sub
    <Fact>
    Public Sub SetSwitchWithANewMemoInTheEditorLeavesBothFilesRight()
        NewMemo("keep")
        Memo.NewStick()
        ' MemoSetNext runs while a new note is still open in the editor. The plane becomes 1 with
        ' no notes shown, and Bt_Next keeps its state. The plane-0 file gains a line starting
        ' "1,96,", and no garnetro1 is written.
        Dim enabled As Boolean = Main.Bt_Next.Enabled
        GetType(DTM).GetMethod("MemoSetNext", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Main, Nothing)
        Assert.Equal(1, Memo.xMemo.Plane)
        Assert.Equal(0, Memo.xMemo.Max)
        Assert.Equal(enabled, Main.Bt_Next.Enabled)
        Assert.Contains(vbCrLf & "1,96,", MemoFile())
        Assert.False(File.Exists(Path.Combine(Dir, "garnetro1")))
    End Sub

    <Fact>
    Public Sub MemoShrinksBackAfterItsPictureIsRemoved()
        Memo.NewStick()
        Dim i As Integer = Memo.xMemo.Max - 1
        Memo.xMemoAtr(i).fm3.TextBox.Text = "pic"
        ' Item 0 is unchecked before OK. Adding a 300×200 picture widens the note, and DelPicture
        ' must restore exactly the width recorded before.
        Memo.xMemoAtr(i).fm3.CheckList.SetItemChecked(0, False)
        Memo.xMemoAtr(i).fm3.Btn_OK.PerformClick()
        Dim w As Integer = Memo.xMemoForm(i).Width
        Dim png As String = Path.Combine(Dir, "pic.png")
        Using bm As New Bitmap(300, 200)
            bm.Save(png, Imaging.ImageFormat.Png)
        End Using
        Memo.SetPicture(i, png)
        Assert.True(Memo.xMemoForm(i).Width > w)
        Memo.DelPicture(i)
        Assert.Equal(w, Memo.xMemoForm(i).Width)
    End Sub

    <Fact>
    Public Sub RemakeReplacesATaskbarMemo()
        Dim i As Integer = NewMemo("bar")
        Dim old As Form2 = Memo.xMemoForm(i)
        ' After ToggleTaskBar, ReMake disposes the note's old window and builds a new one at the
        ' same index with the same text.
        Memo.ToggleTaskBar(i)
        Memo.ReMake()
        Assert.True(old.IsDisposed)
        Assert.Equal("bar", Memo.xMemoForm(i).Label.Text)
    End Sub
End Class
