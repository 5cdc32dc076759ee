Imports System.Reflection
Imports Jalviria

''' <summary>
''' The notebook's file operations, on a main window of their own whose BOX 1 and BOX 2 are fresh folders.
''' </summary>
Public Class BoxTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own DTM window, and Dispose below closes it, so file lists and selections
    ''' never carry over between tests.
    ''' </summary>
    Private ReadOnly Main As New DTM
    ''' <summary>
    ''' The GUID keeps every test's box folders apart, so files written by one test never appear in
    ''' another's list.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "jalviria-box-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        ' VB array bounds are inclusive, so this makes two boxes, index 0 and 1, which the file
        ' names call box0 and box1.
        Dim boxes(1) As DTM.BoxAtr
        For i As Integer = 0 To 1
            boxes(i).Path = Path.Combine(Dir, "box" & i)
            boxes(i).TopDir = boxes(i).Path
            boxes(i).Key = ""
            boxes(i).Font = Main.TextBox.Font
            boxes(i).Tab = 32
            IO.Directory.CreateDirectory(boxes(i).Path)
        Next
        ' This replaces the window's private box table with the two temp folders. If xBox is
        ' renamed, GetField returns Nothing and SetValue throws, so every test fails in its
        ' constructor.
        GetType(DTM).GetField("xBox", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Main, boxes)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' This calls a non-public instance method of DTM by name. With no extra arguments, args is an
    ''' empty array, which suits the parameterless handlers.
    ''' </summary>
    Private Function Invoke(name As String, ParamArray args() As Object) As Object
        Return GetType(DTM).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Main, args)
    End Function

    ''' <summary>
    ''' Writes a file into BOX n + 1, then clicks the box and the file in the list, as a user does.
    ''' </summary>
    Private Function Open(n As Integer, name As String, bytes() As Byte) As String
        Dim file As String = Path.Combine(Dir, "box" & n, name)
        IO.File.WriteAllBytes(file, bytes)
        ' xBoxNum picks which box BoxFileListDisp lists, so it must be set before the list is
        ' rebuilt.
        GetType(DTM).GetField("xBoxNum", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Main, n)
        Invoke("BoxFileListDisp")
        ' Selecting the name is what loads the file into the editor, as the text box checks in the
        ' tests show.
        Main.FileListBox.SelectedItem = name
        Return file
    End Function

    <Fact>
    Public Sub CopyInTheBoxAndACopyThatFails()
        ' The first copy lands beside the original with a prime added before the extension, a.txt
        ' becoming a'.txt. Then the original is deleted, and a second copy must report exactly one
        ' message box.
        Dim file As String = Open(0, "a.txt", Text.Encoding.UTF8.GetBytes("note"))
        Assert.Equal("note", Main.TextBox.Text)
        Main.複製MI.PerformClick()
        Assert.Equal("note", IO.File.ReadAllText(Path.Combine(Dir, "box0", "a'.txt")))
        ' a.txt is selected again before it is deleted, so the second copy works on a file that no
        ' longer exists.
        Main.FileListBox.SelectedItem = "a.txt"
        IO.File.Delete(file)
        Assert.Equal(1, Answered(Sub() Main.複製MI.PerformClick()))
    End Sub

    <Fact>
    Public Sub DroppedFilesAreCopiedOrMovedAndAFolderIsReported()
        Dim src As String = Path.Combine(Dir, "src")
        IO.Directory.CreateDirectory(Path.Combine(src, "folder"))
        IO.File.WriteAllText(Path.Combine(src, "a.txt"), "a")
        IO.File.WriteAllText(Path.Combine(src, "b.txt"), "b")
        Open(0, "c.txt", {})
        ' drop builds a FileDrop payload of full paths under src and hands keys to DragEventArgs
        ' as its KeyState.
        Dim drop = Sub(keys As Integer, names() As String)
                       Dim data As New DataObject(DataFormats.FileDrop, names.Select(Function(n) Path.Combine(src, n)).ToArray())
                       Invoke("FileListBox_DragDrop", Main.FileListBox, New DragEventArgs(data, keys, 0, 0, DragDropEffects.All, DragDropEffects.None))
                   End Sub
        ' KeyState 8 is the Ctrl bit: the file is copied, so the source stays.
        drop(8, {"a.txt"})
        Assert.True(IO.File.Exists(Path.Combine(src, "a.txt")))
        ' With no keys the files are moved. The folder entry raises the one message box, while
        ' b.txt is still moved out of src.
        Assert.Equal(1, Answered(Sub() drop(0, {"folder", "b.txt"})))
        Assert.False(IO.File.Exists(Path.Combine(src, "b.txt")))
        Assert.Equal({"a.txt", "b.txt", "c.txt"}, Main.FileListBox.Items.Cast(Of String).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub UnmarkedUtf16BigEndianIsReadAsSuch()
        ' GetBytes writes no byte-order mark, so the reader must tell UTF-16BE from the bytes
        ' alone.
        Open(0, "be.txt", Text.Encoding.BigEndianUnicode.GetBytes("2000"))
        Assert.Equal("UTF-16BE", Main.MojiCode.SelectedItem)
        Assert.Equal("2000", Main.TextBox.Text)
    End Sub

    <Fact>
    Public Sub RenamedPageTakesItsFolderAlong()
        Dim box As String = Path.Combine(Dir, "box0")
        ' Each x.png holds its folder's name, so after a rename its text shows which folder was
        ' moved.
        For Each d As String In {"a.files", "c.files", "d.files"}
            IO.Directory.CreateDirectory(Path.Combine(box, d))
            IO.File.WriteAllText(Path.Combine(box, d, "x.png"), d)
        Next
        IO.File.WriteAllText(Path.Combine(box, "c.html"), "c")
        Open(0, "a.html", {})
        ' The name box must be marked Modified before CheckFileNameChanged runs, or the handler is
        ' not expected to act.
        Dim rename = Sub(name As String)
                         Main.TextBoxFN.Text = name
                         Main.TextBoxFN.Modified = True
                         Invoke("CheckFileNameChanged")
                     End Sub
        rename("b.html")
        Assert.True(IO.File.Exists(Path.Combine(box, "b.html")))
        ' a.html became b.html, and its a.files folder became b.files with its contents.
        Assert.Equal("a.files", IO.File.ReadAllText(Path.Combine(box, "b.files", "x.png")))
        ' d.files is in the way of c.files: the page is renamed all the same.
        Main.FileListBox.SelectedItem = "c.html"
        ' c.html is renamed to d.html while d.files already exists. The page is renamed anyway,
        ' the name box keeps the new name, and Modified is cleared.
        rename("d.html")
        Assert.True(IO.File.Exists(Path.Combine(box, "d.html")))
        Assert.Equal("d.html", Main.TextBoxFN.Text)
        Assert.False(Main.TextBoxFN.Modified)
    End Sub
End Class
