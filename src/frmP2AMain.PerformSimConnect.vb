' Part of the main form that fills the split container with the map and flight-plan panels, opens
' the transponder, direct-to and COM frequency windows, and prepares state when a simulator
' connection is made. The tool windows are kept in fields and recreated only when null or
' disposed, so repeated clicks reuse one instance. PerformSimConnect first resets per-session
' globals such as voices, altitudes, handled triggers and passed waypoints. Only when the sim is
' connected and an aircraft exists does it bind data sources, wire GPS, flight-state and
' one-second timer handlers, and pass the nearest land airport to PostPilotSetup, which tunes the
' radios and announces a frequency.
Imports System.Threading

Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

    'Main Window Objects
    Private ucFpln As ucFltPln

    'Forms 
    Private xpForm As frmXPNDR
    ''' <summary>
    ''' Its VisibleChanged handler is attached once per instance, when the form is created, so the
    ''' Direct button colour follows the window.
    ''' </summary>
    Private dirtoForm As frmDirectTo
    Private comFreq As frmComFreq

    'Controls

#End Region

#Region "General map functions"
    ''' <summary>
    ''' Only map number 1 is acted on; any other number just writes the entry and exit traces.
    ''' Exceptions are traced and swallowed, and the final trace runs either way.
    ''' </summary>
    Private Sub frmP2AMainBetter_GlobalMapDisplaysRefresh(mapNum As Integer)

        Try


            Trace.WriteLine(gcALF5B53RF & mapNum)

            If mapNum = 1 Then

                'If the map is selected for display, then display the map in the main window.
                Trace.WriteLine(gcALF539DBE1)

                If ucMap1 Is Nothing Then
                    ucMap1 = New ucMap()
                    ' The sim connect and disconnect handlers are attached only when the map
                    ' control is first created, so later refreshes do not subscribe it a second
                    ' time.
                    AddHandler gSimConnected, AddressOf ucMap1.OnSimConnected
                    AddHandler gSimDisconnected, AddressOf ucMap1.OnSimDisconnected
                    Trace.WriteLine(gcALF4EB92E5)
                End If


                Trace.WriteLine(gcALF5A28F06)
                ucMap1.Dock = DockStyle.Fill

                Trace.WriteLine(gcALF2A6F148)
                Dim mapMode As String = gAppDataMgr.GetValue(gcALF004412, gcALF295BEE5).Trim

                ' Panel1 is cleared and resized only when the map is not already in it, so a
                ' repeat refresh keeps the current layout; the splitter goes to 400 or the map's
                ' minimum width, whichever is larger.
                If Not splitMain.Panel1.Controls.Contains(ucMap1) Then
                    splitMain.Panel1.Controls.Clear()
                    splitMain.Panel1Collapsed = False
                    splitMain.SplitterDistance = Math.Max(ucMap1.MinimumSize.Width, 400)
                    splitMain.Panel1.Controls.Add(ucMap1)
                End If

                ' The stored mode is parsed with Val, and values 0 through 6 are cast straight to
                ' GMapMode. For example, "3" gives mode 3, "2.7" rounds to 3 through CInt, and "9"
                ' or "-1" fall back to Ter.
                If Not String.IsNullOrEmpty(mapMode) AndAlso IsNumeric(mapMode) Then
                    If Val(mapMode) > -1 AndAlso Val(mapMode) < 7 Then
                        ucMap1.MapMode = CType(CInt(Val(mapMode)), GMapMode)
                    Else
                        'The MapMode value is out of range, set the default to Terrain.
                        ucMap1.MapMode = GMapMode.Ter
                    End If
                Else
                    'There is no value set for the MapMode, need to assign something so default to Terrain.
                    ucMap1.MapMode = GMapMode.Ter
                End If

                ucMap1.RefreshMap()

            End If

        Catch ex As Exception

            Trace.WriteLine(gcALF9605791)
            Trace.WriteLine(ex.ToString)

        End Try

        Trace.WriteLine(gcALFBB5177)

    End Sub

    ''' <summary>
    ''' Reuses one flight-plan control but reloads gGPSFlightPlan into it on every call, replacing
    ''' whatever Panel2 held.
    ''' </summary>
    Private Sub ShowFPL()

        If ucFpln Is Nothing Then ucFpln = New ucFltPln()

        ucFpln.LoadFlightPlan(gGPSFlightPlan)

        splitMain.Panel2.Controls.Clear()
        splitMain.Panel2.Controls.Add(ucFpln)
        ucFpln.Dock = DockStyle.Fill
        ' The splitter leaves the plan its minimum width, with at least 25 pixels for the left
        ' side, and never cuts below the map's minimum width. With width 1200 and a plan minimum
        ' of 400 it lands at 800, but a map minimum of 900 pushes it to 900. It reads ucMap1, so
        ' the map must already exist.
        splitMain.SplitterDistance = Math.Max(ucMap1.MinimumSize.Width, Math.Max(splitMain.Width - ucFpln.MinimumSize.Width, 25))
        splitMain.Panel2Collapsed = False

        btnFPL.ForeColor = Color.Lime

    End Sub

    ''' <summary>
    ''' Needs a sim, an aircraft and a radio stack, and otherwise does nothing.
    ''' </summary>
    Private Sub btnTransponder_Click()

        If gSim Is Nothing Then Exit Sub
        If gAcft Is Nothing OrElse gRadioStack Is Nothing Then Exit Sub
        If (xpForm Is Nothing) OrElse (xpForm.IsDisposed = True) Then
            xpForm = New frmXPNDR
            ' The window is shown before it is positioned, so its laid-out Width is used to place
            ' its right edge at panelRight, 10 pixels below that panel's top.
            xpForm.Show()
            xpForm.Location = PointToScreen(New Point(panelRight.Left - xpForm.Width, panelRight.Top + 10))
        End If
        ' Setting TopMost and calling Show again also brings an existing window forward.
        xpForm.TopMost = True
        xpForm.Show()
    End Sub

    Private Sub dirtoForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If dirtoForm.Visible = True Then
            btnDirect.ForeColor = Color.Lime
        Else
            btnDirect.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Works as a toggle: if the dialog is already visible, this call only hides it.
    ''' </summary>
    Private Sub ShowDirecToDialog()

        If (dirtoForm Is Nothing) OrElse (dirtoForm.IsDisposed = True) Then
            dirtoForm = New frmDirectTo
            AddHandler dirtoForm.VisibleChanged, AddressOf dirtoForm_VisibleChanged
        End If

        If dirtoForm.Visible Then
            dirtoForm.Hide()
            Exit Sub
        End If

        If gAcft Is Nothing Then
            MsgBox(gcALF4FBE6D, vbOKOnly + vbMsgBoxSetForeground + 262144, gcALFC2AA87)
            Exit Sub
        End If

        ' Show positions the window next to panelRight, then Hide is needed because WinForms
        ' refuses ShowDialog on a form that is already visible.
        dirtoForm.TopMost = True
        dirtoForm.Show()
        dirtoForm.Location = PointToScreen(New Point(panelRight.Left - dirtoForm.Width, panelRight.Top + 10))
        dirtoForm.Hide()
        dirtoForm.DirectFPL = gGPSFlightPlan

        ' On OK, the plan-changed callback receives the same gGPSFlightPlan reference that was
        ' handed to the dialog.
        If dirtoForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            gOnGPSFlightPlanChanged(gGPSFlightPlan)
            btnDirect.ForeColor = Color.White
        End If

    End Sub


#End Region

#Region "Streamed Frequency Radios"
    ''' <summary>
    ''' Returns early while the selector is visible, so clicking again does not reposition it.
    ''' </summary>
    Private Sub ShowComFreq(sender As System.Object, e As System.EventArgs) Handles freqDispComSTBY.Click

        'Opens the Com Freq selector when the standby com frequency is clicked.

        If gSim Is Nothing OrElse gRadioStack Is Nothing Then Return
        If comFreq IsNot Nothing AndAlso comFreq.Visible = True Then Exit Sub
        If (comFreq Is Nothing) OrElse (comFreq.IsDisposed = True) Then
            comFreq = New frmComFreq
        End If

        comFreq.Show()
        comFreq.TopMost = True

        ' Val of a missing setting is 0, so a position of 0,0 counts as "none saved" and the
        ' window is placed left of PanelLeft instead.
        Dim lLeft As Double = Val(gAppDataMgr.GetValue(gcALC88321C, ""))
        Dim lTop As Double = Val(gAppDataMgr.GetValue(gcALF6BDB9F, ""))
        If lLeft <> 0 OrElse lTop <> 0 Then
            comFreq.Location = New Point(CInt(lLeft), CInt(lTop))
        Else
            comFreq.Location = PointToScreen(New Point(PanelLeft.Left - comFreq.Width, PanelLeft.Top + 10))
        End If

    End Sub

#End Region


#Region "Simulator Connect Stuff"

    ''' <summary>
    ''' Order matters: static sim info and the voice lists are refreshed and session state is
    ''' cleared before any handlers or bindings are attached.
    ''' </summary>
    Private Sub PerformSimConnect()

        Trace.WriteLine(gcALFF1793B + gSimVersion + gcALF3EE22D + Now.ToString)
        Trace.WriteLine(gcALF7AF5EE + gATCAssignSIDs.ToString)
        Trace.WriteLine(gcALF31EE7D + gATCAssignsSTARs.ToString)
        Trace.WriteLine(gcALFD945B5 + gForceSTARAssignment.ToString)
        Trace.WriteLine(gcALF86B89E + gATCAssignsApproaches.ToString)
        Trace.WriteLine(gcALF14E6D6 + gForcePilotRunwaySelect.ToString)
        Trace.WriteLine(gcALF04A3F4 + gForceDepRwy.ToString)
        Trace.WriteLine(gcALF26121F + gForceArrRwy.ToString)
        Trace.WriteLine(gcALF85D11E & gAutoLoadRecommendedProcedures)
        Trace.WriteLine(gcALFBB5F0A & gUseRandomVoices)

        gSim.UpdateStaticInfo()

        ' Installed voices are read first, then the assigned names are loaded; the available and
        ' used lists and the frequency-to-voice map start empty for the new session.
        gInstalledVoiceNames = GetInstalledVoiceNames()

        LoadAssignedVoiceNames()

        gAvailableVoiceNames = New List(Of String)
        gUsedVoiceNames = New List(Of String)
        gFreqVoices.Clear()

        gTargetAltitude = 0
        gNextAssignedAltitude = 0

        ' Clearing both trigger sets lets flight-state triggers that were handled in an earlier
        ' session fire again.
        gATCFlt.State.LongHandledTriggers.Clear()
        gATCFlt.State.HandledTriggers.Clear()
        gATCFlt.VFRFlightFollowingActivated = False

        If gATCFlightPlan IsNot Nothing Then gATCFlightPlan = Nothing

        Dim wpt As FPWpt
        If gGPSFlightPlan IsNot Nothing Then
            ' Every GPS route waypoint is marked as not passed, so progress tracking restarts from
            ' the first one.
            For Each wpt In gGPSFlightPlan.Route
                wpt.Passed = False
            Next
        End If

        ' Everything from here on needs a live connection and an aircraft; the weather step below
        ' runs either way.
        If gSim IsNot Nothing AndAlso gSim.IsConnected AndAlso gAcft IsNot Nothing Then

            If gShowInlineGrammarHelp = True Then
                btnSayIt.Visible = True
            End If

            UpdateTransientAirports()

            'BindingSource
            Me.UIBindingSourceAction(bsSimStatus, Sub(bs As BindingSource) bs.DataSource = gSim)

            AddHandler gGPS.GPSStateChanged, AddressOf gGPS_OnGPSStateChanged

            'SF call backs.
            AddHandler gATCFlt.State.StateChanged, AddressOf ucMap1.OnFlightStateChanged
            AddHandler gMainSecondTimerFired, AddressOf gGPS.onSecondTimerFired
            AddHandler gMainSecondTimerFired, AddressOf gATCFlt.onSecondTimerFired

            Me.UIBindingSourceAction(bsAcft, Sub(bs As BindingSource) bs.DataSource = gAcft)
            Me.UIAction(Of frmP2AMain)(Me, Sub(c As Control) ApplySavedDisplayModes())


            ' Departure setup runs only when ATC exists and the aircraft is on the ground, but
            ' PostPilotSetup is called even when no airport is found, so the default COM channel
            ' still gets set.
            Dim lApt As Airport = gAcft.NearestLandAirport
            If lApt IsNot Nothing Then
                If gATC IsNot Nothing AndAlso gAcft.OnGround Then
                    lApt.SetUpForDeparture(gGPSFlightPlan, "", False)
                End If
            End If
            PostPilotSetup(lApt)
        End If

        ' Weather for the nearest airport is requested unless the current source equals
        ' gcALC3A1C9.
        If XPWeather.CurrentWeatherSource <> gcALC3A1C9 AndAlso gAcft IsNot Nothing AndAlso gAcft.NearestAirport IsNot Nothing Then
            Dim mw As METAR = XPWeather.GetWeather(gAcft.NearestAirport.ICAO_Code, True)
        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' Picks COM channel 1 when none is active, then, for an aircraft on the ground at a known
    ''' airport, tunes the radios and announces a frequency.
    ''' </summary>
    Private Sub PostPilotSetup(departureAirport As Airport)

        If gRadioStack Is Nothing OrElse gAcft Is Nothing Then Exit Sub

        ' Channel 0 means no COM is active, so channel 1 is chosen.
        If gRadioStack.ActiveComChannel = 0 Then
            gRadioStack.ActiveComChannel = 1
        End If


        If departureAirport Is Nothing OrElse gAcft Is Nothing Then Exit Sub

        'If the plane is on the ground we need to do some extra steps
        'to get the plane setup for departure.
        If gAcft.OnGround Then

            If departureAirport.ATISFrequency > 0 Then

                ' With ATIS available and the copilot handling frequencies, ATIS goes into standby
                ' and is swapped onto the active channel, then standby gets the first clearance,
                ' ground, tower or center controller. The two 800 ms sleeps block the calling
                ' thread for 1.6 seconds.
                If gCopilotChangesFrequencies Then
                    gRadioStack.StandbyComController = departureAirport.ATISControllers.FirstOrDefault()
                    Thread.Sleep(800)
                    If gRadioStack.ActiveComChannel = 1 Then
                        gRadioStack.SwapCom1()
                    Else
                        gRadioStack.SwapCom2()
                    End If

                    Thread.Sleep(800)

                    'Set the next departure frequency in standby
                    If departureAirport.ClearanceDeliveryControllers.Count > 0 Then
                        gRadioStack.StandbyComController = departureAirport.ClearanceDeliveryControllers(0)
                    ElseIf departureAirport.GroundControllers.Count > 0 Then
                        gRadioStack.StandbyComController = departureAirport.GroundControllers(0)
                    ElseIf departureAirport.TowerControllers.Count > 0 Then
                        gRadioStack.StandbyComController = departureAirport.TowerControllers(0)
                    Else
                        Dim atcs = departureAirport.NearestCenterController
                        If atcs IsNot Nothing Then gRadioStack.StandbyComController = atcs
                    End If
                End If

                'Say the ATIS frequency
                modGlobalSpeech.PublishPhrase(gcALF7F77BE & departureAirport.ATISFrequency & gcALF721126, Color.Aqua)

            Else

                'Set the departure frequency in active
                If departureAirport.ClearanceDeliveryControllers.Count > 0 Then
                    ' Without ATIS, the active COM is set directly using the same clearance,
                    ' ground, tower, center order, or cleared when no center controller exists.
                    gRadioStack.ActiveComController = departureAirport.ClearanceDeliveryControllers(0)
                ElseIf departureAirport.GroundControllers.Count > 0 Then
                    gRadioStack.ActiveComController = departureAirport.GroundControllers(0)
                ElseIf departureAirport.TowerControllers.Count > 0 Then
                    gRadioStack.ActiveComController = departureAirport.TowerControllers(0)
                Else
                    Dim atcs = departureAirport.NearestCenterController
                    If atcs Is Nothing Then
                        gRadioStack.ActiveComController = Nothing
                    Else
                        gRadioStack.ActiveComController = atcs
                    End If
                End If
            End If

            'Say the Frequency for this situation
            If departureAirport.ClearanceDeliveryControllers.Count > 0 Then
                PublishPhrase(gcALF080DCB & departureAirport.ClearanceDeliveryControllers(0).Freq & gcALF721126, Color.Aqua)
            ElseIf departureAirport.GroundControllers.Count > 0 Then
                PublishPhrase(gcALF45C40B & departureAirport.GroundControllers(0).Freq & gcALF721126, Color.Aqua)
            ElseIf departureAirport.TowerControllers.Count > 0 Then
                PublishPhrase(gcALF71053B & departureAirport.TowerControllers(0).Freq & gcALF721126, Color.Aqua)
            Else

                Dim ctr As ATCController = departureAirport.NearestCenterController
                If ctr IsNot Nothing Then
                    PublishPhrase(gcALF70A450 & ctr.Frequency & gcALF721126, Color.Aqua)
                End If
            End If
        End If

        Exit Sub

    End Sub



#End Region

End Class
