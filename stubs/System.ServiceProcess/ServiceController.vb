' Stand-in for System.ServiceProcess.ServiceController, the Windows service controller, which mono
' serves on Windows only. No Windows service runs on this machine (SQL Server is the program's own
' stand-in, stubs/TdsServer, not a service): every service reads Stopped, and starting or stopping one
' fails as Windows fails for a service it cannot start or stop.
Namespace System.ServiceProcess

    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum

    Public Class ServiceController

        Public ReadOnly Property ServiceName As String

        Public Sub New(name As String)
            ServiceName = name
        End Sub

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Return ServiceControllerStatus.Stopped
            End Get
        End Property

        Public Sub Start()
            Throw New InvalidOperationException("Cannot start service " & ServiceName & " on computer '.'.")
        End Sub

        Public Sub [Stop]()
            Throw New InvalidOperationException("Cannot stop " & ServiceName & " service on computer '.'.")
        End Sub

        ''' <summary>Waits until the service has the status, as Windows does with no time-out.</summary>
        Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus)
            Do While Status <> desiredStatus
                Threading.Thread.Sleep(250)
            Loop
        End Sub
    End Class

End Namespace
