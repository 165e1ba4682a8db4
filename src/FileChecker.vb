' Checks files by their leading bytes and by their extension. CheckSignature and GetSignature both
' open the file read-only while still letting others write to it. They read the first
' signatureSize bytes and format them with BitConverter.ToString as dash-separated upper-case hex
' pairs, so the two bytes 0x89 0x50 become "89-50". CheckSignature compares that text with the
' caller's expected string, while GetSignature returns it so a caller can learn what string to
' expect. CheckImageFileName looks only at the name, never at the content.
Imports System
Imports System.IO
Public Class FileChecker
    Public Shared Function CheckSignature(ByVal filePath As String, ByVal signatureSize As Integer, ByVal expectedSignature As String) As Boolean
        If String.IsNullOrEmpty(filePath) Then
            Throw New ArgumentException("You must specify a filepath.")

        End If

        If String.IsNullOrEmpty(expectedSignature) Then
            Throw New ArgumentException("Must specify a value for the expected file signature")

        End If

        Dim isValid As Boolean = False
        Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' A file shorter than the signature cannot match, and this check also ensures the read
            ' loop below can fill the buffer.
            If fs.Length < signatureSize Then
                Return False

            End If

            Dim signature As Byte() = New Byte(signatureSize - 1) {}
            Dim bytesRequired As Integer = signatureSize
            Dim index As Integer = 0
            ' Read may return fewer bytes than asked for, so the loop keeps reading at the
            ' advanced offset until all signatureSize bytes are in the buffer.
            While bytesRequired > 0
                Dim bytesRead As Integer = fs.Read(signature, index, bytesRequired)
                bytesRequired -= bytesRead
                index += bytesRead

            End While

            Dim actualSignature As String = BitConverter.ToString(signature)
            ' The comparison is case-sensitive, so the expected string must be written in
            ' upper-case hex with dashes, for example "4A-0B" and not "4a0b".
            If String.Compare(actualSignature, expectedSignature) = 0 Then
                isValid = True

            End If

            fs.Close()
            fs.Dispose()

        End Using

        If isValid Then
            Return True

        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' Only the extension counts: "Photo.JPG" gives ".JPG", loses the dot, is lowercased to "jpg"
    ''' and passes, while a name with no extension yields an empty string and fails.
    ''' </summary>
    Public Shared Function CheckImageFileName(ByVal fileName As String) As Boolean
        Dim ext As String = Path.GetExtension(fileName)
        ext = Replace(ext, ".", "")
        Dim fileExt As String = LCase(Trim(ext))
        Select Case fileExt
            Case "jpg", "jpeg", "gif", "png", "bmp"
                Return True

            Case Else
                Return False

        End Select

    End Function

    Public Shared Function GetSignature(ByVal filePath As String, ByVal signatureSize As Integer) As String
        Dim sig As String = ""
        If String.IsNullOrEmpty(filePath) Then
            Throw New ArgumentException("You must specify a filepath.")

        End If

        Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' A file shorter than signatureSize leaves sig empty, so the caller gets an empty
            ' string rather than an exception.
            If fs.Length < signatureSize Then

            Else
                Dim signature As Byte() = New Byte(signatureSize - 1) {}
                Dim bytesRequired As Integer = signatureSize
                Dim index As Integer = 0
                While bytesRequired > 0
                    Dim bytesRead As Integer = fs.Read(signature, index, bytesRequired)
                    bytesRequired -= bytesRead
                    index += bytesRead

                End While

                sig = BitConverter.ToString(signature)
                fs.Close()
                fs.Dispose()

            End If

        End Using

        Return sig
    End Function

End Class
