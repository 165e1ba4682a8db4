''' <summary>
''' Tests FileChecker's signature reading and image-name matching against small files written to
''' temporary paths. A signature is the given number of leading bytes as upper-case hex joined by
''' hyphens, so letter case and file length both decide a match.
''' </summary>
Public Class FileCheckerTests

    Private Shared Function makeFile(ByVal bytes As Byte()) As String
        ' GetTempFileName creates an empty file, which WriteAllBytes then fills.
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllBytes(path, bytes)
        Return path
    End Function

    <Fact>
    Public Sub SignatureMatchesExactlyTheBytesOfThePattern()
        Dim zip As String = makeFile(New Byte() {&H50, &H4B, &H3, &H4, &H14, 0})
        Assert.True(FileChecker.CheckSignature(zip, 4, "50-4B-03-04"))
        ' Lower-case hex does not match, so the comparison is case-sensitive.
        Assert.False(FileChecker.CheckSignature(zip, 4, "50-4b-03-04"))
        Assert.False(FileChecker.CheckSignature(zip, 3, "1F-8B-08"))
        Assert.Equal("50-4B-03-04", FileChecker.GetSignature(zip, 4))

    End Sub

    <Fact>
    Public Sub FileShorterThanTheSignatureDoesNotMatch()
        Dim tiny As String = makeFile(New Byte() {&H50, &H4B})
        Assert.False(FileChecker.CheckSignature(tiny, 4, "50-4B"))
        ' A file with fewer bytes than requested gives an empty signature, not a partial one.
        Assert.Equal("", FileChecker.GetSignature(tiny, 4))

    End Sub

    <Fact>
    Public Sub SignatureNeedsAPathAndAPattern()
        ' An empty path, an empty pattern and a Nothing path are each rejected with
        ' ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() FileChecker.CheckSignature("", 4, "50-4B-03-04"))
        Assert.Throws(Of ArgumentException)(Function() FileChecker.CheckSignature(makeFile(New Byte() {1}), 1, ""))
        Assert.Throws(Of ArgumentException)(Function() FileChecker.GetSignature(Nothing, 4))

    End Sub

    <Fact>
    Public Sub ImageNamesMatchByExtensionIgnoringCase()
        ' The folder part and the space do not matter; only the extension counts.
        Assert.True(FileChecker.CheckImageFileName("a/Page 1.JPG"))
        Assert.True(FileChecker.CheckImageFileName("cover.jpeg"))
        Assert.False(FileChecker.CheckImageFileName("cover.tif"))
        Assert.False(FileChecker.CheckImageFileName("README"))

    End Sub

End Class
