Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media.Imaging
Imports System.Windows

<ValueConversion(GetType(Object), GetType(Visibility))> _
Public Class comicPageVisibilityConverter
    Implements IValueConverter

    ''' <summary>
    ''' Maps the bound value to a Visibility, showing the element only when the value is a
    ''' comicPage.
    ''' </summary>
    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' Collapsed, not Hidden, so an element with no page takes no layout space.
        Dim d As Visibility = Visibility.Collapsed

        ' The type must match exactly, so a subclass of comicPage is collapsed, as is Nothing.
        If value IsNot Nothing AndAlso value.GetType() Is GetType(comicPage) Then
            d = Visibility.Visible
        End If

        Return d

    End Function

    ''' <summary>
    ''' Returning Nothing means visibility changes are never written back to the source.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack

        Return Nothing

    End Function
End Class
