' STAND-IN for BeatlesBlog.SimConnect (a managed SimConnect client for Microsoft Flight Simulator,
' Windows-only). The program only opens it to hand the simulator a flight-plan file; this stand-in
' accepts the file if it exists and otherwise fails as the simulator would. Only the members called.
Namespace BeatlesBlog.SimConnect

    Public Class SimConnect
        Implements IDisposable

        Private _open As Boolean

        Public Sub Open(applicationName As String)
            _open = True
        End Sub

        ''' <summary>Asks the simulator to load a flight plan file; 0 when the request was sent.</summary>
        Public Function FlightPlanLoad(fileName As String) As Integer
            If Not _open Then Throw New InvalidOperationException("SimConnect is not open.")
            If Not IO.File.Exists(fileName) AndAlso Not IO.File.Exists(fileName & ".pln") Then
                Throw New IO.FileNotFoundException("Flight plan not found.", fileName)
            End If
            Return 0
        End Function

        Public Sub Close()
            _open = False
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace

Namespace BeatlesBlog.SimConnect.Enums
    ' (imported by the program; no member of it is used)
    Friend Class NamespaceMarker
    End Class
End Namespace

Namespace BeatlesBlog.SimConnect.Helpers
    ' (imported by the program; no member of it is used)
    Friend Class NamespaceMarker
    End Class
End Namespace
