Imports SharpDX.DirectInput

''' <summary>
''' Central event hub. Each gOnX method raises its gX event on the caller's own thread, so every
''' handler has finished before gOnX returns. Raising an event with no handlers attached does
''' nothing.
''' </summary>
Module modP2AEventGlobal

    Public Event gSimSecondTimerFired()
    Public Event gControllerVolumeChanged()
    Public Event gSimPausedChanged(ByVal Paused As Boolean)
    Public Event gMapCenterRequest(Pos As GeoPoint)

    ''' <summary>
    ''' Simtime Timer fired once per game second
    ''' </summary>
    Public Sub gOnSimSecondTimerFired()
        RaiseEvent gSimSecondTimerFired()
    End Sub

    Public Sub gOnControllerVolumeChanged()
        RaiseEvent gControllerVolumeChanged()
    End Sub

    ''' <summary>
    ''' Sim paused state changed
    ''' </summary>
    ''' <param name="Paused">True if paused else False</param>
    Public Sub gOnSimPausedChanged(ByVal Paused As Boolean)
        RaiseEvent gSimPausedChanged(Paused)
    End Sub
    ''' <summary>
    ''' Event raised when map needs to center on current position.
    ''' </summary>
    ''' <param name="Pos"></param>
    ''' <remarks></remarks>
    Public Sub gOnMapCenterRequest(Pos As GeoPoint)
        RaiseEvent gMapCenterRequest(Pos)
    End Sub

#Region "Main Events"
    Public Event gMainSecondTimerFired()

    ''' <summary>
    ''' Main timer fired once per second
    ''' </summary>
    Public Sub gOnMainSecondTimerFired()
        RaiseEvent gMainSecondTimerFired()
    End Sub
#End Region

#Region "Call Sign change"
    Public Event gCallSignChanged(NewCallSign As CallSign)
    Public Sub gOnCallSignChanged(NewCallSign As CallSign)
        RaiseEvent gCallSignChanged(NewCallSign)
    End Sub

#End Region

#Region "ATC Controller Added, FlightPlan Changed Event"
    Public Event gATCControllerAdded(Ctlr As ATCController)
    Public Event gATCFlightPlanChanged(ByVal NewFltPln As FltPlan)

    Public Sub gOnATCControllerAdded(Ctlr As ATCController)
        RaiseEvent gATCControllerAdded(Ctlr)
    End Sub

    ''' <summary>
    ''' Fired when the current ATC Flight Plan has changed.
    ''' </summary>
    ''' <param name="NewFltPln"></param>
    Public Sub gOnATCFlightPlanChanged(ByVal NewFltPln As FltPlan)
        ' The global is assigned before validation and before the event is raised. Handlers then
        ' get the validated plan, and gATCFlightPlan already holds it if they read it instead of
        ' the argument.
        gATCFlightPlan = NewFltPln
        gATCFlightPlan.Validate(True, 0, False)
        Trace.WriteLine("gOnATCFlightPlanChanged")
        ' The global is passed rather than NewFltPln; both refer to the same object, which
        ' Validate has just processed.
        RaiseEvent gATCFlightPlanChanged(gATCFlightPlan)
    End Sub
#End Region

#Region "GPS, Distance to TOD Changed Event"
    Public Event gTODDistanceChanged(ByVal NewDist As Integer)
    Public Event gGPSTODPositionChanged(ByVal Pos As GeoPoint)
    Public Event gGPSFlightPlanChanged(ByVal NewFltPlan As FltPlan)
    Public Event gGPSFlightPlanFiled(ByVal NewFltPln As FltPlan)
    Public Event gTaxiRouteChanged(ByVal NewTaxiRoute As TaxiRoute)
    Public Event gSelectedGateChanged(ByVal NewGate As Gate)

    ''' <summary>
    ''' TOD Distance has Changed
    ''' </summary>
    ''' <param name="NewDist">New TOD Disctance in ft</param>
    Public Sub gOnTODDistanceChanged(ByVal NewDist As Integer)
        RaiseEvent gTODDistanceChanged(NewDist)
    End Sub

    ''' <summary>
    ''' TOD Position changed
    ''' </summary>
    Public Sub gOnGPSTODPositionChanged(ByVal Pos As GeoPoint)
        RaiseEvent gGPSTODPositionChanged(Pos)
    End Sub

    ''' <summary>
    ''' Fired when the current GPS Flight Plan has changed.
    ''' 
    ''' Listening Forms:
    ''' modGPS
    ''' </summary>
    ''' <param name="NewFltPln"></param>
    Public Sub gOnGPSFlightPlanChanged(ByVal NewFltPln As FltPlan)
        ' The global is set first, so handlers that read gGPSFlightPlan instead of the argument
        ' already see the new plan.
        gGPSFlightPlan = NewFltPln
        Trace.WriteLine("gOnGPSFlightPlanChanged" & Now.ToString)
        RaiseEvent gGPSFlightPlanChanged(gGPSFlightPlan) 'Both GPS/FltPln and Map listen for this
    End Sub

    ''' <summary>
    ''' Fired when the current Flt Plan is being Filed
    ''' </summary>
    ''' <param name="NewFltPln"></param>
    ''' <remarks>This event is raised here and is handled in modFltPln to format and send the message</remarks>
    Public Sub gOnGPSFlightPlanFiled(ByVal NewFltPln As FltPlan)
        RaiseEvent gGPSFlightPlanFiled(NewFltPln)
    End Sub

    ''' <summary>
    ''' Fired when the taxi rotue selection has changed
    ''' </summary>
    ''' <param name="NewTaxiRoute"></param>
    ''' <remarks>Listening Forms:
    ''' M33Enroute, ChkLst</remarks>
    Public Sub gOnTaxiRouteChanged(ByVal NewTaxiRoute As TaxiRoute)
        RaiseEvent gTaxiRouteChanged(NewTaxiRoute)
    End Sub
    ''' <summary>
    ''' Fired when a new gate is seleced from List
    ''' </summary>
    ''' <param name="NewGate"></param>
    ''' <remarks>Listeinning Forms:
    ''' ATC, M33Airport</remarks>
    Public Sub gOnSelectedGateChanged(ByVal NewGate As Gate)
        ' The global is set before raising, so gSelectedGate and the handler argument agree while
        ' the handlers run.
        gSelectedGate = NewGate
        RaiseEvent gSelectedGateChanged(NewGate)
    End Sub
#End Region

#Region "Arrive At Pt Events (Taxi Hold Locations)"
    Public Event gArrivedAtHoldPt(ByVal HoldPt As TaxiHoldPoint)
    ''' <summary>
    ''' Fired when aircraft arrive at a HOLD Location (a node with activity applying to it such as an IFR, ILS or RWY holding point)
    ''' </summary>
    ''' <param name="HoldPt"></param>
    Public Sub gOnArrivedAtHoldPt(ByVal HoldPt As TaxiHoldPoint)
        RaiseEvent gArrivedAtHoldPt(HoldPt)
    End Sub

    Public Event gArrivedAtDepartureRunway(ByVal HoldPt As TaxiHoldPoint)
    ''' <summary>
    ''' Fired when aircraft arrive at departure runway
    ''' </summary>
    ''' <remarks>F16ATC, M33enroute, MFPLN, ATC, FLTPLN</remarks>
    Public Sub gOnArrivedAtDepartureRunway(ByVal HoldPt As TaxiHoldPoint)
        RaiseEvent gArrivedAtDepartureRunway(HoldPt)
    End Sub
    Public Event gArrivedAtTakeoffPoint()
    ''' <summary>
    ''' Fired when aircraft has arrived at the end of the departure runway
    ''' </summary>
    ''' <remarks>M33Airport, M33Enroute, MFpln, ATC, FLTPln</remarks>
    Public Sub gOnArrivedAtTakeoffPoint()
        RaiseEvent gArrivedAtTakeoffPoint()
    End Sub

    Public Event gAircraftLiftoff()
    Public Event gAircraftTouchdown()

    Public Event gAircraftExitRunwayAfterLanding()
    ''' <summary>
    ''' This event fires when the aircraft has taxi off the runway
    ''' This is used to test that the pax are ready to go to taxi in
    ''' </summary>
    ''' <remarks>
    ''' M33aircraft, Enroute (gPosIsLanded)
    ''' </remarks>
    Public Sub gOnAircraftExitRunwayAfterLanding()
        RaiseEvent gAircraftExitRunwayAfterLanding()
    End Sub

#End Region

#Region "Active Waypoint Changed Event"
    Public Event gActiveATCWaypointChanged(ByVal Wpt As FPWpt)
    Public Event gActiveGPSWaypointChanged(ByVal Wpt As FPWpt)

    ''' <summary>
    '''  Fires when gGPSIdxToWpt changes and gATCIdxToWpt changes, when called from FPLN
    ''' </summary>
    ''' <param name="Wpt"></param>
    Public Sub gOnActiveATCWaypointChanged(ByVal Wpt As FPWpt)
        If Wpt IsNot Nothing Then
            Trace.WriteLine("gOnActiveATCWaypointChanged" & Wpt.Identifier)
        Else
            Trace.WriteLine("gOnActiveATCWaypointChanged WPT = NOTHING")
        End If
        ' The event is raised even when Wpt is Nothing, so handlers of gActiveATCWaypointChanged
        ' must accept Nothing.
        RaiseEvent gActiveATCWaypointChanged(Wpt)
    End Sub
    ''' <summary>
    ''' Fires when gGPSIdxToWpt changes and gFltPlnIdxToWPT changes, when called from FPLN (i.e. current to waypoint changes)
    ''' </summary>
    ''' <param name="Wpt"></param>
    Public Sub gOnActiveGPSWaypointChanged(ByVal Wpt As FPWpt)
        ' A Nothing waypoint does nothing at all: no event and no trace line.
        If Not Wpt Is Nothing Then
            ' The GPS event is raised only when Via is set and does not start with "sid" in any
            ' letter case. A waypoint whose Via is "SID1" is traced but never announced.
            If Not Wpt.Via Is Nothing Then
                If Not Wpt.Via.ToLower.StartsWith("sid") Then
                    RaiseEvent gActiveGPSWaypointChanged(Wpt)
                End If
            End If
            If Not Wpt Is Nothing Then
                Trace.WriteLine("gOnActiveGPSWaypointChanged" & Wpt.Identifier)
            Else
                Trace.WriteLine("gOnActiveGPSWaypointChanged WPT = NOTHING")
            End If
        End If
    End Sub

    Public Event gNextWaypointReached(ByVal Wpt As FPWpt)
    Public Sub gOnNextWaypointReached(ByVal Wpt As FPWpt)
        RaiseEvent gNextWaypointReached(Wpt)
    End Sub
    Public Event gLastWaypointReached(ByVal Wpt As FPWpt)
    Public Sub gOnLastWaypointReached(ByVal Wpt As FPWpt)
        RaiseEvent gLastWaypointReached(Wpt)
    End Sub

    Public Event gNearNextWaypoint(ByVal Wpt As FPWpt)
    ''' <summary>
    ''' Fired when GPS is setup, PseudoFPWpt is set, the PseudoFPWPt is activated or when the GPS is Deactivated.
    ''' </summary>
    ''' <param name="Wpt"></param>
    Public Sub gOnNearNextWaypoint(ByVal Wpt As FPWpt)
        RaiseEvent gNearNextWaypoint(Wpt)
    End Sub


    ''' <summary>
    ''' This happens only once at initialization of the FlightPlan
    ''' </summary>
    ''' <remarks>
    ''' Last Star Wpt event is handled by only F15ATc Updtfplncmbo
    ''' It is importnat to ensure that all members of the next waypoints will 
    ''' remaining to next STAR have not had there SortIdx values changed unless
    ''' they are part of the STAR.
    ''' </remarks>
    Public Event gFirstSTARWaypointReached(ByVal Wpt As FPWpt)
    Public Sub gOnFirstSTARWaypointReached(ByVal Wpt As FPWpt)
        RaiseEvent gFirstSTARWaypointReached(Wpt)
    End Sub
    Public Event gLastSTARWaypointReached(ByVal Wpt As FPWpt)
    Public Sub gOnLastSTARWaypointReached(ByVal Wpt As FPWpt)
        RaiseEvent gLastSTARWaypointReached(Wpt)
    End Sub
    Public Event gFirstAPPRWaypointReached(ByVal Wpt As FPWpt)
    Public Sub gOnFirstAPPRWaypointReached(ByVal Wpt As FPWpt)
        RaiseEvent gFirstAPPRWaypointReached(Wpt)
    End Sub
    Public Event gLastAPPRWaypointReached(ByVal Wpt As FPWpt)
    Public Sub gOnLastAPPRWaypointReached(ByVal Wpt As FPWpt)
        RaiseEvent gLastAPPRWaypointReached(Wpt)
    End Sub
#End Region

#Region "Room Entry Events (Tower & Departure, Approach, Center, Approach&Landing & TowerDESI)"
    Public Event gEnrouteCheck()
    Public Event gTowerRadiusReached()
    Public Event gDepartureRadiusReached()
    Public Event gCenterRadiusReached()
    Public Event gApproachRadiusReached()
    Public Event gDestinationTowerRadiusReached()

    Public Sub gOnTowerRadiusReached()
        RaiseEvent gTowerRadiusReached()
    End Sub
    Public Sub gOnDepartureRadiusReached()
        RaiseEvent gDepartureRadiusReached()
    End Sub
    Public Sub gOnApproachRadiusReached()
        RaiseEvent gApproachRadiusReached()
    End Sub
    Public Sub gOnDestinationTowerRadiusReached()
        RaiseEvent gDestinationTowerRadiusReached()
    End Sub
    Public Sub gOnCenterRadiusReached()
        RaiseEvent gCenterRadiusReached()
    End Sub

#End Region

#Region "AssignedAltitude and Assigned Heading Event"
    Public Event gAssignedAltitudeChanged(ByVal NewAlt As Integer)
    Public Event gAssignedHeadingChanged(ByVal NewHdg As Integer)

    Public Sub gOnAssignedAltitudeChanged(ByVal NewAlt As Integer)
        RaiseEvent gAssignedAltitudeChanged(NewAlt)
    End Sub
    Public Sub gOnAssignedHeadingChanged(ByVal NewHdg As Integer)
        RaiseEvent gAssignedHeadingChanged(NewHdg)
    End Sub
#End Region

    Public Event gSayItSpeaking()
    Public Event gSayItStopSpeaking()

    Public Sub gOnSayItSpeaking()
        RaiseEvent gSayItSpeaking()
    End Sub
    Public Sub gOnSayItStopSpeaking()
        RaiseEvent gSayItStopSpeaking()
    End Sub

    Public Event gAptCtlrFrequenciesChanged(Apt As Airport)

    Public Sub gOnAptCtlrFrequenciesChanged(Apt As Airport)
        RaiseEvent gAptCtlrFrequenciesChanged(Apt)
    End Sub

#Region "Audio Control events"
    Public Event gLoadBackgroundAudioNeeded()
    Public Event gAudioMuted()
    Public Event gAudioUnmuted()
    Public Event gAudioVolumeDown()
    Public Event gAudioVolumeUp()

    Public Sub gOnLoadBackgroundAudioNeeded()
        RaiseEvent gLoadBackgroundAudioNeeded()
    End Sub
    Public Sub gOnAudioMuted()
        RaiseEvent gAudioMuted()
    End Sub
    Public Sub gOnAudioUnmuted()
        RaiseEvent gAudioUnmuted()
    End Sub
    Public Sub gOnAudioVolumeDown()
        RaiseEvent gAudioVolumeDown()
    End Sub
    Public Sub gOnAudioVolumeUp()
        RaiseEvent gAudioVolumeUp()
    End Sub
#End Region

#Region "SimConnected/Disconnected Event"
    Public Event gSimConnected()
    Public Event gSimDisconnected()

    Public Sub gOnSimConnected()
        RaiseEvent gSimConnected()
    End Sub

    Public Sub gOnSimDisconnected()
        RaiseEvent gSimDisconnected()
    End Sub

#End Region

#Region "SpeechOutput Key Event"
    ' Speech Output HotKey, to invoke SayOutput event
    Public mSpeechOutputKey As simHotKey = New simHotKey

    ''' <summary>
    ''' When the hotKey event is invoked, raise the form's HotKeyPressed event
    ''' </summary>
    Public Event SpeechOutputKeyPressed(sender As Object, e As EventArgs)

    ''' <summary>
    ''' This overload only registers the key. The KeyPressed handler is attached by the
    ''' parameterless InitSpeechOutputKey, so presses reach SpeechOutputKeyPressed only after that
    ''' has run.
    ''' </summary>
    Public Sub InitSpeechOutputKey(KeyCode As Integer, KeyMod As Integer)
        If KeyCode > 0 Then
            ' The speech key always passes True as the third argument. The copilot key passes Not
            ' gHotKeysRequireFocus instead.
            mSpeechOutputKey.RegisterHotKey(KeyCode, KeyMod, True)
        End If
    End Sub

    Public Sub InitSpeechOutputKey()
        Dim KeyCode As Double
        Dim KeyMod As Integer
        If mSpeechOutputKey IsNot Nothing Then
            ' When the stored code is not a positive number, no hotkey is registered below.
            KeyCode = Val(gAppDataMgr.GetValue("SpeechOutputKeyCode", ""))
            KeyMod = Val(gAppDataMgr.GetValue("SpeechOutputKeyMod", ""))
            ' Removing the handler before adding it keeps repeated calls from attaching it twice,
            ' which would raise SpeechOutputKeyPressed twice per press.
            RemoveHandler mSpeechOutputKey.KeyPressed, AddressOf mSpeechOutputKey_KeyPressed
            AddHandler mSpeechOutputKey.KeyPressed, AddressOf mSpeechOutputKey_KeyPressed
            If KeyCode > 0 Then
                mSpeechOutputKey.RegisterHotKey(KeyCode, KeyMod, True)
            End If
        End If

    End Sub
    ''' Raise this form's HotKeyPressed event.
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mSpeechOutputKey_KeyPressed(sender As Object, e As EventArgs)
        Dim WindowName As String
        WindowName = GetActiveWindowName()

        ' The enable flag is checked at press time. Turning it off suppresses the event but leaves
        ' the hotkey registered.
        If gSpeechOutputHotKeyEnabled Then
            ' When focus is required, the upper-cased title of the active window must match one of
            ' these names. FLTSIM2020 must be a prefix; the others may appear anywhere. For
            ' example, a title of "Prepar3D" becomes "PREPAR3D" and matches.
            If Not gHotKeysRequireFocus _
                    OrElse WindowName.ToUpper.Contains("PILOT2ATC") _
                    OrElse WindowName.ToUpper.StartsWith("FLTSIM2020") _
                    OrElse WindowName.ToUpper.Contains("SAYINTENTIONS") _
                    OrElse WindowName.ToUpper.Contains("MICROSOFT FLIGHT SIMULATOR") _
                    OrElse WindowName.ToUpper.Contains("PREPAR3D") _
                    OrElse WindowName.ToUpper.Contains("LOCKHEED MARTIN") _
                    OrElse WindowName.ToUpper.Contains("P3DV4.EXE") _
                    OrElse WindowName.ToUpper.Contains("XPLANE") Then
                RaiseEvent SpeechOutputKeyPressed(sender, e)
            End If
        End If

    End Sub

#End Region


#Region "CopilotRespondToRadio Key"
    ' CopilotRespondToRadio HotKey, to invoke CopilotRespondToRadio event
    Public mCopilotRespondToRadioKey As simHotKey = New simHotKey
    Public mCopilotRespondToRadioJoystk As simJoystick = New simJoystick

    ''' <summary>
    ''' When the hotKey event is invoked, raise the form's HotKeyPressed event
    ''' </summary>
    Public Event CopilotRespondToRadioButtonPressed(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Key Code is known.
    ''' </summary>
    ''' <param name="KeyCode"></param>
    ''' <param name="KeyMod"></param>
    Public Sub InitCopilotRespondToRadioKey(KeyCode As Integer, KeyMod As Integer)
        ' Unlike the speech key, this registration also requires
        ' gEnableCopilotRespondToRadioHotKey. It attaches no handler; the parameterless
        ' InitCopilotRespondToRadioKey does that.
        If KeyCode > 0 _
            AndAlso gEnableCopilotRespondToRadioHotKey Then
            mCopilotRespondToRadioKey.RegisterHotKey(KeyCode, KeyMod, Not gHotKeysRequireFocus)
        End If
    End Sub

    ''' <summary>
    ''' This detaches the handler and clears the registrations. Calling InitCopilotRespondToRadioKey
    ''' afterwards attaches and registers again.
    ''' </summary>
    Public Sub DeactivateCopilotRespondToRadioKey()
        RemoveHandler mCopilotRespondToRadioKey.KeyPressed, AddressOf mCopilotRespondToRadioKey_KeyPressed
        mCopilotRespondToRadioKey.ClearHotKeyRegistrations()
    End Sub

    Public Sub InitCopilotRespondToRadioJoyStick()
        Dim CopilotRespondToRadioJoyGuid As String
        If mCopilotRespondToRadioKey IsNot Nothing Then
            'Init an instance of the JoyStick with this ButtonPressed event capture
            'Clear the ButtonPressed event caputure first to prevent duplicate firing
            RemoveHandler mCopilotRespondToRadioJoystk.ButtonPressed, AddressOf mCopilotRespondToRadioJoystk_ButtonPressed
            AddHandler mCopilotRespondToRadioJoystk.ButtonPressed, AddressOf mCopilotRespondToRadioJoystk_ButtonPressed

            ' The joystick name and GUID are both read into globals, but only the name is used to
            ' choose the device below.
            gCopilotRespondToRadioJoyName = gAppDataMgr.GetValue("CopilotRespondToRadioJoyName", "")
            CopilotRespondToRadioJoyGuid = gAppDataMgr.GetValue("CopilotRespondToRadioJoyGuid", "")

            If String.IsNullOrEmpty(CopilotRespondToRadioJoyGuid) Then
                gCopilotRespondToRadioJoyGuid = Guid.Empty
            Else
                ' Guid.Parse throws a FormatException if the stored GUID text is malformed.
                gCopilotRespondToRadioJoyGuid = Guid.Parse(CopilotRespondToRadioJoyGuid)
            End If

            ' With no devices present, ActiveDeviceIndex is left as it was.
            If mCopilotRespondToRadioJoystk.Devices.Count > 0 Then
                Dim DeviceInstance As DeviceInstance = mCopilotRespondToRadioJoystk.Devices.Find(Function(C As DeviceInstance) C.InstanceName = gCopilotRespondToRadioJoyName)
                ' If no device has the stored name, the first device is used rather than none.
                If DeviceInstance Is Nothing Then
                    mCopilotRespondToRadioJoystk.ActiveDeviceIndex = 0
                Else
                    mCopilotRespondToRadioJoystk.ActiveDeviceIndex = mCopilotRespondToRadioJoystk.Devices.IndexOf(DeviceInstance)
                End If
            End If
        End If
    End Sub

    Public Sub InitCopilotRespondToRadioKey()
        If mCopilotRespondToRadioKey IsNot Nothing Then
            ' When the hotkey is disabled, this method neither attaches a handler nor clears
            ' earlier registrations; DeactivateCopilotRespondToRadioKey does the clearing.
            If gEnableCopilotRespondToRadioHotKey Then
                ' The values are kept in globals, so other code sees the same code and modifier
                ' that were registered here.
                gCopilotRespondToRadioKeyCode = Val(gAppDataMgr.GetValue("CopilotRespondToRadioKeyVal", ""))
                gCopilotRespondToRadioKeyMod = Val(gAppDataMgr.GetValue("CopilotRespondToRadioKeyMod", ""))
                ' Remove-then-add keeps repeated initialisation from raising the event twice per
                ' key press.
                RemoveHandler mCopilotRespondToRadioKey.KeyPressed, AddressOf mCopilotRespondToRadioKey_KeyPressed
                AddHandler mCopilotRespondToRadioKey.KeyPressed, AddressOf mCopilotRespondToRadioKey_KeyPressed
                If gCopilotRespondToRadioKeyCode > 0 Then
                    mCopilotRespondToRadioKey.RegisterHotKey(gCopilotRespondToRadioKeyCode, gCopilotRespondToRadioKeyMod, Not gHotKeysRequireFocus)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Raise this form's HotKeyPressed event.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mCopilotRespondToRadioKey_KeyPressed(sender As Object, e As EventArgs)
        Dim WindowName As String
        WindowName = GetActiveWindowName()


        If gEnableCopilotRespondToRadioHotKey Then
            If Not gHotKeysRequireFocus _
                    OrElse WindowName.ToUpper.Contains("PILOT2ATC") _
                    OrElse WindowName.ToUpper.StartsWith("FLTSIM2020") _
                    OrElse WindowName.ToUpper.Contains("SAYINTENTIONS") _
                    OrElse WindowName.ToUpper.Contains("MICROSOFT FLIGHT SIMULATOR") _
                    OrElse WindowName.ToUpper.Contains("PREPAR3D") _
                    OrElse WindowName.ToUpper.Contains("LOCKHEED MARTIN") _
                    OrElse WindowName.ToUpper.Contains("P3DV4.EXE") _
                    OrElse WindowName.ToUpper.Contains("XPLANE") Then
                ' The sender is Nothing, the same as on the joystick path, so handlers cannot tell
                ' a key press from a button press by the sender.
                RaiseEvent CopilotRespondToRadioButtonPressed(Nothing, e)
            End If
        End If

    End Sub

    Private Sub mCopilotRespondToRadioJoystk_ButtonPressed(sender As Object, e As JoystickButtonPressedEventArgs)
        ' Only the configured button raises the event; other buttons are ignored. This path checks
        ' neither window focus nor gEnableCopilotRespondToRadioHotKey.
        If e.ButtonNumber = gCopilotRespondToRadioBtnNum Then
            RaiseEvent CopilotRespondToRadioButtonPressed(Nothing, New System.EventArgs)
        End If
    End Sub

#End Region

End Module
