''' <summary>
''' Runs test bodies on one STA thread of their own, the tests' UI thread (the program has one UI
''' thread: its windows, timers and hotkeys live there), and fails a test whose body does not finish
''' in time: the program shows a message box on some error paths, which would otherwise block the
''' run. The box is then closed, so that the body's Finally blocks run, and its caption is named in
''' the failure.
''' </summary>
Friend Module TestSupport
    Private Work As Concurrent.BlockingCollection(Of Action)
    Private ui As Threading.Thread

    Friend Sub RunWithin(seconds As Integer, body As Action)
        If ui Is Nothing Then
            Work = New Concurrent.BlockingCollection(Of Action)
            Dim queue = Work
            ui = New Threading.Thread(Sub()
                                          For Each job In queue.GetConsumingEnumerable()
                                              job()
                                          Next
                                      End Sub) With {.IsBackground = True}
            ui.SetApartmentState(Threading.ApartmentState.STA)
            ui.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New Threading.ManualResetEventSlim(False)
        Work.Add(Sub()
                     Try
                         ForgetEarlierWindows()
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        If Not done.Wait(seconds * 1000) Then
            Dim shown = Application.OpenForms.Cast(Of Form).ToList
            For Each f In shown
                Dim box = f
                If box.IsHandleCreated Then
                    box.BeginInvoke(New Action(Sub()
                                                   box.DialogResult = DialogResult.Cancel
                                                   box.Close()
                                               End Sub))
                End If
            Next
            ' Still stuck: the next tests get a fresh UI thread.
            If Not done.Wait(5000) Then ui = Nothing
            Throw New TimeoutException("blocked after " & seconds & " s; open: " & String.Join(", ", shown.Select(Function(f) f.Text)))
        End If
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Raises the control's event as a user's click, key or mouse does (OnClick, OnKeyDown ...).</summary>
    Friend Sub Raise(target As Object, onEvent As String, e As EventArgs)
        target.GetType.GetMethod(onEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {e.GetType}, Nothing).Invoke(target, {e})
    End Sub

    Friend Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(AllControls(k)))
    End Function

    ''' <summary>
    ''' The settings window as the main window's Config button opens it, after the main window's
    ''' start-up has loaded the settings it shows (opened before that, it shows and saves zeros).
    ''' </summary>
    Friend Function OpenSettingsWindow(main As P2A2021.frmP2AMain) As P2A2021.frmConfig
        main.Show()
        Application.DoEvents()
        main.btnConfig.PerformClick()
        Return Application.OpenForms.OfType(Of P2A2021.frmConfig).Single
    End Function

    ''' <summary>
    ''' Chooses the file in an open-file dialog as a user does: its folder, then its name (the dialog
    ''' refuses a file while the folder it shows, at first the desktop, does not exist).
    ''' </summary>
    Friend Sub ChooseFile(dlg As Form, fileName As String)
        Dim controls = AllControls(dlg).ToList
        For Each typed In {IO.Path.GetDirectoryName(fileName), fileName}
            controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = typed
            controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
        Next
    End Sub

    ' The program has one main window for its whole life, so its windows never leave the global
    ' events they join; the disposed windows of earlier tests are taken off them before the next.
    Private ReadOnly GlobalEvents As Reflection.FieldInfo() =
        (From t In GetType(P2A2021.frmP2AMain).Assembly.GetTypes() Where Not t.ContainsGenericParameters
         From f In t.GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
         Where GetType(MulticastDelegate).IsAssignableFrom(f.FieldType) Select f).ToArray()

    Private Sub ForgetEarlierWindows()
        For Each f In GlobalEvents
            Dim d = CType(f.GetValue(Nothing), [Delegate])
            If d Is Nothing Then Continue For
            For Each h In d.GetInvocationList()
                If TypeOf h.Target Is Control AndAlso CType(h.Target, Control).IsDisposed Then d = [Delegate].Remove(d, h)
            Next
            f.SetValue(Nothing, d)
        Next
    End Sub
End Module

''' <summary>
''' A simulator session as the Connect button starts it: the aircraft parked at San Francisco with
''' COM1 on Clearance Delivery (118.2), the settings the main window's start-up loads, optionally a
''' filed plan to San Jose in the GPS.
''' </summary>
Friend Module SessionSupport
    Friend Sub StartSessionAtSanFrancisco(withPlan As Boolean)
        Assert.True(P2A2021.FlightData.Init())
        FSUIPC.SimulatedSim.Reset()
        FSUIPC.SimulatedSim.Latitude = 37.6155
        FSUIPC.SimulatedSim.Longitude = -122.3892
        FSUIPC.SimulatedSim.Com1MHz = 118.2
        ' the aircraft's wind limits the start-up loads (frmP2AMain.P2AMainLoad, their defaults)
        P2A2021.gAcftMaxCrosswind = 18
        P2A2021.gAcftMaxTailwind = 10
        ' the pilot's voice the start-up sets up (frmP2AMain.P2AMainLoad): Say It phrases are played in it
        P2A2021.gPilotVoiceChanged()
        P2A2021.gGrammarDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Grammar") & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(P2A2021.gGrammarDirectory)
        P2A2021.gCallSign = New P2A2021.CallSign
        P2A2021.gCallSign.Load()
        P2A2021.gGPSFlightPlan = If(withPlan, FlightPlanTests.BayPlan(), Nothing)
        ' a new flight, as at the program's start (its state, handled triggers and traffic samples);
        ' the last one no longer runs on the main window's ticks where its Connect left it there
        RemoveHandler P2A2021.gMainSecondTimerFired, AddressOf P2A2021.gATCFlt.onSecondTimerFired
        P2A2021.gATCFlt = New P2A2021.ATCFlt
        P2A2021.gSim = New P2A2021.P2ASimulatorFSUIPC
        P2A2021.gSim.Init()
        Assert.True(P2A2021.StartSimSession())
    End Sub

    Friend Sub EndSession()
        ' what is still being said is heard to its end (its end would stop the next sound played)
        HearOut()
        If P2A2021.gATCListener IsNot Nothing Then P2A2021.gATCListener.Disconnect()
        If P2A2021.gSim IsNot Nothing Then P2A2021.gSim.ShutDown()
        P2A2021.gSim = Nothing
        P2A2021.gGPSFlightPlan = Nothing
        FSUIPC.SimulatedSim.Reset()
    End Sub

    ' Lets the simulator link read the simulated aircraft and its traffic (it reads every half
    ' second, the traffic every second).
    Friend Sub LetTheSimulatorLinkRun()
        Dim t0 = Now
        While (Now - t0).TotalSeconds < 1.5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ' The pilot waits until what was last said (or a tone) has been heard to its end, and what the
    ' end of the sound sets off has run.
    Friend Sub HearOut()
        Dim heard = Now.AddSeconds(30)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        Loop While (P2A2021.TTS_Speaking OrElse P2A2021.gAudioInterruptCount > 0 OrElse Not P2A2021.SynthWaveOutIdle) AndAlso Now < heard
    End Sub

    ' The pilot says the phrase with Say It, as a user does once the last call has been heard out:
    ' the pilot's voice plays it and, at its end, passes it to the controller, who answers at once
    ' or on the main window's one-second ticks. Gives the controllers' answers as the conversation
    ' gets them.
    Friend Function Say(text As String) As String
        HearOut()
        Dim replies As New List(Of String)
        Dim heard As P2A2021.ATCListener.PilotInteractionStartedEventHandler = Sub(phrase, suggested, pilotTalking)
                                                                                If Not pilotTalking Then replies.Add(phrase)
                                                                            End Sub
        AddHandler P2A2021.gATCListener.PilotInteractionStarted, heard
        Try
            P2A2021.gLastSayItTime = Date.MinValue
            P2A2021.SayItSpeak(text)
            Dim giveUp = Now.AddSeconds(20)
            Do
                HearOut()
                P2A2021.gOnMainSecondTimerFired()
                If (replies.Count > 0 AndAlso P2A2021.gSpeechExchangeQueue.Count = 0) OrElse Now > giveUp Then Exit Do
                Threading.Thread.Sleep(1000)
            Loop
        Finally
            RemoveHandler P2A2021.gATCListener.PilotInteractionStarted, heard
        End Try
        Return String.Join(" ", replies)
    End Function
End Module

''' <summary>
''' A stand-in for the elevation web service, listening where tests/App.config's ElevSvcSoap
''' endpoint points until disposed: each SOAP call is answered with what answer gives for the
''' operation's name and its arguments (lat, lon, lat1 ... sampleIntervalNM).
''' </summary>
Friend NotInheritable Class ElevationServiceStandIn
    Implements IDisposable
    Private ReadOnly listener As New Net.HttpListener

    Sub New(answer As Func(Of String, Dictionary(Of String, Double), Single))
        listener.Prefixes.Add("http://127.0.0.1:8735/P2AElevSvc/")
        listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim ctx = listener.GetContext()
                        Dim request = New IO.StreamReader(ctx.Request.InputStream).ReadToEnd()
                        Dim op = Text.RegularExpressions.Regex.Match(ctx.Request.Headers("SOAPAction"), "(\w+)""?$").Groups(1).Value
                        Dim args = Text.RegularExpressions.Regex.Matches(request, "<(?:\w+:)?(\w+)[^>]*>(-?[\d.E+-]+)</").Cast(Of Text.RegularExpressions.Match).
                            ToDictionary(Function(m) m.Groups(1).Value, Function(m) Double.Parse(m.Groups(2).Value, Globalization.CultureInfo.InvariantCulture))
                        Dim result = answer(op, args).ToString(Globalization.CultureInfo.InvariantCulture)
                        Dim body = Text.Encoding.UTF8.GetBytes(
                            $"<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body><{op}Response xmlns=""http://tempuri.org/"">" &
                            $"<{op}Result>{result}</{op}Result></{op}Response></s:Body></s:Envelope>")
                        ctx.Response.ContentType = "text/xml; charset=utf-8"
                        ctx.Response.ContentLength64 = body.Length
                        ctx.Response.OutputStream.Write(body, 0, body.Length)
                        ctx.Response.Close()
                    Loop
                Catch ex As Exception When Not listener.IsListening
                End Try
            End Sub) With {.IsBackground = True}
        serve.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
