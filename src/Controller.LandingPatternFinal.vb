' Builds the controller's spoken and CPDLC replies for the last phase of an arrival: the tower's
' pattern-or-go-around decision at the final turn, the landing or touch-and-go clearance on final,
' the approach clearance with its step-down altitudes, and the hand-off to a tower. Each method
' appends to the SpeechText it gets by reference, usually replaces SpeechTextCPDLC, and moves
' gATCFlt.State.State to a new FlightState, so the next trigger starts from that state. The
' methods share global flight data (gATC, gATCFlt, gATCFlightPlan) and the AI traffic lists, which
' the tower methods refresh with UpdateAITrafficOnRunway before reading them.
Imports System.Linq
Imports Microsoft.VisualBasic.FileIO
Imports System.Math

Partial Public Class Controller

    ''' <summary>
    ''' True only while AircraftonFinalApch is running CheckAssignedAltitude and set back to False
    ''' right after, so anything that call reaches can tell the new altitude comes from an approach
    ''' waypoint restriction.
    ''' </summary>
    Private PatternEntryInitiated As Boolean



    'specifically to deal with generating speech text and adding elements to array lists when we are in landing pattern state
    Private Sub AircraftInPatternAltitudeFinalTurn(ByRef SpeechText As String, ByRef SpeechTextCPDLC As String)

        Trace.WriteLine(NameOf(AircraftInPatternAltitudeFinalTurn) & Now.ToLongTimeString)

        ' Recorded before any test, so the trigger counts as handled even when the controller is
        ' not tower and nothing is said.
        gATCFlt.State.HandledTriggers.Add(NameOf(AircraftInPatternAltitudeFinalTurn))

        If ControllerIsTower() Then

            ' Only an aircraft already cleared to land or for touch-and-go is checked again here;
            ' any other state leaves speech and state unchanged.
            If gATCFlt.State.State = FlightState.ClearedTouchAndGo OrElse gATCFlt.State.State = FlightState.ClearedToLand Then

                ' Refreshes the runway traffic data for the assigned runway before it is tested,
                ' so the decision uses current AI traffic.
                UpdateAITrafficOnRunway(gATC.AssignedRunway)

                ' Traffic on the runway or on final means the clearance cannot stand; with
                ' neither, nothing is said and gKillTrafficAlerts is left as it was.
                If gAITrafficOnRunway.Count > 0 OrElse (gAITrafficOnFinal.Count > 0 AndAlso gAITrafficOnFinal.Any) Then   'heavy duties here

                    ' Visual straight-in, either VFR pattern type or a vectored visual can be sent
                    ' into the pattern; any other approach type leads to a go-around.
                    If {ApproachType.VisualStraightIn, ApproachType.VFROverheadPattern, ApproachType.VFRPattern}.Contains(gATC.AssignedApproachType) OrElse gATCFlt.State.State = FlightState.VectoredVisualApproach Then

                        ' Rounds the pattern altitude to the nearest hundred feet: 1,049 gives
                        ' 10.49, then 10, then 1,000; 1,150 gives 11.5, and Math.Round rounds
                        ' halves to even, giving 12 and 1,200.
                        Dim PatternAlt = CSng(Round(CInt(gATC.AssignedRunway.PatternAltitudeFt) / 100, 0) * 100)
                        Dim PatternDirection = gATC.AssignedRunway.CurrentPatternDirection
                        ' An empty direction falls back to left, so the instruction always names a
                        ' turn direction.
                        If String.IsNullOrEmpty(PatternDirection) Then PatternDirection = "left" 'backdoor set to left

                        ' The Contains check keeps a single entry even when this trigger fires
                        ' again.
                        If Not gATCFlt.State.ConditionFlags.Contains(NameOf(AircraftInPatternAltitudeFinalTurn)) Then gATCFlt.State.ConditionFlags.Add(NameOf(AircraftInPatternAltitudeFinalTurn))

                        SpeechText &= BlockRunway & PatternDirection & " turn." & GenerateAltitudePhonetic(CInt(PatternAlt), TransitionAltitude)
                        SpeechTextCPDLC = "Traffic in pattern for runway " & PatternDirection & " turn"
                        ' LandingPattern is not one of the two cleared states tested above, so a
                        ' later call of this method stops at that test.
                        gATCFlt.State.State = FlightState.LandingPattern

                    Else 'there is traffic on the runway or final apch and we are NOT ON a visual, or a vector to visual approach) 

                        gATCFlt.State.State = FlightState.MissedApproach
                        gATCFlt.State.LongHandledTriggers.Add(NameOf(AircraftInPatternAltitudeFinalTurn))

                        If Not gATCFlt.State.ConditionFlags.Contains(NameOf(AircraftInPatternAltitudeFinalTurn)) Then gATCFlt.State.ConditionFlags.Add(NameOf(AircraftInPatternAltitudeFinalTurn)) 'needed for alerts

                        ' With no assigned approach there is no procedure to name, so the aircraft
                        ' is told to fly runway heading instead.
                        If gATC.AssignedApproach IsNot Nothing Then

                            SpeechText &= SayInSequence & "go around" & BlockRunway & gATC.AssignedApproach.TypeName & BlockRunway & gATC.AssignedApproach.Runway.SpokenName

                            SpeechTextCPDLC = "Go around" & BlockRunway & gATC.AssignedApproach.TypeName & BlockRunway & gATC.AssignedApproach.Runway.SpokenName

                            ' Hand-off order: approach controller first, then center, then a
                            ' message that no controller is available. A successful Assign call
                            ' supplies the controller type and the frequency spoken on the same
                            ' line.
                            If gATC.AssignApproachController(Airport) Then
                                SpeechText &= SayInSequence & AssignController & gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq & PercentageSayAgain
                                SpeechTextCPDLC &= RoMCPDLC & AssignControllerCPDLC & gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq

                            ElseIf gATC.AssignController(ATCControllerType.Center, Airport) Then
                                SpeechText &= SayInSequence & AssignController & gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq & PercentageSayAgain
                                SpeechTextCPDLC &= gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq

                            Else
                                SpeechText &= SayInSequence & NoAvailableControllersSpeech
                                SpeechTextCPDLC &= NoAvailableControllersCPDLC
                            End If
                        Else
                            SpeechText &= SayInSequence & FlyRunwayHeading & "until further instructions"
                            SpeechTextCPDLC = FlyRunwayHeadingCPDLC & "until further instructions"
                        End If


                    End If

                    ' Set after both the pattern and the go-around outcome, but only when traffic
                    ' was found.
                    gKillTrafficAlerts = True
                End If
            End If
        End If
    End Sub

    'specifically to deal with generating speech text when we are on final and the controller is tower
    Private Sub AircraftOnFinalAndControllerIsTower(ByRef SpeechText As String, ByRef SpeechTextCPDLC As String)

        Trace.WriteLine("" & Now.ToLongTimeString)

        gATCFlt.State.HandledTriggers.Add("")

        If ControllerIsTower() Then

            UpdateAITrafficOnRunway(gATC.AssignedRunway)

            ' A clearance is given only when the runway is empty and the aircraft is not yet
            ' cleared. LandingIntention picks touch-and-go in one branch and cleared-to-land in
            ' the other; both speak the winds and the assigned runway.
            If gAITrafficOnRunway.Count = 0 AndAlso Not {FlightState.ClearedToLand, FlightState.ClearedTouchAndGo}.Contains(gATCFlt.State.State) Then

                If LandingIntention = "" Then
                    SpeechText &= SpokenWinds(Airport) & "" & gATC.SpokenAssignedRunway
                    SpeechTextCPDLC = "" & gATC.SpokenAssignedRunway
                    gATCFlt.State.State = FlightState.ClearedTouchAndGo
                Else
                    SpeechText &= SpokenWinds(Airport) & "" & gATC.SpokenAssignedRunway
                    SpeechTextCPDLC = "" & gATC.SpokenAssignedRunway
                    gATCFlt.State.State = FlightState.ClearedToLand
                End If

            ElseIf gAITrafficOnRunway.Count = 0 Then
                ' Already cleared with the runway clear, so nothing more is said.

            ElseIf gATC.AssignedApproachType = ApproachType.VisualStraightIn OrElse gATC.AssignedApproachType = ApproachType.VFROverheadPattern OrElse gATCFlt.State.State = FlightState.VectoredVisualApproach Then

                ' Runway occupied: visual and overhead arrivals go to the pattern at the pattern
                ' altitude, rounded as in the final-turn handler. VFRPattern is not in this list,
                ' so that type goes to the go-around branch.
                Dim PatternAlt = CSng(Round(CInt(gATC.AssignedRunway.PatternAltitudeFt) / 100, 0) * 100)
                Dim PatternDirection = gATC.AssignedRunway.CurrentPatternDirection
                If String.IsNullOrEmpty(PatternDirection) Then PatternDirection = "left"

                SpeechText &= BlockRunway & PatternDirection & " turn." & GenerateAltitudePhonetic(CInt(PatternAlt), TransitionAltitude)
                SpeechTextCPDLC = "Traffic in pattern for runway " & PatternDirection & " turn"
                gATCFlt.State.State = FlightState.LandingPattern

            Else

                ' Runway occupied on any other approach: a go-around with the same wording and
                ' hand-off order as the final-turn handler, but no ConditionFlags entry and no
                ' change to gKillTrafficAlerts.
                gATCFlt.State.State = FlightState.MissedApproach
                gATCFlt.State.LongHandledTriggers.Add(NameOf(AircraftInPatternAltitudeFinalTurn))

                If gATC.AssignedApproach IsNot Nothing Then
                    SpeechText &= SayInSequence & "go around" & BlockRunway & gATC.AssignedApproach.TypeName & BlockRunway & gATC.AssignedApproach.Runway.SpokenName
                    SpeechTextCPDLC = "Go around" & BlockRunway & gATC.AssignedApproach.TypeName & BlockRunway & gATC.AssignedApproach.Runway.SpokenName

                    If gATC.AssignApproachController(Airport) Then
                        SpeechText &= SayInSequence & AssignController & gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq & PercentageSayAgain
                        SpeechTextCPDLC &= RoMCPDLC & AssignControllerCPDLC & gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq

                    ElseIf gATC.AssignController(ATCControllerType.Center, Airport) Then
                        SpeechText &= SayInSequence & AssignController & gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq & PercentageSayAgain
                        SpeechTextCPDLC &= gATC.AssignedATCController.TypeName & BlockFrequency & gATC.SpokenAssignedFreq

                    Else
                        SpeechText &= SayInSequence & NoAvailableControllersSpeech
                        SpeechTextCPDLC &= NoAvailableControllersCPDLC
                    End If
                Else
                    SpeechText &= SayInSequence & FlyRunwayHeading & "until further instructions"
                    SpeechTextCPDLC = FlyRunwayHeadingCPDLC & "until further instructions"
                End If
            End If
        End If
    End Sub

    'specifically to deal with generating speech text and adding elements to array lists when we are on a final approach
    Private Sub AircraftonFinalApch(ByRef SpeechText As String, ByRef SpeechTextCPDLC As String)

        Trace.WriteLine(NameOf(AircraftonFinalApch) & Now.ToLongTimeString)

        Dim lAirport As Airport
        ' Without an assigned approach the method does nothing, so the later uses of
        ' AssignedApproach always have a value.
        If gATC.AssignedApproach IsNot Nothing Then
            'message August.14
            If Airport Is Nothing Then
                ' Falls back to the approach's own airport when the class Airport field is
                ' Nothing, so lAirport can be spoken later.
                lAirport = gATC.AssignedApproach.Airport
            Else
                lAirport = Airport
            End If

            ' Step-down assignments are skipped in STARArrival and after an approach clearance has
            ' already been given.
            If Not {FlightState.STARArrival, FlightState.ClearedForApproach}.Contains(gATCFlt.State.State) Then

                If gATC.AssignedApproach IsNot Nothing Then 'we are already on an approach, and we are now cleared for its next wpt alitude, complying with a STAR arrival restriction

                    'is the aircraft being assigned a lower altitude to what was previously assigned?...we already assigned attop, is this a lower altitude assignment
                    If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then

                        'check for last waypoint
                        If Not gATCFlt.NextWaypoint Is gATC.AssignedApproach.ActiveWaypoints.Last Then
#If DEBUG Then
                            Trace.WriteLine("Altitude restriction: NextWpt alt: " & gATCFlt.NextWaypoint.TargetAltitude & " AssignedAlt: " & gATC.AssignedAltitude)
#End If
                            ' Example: assigned 5,000 ft, next waypoint 3,000 ft and not the last
                            ' active waypoint, so NewAssignedAltitude becomes 3,000. A value above
                            ' TransitionAltitude is converted to flight-level form first.
                            PatternEntryInitiated = True
                            gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude

                            'Flightlevel stuff
                            If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True)

                            CheckAssignedAltitude(SpeechText, SpeechTextCPDLC, False, True, False)
                            PatternEntryInitiated = False
                        End If
                    End If
                End If
            End If


            'message 71
#If DEBUG Then
            Trace.WriteLine("Current waypoint is the IFWpt")
#End If
            'call this only if we are not yet  under vectors and clearedforapproach,or if we are not already on a AppISn
            If Not {FlightState.ClearedForApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) Then

                ' Passes unless a vector start waypoint exists while the approach start waypoint
                ' is Nothing. A final approach fix among the active waypoints overrides that:
                ' vectors with no approach start and no FAF give no clearance, and adding an FAF
                ' lets it through.
                If Not (gATCFlightPlan.VectorStartWpt IsNot Nothing AndAlso gATCFlightPlan.ApprStartWpt Is Nothing) OrElse gATC.AssignedApproach.ActiveWaypoints.Any(Function(x) x.IsFinalApproachFix) Then  'make sure that only when we reached the final stages of the approach after the IF, we activate the Final

                    Dim name = gATC.AssignedApproach.SpokenName
                    Dim RW = gATC.AssignedApproach.Runway

                    ' The speech is appended after any step-down phrase, while the CPDLC text is
                    ' replaced by the clearance alone.
                    SpeechText &= SayInSequence & "you are cleared for the " & name & " approach RW" & RW.SpokenName & JoinWithSpaces & "  " & "report cancelling arrival traffic at " & lAirport.SpokenName
                    SpeechTextCPDLC = "Cleared for the " & name & " approach RW" & RW.SpokenName


                    ' The transition is approved in both channels only when the approach has one.
                    If Not gATC.AssignedApproach.ApproachTransition Is Nothing Then
                        SpeechText &= " transition " & gATC.AssignedApproach.ApproachTransitionName & " approved"
                        SpeechTextCPDLC &= " transition " & gATC.AssignedApproach.ApproachTransitionName & " approved"
                    End If

                    'we only set the state, we do NOT change the state when we are already on .ltr or other apch
                    gATCFlt.State.State = FlightState.ClearedForApproach

                End If
            End If

            ' Hand-off happens only when the next waypoint is the approach's initial fix and the
            ' current controller is not tower.
            If gATC.AssignedApproach.InitialFixWpt Is gATCFlt.NextWaypoint Then

                If Not ControllerIsTower() Then

                    ' When the destination has tower controllers, the frequency is spoken only if
                    ' one is actually assigned; otherwise nothing is added.
                    If gATCFlightPlan.DestinationAirport.TowerControllers.Count > 0 Then
                        If gATC.AssignTowerController(gATCFlightPlan.DestinationAirport) Then
                            SpeechText &= " contact tower " & gATC.SpokenAssignedFreq
                            SpeechTextCPDLC &= "contact tower " & gATC.SpokenAssignedFreq
                        End If

                    Else
                        ' No tower at the destination: the pilot is pointed to the tower of
                        ' lAirport in speech only, and then given a position-report or CTAF
                        ' option.
                        SpeechText &= "contact " & lAirport.SpokenName & " tower"

                        'message 74
                        If gATC.AssignedATCController.Type = ATCControllerType.Center AndAlso Not (lAirport.NearestCenterController.Freq = gATC.AssignedATCController.Freq) Then
                            ' Center position reports are offered only when the current controller
                            ' is center and the airport's nearest center uses a different
                            ' frequency.
                            SpeechText &= " or Center " & lAirport.NearestCenterController.SpokenFreq & " for position reports"
                            SpeechTextCPDLC &= " or Center " & lAirport.NearestCenterController.SpokenFreq & " for position reports"


                        Else
                            'message 75
                            SpeechText &= " contact CTAF for airport information"
                            SpeechTextCPDLC &= " contact CTAF for airport information"
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    'specifically to deal with generating speech text and adding elements to array lists when we are landing and the controller is tower
    Private Sub VectorslandingAndControllerisTower(ByRef SpeechText As String, ByRef SpeechTextCPDLC As String)

        Trace.WriteLine(NameOf(VectorslandingAndControllerisTower) & Now.ToLongTimeString)

        Dim lAirport As Airport
        ' Does nothing without an assigned approach, matching AircraftonFinalApch.
        If gATC.AssignedApproach IsNot Nothing Then

            If Airport Is Nothing Then
                lAirport = gATC.AssignedApproach.Airport
            Else
                lAirport = Airport
            End If

            'message August.14
            If lAirport.TowerControllers.Count > 0 Then

                ' Despite the method name, the hand-off only happens when the current controller
                ' is not tower.
                If Not ControllerIsTower() Then

                    Dim Asgned = gATC.AssignTowerController(lAirport)
                    'msg 72
                    SpeechText &= "contact tower " & gATC.SpokenAssignedFreq & "" & CheckServiceAvailability(False)
                    ' The CPDLC text is replaced rather than appended, so only the contact-tower
                    ' message is sent over datalink.
                    SpeechTextCPDLC = "contact tower " & gATC.SpokenAssignedFreq & AtFacilityIsNotAvailable

                    ' Asks for a CPDLC tune message with the assigned frequency converted to a
                    ' string.
                    RequestCPDLCMessage(AcftTune, CStr(gATC.AssignedFreq))
                Else
                    SpeechText &= ""
                End If
            Else
                'message 73
                SpeechText &= SayInSequence & "check for any NOTAMs,but there is no towerat" & SpokenCurrentAirportName(Me.Airport) & " serving the airport, contact CTAF on the pilots PA system for airport advisories " & CheckServiceAvailability(False)
            End If

        End If

    End Sub


End Class
