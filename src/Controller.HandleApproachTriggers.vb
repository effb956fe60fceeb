#If Not PocketPC Then
Imports SharpDX
Imports SharpDX.DirectInput
#End If

Partial Public Class Controller

#Region "Properties"
    Private AltitudeCalloutDelayCount As Integer
    Private ElevatorHasBeenCalledOut As Boolean
    Private NumOf360sTurns As Integer
    Private AirframeStartTurnHdg As Single
    Private CurrentHeading As Single
    Private m_IsNewWaypoint As Boolean

    Public Property IsNewWaypoint As Boolean
        Get
            Return m_IsNewWaypoint
        End Get
        Set(value As Boolean)
            m_IsNewWaypoint = value
        End Set
    End Property

#End Region

#Region "Arrival"
    ''' <summary>
    ''' The heading follows the leg from the previous waypoint to the next one. When there is no
    ''' previous waypoint it points from the aircraft to the next waypoint.
    ''' </summary>
    Private Sub HandleTriggerClearedForApproach(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        Trace.WriteLine("Handling ClearedApproach: " + Now.ToLongTimeString)

        'Update the OnApproachCourse state variable.  It may have been switched off due to a SharpTurn condition during
        'a VectoredIFRApproach.
        gATCFlt.State.IsOffApproachCourse = False

        If Not gATCFlt.NextWaypoint.PreviousWaypoint Is Nothing Then
            gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, CSng(gATCFlt.NextWaypoint.MagVar)))))
        Else
            gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position, CSng(gATCFlt.NextWaypoint.MagVar)))))
        End If
        ' Both turn-tracking fields must hold the new heading before HandleTriggerTurnToHeading
        ' runs.
        AirframeStartTurnHdg = gATC.NewAssignedHeading
        CurrentHeading = gATC.NewAssignedHeading
        Call HandleTriggerTurnToHeading(SpeechStr, SubTitleStr, False, True, False, TurnDirection.ShortestTurn)

        ' The flag is raised only around CheckAssignedAltitude and lowered straight after it, so
        ' later altitude checks still call out.
        ElevatorHasBeenCalledOut = True 'Suppresses callout

        '1/6/15.  Update our assigned altitude to the altitude of the ClearedApproach Waypoint.  This is a work-around
        'to fact that the ClearedApproach waypoint is sometimes calculated to be at a significantly lower altitude
        'than our assigned altitude
        gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude

        ' Unlike the vectoring path, the waypoint altitude is assigned here even when it is higher
        ' than the current assignment.
        CheckAssignedAltitude(SpeechStr, SubTitleStr, True, True, False)
        ElevatorHasBeenCalledOut = False

        'Check if ATC is asking us to land before declaring AI traffic for Takeoff
        'Do not declare AI traffic as being on the Destination runway if this has already been done due to ClearedToLand state
        If gATCFlt.State.State <> FlightState.ClearedToLand AndAlso gATCFlt.State.State <> FlightState.ClearedTouchAndGo Then
            ' AI controllers never issue the landing clearance.
            If Me.ATC.Type <> ATCControllerType.AI Then
                If gATCFlt.State.State <> FlightState.ClearedToLand Then
                    'We have done this already due to ClearedToLand state
                    If gAITrafficOnRunway.Count = 0 Then
                        'Only return Wind info if there is no AITraffic on runway
                        SpeechStr &= gATCFlt.SpokenWinds(Me.Airport) & ". Cleared to land runway " & gATC.SpokenAssignedRunway
                        ' Plain assignment replaces any turn or altitude subtitle, so only the
                        ' clearance is shown.
                        SubTitleStr = "Cleared to land runway " & gATC.SpokenAssignedRunway & "."
                        gATCFlt.State.State = FlightState.ClearedToLand
                    End If
                    '.State will already be ClearedToLand and we have already returned SpeechStr with Winds and Cleared to land.
                    'Don't return anything else
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Do not reset the IsNewWaypoint flag in this routine, because the same new Waypoint logic is used for vectors to and from waypoints
    ''' and the RTB speech is triggered by detecting the flag.  Therefore, the IsNewWaypoint flag must be reset elsewhere 
    ''' </summary>
    ''' <param name="SpeechStr"></param>
    ''' <param name="SubTitleStr"></param>
    ''' <remarks></remarks>
    Private Sub HandleTriggerNewWaypoint(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        Trace.WriteLine("Handling NewWaypoint: " + Now.ToLongTimeString)
        Dim DestAirport As Airport
        Dim ap As ApproachPlan

        If gATCFlightPlan Is Nothing Then Exit Sub

        ' The approach is taken from ActiveApproachPlan only while none is assigned; later changes
        ' to ActiveApproachPlan are ignored once an approach has been set.
        If gATC.AssignedApproach Is Nothing Then
            If gATCFlightPlan.ActiveApproachPlan Is Nothing Then
                'There is no Approach Plan
                Exit Sub
            Else
                'First time on this routine
                'Assign the main approach for this flight
                'Use the gATCFlightPlan.ActiveApproachPlan
                gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
            End If
        End If

        ' Recorded on every call that gets past the checks above, including calls that end up in
        ' the ClearedForApproach branch.
        gATCFlt.State.LongHandledTriggers.Add("NewWaypoint") 'Allows a next new waypoint to be issued next time after vector
        If Me.Airport Is Nothing Then
            'We have not selected an Airport as yet and the active ACFT is en-route heading for the Destination
            DestAirport = gATCFlightPlan.DestinationAirport
        Else
            'We have made a call to gATCtower or set a Tower region, so we should have already
            'selected an Airport and Parking Point
            DestAirport = Me.Airport
        End If

        ap = gATC.AssignedApproach

        If Not ap Is Nothing Then
            gATC.AssignedRunway = ap.Runway
        End If

        ' Approach types not listed in this Select Case produce no arrival speech, but they can
        ' still get the class callout below.
        If gATCFlt.State.State <> FlightState.ClearedForApproach Then
            'A new waypoint call during an Arrival
            Select Case gATC.AssignedApproach.Type
                Case ApproachType.ILS
                    Arrival_ILS(SpeechStr, SubTitleStr)

                Case ApproachType.VisualStraightIn
                    Arrival_Visual(SpeechStr, SubTitleStr)

                Case ApproachType.VFRPattern
                    Arrival_VFRPattern(SpeechStr, SubTitleStr)

                Case ApproachType.VOR_DME, ApproachType.VORTAC, ApproachType.VOR
                    Arrival_VOR(SpeechStr, SubTitleStr)

                Case ApproachType.NDB, ApproachType.NDB_DME
                    Arrival_NDB(SpeechStr, SubTitleStr)

                Case ApproachType.RNAV, ApproachType.GPS
                    Arrival_IFR(SpeechStr, SubTitleStr)

                Case ApproachType.VFROverheadPattern
                    Arrival_VFROverheadPatternApproach(SpeechStr, SubTitleStr)
            End Select

            ' The "Approach Control" check is case-sensitive and the "tower" check is not; either
            ' match suppresses the callout, so a hand-off is never followed by it.
            If Not SpeechStr.Contains("Approach Control") Then
                If Not SpeechStr.ToLower.Contains("tower") Then 'Callout Class 4 or 5
                    SpeechStr &= MakeCallout(False, DestAirport, False)
                    SubTitleStr &= MakeCallout(False, DestAirport, False)
                End If
            End If
            ' Exit Sub keeps the ClearedForApproach trigger from being recorded for an ordinary
            ' arrival waypoint.
            Exit Sub
        Else
            'Call arising during a ClearedApproach
            Select Case gATC.AssignedApproach.Type
                Case ApproachType.ILS, ApproachType.GPS, ApproachType.RNAV
                    SpeechStr &= ", Cleared to 'catch' the approach path. Wait for Clearance to Land. "
                Case ApproachType.VFRPattern
                    SpeechStr &= ", Continue join the circuit. Turn onto Base leg. Continue descent. Cleared to Land will follow. "
                Case ApproachType.VOR_DME, ApproachType.NDB, ApproachType.NDB_DME, ApproachType.VORTAC, ApproachType.VOR
                    SpeechStr &= ", Ready to descend to 2000 ft or Minimum Safe Altitude, if higher. "
                Case ApproachType.VFROverheadPattern
                    SpeechStr &= ", Continue join the circuit. Drop down to circuit height as you overhead the Destination Airport. "
                Case ApproachType.IGS 'New Hardened facilities
                Case ApproachType.GLS 'Special version of RNAV for Space Shuttle
                Case ApproachType.LocalizerOnly
                Case ApproachType.TACAN
                Case ApproachType.SDF
            End Select
            ' Recorded for every approach type, including those that add no speech.
            gATCFlt.State.LongHandledTriggers.Add("ClearedForApproach")
        End If
    End Sub

    ''' <summary>
    ''' Once HandleTriggerFinalApproach has added "VectorToRunway" to LongHandledTriggers, this
    ''' method does nothing more for the rest of the arrival, whatever the flight state.
    ''' </summary>
    Private Sub HandleTriggerVectorToRunway(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        If gATCFlt.State.LongHandledTriggers.Contains("VectorToRunway") = False Then
            Trace.WriteLine("Handling VectorToRunway: " + gATCFlt.NextWaypoint.Identifier + "." + Now.ToLongTimeString)

            If gATCFlt.State.State = FlightState.IFRVectoredArrival Then
                'Update the ATC modGlobalSpeech.gATC assigned Heading

                'Check if there is a PreviousWaypoint to the NewWaypoint
                If Not gATCFlt.NextWaypoint.PreviousWaypoint Is Nothing Then
                    'Give the Vector as PreviousWaypoint to NewWaypoint Bearing
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, CSng(gATCFlt.NextWaypoint.MagVar)))))
                Else
                    'Give the Vector as ACFT to NewWaypoint Bearing
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position, CSng(gATCFlt.NextWaypoint.MagVar)))))
                End If

                'Remember this assigned heading for the initial heading change to the new NavAid
                AirframeStartTurnHdg = gATC.NewAssignedHeading
                CurrentHeading = gATC.NewAssignedHeading
                ' The count of full turns starts again with each new vector.
                NumOf360sTurns = 0

                Call HandleTriggerTurnToHeading(SpeechStr, SubTitleStr, False, True, False, TurnDirection.ShortestTurn)

                'Update the ATC modGlobalSpeech.gATC assigned Altitude
                If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                    gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                End If
                ' Resetting the delay lets the callout for the new altitude be timed from this
                ' point.
                AltitudeCalloutDelayCount = 0

                CheckAssignedAltitude(SpeechStr, SubTitleStr, False, True, False)

            ElseIf gATCFlt.State.State = FlightState.VFRVectoredArrival Then
                'Update the ATC modGlobalSpeech.gATC assigned Heading
                'Check if there is a PreviousWaypoint to the NewWaypoint
                If Not gATCFlt.NextWaypoint.PreviousWaypoint Is Nothing Then
                    'Give the Vector as PreviousWaypoint to NewWaypoint Bearing
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, CSng(gATCFlt.NextWaypoint.MagVar)))))
                Else
                    'Give the Vector as ACFT to NewWaypoint Bearing
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position, CSng(gATCFlt.NextWaypoint.MagVar)))))
                End If

                'Remember this assigned heading for the initial heading change to the new NavAid
                AirframeStartTurnHdg = gATC.NewAssignedHeading
                CurrentHeading = gATC.NewAssignedHeading
                NumOf360sTurns = 0


                Call HandleTriggerTurnToHeading(SpeechStr, SubTitleStr, False, True, False, TurnDirection.ShortestTurn)

                'Update the ATC modGlobalSpeech.gATC assigned Altitude
                If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                    gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                End If
                AltitudeCalloutDelayCount = 0

                CheckAssignedAltitude(SpeechStr, SubTitleStr, False, True, False)

                ' An identifier starting with "CA", or equal to the destination ICAO code, marks
                ' the overhead point of the airport.
                If gATCFlt.NextWaypoint.Identifier.StartsWith("CA") OrElse gATCFlt.NextWaypoint.Identifier = gATCFlightPlan.DestinationAirportICAOCode Then
                    SpeechStr &= ". Overhead the airport, drop down to 1000 ft or Airport Pattern Altitude, whichever is higher"
                End If

                'Allow the VectorToRunway to trigger again
                gATCFlt.State.HandledTriggers.Remove("VectorToRunway")

            Else
                'OK probably during a Vectored Approach
                If Not gATC.AssignedApproach.FinalApproachRoute.First.Passed Then

                    ' IFRVectoredArrival was handled by the first branch, so in this branch only
                    ' VectoredVisualApproach can pass.
                    If New FlightState() {FlightState.IFRVectoredArrival, FlightState.VectoredVisualApproach}.Contains(gATCFlt.State.State) Then
                        'Check OnApproachCourse because the call is triggered in AltWptCrossed.  No need to worry about
                        'Altitude to be held there (see above)
                        ElevatorHasBeenCalledOut = True

                        'Update the ATC modGlobalSpeech.gATC assigned Altitude
                        If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                            gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                        End If
                        AltitudeCalloutDelayCount = 0

                        CheckAssignedAltitude(SpeechStr, SubTitleStr, False, True, False)
                        ElevatorHasBeenCalledOut = False
                    End If
                End If
            End If

            ' A "MAP" waypoint causes the hand-off here, because AI traffic is not tracked after
            ' the FAF and no later tower trigger would fire.
            If gATCFlt.NextWaypoint.Identifier = "MAP" Then
                'We've got an ILS Approach and we are definitely going for the runway

                'AI traffic is not tracked after 'FaF'
                'so cannot initiate a next call to HandleTriggerTowerController.
                If ControllerIsTower() = False Then
                    ' When no tower controller can be assigned, nothing is added and the current
                    ' controller stays in place.
                    If gATC.AssignTowerController(gATC.AssignedApproach.Airport) Then
                        Dim twr As ATCController = gATC.AssignedATCController
                        SpeechStr &= "Contact " & twr.TypeName & " on " & twr.SpokenFreq & CurrentPrevious()
                        ' Plain assignment replaces any subtitle built earlier in this call.
                        SubTitleStr = "Contact Tower on " & twr.SpokenFreq
                        'Always update the Tower name in FS status bar
                        FSDisplayName("", CStr(gATC.AssignedFreq))
                    End If
                End If
            End If

            'Allow the VectorToRunway to trigger again
            gATCFlt.State.HandledTriggers.Remove("VectorToRunway")
        End If
    End Sub

    ''' <summary>
    ''' Adds "VectorToRunway" to LongHandledTriggers before anything else, so vectoring stops even
    ''' when the state is not ClearedForApproach and nothing is spoken.
    ''' </summary>
    Private Sub HandleTriggerFinalApproach(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        Trace.WriteLine("" + Now.ToLongTimeString)
        gATCFlt.State.LongHandledTriggers.Add("VectorToRunway")

        If gATCFlt.State.State = FlightState.ClearedForApproach Then
            If ControllerIsTower() Then
                ' AI runway traffic is refreshed here so that the count below is current.
                UpdateAITrafficOnRunway(gATC.AssignedRunway)
                If gAITrafficOnRunway.Count = 0 Then
                    If gAcft(gATC.AssignedRunway.Position) < 2 Then
                        gATCFlt.State.State = FlightState.ClearedToLand
                        SpeechStr = SpeechStr & modGlobalSpeech.SpokenWinds(Me.Airport) & "" & gATC.AssignedRunway.SpokenName & ""
                        SubTitleStr = "" & gATC.AssignedRunway.SpokenName
                        ' Exit Sub stops the same winds and runway text from being appended twice
                        ' by the lines that follow.
                        Exit Sub
                    End If
                End If
                ' With traffic on the runway, or with the gAcft value not yet below 2, the same
                ' text is produced but the state stays ClearedForApproach, so a later trigger can
                ' still clear the aircraft to land.
                SpeechStr = SpeechStr & modGlobalSpeech.SpokenWinds(Me.Airport) & "" & gATC.AssignedRunway.SpokenName & ""
                SubTitleStr = "" & gATC.AssignedRunway.SpokenName
            Else
                ' When the controller is not the tower, the aircraft is cleared to land without
                ' any check of AI runway traffic.
                ElevatorHasBeenCalledOut = True 'Suppresses callout
                gATC.AssignFinalApproachAltitude()
                CheckAssignedAltitude(SpeechStr, SubTitleStr, False, True, False)
                ElevatorHasBeenCalledOut = False
                gATCFlt.State.State = FlightState.ClearedToLand
                SpeechStr = SpeechStr & modGlobalSpeech.SpokenWinds(Me.Airport) & ""
            End If
        End If
    End Sub

#End Region

End Class
