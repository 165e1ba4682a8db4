' An Image whose layout clip is dropped unless ClipToBounds is set, so its content can render
' beyond its layout slot.
Imports System

Public Class exImage : Inherits System.Windows.Controls.Image
    Protected Overrides Function GetLayoutClip(ByVal layoutSlotSize As System.Windows.Size) As System.Windows.Media.Geometry
        If ClipToBounds Then
            Return MyBase.GetLayoutClip(layoutSlotSize)

        Else
            Return Nothing

        End If
    End Function

End Class
