Imports System.Diagnostics
Imports P2A2021

Public Class MainWindowTests

    ''' <summary>Keeps the program's trace lines (its Load reports its own failures only there).</summary>
    Private Class TraceLines
        Inherits TraceListener
        Public ReadOnly Lines As New List(Of String)
        Public Overrides Sub Write(message As String)
            Lines.Add(message)
        End Sub
        Public Overrides Sub WriteLine(message As String)
            Lines.Add(message)
        End Sub
    End Class

    ' The main window, created behind the licence check, starts up when shown: settings, the
    ' navigation data and the pilot's call signs are loaded without an error.
    <Fact>
    Public Sub MainWindowStartsUpWhenShown()
        RunWithin(60,
            Sub()
                Dim trace As New TraceLines
                Dim faults As New List(Of Exception)
                Dim onFault As Threading.ThreadExceptionEventHandler = Sub(s, e) faults.Add(e.Exception)
                Diagnostics.Trace.Listeners.Add(trace)
                AddHandler Application.ThreadException, onFault
                Try
                    Using main As New frmP2AMain
                        main.Show()
                        Application.DoEvents()
                        Assert.Empty(faults)
                        Assert.DoesNotContain(trace.Lines, Function(l) l.Contains("found error in frmP2AMain_Load"))
                        Assert.NotEmpty(FlightData.Airports)
                        Assert.NotEmpty(gValidCallSigns)
                        Assert.NotNull(gCallSign)
                    End Using
                Finally
                    RemoveHandler Application.ThreadException, onFault
                    Diagnostics.Trace.Listeners.Remove(trace)
                    If gSim IsNot Nothing Then gSim.ShutDown()
                    gSim = Nothing
                End Try
            End Sub)
    End Sub
End Class
