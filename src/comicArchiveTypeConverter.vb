Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media.Imaging
Imports System.Windows

''' <summary>
''' The attribute states the Comic-to-BitmapImage mapping; Convert picks a packaged icon from the
''' comic's archive type and builds a new bitmap for it.
''' </summary>
<ValueConversion(GetType(Comic), GetType(BitmapImage))> _
Public Class comicArchiveTypeConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' A missing comic is shown with the Unknown icon.
        Dim c As Comic = CType(value, Comic)
        Dim at As ArchiveType
        ' CType lets Nothing through unchanged, so only a null value reaches this branch; a bound
        ' object that is not a Comic would already have thrown an InvalidCastException.
        If c Is Nothing Then
            at = ArchiveType.Unknown
        Else
            at = c.ArchiveType
        End If

        Dim bmpImage As BitmapImage = New BitmapImage()
        ' UriSource only takes effect if set between BeginInit and EndInit.
        bmpImage.BeginInit()

        ' Several types share icons: PDF and OpenDirectory both get folder-image.png, while
        ' Unknown and unlisted types both get file-broken.png; for example, a Comic whose
        ' ArchiveType is CBZ gets cbz_blue-014.png.
        Select Case at
            Case ArchiveType.CBR
                ' Pack URIs point at resources compiled into the eComic2010 assembly, so renaming
                ' or moving a file under Resources needs the matching URI changed here.
                bmpImage.UriSource = New Uri("pack://application:,,,/eComic2010;component/Resources/cbr_blue-014.png")
            Case ArchiveType.CBZ
                bmpImage.UriSource = New Uri("pack://application:,,,/eComic2010;component/Resources/cbz_blue-014.png")
            Case ArchiveType.PDF
                bmpImage.UriSource = New Uri("pack://application:,,,/eComic2010;component/Resources/folder-image.png")
            Case ArchiveType.OpenDirectory
                bmpImage.UriSource = New Uri("pack://application:,,,/eComic2010;component/Resources/folder-image.png")
            Case ArchiveType.Unknown
                bmpImage.UriSource = New Uri("pack://application:,,,/eComic2010;component/Resources/file-broken.png")

            ' Any type not listed, including ones added later, gets the broken-file icon.
            Case Else
                bmpImage.UriSource = New Uri("pack://application:,,,/eComic2010;component/Resources/file-broken.png")
        End Select
        bmpImage.EndInit()

        ' Each call returns a fresh BitmapImage, even when many comics share the same icon.
        Return bmpImage

    End Function

    ''' <summary>
    ''' The binding is one-way; nothing is converted back.
    ''' </summary>
    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack

        Return Nothing

    End Function
End Class
