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

    ' A Say It phrase whose placeholder cannot be filled (its controller's position, with no
    ' controller assigned and no radios once the session has ended) gives no phrase, and the
    ' failure is in the trace.
    <Fact>
    Public Sub PhraseThatCannotBeFilledIsReportedInTheTrace()
        RunWithin(60,
            Sub()
                Dim trace As New TraceLines
                Dim keptATC = gATC, keptRadios = gRadioStack
                Diagnostics.Trace.Listeners.Add(trace)
                Try
                    gATC = New ATC
                    gRadioStack = Nothing
                    Using main As New frmP2AMain
                        Dim generate = GetType(frmP2AMain).GetMethod("GeneratePhrase", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                        Assert.Null(generate.Invoke(main, {"contact {UserPosition} {ActiveFreq} ****"}))
                        Assert.Contains(trace.Lines, Function(l) l.Contains("NullReferenceException"))
                    End Using
                Finally
                    Diagnostics.Trace.Listeners.Remove(trace)
                    gATC = keptATC
                    gRadioStack = keptRadios
                End Try
            End Sub)
    End Sub
End Class
