Partial Public Class MainWindow
    ''' <summary>
    ''' The comic on show, or Nothing when none is open; openComic replaces it and closeComic
    ''' disposes it, so at most one Comic is held at a time.
    ''' </summary>
    Private _comic As Comic
    ''' <summary>
    ''' Built anew for each comic opened, and read by the Next and Previous handlers to find the
    ''' neighbouring file.
    ''' </summary>
    Private _readingList As ReadingList
    ''' <summary>
    ''' Bound as the Recent menu's items in the constructor; closeComic appends to it and
    ''' setRecentCount caps its size.
    ''' </summary>
    Private _recentFiles As New MostRecentFiles

    ''' <summary>
    ''' The scale of every page; the mouse wheel changes it when "Mouse wheel zooms" is set.
    ''' </summary>
    Public ReadOnly Property PageZoom As New ScaleTransform

    Public Sub New()
        InitializeComponent()
        ' setRecentCount runs here and again after the options dialog, so the cap follows the
        ' saved MRUCount setting.
        Me.setRecentCount()
        Me.mnuRecent.ItemsSource = Me._recentFiles

    End Sub

    Public Sub LoadFileFromCommandLine(ByVal path As String)
        ' The path may be relative, since openComic turns it into a full path before storing it.
        Me.openComic(path, 0)

    End Sub

    ''' <summary>
    ''' The open comic is closed first; a path that does not exist leaves the window as it was.
    ''' </summary>
    Private Sub openComic(ByVal path As String, ByVal page As Integer)
        Dim c As Comic
        Try
            ' The full path is what the recent list and the reading list receive, so neither
            ' depends on the current directory.
            c = New Comic(IO.Path.GetFullPath(path))
        Catch ex As IO.FileNotFoundException
            MessageBox.Show("The file " & path & " could not be found.", "Open comic", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End Try

        ' Closing only after the new Comic exists keeps the old one when construction throws;
        ' pages are loaded after the old comic is closed.
        Me.closeComic()
        c.LoadPages()
        Me._comic = c
        Me._readingList = New ReadingList(c.Path)
        Me.mnuNext.IsEnabled = Me._readingList.HasNext()
        Me.mnuPrevious.IsEnabled = Me._readingList.HasPrevious()
        Me.DataContext = c
        ' With item scrolling the offset is a page index, so a recent entry saved at page 7
        ' reopens with the page at index 7 on top.
        Me.pagesScrollViewer().ScrollToVerticalOffset(page)

    End Sub

    ''' <summary>
    ''' The closed comic goes to the recent files with the page in view, and its extracted files are
    ''' removed.
    ''' </summary>
    Private Sub closeComic()
        If Me._comic IsNot Nothing Then
            ' The page is read from the scroll position now, before openComic puts the next
            ' comic's pages into the data context.
            Me._recentFiles.Append(New MostRecentFile(Me._comic.Path, False, Me.pageInView()))
            Me._comic.Dispose()
            Me._comic = Nothing
        End If

    End Sub

    Private Function pagesScrollViewer() As ScrollViewer
        ' ApplyTemplate builds the list's visual tree if needed, so GetChild finds the template
        ' root; the casts expect that root to be a Decorator whose child is the ScrollViewer.
        Me.lstPages.ApplyTemplate()
        Return CType(CType(VisualTreeHelper.GetChild(Me.lstPages, 0), Decorator).Child, ScrollViewer)
    End Function

    ''' <summary>
    ''' The pages scroll by whole items, so the vertical offset is the index of the top page.
    ''' </summary>
    Private Function pageInView() As Integer
        ' Floor keeps a partly scrolled top page: an offset of 3.6 gives page 3.
        Return CInt(Math.Floor(Me.pagesScrollViewer().VerticalOffset))
    End Function

    Private Sub setRecentCount()
        Dim maxCt As Integer = 0
        ' A setting that does not parse as a whole number leaves MaxCount as it was.
        If Integer.TryParse(My.Settings.MRUCount, maxCt) Then
            Me._recentFiles.MaxCount = maxCt

        End If

    End Sub

    Private Sub mnuOpen_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim dlg As New Microsoft.Win32.OpenFileDialog()
        dlg.Filter = "Comics and PDFs|*.cbz;*.zip;*.cbr;*.rar;*.gzip;*.pdf|All files|*.*"
        If dlg.ShowDialog(Me) = True Then
            Me.openComic(dlg.FileName, 0)
        End If

    End Sub

    Private Sub mnuRecent_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Each recent menu item's DataContext is the MostRecentFile it was made for, which
        ' supplies the path and the saved page.
        Dim item As MostRecentFile = CType(CType(e.OriginalSource, MenuItem).DataContext, MostRecentFile)
        Me.openComic(item.FilePath, item.PageNumber)

    End Sub

    Private Sub mnuNext_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.openComic(Me._readingList.GetNextFile(), 0)

    End Sub

    Private Sub mnuPrevious_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.openComic(Me._readingList.GetPreviousFile(), 0)

    End Sub

    Private Sub mnuGotoPage_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        If Me._comic Is Nothing Then
            Return
        End If

        Dim dlg As New gotoPage()
        dlg.Owner = Me
        ' Pages count from zero, so a comic of 24 pages allows 0 to 23.
        dlg.Maximum = Me._comic.ComicPages.Count - 1
        dlg.SelectedPage = Me.pageInView()
        If dlg.ShowDialog() = True Then
            Me.pagesScrollViewer().ScrollToVerticalOffset(dlg.SelectedPage)
        End If

    End Sub

    ''' <summary>
    ''' OK saves the options so they are kept across runs; Cancel leaves them as they were.
    ''' </summary>
    Private Sub mnuOptions_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim dlg As New OptionsDialog()
        dlg.Owner = Me
        If dlg.ShowDialog() = True Then
            My.Settings.Save()
            ' Re-applied because the dialog may have changed MRUCount.
            Me.setRecentCount()
        End If

    End Sub

    Private Sub lstPages_PreviewMouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs) Handles lstPages.PreviewMouseWheel
        If CType(My.Settings.MouseWheelZoom, Boolean) Then
            ' Zooming out divides by the factor zooming in multiplies by, so one notch in and one
            ' out returns to the same scale: 1.0 to 1.1 and back to 1.0.
            Dim factor As Double = If(e.Delta > 0, 1.1, 1 / 1.1)
            Me.PageZoom.ScaleX *= factor
            Me.PageZoom.ScaleY *= factor
            ' Handling the event keeps the list from also scrolling on the same wheel turn.
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The loupe shows while the right mouse button is held over the pages.
    ''' </summary>
    Private Sub lstPages_PreviewMouseRightButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles lstPages.PreviewMouseRightButtonDown
        Me.brdLoupe.Visibility = Visibility.Visible
        ' Capture keeps move and button-up events coming to the list when the pointer leaves it,
        ' so the release that hides the loupe is not lost.
        Me.lstPages.CaptureMouse()
        Me.moveLoupe(e.GetPosition(Me.lstPages))
        e.Handled = True

    End Sub

    Private Sub lstPages_PreviewMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lstPages.PreviewMouseMove
        ' Moves are ignored unless a right press has shown the loupe.
        If Me.brdLoupe.IsVisible Then
            Me.moveLoupe(e.GetPosition(Me.lstPages))
        End If

    End Sub

    Private Sub lstPages_PreviewMouseRightButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles lstPages.PreviewMouseRightButtonUp
        Me.brdLoupe.Visibility = Visibility.Collapsed
        Me.lstPages.ReleaseMouseCapture()
        e.Handled = True

    End Sub

    Private Sub moveLoupe(ByVal p As Point)
        ' The viewbox side is the loupe width divided by the magnification: a 200-wide loupe at
        ' magnification 4 shows a 50-unit square around the pointer, drawn four times larger.
        Dim size As Double = Me.brdLoupe.Width / My.Settings.LoupeMagnification
        CType(Me.brdLoupe.Background, VisualBrush).Viewbox = New Rect(p.X - size / 2, p.Y - size / 2, size, size)
        ' Subtracting half the loupe's width and height centres it on the pointer.
        Canvas.SetLeft(Me.brdLoupe, p.X - Me.brdLoupe.Width / 2)
        Canvas.SetTop(Me.brdLoupe, p.Y - Me.brdLoupe.Height / 2)

    End Sub

    Private Sub MainWindow_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        ' Closing the window records the comic in the recent list and disposes it, as opening
        ' another comic does.
        Me.closeComic()

    End Sub

End Class
