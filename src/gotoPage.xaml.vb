' A page-picker window whose SelectedPage and Maximum read and write a slider directly, while OK
' and Cancel set DialogResult for the caller.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class gotoPage
    Inherits Window
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property SelectedPage() As Integer
        Get
            Return CInt(Slider1.Value)
        End Get
        Set(ByVal value As Integer)
            ' The slider clamps Value to its Maximum, so callers should set Maximum before
            ' SelectedPage.
            Slider1.Value = value
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return CInt(Slider1.Maximum)
        End Get
        Set(ByVal value As Integer)
            Slider1.Maximum = value
        End Set
    End Property
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        DialogResult = False
        Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        DialogResult = True
        Close()
    End Sub
End Class
