Partial Public Class MainWindow
    Private _comic As Comic

    Public Sub LoadFileFromCommandLine(ByVal path As String)
        Me.openComic(path)

    End Sub

    ''' <summary>
    ''' The open comic is closed first; a path that does not exist leaves the window as it was.
    ''' </summary>
    Private Sub openComic(ByVal path As String)
        Dim c As Comic
        Try
            c = New Comic(IO.Path.GetFullPath(path))
        Catch ex As IO.FileNotFoundException
            MessageBox.Show("The file " & path & " could not be found.", "Open comic", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End Try

        Me.closeComic()
        c.LoadPages()
        Me._comic = c
        Me.DataContext = c

    End Sub

    ''' <summary>
    ''' The closed comic's extracted files are removed.
    ''' </summary>
    Private Sub closeComic()
        If Me._comic IsNot Nothing Then
            Me._comic.Dispose()
            Me._comic = Nothing
        End If

    End Sub

    Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim dlg As New Microsoft.Win32.OpenFileDialog()
        dlg.Filter = "Comics and PDFs|*.cbz;*.zip;*.cbr;*.rar;*.gzip;*.pdf|All files|*.*"
        If dlg.ShowDialog(Me) = True Then
            Me.openComic(dlg.FileName)
        End If

    End Sub

    Private Sub MainWindow_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        Me.closeComic()

    End Sub

End Class
