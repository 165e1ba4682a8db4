' Builds the main window, hands it a single non-empty command-line argument as a file to load,
' then shows it modally.
Imports System.Windows

Public Class Application

    Private Sub Application_Startup(ByVal sender As System.Object, ByVal e As System.Windows.StartupEventArgs)

        Dim w As New MainWindow

        If e.Args.Count = 1 AndAlso Not String.IsNullOrEmpty(e.Args(0)) Then
            w.LoadFileFromCommandLine(e.Args(0))
        End If

        Me.MainWindow = w

        w.ShowDialog()

    End Sub

End Class
