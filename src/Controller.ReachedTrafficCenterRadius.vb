' Handles two flight-progress events for the simulated controller: crossing the traffic-center
' radius and reaching the next climb altitude. The center-radius handler moves the flight state
' machine forward once. Then, depending on whether this controller serves the destination, it
' appends handoff phrases to Rtn and suggested replies to SugRes, and chains into the other
' arrival-zone handlers. The climb handler picks the next assigned altitude from SID data or a
' step climb, snaps it to cruise, and issues it through CheckAssignedAltitude. Both work on the
' shared global flight, flight-plan and ATC objects, and record progress as string keys in the
' state's trigger collections so one-time transitions are not repeated.
Option Strict Off
Option Explicit On

Imports P2A2021.modP2ADataGlobal
Imports System.Linq

Partial Public Class Controller

    ''' <summary>
    ''' Set to True only for the duration of the CheckAssignedAltitude call in
    ''' rOnReachedNextClimbAltitude, and reset to False right after it, so code reached during that
    ''' call can tell it was entered from a climb step.
    ''' </summary>
    Private BelowXngAltThenDescToXngAlt As Boolean


    ''' <summary>
    ''' Builds the spoken controller reply in Rtn and the suggested pilot response in SugRes; both
    ''' are ByRef and only ever appended to or overwritten, so callers can pass in text already
    ''' built by other handlers.
    ''' </summary>
    Private Sub rOnReachedTrafficCenterRadius(ByRef Rtn As String, ByRef SugRes As String)


        Dim ok As Boolean

        Trace.WriteLine("rOnReachedTrafficCenterRadius() sim time " & Now.ToLongTimeString)

        ' Key "100" is always recorded, while "105" below guards the state change so it happens
        ' only on the first crossing.
        gATCFlt.State.LongHandledTriggers.Add("100")

        If Not gATCFlt.State.LongHandledTriggers.Contains("105") Then

            gATCFlt.State.LongHandledTriggers.Add("105")

            ' remove TakeoffIFR here to prevent a speech intervention forcing the state to DepartureIFR
            If gATCFlt.State.State = FlightState.DepartureIFR OrElse
                      gATCFlt.State.State = FlightState.TakeoffIFR Then
                ' Only departure-phase states are advanced; an IFR flight already in another state
                ' keeps it.
                gATCFlt.State.State = FlightState.EnRouteIFR

            ElseIf gATCFlt.VFRFlightFollowingActivated Then

                ' VFR departures move to en-route flight following only when flight following was
                ' activated, and only from these three states.
                If New FlightState() {FlightState.TakeoffVFR, FlightState.DepartureVFR, FlightState.DepartureVFRFlightFollowing}.Contains(gATCFlt.State.State) Then
                    gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                End If
            End If
        End If

        ' assume we are leaving center jurisdiction
        ok = gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedCenterRadius)

        ' Without a flight plan there is no destination to hand off toward, so only the state
        ' change above applies.
        If gATCFlightPlan Is Nothing Then Exit Sub

        If gATCFlt.State.State <> FlightState.VFRArrival Then

            ' The state indexer returns the value recorded for a trigger; anything under 30 here
            ' runs the final-approach-zone logic before any handoff text is added.
            If gATCFlt.State(FlightTrigger.ReachedFirstSTARWaypoint) < 30 Then
                rOnReachedFinalApproachZoneRadius(Rtn, SugRes)
            End If

            ' The handoff block runs unless the flight is already in a vectored arrival and is
            ' talking to an approach- or tower-type controller at some airport other than the
            ' destination; a missing Airport or a controller at the destination also lets it run.
            If Not New FlightState() {FlightState.VFRVectoredArrival,
                                FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) OrElse
                    Airport Is Nothing OrElse
                      gATCFlightPlan.DestinationAirport.ICAO_Code = Airport.ICAO_Code OrElse
                Not New ATCControllerType() {
                    ATCControllerType.Approach, ATCControllerType.Twr_Apr, ATCControllerType.App_Dep, ATCControllerType.Tower,
                    ATCControllerType.Info_Twr, ATCControllerType.Twr_FSS,
                    ATCControllerType.Twr_Uni, ATCControllerType.Gnd_Twr, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Clr_Twr, ATCControllerType.Departure
                }.Contains(ATC.Type.Value) Then


                ' Approach and tower controllers do not hand themselves off here; the next
                ' controller is chosen by trying approach for the destination first, then center.
                If Not ControllerIsApproach() AndAlso Not ControllerIsTower() Then

                    If gATC.AssignApproachController(gATCFlightPlan.DestinationAirport) Then

                        ' No contact phrase is spoken when the assigned frequency equals this
                        ' controller's frequency, so re-entering this handler on the right
                        ' frequency stays silent.
                        If gATC.AssignedFreq <> ATC.Freq Then  ' if I don't already have approach
                            Rtn = Rtn & "Contact " & gATC.AssignedATCController.SpokenName.Trim & " on " & gATC.SpokenAssignedFreq
                            If Not gATCFlightPlan Is Nothing Then

                                If gATCFlightPlan.Type = FlightPlanType.VFR AndAlso gATCFlt.VFRFlightFollowingActivated Then
                                    Rtn = Rtn & VFRShouldFlightFollow()
                                End If

                            End If

                            Rtn = Rtn & "  " & VFRStayOnTower(False)

                            ' Any SugRes that is not already a "Try contacting " list is replaced;
                            ' an existing list gets ", " so several controllers read as one
                            ' sentence, e.g. "Try contacting A on X" becomes "Try contacting A on
                            ' X, B on Y".
                            If String.IsNullOrEmpty(SugRes) OrElse Not SugRes.StartsWith("Try contacting ") Then SugRes = "Try contacting " Else SugRes = SugRes & ", "
                            SugRes = SugRes & gATC.AssignedATCController.TypeName &
                                  " on " & gATC.SpokenAssignedFreq

                            ' Records the assigned frequency as the active approach frequency so
                            ' later handlers see the handoff.
                            rReportActiveFreq("Approach", gATC.AssignedFreq)

                        End If

                    ElseIf gATC.AssignCenterController(gATCFlightPlan.DestinationAirport) Then
                        ' Unlike the approach branch, this one overwrites SugRes rather than
                        ' extending it, and it reports the center frequency under the same
                        ' "Approach" key.
                        If gATC.AssignedFreq <> ATC.Freq Then  ' if I don't already have next Ctrtr
                            Rtn = Rtn & "Contact " & gATC.AssignedATCController.SpokenName.Trim & " on " &
                                gATC.SpokenAssignedFreq & "  " & VFRStayOnTower(False)
                            SugRes = "Try contacting " &
                                gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq
                            rReportActiveFreq("Approach", gATC.AssignedFreq)
                        End If

                    End If

                End If


                ' VB binds AndAlso tighter than OrElse, so this reads: destination is not this
                ' airport, OR (controller is not approach/App_Dep/radar director AND not tower).
                If Not gATCFlightPlan.DestinationAirport.Equals(Airport) OrElse
                        Not New ATCControllerType() {ATCControllerType.Approach, ATCControllerType.App_Dep,
                                                     ATCControllerType.RadarDirector}.Contains(ATC.Type.Value) AndAlso
                        Not ControllerIsTower() Then

                    If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.ActiveApproachPlan Is Nothing Then
                        ' The flight-plan setup zone is rerun only while no approach plan is
                        ' active and no go-around has been recorded; a value of Single.MaxValue
                        ' also qualifies, alongside values under 45.
                        If Not gATCFlt.State.LongHandledTriggers.Contains("AbortedApproach") Then
                            If gATCFlt.State(FlightTrigger.ReachedArrivalSetup) < 45 OrElse gATCFlt.State(FlightTrigger.ReachedArrivalSetup) = Single.MaxValue Then
                                ' the assigned approach is cancelled only by a goaround.  if 
                                ' this were done in GoAround() the approach would  be
                                ' 45 nm out even though the goaround just happened
                                rOnReachedFlightPlanSetupZone(Rtn, SugRes)
                            End If
                        End If
                    End If

                    ' The first-STAR-waypoint check wins; the approach transition zone is used
                    ' only when that value is 45 or more and the last-STAR-waypoint value is under
                    ' 45.
                    If gATCFlt.State(FlightTrigger.ReachedFirstSTARWaypoint) < 45 Then
                        rOnReachedFinalApproachZoneRadius(Rtn, SugRes)
                    ElseIf gATCFlt.State(FlightTrigger.ReachedLastSTARWaypoint) < 45 Then
                        rOnReachedApproachTransitionZone(Rtn, SugRes)
                    End If

                    ' A destination with no approach, radar controller or radar director gets no
                    ' approach handoff; center keeps the flight or receives it instead.
                    If gATCFlightPlan.DestinationAirport.ApproachControllers.Count = 0 AndAlso
                                gATCFlightPlan.DestinationAirport.RadarControllers.Count = 0 AndAlso
                                gATCFlightPlan.DestinationAirport.RadarDirectors.Count = 0 Then

                        If gATC.AssignedApproach IsNot Nothing Then
                            ' For a visual straight-in, a report of the current indicated altitude
                            ' is resolved as if spoken, and the handler returns at once, skipping
                            ' the center handoff and the final VFR state change below.
                            If gATC.AssignedApproach.Type = ApproachType.VisualStraightIn Then
                                Dim si As New SpeechInteraction
                                Dim ps As PhraseSubject
                                si.InteractionTypes.Add(SpeechInteractionType.Report)
                                ps = New PhraseSubject
                                ps.Name = "Current X-ing alt"
                                ps.Value = gAcft.IndicatedAltitudeMSL
                                si.Subjects.Add(ps)
                                rResolveSpeechInteraction(Rtn, si, SugRes)
                                Exit Sub
                            End If
                        End If

                        ' The center is assigned only if the flight is not already with a center
                        ' controller, and the contact phrase is added only when that assignment
                        ' succeeds.
                        If Not New ATCControllerType() {ATCControllerType.Center}.Contains(gATC.AssignedATCController.Type.Value) AndAlso
                            gATC.AssignController(ATCControllerType.Center, gATCFlightPlan.DestinationAirport) Then

                            Rtn = Rtn & "Contact " & gATC.AssignedATCController.SpokenName.Trim & " on " & gATC.SpokenAssignedFreq & "  " & VFRStayOnTower(False)
                            If String.IsNullOrEmpty(SugRes) Then
                                SugRes = "Try contacting "
                            Else
                                SugRes = SugRes & ", "
                            End If
                            SugRes = SugRes & gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq

                            rReportActiveFreq("Approach", gATC.AssignedFreq)

                        End If

                    Else

                        ' Before handing to approach, a flight in top-of-descent descent whose
                        ' next-altitude value is under 72 is given the away-from-destination
                        ' instructions.
                        If gATCFlt.State(FlightTrigger.ReachedTODNextAltitude) < 72 Then
                            If gATCFlt.State.State = FlightState.TODDescent Then
                                rOnReachedZoneAwayFromDestination(Rtn, SugRes)
                            End If
                        End If

                        ' if this is not the ACTIVE controller change might not be done in initial tests

                        If Not New ATCControllerType() {ATCControllerType.App_Dep, ATCControllerType.Approach, ATCControllerType.Twr_Apr,
                                                        ATCControllerType.RadarDirector, ATCControllerType.RadarControl
                                                       }.Contains(gATC.AssignedATCController.Type.Value) Then

                            ' The handoff is skipped when the assigned controller is already one
                            ' of these approach or radar types, so repeated crossings do not
                            ' reissue it.
                            If gATC.AssignApproachController(gATCFlightPlan.DestinationAirport) Then

                                Dim aptName As String, aType As String
                                ' "ATIS" in controller names and type names is replaced with the
                                ' text looked up under "SayATIS" before it is spoken.
                                aptName = gATC.AssignedATCController.SpokenName.Replace("ATIS", gabv("SayATIS"))
                                aType = gATC.AssignedATCController.TypeName.Replace("ATIS", gabv("SayATIS"))

                                Rtn = Rtn & "Contact " & aptName.Trim & " on " & gATC.SpokenAssignedFreq & "  " & VFRStayOnTower(False)

                                If String.IsNullOrEmpty(SugRes) Then
                                    SugRes = "Try contacting " & aType & " on " & gATC.SpokenAssignedFreq
                                Else
                                    SugRes = SugRes & ", " & aType & " on " & gATC.SpokenAssignedFreq
                                End If

                                rReportActiveFreq("Approach", gATC.AssignedFreq)

                            End If

                        End If

                    End If

                End If

                ' VFR flights still under flight following move to the flight-following arrival
                ' state on any pass through this block, whether or not a handoff was made.
                If New FlightState() {FlightState.DepartureVFRFlightFollowing, FlightState.EnRouteVFRFlightFollow}.Contains(gATCFlt.State.State) Then
                    gATCFlt.State.State = FlightState.VFRFlightFollowArrival
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' if my altitude is at or above a bearing constrained alt  release my altitude to the proper setting
    ''' for my next waypoint
    ''' </summary>
    ''' <param name="Rtn"></param>
    ''' <param name="SugRes"></param>
    ''' <remarks></remarks>
    Public Sub rOnReachedNextClimbAltitude(ByRef Rtn As String, ByRef SugRes As String)


        ' Runs only when there is no flight plan, SID restrictions are ignored, there is no active
        ' SID, no at-or-below constrained SID waypoint lies ahead of the previous waypoint, or the
        ' last climb restriction is past; otherwise nothing happens, and trigger "110" stays
        ' handled.
        If gATCFlightPlan Is Nothing OrElse gIgnoreSIDAltitudeRestrictions OrElse gATCFlightPlan.ActiveSIDPlan Is Nothing _
            OrElse gATCFlightPlan.ActiveSIDPlan.GetNextAtOrBelowAltConstrainedWpt(gATCFlt.NextWaypoint.PreviousWaypoint) Is Nothing _
            OrElse gATCFlightPlan.PastLastClimbAltRestriction Then


            Trace.WriteLine("Ctr19565 reached NextClimbAltitude " & gATC.AssignedAltitude &
                            " alt msl/vs " & gAcft.IndicatedAltitudeMSL & "/" & gAcft.VerticalSpeedFPM &
                            " time " & Now.ToLongTimeString)

            ' Once cruise altitude has been reached there is nothing more to climb to, so only the
            ' "110" handled mark is cleared and the method returns.
            If gATCFlightPlan Is Nothing OrElse gATCFlt.State.LongHandledTriggers.Contains("ReachedCruiseAltitude") Then
                Trace.WriteLine("Ctr19581 reached nxt climb altitude sim time: " & Now.ToLongTimeString)
                ' Removing "110" from the short-lived handled set lets this trigger fire again
                ' later.
                Dim ok As Boolean = gATCFlt.State.HandledTriggers.Remove("110")
                Exit Sub
            End If


            ' The "TakeoffThresholdExceeded" flag set near the end of a previous call is used up
            ' here, moving a takeoff to the en-route state under a departure controller and to the
            ' departure state under any other controller.
            If gATCFlt.State.State = FlightState.TakeoffIFR Then
                If gATCFlt.State.LongHandledTriggers.Contains("TakeoffThresholdExceeded") Then
                    Dim ok As Boolean = gATCFlt.State.LongHandledTriggers.Remove("TakeoffThresholdExceeded")
                    If ATC.Type = ATCControllerType.Departure Then
                        gATCFlt.State.State = FlightState.EnRouteIFR
                    Else
                        gATCFlt.State.State = FlightState.DepartureIFR
                    End If

                End If

            End If


            ' The same transition is driven by the "ReachedNextClimbAltitude" flag, but from more
            ' starting states.
            If gATCFlt.State.LongHandledTriggers.Contains("ReachedNextClimbAltitude") Then
                Dim ok As Boolean = gATCFlt.State.LongHandledTriggers.Remove("ReachedNextClimbAltitude")
                If New FlightState() {FlightState.Initialized, FlightState.TakeoffIFR, FlightState.FlightPlanDelivered}.Contains(gATCFlt.State.State) Then
                    If ATC.Type = ATCControllerType.Departure Then
                        gATCFlt.State.State = FlightState.EnRouteIFR
                    Else
                        gATCFlt.State.State = FlightState.DepartureIFR
                    End If
                End If
            End If

            ' Given the entry test, this branch means there is no SID or no constrained waypoint
            ' ahead; the next waypoint's target is used only if it is above the current
            ' assignment, otherwise "NoFlyZoneExited" is set.
            If Not gIgnoreSIDAltitudeRestrictions AndAlso Not gATCFlightPlan.PastLastClimbAltRestriction Then
                Trace.WriteLine("Ctr19617 reached NextClimbAltitude and past last restriction sim time: " & Now.ToLongTimeString)

                If gATCFlt.NextWaypoint.TargetAltitude > gATC.AssignedAltitude Then
                    gNextAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                Else
                    gATCFlt.State.ConditionFlags.Add("NoFlyZoneExited")
                End If
            Else

                ' Step-climb branch: it advances only when the current assignment has caught up
                ' with the pending next altitude and cruise is still above it.
                If gATC.AssignedAltitude <= gNextAssignedAltitude Then

                    If gNextAssignedAltitude < gATCFlightPlan.CruiseAltitude Then
                        Dim ok As Boolean = gATCFlt.State.ConditionFlags.Remove("NoFlyZoneExited")
                        ' A zero increment means the step climb was never calculated, so it is
                        ' computed once before use.
                        If gATCFlightPlan.StepClimbIncrement = 0 Then
                            gATCFlightPlan.CalcStepClimb()
                        End If
                        gNextAssignedAltitude = gNextAssignedAltitude + gATCFlightPlan.StepClimbIncrement
                        ' Steps that reach cruise, or land within 2000 ft of it, snap to cruise;
                        ' e.g. cruise 35000, next 30000, increment 3000 gives 33000, 2000 short,
                        ' so 35000 is used and cruise is marked reached.
                        If gNextAssignedAltitude >= gATCFlightPlan.CruiseAltitude OrElse
                                 (gATCFlightPlan.CruiseAltitude - gNextAssignedAltitude <= 2000) Then
                            gNextAssignedAltitude = gATCFlightPlan.CruiseAltitude
                            gATCFlt.State.LongHandledTriggers.Add("ReachedCruiseAltitude")
                        End If
                        Trace.WriteLine("Ctr19634 reached NextClimbAltitude setting gNextAssignedAltitude " & gNextAssignedAltitude & " sim time: " & Now.ToLongTimeString)
                        Trace.WriteLine("Ctr19635 reached NextClimbAltitude setting currently new assigned aalt to " & gATC.AssignedAltitude & " sim time: " & Now.ToLongTimeString)
                    End If
                End If
            End If

            ' Nothing is issued unless the pending altitude is above the current assignment.
            If gNextAssignedAltitude > gATC.AssignedAltitude Then
                ' derived from OnReachedNextConstrainedTargetSIDorSTAR()
                If gNextAssignedAltitude > gATCFlightPlan.DepartureAirport.TransitionAltitude AndAlso
                        gNextAssignedAltitude < gATCFlightPlan.DepartureAirport.MinFlightLevel * 100 Then
                    ' Altitudes between the departure airport's transition altitude and its lowest
                    ' flight level are raised to that flight level; e.g. transition 5000 and
                    ' MinFlightLevel 60 turn 5500 into 6000.
                    gNextAssignedAltitude = gATCFlightPlan.DepartureAirport.MinFlightLevel * 100
                End If

                ' The altitude is then adjusted for the route bearing, which can move it away from
                ' the step result, so the cruise snap is repeated afterwards.
                gNextAssignedAltitude = CalculateBearingBasedAltitude(gNextAssignedAltitude,
                                        gATCFlightPlan.RouteBearing,
                                        False, True)

                If gNextAssignedAltitude >= gATCFlightPlan.CruiseAltitude OrElse
                       (gATCFlightPlan.CruiseAltitude - gNextAssignedAltitude <= 2000) Then
                    gNextAssignedAltitude = gATCFlightPlan.CruiseAltitude
                    gATCFlt.State.LongHandledTriggers.Add("ReachedCruiseAltitude")
                End If

                ' Raised just before the altitude check and lowered right after it, so it is True
                ' only inside that call.
                BelowXngAltThenDescToXngAlt = True

                gATC.NewAssignedAltitude = gNextAssignedAltitude

                Trace.WriteLine("Ctr19679 reached NextClimbAltitude setting gNextAssignedAltitude " & gNextAssignedAltitude & " sim time: " & Now.ToLongTimeString)
                Trace.WriteLine("Ctr19680 reached NextClimbAltitude setting currently  assigned altitude: " & gATC.AssignedAltitude & " sim time: " & Now.ToLongTimeString)


                ' Marks a real climb so the next call can move a flight still in TakeoffIFR into
                ' its departure or en-route state.
                If gATC.NewAssignedAltitude > gATC.AssignedAltitude Then
                    gATCFlt.State.LongHandledTriggers.Add("TakeoffThresholdExceeded")
                End If

                ' recursion via ApplyDepartureProtocol() for departures under separation control
                CheckAssignedAltitude(Rtn, SugRes, False, False, False)
                BelowXngAltThenDescToXngAlt = False

            End If

            ' Clears trigger "110" so a later climb step can fire this handler again.
            Dim ok2 As Boolean = gATCFlt.State.HandledTriggers.Remove("110")

        End If

    End Sub

End Class
