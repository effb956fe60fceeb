' Part of the SQL Server stand-in (see TdsServer.vb): runs the listener on its own.
' Usage: mono TdsServer.exe [port]   (port 14330 when not given; runs until stopped)
Namespace P2ATds

    Public Module TdsServerProgram
        Public Sub Main(args As String())
            Dim port = If(args.Length > 0, Integer.Parse(args(0)), 14330)
            Dim server = TdsServer.Start(port)
            Console.WriteLine("TDS listener on 127.0.0.1:" & server.Port)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Sub
    End Module

End Namespace
