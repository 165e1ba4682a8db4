' Holds one comic page by its image path and groups pages in an observable collection for binding.
' A virtualizing stack panel calls each page's CleanUp when that page's container is virtualized.
Imports System.ComponentModel
Imports System.Windows.Controls
Public Class comicPage
    Implements INotifyPropertyChanged
    Private _filename As String

    Public ReadOnly Property FileNameUri As Uri
        Get
            ' With UriKind.Absolute, a relative path makes the Uri constructor throw.
            Return New Uri(Me._filename, UriKind.Absolute)
        End Get
    End Property

    Public ReadOnly Property FileName As String
        Get
            ' For example, "C:\x\page00001.png" gives "page00001".
            Return IO.Path.GetFileNameWithoutExtension(Me._filename)

        End Get

    End Property

    Public Sub New(ByVal fn As String)
        Me._filename = fn

    End Sub


#Region "INotify"

    Public Event PropertyChanged As PropertyChangedEventHandler _
         Implements INotifyPropertyChanged.PropertyChanged

#End Region

    Public ReadOnly Property FullPath As String
        Get
            Return Me._filename
        End Get
    End Property

    Public Sub CleanUp()

    End Sub

End Class

Public Class ComicPages
    Inherits ObjectModel.ObservableCollection(Of comicPage)


End Class


Public Class eComicVirtualizingStackPanel
    Inherits VirtualizingStackPanel


    ''' <summary>
    ''' The base handler runs before the page's CleanUp. If the item is not a comicPage, CType
    ''' throws, while Nothing is skipped.
    ''' </summary>
    Protected Overrides Sub OnCleanUpVirtualizedItem(e As System.Windows.Controls.CleanUpVirtualizedItemEventArgs)
        'get the item that has just been virtualized
        Dim p As comicPage = CType(e.Value, comicPage)


        'notice that it's clean up and do your thing
        MyBase.OnCleanUpVirtualizedItem(e)

        'actually do your thing!
        If p IsNot Nothing Then
            p.CleanUp()


        End If
    End Sub
End Class
