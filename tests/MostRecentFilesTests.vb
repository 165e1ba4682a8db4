''' <summary>
''' Tests MostRecentFiles: appending a closed comic records its name and page, a repeated path is
''' ignored, and MaxCount drops the oldest entry while raising CollectionChanged for the menu bound
''' to it.
''' </summary>
Public Class MostRecentFilesTests

    <Fact>
    Public Sub ClosedComicIsAppendedWithItsPage()
        Dim recent As New MostRecentFiles
        recent.Append(New MostRecentFile("/comics/One.cbz", False, 7))
        Assert.Equal("One.cbz", recent(0).Name)
        Assert.Equal(7, recent(0).PageNumber)

    End Sub

    <Fact>
    Public Sub DuplicateIsIgnoredAndKeepsItsOldPage()
        Dim recent As New MostRecentFiles
        recent.Append(New MostRecentFile("/comics/One.cbz", False, 7))
        ' The same path in other letter case counts as a duplicate, so page 9 is never stored.
        recent.Append(New MostRecentFile("/COMICS/one.cbz", False, 9))
        Assert.Single(recent)
        Assert.Equal(7, recent(0).PageNumber)

    End Sub

    <Fact>
    Public Sub OldestIsDroppedAtMaxCountAndViewsAreTold()
        Dim recent As New MostRecentFiles With {.MaxCount = 2}
        Dim changes As Integer = 0
        AddHandler recent.CollectionChanged, Sub(sender, e) changes += 1
        For Each name As String In {"a", "b", "c"}
            recent.Append(New MostRecentFile(name, False))
        Next
        Assert.Equal({"b", "c"}, recent.Select(Function(r) r.FilePath))
        ' Four notifications: one for each of the three appends and one more when a is dropped.
        Assert.Equal(4, changes)

    End Sub

End Class
