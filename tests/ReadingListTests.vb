''' <summary>
''' Tests ReadingList, which holds an ordered list of files and a current position and steps through
''' it. It can be built from a path alone, reading the entries beside it, or from a path plus an
''' explicit list. Stepping past either end stays on the last or first file.
''' </summary>
Public Class ReadingListTests

    <Fact>
    Public Sub FolderOpenedInPlaceListsItsParentsFiles()
        Dim parent As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(IO.Path.Combine(parent, "comic"))
        IO.File.WriteAllText(IO.Path.Combine(parent, "next.cbz"), "x")
        ' The path is a folder, yet the list comes from its parent, where the folder is first and
        ' next.cbz follows.
        Dim rl As New ReadingList(IO.Path.Combine(parent, "comic"))
        Assert.False(rl.HasPrevious())
        Assert.True(rl.HasNext())
        Assert.Equal(IO.Path.Combine(parent, "next.cbz"), rl.GetNextFile())

    End Sub

    <Fact>
    Public Sub SteppingStopsAtBothEnds()
        Dim rl As New ReadingList("b", New List(Of String) From {"a", "b", "c"})
        Assert.True(rl.HasPrevious() AndAlso rl.HasNext())
        Assert.Equal("c", rl.GetNextFile())
        Assert.False(rl.HasNext())
        ' At the end GetNextFile returns the last file again instead of moving or throwing.
        Assert.Equal("c", rl.GetNextFile())
        Assert.Equal("b", rl.GetPreviousFile())
        Assert.Equal("a", rl.GetPreviousFile())
        Assert.False(rl.HasPrevious())
        Assert.Equal("a", rl.GetPreviousFile())

    End Sub

    <Fact>
    Public Sub StartFileNotInTheListStartsBeforeTheFirst()
        ' "B" is not found among "a" and "b", so the position sits before index 0 and the next
        ' file is "a".
        Dim rl As New ReadingList("B", New String() {"a", "b"})
        Assert.False(rl.HasPrevious())
        Assert.Equal("a", rl.GetNextFile())

    End Sub

    <Fact>
    Public Sub IndexOutsideTheListThrows()
        Dim rl As New ReadingList("a", New List(Of String) From {"a", "b"})
        ' Indexes are checked against 0 to Count - 1, here 0 and 1.
        Assert.Equal("b", rl.getFileByIndex(1))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() rl.getFileByIndex(-1))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() rl.getFileByIndex(2))

    End Sub

End Class
