Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
    ' The following events are available for MyApplication:
    ' Startup: Raised when the application starts, before the startup form is created.
    ' Shutdown: Raised after all application forms are closed.
    Partial Friend Class MyApplication

        ''' <summary>
        ''' The licence check runs before the main window: on OK the program goes on to it,
        ''' otherwise the application closes.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            Using lic As New frmLicense(String.Empty)
                If lic.ShowDialog() <> DialogResult.OK Then e.Cancel = True
            End Using
        End Sub
    End Class
End Namespace
