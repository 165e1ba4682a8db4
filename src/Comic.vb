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
            Dim tf As String
            Dim ext As String = IO.Path.GetExtension(Me.Path)
            ext = Replace(ext, ".", "")
            tf = LCase(Trim(ext))

            ' The extension decides first; file signatures are only read when the extension is not
            ' recognised.
            If tf = "cbz" OrElse tf = "zip" OrElse tf = "gzip" Then
                Me.ArchiveType = eComic2010.ArchiveType.CBZ
            ElseIf tf = "rar" OrElse tf = "cbr" Then
                Me.ArchiveType = eComic2010.ArchiveType.CBR
            ElseIf tf = "pdf" Then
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
