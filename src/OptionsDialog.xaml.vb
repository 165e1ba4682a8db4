' Code-behind for a settings dialog. Loaded copies the stored settings into the check boxes and
' sliders, OK writes them back, and Cancel leaves the settings untouched.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class OptionsDialog
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        DialogResult = False
        Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        DialogResult = True
        ' MouseWheelZoom and MRUCount are stored as text, so the Loaded handler has to convert
        ' them back.
        My.Settings.MouseWheelZoom = chkMouseWheelZoom.IsChecked.ToString
        My.Settings.MRUCount = sldMRUCount.Value.ToString()
        My.Settings.LoupeMagnification = CInt(sldLoupe.Value)
        My.Settings.CheckForUpdates = chkUpdates.IsChecked
        My.Settings.ReportMetrics = chkReptMetrics.IsChecked
        Close()
    End Sub

    Private Sub OptionsDialog_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles MyBase.Loaded
        chkMouseWheelZoom.IsChecked = CType(My.Settings.MouseWheelZoom, Boolean)
        Dim maxCt As Integer = 0
        ' If the stored count does not parse as an integer, the slider keeps its default value.
        If Integer.TryParse(My.Settings.MRUCount, maxCt) Then
            sldMRUCount.Value = maxCt

        End If

        sldLoupe.Value = My.Settings.LoupeMagnification
        chkUpdates.IsChecked = My.Settings.CheckForUpdates
        chkReptMetrics.IsChecked = My.Settings.ReportMetrics

    End Sub

End Class
