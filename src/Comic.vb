Imports System.Windows.Media

Public Class Comic
    Implements IDisposable

    Private _pages As ComicPages

    Public Property ArchiveType As ArchiveType
    Public Property TempFolder As String
    Private _fileList As List(Of String) = New List(Of String)
    Private actualIndex As Integer = -1
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public readMePath As String = String.Empty

    Public Sub New(ByVal fileName As String)


        Me.Path = fileName
        If IO.File.Exists(Me.Path) Then
            Dim fileExt As String
            Dim ext As String = IO.Path.GetExtension(Me.Path)
            ext = Replace(ext, ".", "")
            fileExt = LCase(Trim(ext))

            ' The extension decides first; file signatures are only read when the extension is not
            ' recognised.
            If fileExt = "cbz" OrElse fileExt = "zip" OrElse fileExt = "gzip" Then
                Me.ArchiveType = eComic2010.ArchiveType.CBZ
            ElseIf fileExt = "rar" OrElse fileExt = "cbr" Then
                Me.ArchiveType = eComic2010.ArchiveType.CBR
            ElseIf fileExt = "pdf" Then
                Me.ArchiveType = eComic2010.ArchiveType.PDF
            Else
                'We couldn't find the file via it's extension, now lets poke inside and see what it is
                Me.ArchiveType = eComic2010.ArchiveType.Unknown

                ' The first matching signature wins, and the byte count must equal the number of
                ' bytes in the pattern. If none match, the type stays Unknown.
                If FileChecker.CheckSignature(fileName, 7, "52-61-72-21-1A-07-00") Then
                    Me.ArchiveType = eComic2010.ArchiveType.CBR
                ElseIf FileChecker.CheckSignature(fileName, 3, "1F-8B-08") Then
                    Me.ArchiveType = eComic2010.ArchiveType.CBZ
                ElseIf FileChecker.CheckSignature(fileName, 4, "50-4B-03-04") Then
                    Me.ArchiveType = eComic2010.ArchiveType.CBZ
                End If


            End If

            Me.FileName = IO.Path.GetFileNameWithoutExtension(fileName)
            Dim userTemp As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            ' The extraction folder is named after the file without its extension, under the
            ' user's application data; Dispose deletes it.
            Me.TempFolder = userTemp & "/archives/" & IO.Path.GetFileNameWithoutExtension(fileName)

            If IO.Directory.Exists(Me.TempFolder) = False Then
                IO.Directory.CreateDirectory(Me.TempFolder)
            End If

        Else
            If IO.Directory.Exists(fileName) Then
                Me.ArchiveType = eComic2010.ArchiveType.OpenDirectory
                ' A folder is read in place, so there is no temp folder, and the empty string
                ' makes cleanup skip it.
                Me.TempFolder = String.Empty
            Else
                Me.TempFolder = String.Empty
                'The file passed to me doesn't exist!
                Throw New IO.FileNotFoundException

            End If

        End If
    End Sub

    Public Property FileName As String

    Public Property Path As String

    Public ReadOnly Property ComicPages As ComicPages
        Get
            ' Created on first access, so this never returns Nothing.
            If _pages Is Nothing Then
                _pages = New ComicPages()

            End If

            Return _pages
        End Get
    End Property

    ''' <summary>
    ''' Fills ComicPages: an archive is extracted and a PDF's pages are rendered into TempFolder, and a
    ''' folder is read in place. Every image file, also in subfolders, is a page, in name order; a text
    ''' file is taken as the read-me. An Unknown type gives no pages.
    ''' </summary>
    Public Sub LoadPages()
        Dim folder As String = Me.TempFolder

        Select Case Me.ArchiveType
            Case eComic2010.ArchiveType.CBZ, eComic2010.ArchiveType.CBR
                ' The folder may have gone since the constructor made it, with the Dispose of an
                ' earlier comic of the same name.
                IO.Directory.CreateDirectory(folder)
                Using stream As IO.Stream = IO.File.OpenRead(Me.Path), reader As IReader = ReaderFactory.Open(stream)
                    reader.WriteAllToDirectory(folder, New ExtractionOptions With {.ExtractFullPath = True, .Overwrite = True})
                End Using

            Case eComic2010.ArchiveType.PDF
                IO.Directory.CreateDirectory(folder)
                Me.renderPdfPages(folder)

            Case eComic2010.ArchiveType.OpenDirectory
                folder = IO.Path.GetFullPath(Me.Path)

            Case Else
                Return

        End Select

        For Each f As String In IO.Directory.GetFiles(folder, "*", IO.SearchOption.AllDirectories)
            If FileChecker.CheckImageFileName(f) Then
                Me._fileList.Add(f)
            ElseIf LCase(IO.Path.GetExtension(f)) = ".txt" Then
                Me.readMePath = f
            End If

        Next

        Me._fileList.Sort()
        For Each f As String In Me._fileList
            Me.ComicPages.Add(New comicPage(f))
        Next

    End Sub

    ''' <summary>
    ''' Writes each page as a PNG file whose name keeps the page order.
    ''' </summary>
    Private Sub renderPdfPages(ByVal folder As String)
        Using doc As IDocReader = DocLib.Instance.GetDocReader(Me.Path, New PageDimensions(2.0))
            For i As Integer = 0 To doc.GetPageCount() - 1
                Using page As IPageReader = doc.GetPageReader(i)
                    Dim pixels As Byte() = page.GetImage(New NaiveTransparencyRemover(255, 255, 255))
                    Using bmp As New System.Drawing.Bitmap(page.GetPageWidth(), page.GetPageHeight(), System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                        Dim data As System.Drawing.Imaging.BitmapData = bmp.LockBits(New System.Drawing.Rectangle(0, 0, bmp.Width, bmp.Height), System.Drawing.Imaging.ImageLockMode.WriteOnly, bmp.PixelFormat)
                        Runtime.InteropServices.Marshal.Copy(pixels, 0, data.Scan0, pixels.Length)
                        bmp.UnlockBits(data)
                        bmp.Save(IO.Path.Combine(folder, String.Format("page{0:D5}.png", i + 1)), System.Drawing.Imaging.ImageFormat.Png)
                    End Using
                End Using
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Deletes depth-first. Failures are ignored, so a locked file leaves it and its parent folders
    ''' on disk.
    ''' </summary>
    Protected Sub cleanupFolders(ByVal folder As String)

        If Not String.IsNullOrEmpty(folder) AndAlso
            IO.Directory.Exists(folder) Then
            Dim subdirs As String() = IO.Directory.GetDirectories(folder)
            For Each d As String In subdirs
                cleanupFolders(d)

            Next

            Dim files As String() = IO.Directory.GetFiles(folder)

            For Each f As String In files
                Try
                    IO.File.Delete(f)
                Catch ex As Exception

                End Try

            Next

            Try

                IO.Directory.Delete(folder)
            Catch ex As Exception

            End Try


        End If


    End Sub
    ' IDisposable

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If


            ' Runs whether or not disposing is True; disposedValue keeps it to a single pass.
            cleanupFolders(Me.TempFolder)

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
