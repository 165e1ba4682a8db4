' Holds a recently opened file and a bounded list of such entries for display. Each MostRecentFile
' raises PropertyChanged whenever Name, IsFixed or FilePath is set, so bound views refresh, but
' PageNumber raises nothing. MostRecentFiles is an observable collection whose Append keeps
' duplicate paths out and keeps the list no longer than MaxCount by dropping the oldest entry.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Public Class MostRecentFile
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private _name As String
    Private _isFixed As Boolean
    Private _filePath As String

    Public Sub New(ByVal filePathValue As String, ByVal isFixedValue As Boolean, ByVal pageNumberValue As Integer)
        FilePath = filePathValue
        IsFixed = isFixedValue
        ' The display name is derived once from the path, and setting FilePath later does not
        ' update it.
        Name = Path.GetFileName(filePathValue)
        PageNumber = pageNumberValue

    End Sub

    Public Sub New(ByVal filePathValue As String, ByVal isFixedValue As Boolean)
        PageNumber = 0
        FilePath = filePathValue
        IsFixed = isFixedValue
        Name = Path.GetFileName(filePathValue)

    End Sub

    ''' <summary>
    ''' An auto-property with no change notification, which the two-argument constructor sets to 0.
    ''' </summary>
    Property PageNumber As Integer

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public Property IsFixed As Boolean
        Get
            Return _isFixed
        End Get
        Set(ByVal value As Boolean)
            _isFixed = value
            OnPropertyChanged("IsFixed")
        End Set
    End Property

    Public Property FilePath As String
        Get
            Return _filePath
        End Get
        Set(ByVal value As String)
            _filePath = value
            OnPropertyChanged("FilePath")
        End Set
    End Property

    Public Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

Public Class MostRecentFiles
    Inherits ObservableCollection(Of MostRecentFile)
    Public MaxCount As Integer = 5
    Public Sub New()

    End Sub

    Public Overloads Sub Append(ByVal item As MostRecentFile)
        For Each mfile In Items
            ' Paths match case-insensitively, so appending "Docs\A.pdf" when "docs\a.pdf" is
            ' already listed changes nothing, and the existing entry keeps its position.
            If String.Compare(mfile.FilePath, item.FilePath, True) = 0 Then
                Return

            End If
        Next

        ' With MaxCount 5 and five entries, the entry at index 0, the earliest appended, is
        ' removed before the new one goes to the end, so the count stays at 5.
        If Items.Count >= MaxCount Then
            Me.RemoveAt(0)

        End If

        Me.Add(item)
    End Sub

End Class
