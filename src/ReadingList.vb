' Tracks a position in an ordered list of file paths so a viewer can step to the next or previous
' file. The constructors take a list, an array, or just a start file, in which case every file in
' that file's folder is used. Each constructor then finds the start file by an exact,
' case-sensitive string match. GetNextFile, GetPreviousFile and getFileByIndex all move the shared
' index and return the path stored there, while HasNext and HasPrevious report whether a step
' would move.
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Windows

Public Class ReadingList
    Implements IDisposable
    Private _readingList As List(Of String)
    Private _curFile As String
    Private _curIndex As Integer = 0
    Public Property CurrentFile As String
    Private folderPath As String
    Private TempFolder As String
    Public ReadOnly Property FileList As List(Of String)
        Get
            Return _readingList
        End Get
    End Property

    Public Sub New(ByVal startFile As String, ByVal lst As List(Of String))
        ' The caller's list is kept by reference, and FileList returns that same instance.
        _readingList = lst
        Me.CurrentFile = startFile
        ' FindIndex yields -1 when startFile is not in the list, which leaves HasPrevious false
        ' and makes the first GetNextFile return index 0.
        _curIndex = _readingList.FindIndex(AddressOf findIndexFunction)
    End Sub

    Public Sub New(ByVal startFile As String, ByVal arr As Array)
        _readingList = New List(Of String)
        _readingList.AddRange(arr)
        Me.CurrentFile = startFile
        _curIndex = _readingList.FindIndex(AddressOf findIndexFunction)
    End Sub

    Public Sub New(ByVal startFile As String)
        ' Directory.GetFiles returns paths prefixed with the folder taken from startFile, so the
        ' search in the array constructor can match startFile itself.
        Me.New(startFile, Directory.GetFiles(Path.GetDirectoryName(startFile)))
    End Sub

    Private Function findIndexFunction(ByVal fn As String) As Boolean
        If String.Compare(fn, Me.CurrentFile) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function getFileByIndex(ByVal index As Integer) As String
        If index >= 0 AndAlso index < _readingList.Count Then
            _curFile = _readingList(index)
            _curIndex = index
        Else
            Throw New ArgumentOutOfRangeException("Index")
        End If

        Return _curFile
    End Function

    Public Function GetNextFile() As String
        _curIndex += 1
        ' Stepping past the end clamps to the last index, so at the last file GetNextFile returns
        ' that same file again.
        If _curIndex >= _readingList.Count Then
            _curIndex = _readingList.Count - 1

        End If

        _curFile = _readingList(_curIndex)
        Return _curFile
    End Function

    Public Function HasPrevious() As Boolean
        Return _curIndex > 0
    End Function

    Public Function HasNext() As Boolean
        Return _curIndex < _readingList.Count - 1
    End Function

    Public Function GetPreviousFile() As String
        _curIndex -= 1
        ' At index 0 the decrement gives -1, which is reset to 0, so the first file is returned
        ' again.
        If _curIndex <= 0 Then
            _curIndex = 0

        End If

        _curFile = _readingList(_curIndex)
        Return _curFile
    End Function

    Private disposedValue As Boolean ' To detect redundant calls.

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

            End If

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
