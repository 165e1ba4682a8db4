''' <summary>
''' Builds comics on disk, each in a fresh temporary folder, opens them through Comic and LoadPages,
''' and checks the detected ArchiveType and the pages that result. Zip fixtures are written with
''' SharpCompress, a small PDF is written as text, and folder fixtures are plain files. Extraction
''' tests check that pages land under TempFolder and that Dispose removes that folder, while a
''' folder opened in place keeps its files. The type is known right after construction, so the
''' signature tests skip LoadPages.
''' </summary>
Public Class ComicTests

    Private Shared Function makeFolder() As String
        ' A random name under the temp path gives each test its own folder, so tests do not share
        ' fixtures.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' A zip with pages out of order, one in a subfolder, a read-me and a file that is no page.
    ''' </summary>
    Private Shared Function makeZip(ByVal path As String) As String
        Using archive As SharpCompress.Archives.Zip.ZipArchive = SharpCompress.Archives.Zip.ZipArchive.Create()
            For Each name As String In {"02.jpg", "01.PNG", "sub/03.gif", "notes.txt", "data.xml"}
                ' Every entry holds the same three bytes; only the names matter, since the tests
                ' check order, page names and the read-me, not image content.
                archive.AddEntry(name, New IO.MemoryStream(New Byte() {1, 2, 3}), True)
            Next
            Using stream As IO.Stream = IO.File.Create(path)
                archive.SaveTo(stream, SharpCompress.Common.CompressionType.Deflate)
            End Using
        End Using
        Return path
    End Function

    Private Shared Function openComic(ByVal path As String) As Comic
        Dim c As New Comic(path)
        ' Pages come only from LoadPages, so the helper calls it right after construction.
        c.LoadPages()
        Return c
    End Function

    <Fact>
    Public Sub ArchiveIsExtractedIntoPagesInNameOrder()
        Using c As Comic = openComic(makeZip(IO.Path.Combine(makeFolder(), "archive-order.cbz")))
            Assert.Equal(ArchiveType.CBZ, c.ArchiveType)
            ' The zip lists 02, 01 then sub/03, yet pages come back 01, 02, 03: sorted by name
            ' across subfolders, extension case ignored, and data.xml is no page.
            Assert.Equal({"01", "02", "03"}, c.ComicPages.Select(Function(p) p.FileName))
            Assert.All(c.ComicPages, Sub(p) Assert.True(IO.File.Exists(p.FullPath) AndAlso p.FullPath.StartsWith(c.TempFolder)))
            ' notes.txt is not a page but is kept as the read-me.
            Assert.Equal("notes.txt", IO.Path.GetFileName(c.readMePath))
        End Using

    End Sub

    <Fact>
    Public Sub DisposeRemovesTheExtractedFiles()
        Dim c As Comic = openComic(makeZip(IO.Path.Combine(makeFolder(), "archive-dispose.cbz")))
        Assert.True(IO.File.Exists(c.ComicPages(0).FullPath))
        c.Dispose()
        Assert.False(IO.Directory.Exists(c.TempFolder))

    End Sub

    <Fact>
    Public Sub PdfPagesAreRenderedInOrder()
        Dim path As String = IO.Path.Combine(makeFolder(), "tiny.pdf")
        ' Page 3 is 20 wide by 30 high and page 4 is 40 by 30, so rendering in order gives a
        ' portrait image first and a landscape one second.
        IO.File.WriteAllText(path, "%PDF-1.4" & vbLf &
            "1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj" & vbLf &
            "2 0 obj<</Type/Pages/Kids[3 0 R 4 0 R]/Count 2>>endobj" & vbLf &
            "3 0 obj<</Type/Page/Parent 2 0 R/MediaBox[0 0 20 30]>>endobj" & vbLf &
            "4 0 obj<</Type/Page/Parent 2 0 R/MediaBox[0 0 40 30]>>endobj" & vbLf &
            "trailer<</Root 1 0 R>>" & vbLf & "%%EOF")
        Using c As Comic = openComic(path)
            Assert.Equal(ArchiveType.PDF, c.ArchiveType)
            Assert.Equal(2, c.ComicPages.Count)
            Using first As New System.Drawing.Bitmap(c.ComicPages(0).FullPath), second As New System.Drawing.Bitmap(c.ComicPages(1).FullPath)
                Assert.True(first.Height > first.Width)
                Assert.True(second.Width > second.Height)
            End Using
        End Using

    End Sub

    <Fact>
    Public Sub FolderIsReadInPlaceAndKeptOnDispose()
        Dim folder As String = makeFolder()
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "b"))
        IO.File.WriteAllText(IO.Path.Combine(folder, "b", "2.bmp"), "x")
        IO.File.WriteAllText(IO.Path.Combine(folder, "1.jpeg"), "x")
        IO.File.WriteAllText(IO.Path.Combine(folder, "thumbs.db"), "x")
        Dim c As Comic = openComic(folder)
        Assert.Equal(ArchiveType.OpenDirectory, c.ArchiveType)
        ' thumbs.db is skipped, and pages keep their own paths, the one in subfolder b coming
        ' after the top-level one.
        Assert.Equal({IO.Path.Combine(folder, "1.jpeg"), IO.Path.Combine(folder, "b", "2.bmp")}, c.ComicPages.Select(Function(p) p.FullPath))
        c.Dispose()
        ' Dispose must not delete anything from a folder that was opened in place.
        Assert.True(IO.File.Exists(IO.Path.Combine(folder, "1.jpeg")))

    End Sub

    <Fact>
    Public Sub SignatureDecidesWhenTheExtensionIsUnknown()
        ' The .dat extension gives no hint, so CBZ can only come from the file's content.
        Using c As Comic = openComic(makeZip(IO.Path.Combine(makeFolder(), "book.dat")))
            Assert.Equal(ArchiveType.CBZ, c.ArchiveType)
            Assert.Equal(3, c.ComicPages.Count)
        End Using

        Dim folder As String = makeFolder()
        IO.File.WriteAllBytes(IO.Path.Combine(folder, "rar.dat"), New Byte() {&H52, &H61, &H72, &H21, &H1A, &H7, &H0, 9})
        IO.File.WriteAllBytes(IO.Path.Combine(folder, "gz.dat"), New Byte() {&H1F, &H8B, &H8, 0})
        ' Each file holds just a few leading bytes and no pages, so only the type is checked,
        ' straight after construction.
        Using rar As New Comic(IO.Path.Combine(folder, "rar.dat")), gz As New Comic(IO.Path.Combine(folder, "gz.dat"))
            Assert.Equal(ArchiveType.CBR, rar.ArchiveType)
            Assert.Equal(ArchiveType.CBZ, gz.ArchiveType)
        End Using

    End Sub

    <Fact>
    Public Sub UnknownFileGivesNoPages()
        Dim path As String = IO.Path.Combine(makeFolder(), "letter.doc")
        IO.File.WriteAllText(path, "Dear reader")
        Using c As Comic = openComic(path)
            Assert.Equal(ArchiveType.Unknown, c.ArchiveType)
            ' An unrecognised file still opens, with no pages rather than an error.
            Assert.Empty(c.ComicPages)
        End Using

    End Sub

    <Fact>
    Public Sub MissingPathThrowsFileNotFound()
        ' Construction itself throws for a path that does not exist, the exception that openComic
        ' in MainWindow catches.
        Assert.Throws(Of IO.FileNotFoundException)(Function() New Comic(IO.Path.Combine(makeFolder(), "gone.cbz")))

    End Sub

End Class
