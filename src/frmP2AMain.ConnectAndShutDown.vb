' Connects the form to the flight simulator, tears that connection down, and binds form controls
' to the global simulator, aircraft, GPS and ATC objects. btnConnect_Click toggles the connection
' state: connecting goes through ConnectToSim, which builds and initialises a new simulator
' object, subscribes ShutDownApp to the simulator-disconnect event and returns the session-start
' result. ShutDownApp stops speech and chatter, detaches simulator, GPS and timer handlers, clears
' globals and ATC state, and restores buttons. Its control changes all go through UIAction or
' UIBindingSourceAction.
Imports System.Math
Imports System.Speech.Synthesis

Imports SharpDX.DirectInput

Imports BeatlesBlog.SimConnect

Imports GMap.NET

Imports P2A2021.GeoDistance
Imports P2A2021.Utility
Imports System.Runtime.CompilerServices

Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flipped at the start of every unlocked btnConnect_Click and reset to False by ShutDownApp;
    ''' its new value chooses the connect or disconnect branch.
    ''' </summary>
    Private gSimConnect As Boolean
    ''' <summary>
    ''' While True, btnConnect_Click returns at once without toggling anything.
    ''' </summary>
    Private HandsOnControlsLocked As Boolean

    ''' <summary>
    ''' These three forms are only hidden by ShutDownApp, and only when visible; they are not
    ''' disposed or set to Nothing.
    ''' </summary>
    Private FSLater As frmAutoPilot
    Private CommLater As frmComFreq
    Private NavLater As frmNavFreq

    ''' <summary>
    ''' Speech is stopped first so no ATIS phrase or chatter keeps playing while the objects it
    ''' reads from are cleared.
    ''' </summary>
    Private Sub ShutDownApp()

        ATISStopSpeak = True
        modTTSGlobal.StopSpeakingPhrase()
        ATISPhrase = ""

        KillChatter()

        ' The simulator status is marked disconnected and every handler detached before
        ' OnSimDisconnected, so no simulator, GPS or timer event reaches the form mid-teardown.
        If gSim IsNot Nothing Then
            Me.UIBindingSourceAction(bsSimStatus, Sub(b As BindingSource)
                                                      CType(b.DataSource, SimStatus).IsConnected = False
                                                  End Sub)

            RemoveHandler gSim.PTTButtonPressed, AddressOf gSim_OnPTT
            RemoveHandler gSim.PTTButtonReleased, AddressOf gSim_OnPTTReleased
            RemoveHandler gSim.SayItButtonPressed, AddressOf gSim_OnSayIt
            RemoveHandler gSim.PlayChatterHotKeyPressed, AddressOf gSim_OnToggleChatter
            RemoveHandler gSim.MiniButtonPressed, AddressOf gSim_OnMiniButton_Pressed
            RemoveHandler gSim.SpchAsstKeyPressed, AddressOf gSim_OnSpchAsst_Key_Pressed
            RemoveHandler gSim.HalfSecondTimerFired, AddressOf gSim_OnHalfSecondTimerFired

            ' These GPS and ATC timer handlers are removed only when a simulator object exists.
            RemoveHandler gGPS.GPSStateChanged, AddressOf gGPS_OnGPSStateChanged
            RemoveHandler gMainSecondTimerFired, AddressOf gGPS.onSecondTimerFired
            RemoveHandler gMainSecondTimerFired, AddressOf gATCFlt.onSecondTimerFired

            OnSimDisconnected()

        End If

        ' Each airport is checked separately, since a plan may have only one of them set.
        If gGPSFlightPlan IsNot Nothing Then
            If gGPSFlightPlan.DepartureAirport IsNot Nothing Then gGPSFlightPlan.DepartureAirport.ClearSetupOperations()
            If gGPSFlightPlan.DestinationAirport IsNot Nothing Then gGPSFlightPlan.DestinationAirport.ClearSetupOperations()
        End If

        Me.UIAction(btnConnect, Sub(c As Control)
                                    c.BackColor = Color.Black
                                End Sub)
        Me.UIAction(btnConnect, Sub(c As Control)
                                    c.Text = "F7=Disconnect"
                                End Sub)

        gATCFlightPlan = Nothing

        gATCListener = Nothing

        gAcft = Nothing
        gRadioStack = Nothing

        gSimConnect = False

        gApproachIsVectored = False

        If FSLater IsNot Nothing Then
            If FSLater.Visible Then Me.UIAction(FSLater, Sub(c As Control) c.Hide())
        End If

        If CommLater IsNot Nothing Then
            If CommLater.Visible Then
                Me.UIAction(CommLater, Sub(c As Control) c.Hide())
            End If
        End If

        If NavLater IsNot Nothing Then
            If NavLater.Visible Then
                Me.UIAction(NavLater, Sub(c As Control) c.Hide())
            End If
        End If

        ' ATC and flight state are cleared after the globals. The speech-assistant controls are
        ' then re-enabled for use without a simulator.
        gATC.Clear()

        gATCFlt.State.Clear()

        Me.UIAction(btnSayItShow, Sub(c As Control) c.Enabled = True)
        Me.UIAction(btnSayItShowPlus, Sub(c As Control) c.Enabled = True)
        Me.UIAction(btnSayIt, Sub(c As Control) c.Enabled = True)
        Me.UIAction(gbSpeechAssistant, Sub(c As Control) c.Enabled = True)
        Me.UIAction(splitSpeechAssistant, Sub(c As Control) c.Enabled = True)

    End Sub

    Private Sub LateBindControls()

        ' Binding sources are set only for objects that exist; aircraft binding also requires a
        ' simulator. The STAR and approach labels follow the ATC object's change events.
        If gSim IsNot Nothing Then
            If gAcft IsNot Nothing Then
                bsAcft.DataSource = gAcft

            End If
        End If
        If gGPS IsNot Nothing Then
            bsGPS.DataSource = gGPS

        End If
        If gSimStatus IsNot Nothing Then
            bsSimStatus.DataSource = gSimStatus

        End If
        If gATC IsNot Nothing Then
            bsATCFlt.DataSource = gATC
            AddHandler gATC.AssignedSTARChanged, Sub(name) UIAction(lblAssgnSTAR, Sub(c As Control) c.Text = name)
            AddHandler gATC.AssignedAPPRChanged, Sub(name) UIAction(lblAssgnAPPR, Sub(c As Control) c.Text = name)
        End If
    End Sub

    ''' <summary>
    ''' Example: gSimConnect False → True, so a connect is tried. If ConnectToSim returns False, the
    ''' button keeps its old look and gSimConnect stays True, so the next click takes the disconnect
    ''' branch.
    ''' </summary>
    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click

        If HandsOnControlsLocked Then Exit Sub

        Try
            Cursor = Cursors.WaitCursor
            gSimConnect = Not gSimConnect

            If gSimConnect Then
                ' The flight state is reset to Initialized before connecting, so the new session
                ' starts from the beginning.
                If gATCFlt IsNot Nothing Then
                    gATCFlt.State.State = FlightState.Initialized
                End If

                If ConnectToSim() Then

                    btnConnect.BackColor = Color.Lime
                    btnConnect.Text = "F7=Connected"

                    'Take care of things we might have missed since startup
                    If gGPSFlightPlan IsNot Nothing Then
                        gOnGPSFlightPlanChanged(gGPSFlightPlan)
                    End If

                    'Display tail number everywhere
                    UpdateCallSignDisplays(gATCFlt.FullCallSign)

                    If Not gSilenceConnectTone Then
                        PlaySystemSound("Connect Tone", 1D)
                    End If

                    ' Listening is enabled and pause is cleared only after a successful connect.
                    gATCListener.ListeningEnabled = True
                    btnPause.ForeColor = Color.White
                    btnPause.Text = "SHIFT+F9 Pause"
                    gSim.UserPaused = False

                End If
            Else
                btnConnect.BackColor = Color.Black
                btnConnect.Text = "F7=Disconnect"

                'Clear Sim Connections
                DisconnectFromSim()

                'clear ATC variables
                gATCListener = Nothing
                gAcft = Nothing
                gRadioStack = Nothing

                ' Unlike connecting, this tone ignores gSilenceConnectTone.
                PlaySystemSound("Connect Tone", 1D)

            End If

        Catch ex As Exception
            ' Any exception is logged to Trace with the method name, and the Finally block always
            ' restores the cursor.
            Trace.WriteLine(NameOf(btnConnect_Click))
            Trace.WriteLine(ex.ToString)

        Finally
            Cursor = Cursors.Default
        End Try


    End Sub

    Private Function ConnectToSim() As Boolean

        Try
            ' Any previous simulator object is dropped and replaced by a fresh instance before
            ' Init.
            gSim = Nothing
            gSim = New P2ASimulatorFSUIPC
            gSim.Init()

            If gSim.FSUIPCIsOpen Then
                ' Subscribing ShutDownApp here lets a disconnect raised by the simulator run the
                ' same teardown as the form.
                AddHandler gSimDisconnected, AddressOf ShutDownApp
                OutputMessage("Sim Connection Via SimConnect (Both) Connection Established", Color.Aqua)

                Return StartSimSession()

            Else
                OutputMessage("Sim Connection Failed.   Trying again in 2 seconds", Color.Aqua)
            End If

        Catch ex As Exception
            Trace.WriteLine(NameOf(ConnectToSim))
            Trace.WriteLine(ex.ToString)

            ' Both the exception path and the not-open path return False, so the caller skips its
            ' connected-state updates.
            Return False

        End Try

        Return False
    End Function


End Class
