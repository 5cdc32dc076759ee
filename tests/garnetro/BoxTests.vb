Imports System.Reflection
Imports garnetro

''' <summary>
''' The notebook's file operations, on a main window of their own whose BOX 1 and BOX 2 are fresh folders.
''' </summary>
Public Class BoxTests
    Implements IDisposable

    Private ReadOnly Main As New DTM
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "garnetro-box-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        ' `Dim boxes(1)` gives an upper bound of 1, so there are two records, box0 and box1. Each
        ' uses one folder as both Path and TopDir, has an empty Key and a Tab of 32, and borrows
        ' the window's text box font.
        Dim boxes(1) As DTM.BoxAtr
        For i As Integer = 0 To 1
            boxes(i).Path = Path.Combine(Dir, "box" & i)
            boxes(i).TopDir = boxes(i).Path
            boxes(i).Key = ""
            boxes(i).Font = Main.TextBox.Font
            boxes(i).Tab = 32
            IO.Directory.CreateDirectory(boxes(i).Path)
        Next
        ' The two records replace DTM's private xBox field. Only after that are the two watcher
        ' initialisers run.
        Field("xBox").SetValue(Main, boxes)
        Invoke("InitFileWatcher")
        Invoke("InitFileListWatcher")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' Finds a private instance field of DTM by name. An unknown name returns Nothing, and the test
    ''' then fails at SetValue.
    ''' </summary>
    Private Shared Function Field(name As String) As FieldInfo
        Return GetType(DTM).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
    End Function

    ''' <summary>
    ''' Picks the overload whose parameter types exactly match the runtime types of args. With no
    ''' args, it picks the parameterless method. A Nothing argument throws at `a.GetType()`.
    ''' </summary>
    Private Function Invoke(name As String, ParamArray args() As Object) As Object
        Dim m As MethodInfo = GetType(DTM).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic,
                                                     Nothing, args.Select(Function(a) a.GetType()).ToArray(), Nothing)
        Return m.Invoke(Main, args)
    End Function

    ''' <summary>
    ''' Writes a file into BOX n + 1, then clicks the box and the file in the list, as a user does.
    ''' </summary>
    Private Function Open(n As Integer, name As String, bytes() As Byte) As String
        ' n is zero-based, so n = 0 writes into the box0 folder.
        Dim file As String = Path.Combine(Dir, "box" & n, name)
        IO.File.WriteAllBytes(file, bytes)
        ' xBoxNum is set before BoxFileListDisp fills the list. The file name is selected only
        ' after the list is filled. The first test expects TextBox to hold the file's text after
        ' this selection.
        Field("xBoxNum").SetValue(Main, n)
        Invoke("BoxFileListDisp")
        Main.FileList.SelectedItem = name
        Return file
    End Function

    <Fact>
    Public Sub CopyInTheBoxAndACopyThatFails()
        Dim file As String = Open(0, "a.txt", Text.Encoding.UTF8.GetBytes("note"))
        Assert.Equal("note", Main.TextBox.Text)
        ' After 複製MI, the copy is expected beside the original as a'.txt, with the same content.
        Main.複製MI.PerformClick()
        Dim copy As String = Path.Combine(Dir, "box0", "a'.txt")
        Assert.Equal("note", IO.File.ReadAllText(copy))
        ' The copy's write time must be 0.5 to 1.5 ms later than the original's. For example, if
        ' the original is at t, the copy should be at t + 1 ms.
        Assert.InRange((IO.File.GetLastWriteTime(copy) - IO.File.GetLastWriteTime(file)).TotalMilliseconds, 0.5, 1.5)
        ' a.txt is reselected and then deleted on disk. The second click therefore works from a
        ' list entry whose file is gone, and no a'(2).txt may appear.
        Main.FileList.SelectedItem = "a.txt"
        IO.File.Delete(file)
        Assert.Equal(1, Answered(Sub() Main.複製MI.PerformClick()))
        Assert.False(IO.File.Exists(Path.Combine(Dir, "box0", "a'(2).txt")))
    End Sub

    <Fact>
    Public Sub DroppedFilesAreCopiedOrMovedAndAFolderIsReported()
        Dim src As String = Path.Combine(Dir, "src")
        IO.Directory.CreateDirectory(Path.Combine(src, "folder"))
        IO.File.WriteAllText(Path.Combine(src, "a.txt"), "a")
        IO.File.WriteAllText(Path.Combine(src, "b.txt"), "b")
        Open(0, "c.txt", {})
        ' Builds a FileDrop of full paths under src and calls the private drag-drop handler
        ' directly, with keys as the key state.
        Dim drop = Sub(keys As Integer, names() As String)
                       Dim data As New DataObject(DataFormats.FileDrop, names.Select(Function(n) Path.Combine(src, n)).ToArray())
                       Invoke("FileListBox_DragDrop", Main.FileList, New DragEventArgs(data, keys, 0, 0, DragDropEffects.All, DragDropEffects.None))
                   End Sub
        ' Key state 8 is the Ctrl bit. With it, a.txt must still exist in src after the drop.
        drop(8, {"a.txt"})
        Assert.True(IO.File.Exists(Path.Combine(src, "a.txt")))
        ' With no keys, b.txt must leave src. The folder entry is expected to give exactly one
        ' through Answered.
        Assert.Equal(1, Answered(Sub() drop(0, {"folder", "b.txt"})))
        Assert.False(IO.File.Exists(Path.Combine(src, "b.txt")))
        ' Sorting first means only membership is compared: a and b from the drops, and c from
        ' Open.
        Assert.Equal({"a.txt", "b.txt", "c.txt"}, Main.FileList.Items.Cast(Of String).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub UnmarkedUtf16BigEndianIsReadAsSuch()
        ' BigEndianUnicode.GetBytes writes no byte-order mark, so the encoding box must reach
        ' UTF-16BE from the bytes alone.
        Open(0, "be.txt", Text.Encoding.BigEndianUnicode.GetBytes("2000"))
        Assert.Equal("UTF-16BE", Main.MojiCodeBox.SelectedItem)
        Assert.Equal("2000", Main.TextBox.Text)
    End Sub

    <Fact>
    Public Sub BaseIsAddedToAHeadWithoutOne()
        Dim base As String = "<BASE href=""file:///" & Path.Combine(Dir, "box0") & "\"">"
        Assert.Equal("<HTML><HEAD>" & vbCrLf & base & "</HEAD>", Invoke("SetBaseUrl", "<HTML><HEAD></HEAD>"))
        ' A head that already has its own BASE is expected back unchanged.
        Dim own As String = "<HTML><HEAD>" & vbCrLf & "<BASE href=""x/"">" & vbCrLf & "</HEAD>"
        Assert.Equal(own, Invoke("SetBaseUrl", own))
    End Sub

    <Fact>
    Public Sub PunycodeHostsAreDecodedOrMarked()
        ' Three URLs: a lower-case xn-- host, the same host with an upper-case label, and one
        ' where xn-- sits before user info.
        Main.TextBox.Text = "http://xn--bcher-kva.example/ http://xn--BCHER-kva.example/ http://xn--u:p@example.com/"
        ' Runs on a pool thread and waits at most 5000 ms, so a hang fails the test instead of
        ' blocking it.
        Dim decode As Task(Of Object) = Task.Run(Function() Invoke("WebDecodeTextBox"))
        Assert.True(decode.Wait(5000))
        ' Only the first host is decoded. The other two keep their text, except that the leading x
        ' becomes upper case.
        Assert.Equal("http://bücher.example/ http://Xn--BCHER-kva.example/ http://Xn--u:p@example.com/", decode.Result)
    End Sub
End Class
