' Builds the controller's spoken reaction when a flight crosses a handoff radius (arrival tower,
' departure center, enroute center) or drifts off an assigned heading, approach heading or
' approach altitude. Every handler appends controller speech to Rtn and a suggested pilot reply to
' SugRes, both passed ByRef, so one handler can call another and add to the same transmission.
' Entries in gATCFlt.State.LongHandledTriggers keep a handoff from being issued twice, and
' SetFreqParameter tunes the new frequency after each contact instruction. The off-heading and
' off-altitude handlers are gated by timestamps and toggle flags kept in the fields below.
Option Explicit On


Imports System.Math
Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic
Imports VBExtra = Microsoft.VisualBasic.Constants
Imports System.Random

Partial Public Class Controller


    ''' <summary>
    ''' When True, rOnOffApproachAltitude skips CheckAssignedAltitude even after the 30-second wait
    ''' has passed.
    ''' </summary>
    Private mOnOffAssignedAltitudeTracking As Boolean
    ''' <summary>
    ''' rOnOffApproachHeading stays silent for 15 seconds after this time; while it holds its
    ''' default Date the elapsed time is huge, so the gate is open.
    ''' </summary>
    Private mIssueHoldingInstructionsDateTime As Date
    ''' <summary>
    ''' rOnOffApproachAltitude acts only when more than 30 seconds have passed since this time.
    ''' </summary>
    Private mRepeatAltitudeDateTime As Date
    ''' <summary>
    ''' rOnOffApproachHeading stays silent for 10 seconds after this time.
    ''' </summary>
    Private mIssueApproachHeadingInstructionDateTime As Date
    ''' <summary>
    ''' Passed to PrepareToDescend by rOnOffAssignedHeading and inverted after each such call, so
    ''' successive calls alternate its value.
    ''' </summary>
    Private mOnOffAssignedHeadingTracking As Boolean
    ''' <summary>
    ''' Same alternating role as mOnOffAssignedHeadingTracking, but for rOnOffApproachHeading.
    ''' </summary>
    Private mOnOffAssignedApproachHTracking As Boolean


    'Hand an arriving flight over to the tower of the destination airport
    Private Sub rOnReachedArrivalTowerRadius(ByRef Rtn As String, ByRef SugRes As String)
        ' The tower handoff is skipped entirely for plain VFR states without flight following; for
        ' every other state the trigger is recorded as long-handled first, so it does not re-fire
        ' even when no handoff is spoken.
        Trace.WriteLine("Start ControllerReachedArrivalTowerRadius " & Now.ToLongTimeString)

        If Not {FlightState.EnRouteVFR, FlightState.DepartureVFR, FlightState.TakeoffVFR, FlightState.VFRArrival}.Contains(gATCFlt.State.State) Then
            gATCFlt.State.LongHandledTriggers.Add("ReachedArrivalTowerRadius")

            ' AndAlso binds tighter than OrElse, so this passes for VFR plans or for flights
            ' neither being vectored nor holding a STAR or approach; flights on a STAR or approach
            ' are left to the approach-side handlers.
            If gATCFlightPlan Is Nothing OrElse
               (gATCFlightPlan.Type = FlightPlanType.VFR OrElse
                Not {FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) AndAlso
                gATC.AssignedSTAR Is Nothing AndAlso
                (gATC.AssignedSTAR Is Nothing AndAlso gATC.AssignedApproach Is Nothing)) Then

                ' A tower controller never hands off to itself, and without a flight plan nothing
                ' is said.
                If Not ControllerIsTower() AndAlso gATCFlightPlan IsNot Nothing Then
                    If gATCFlightPlan.Type = FlightPlanType.IFR OrElse
                       (gATCFlightPlan.Type = FlightPlanType.VFR AndAlso
                        {FlightState.VFRFlightFollowArrival, FlightState.EnRouteVFRFlightFollow, FlightState.DepartureVFRFlightFollowing}.Contains(gATCFlt.State.State)) Then

                        Dim towerAssigned As Boolean = False
                        Dim destAirport As Airport = Nothing

                        ' The flight plan's destination wins; the flight's own destination is the
                        ' fallback, and if neither exists nothing is spoken.
                        ' AssignTowerController's result decides between the tower and the
                        ' common-traffic wording below.
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
                            destAirport = gATCFlightPlan.DestinationAirport
                            towerAssigned = gATC.AssignTowerController(gATCFlightPlan.DestinationAirport)
                        ElseIf gATCFlt.DestinationAirport IsNot Nothing Then
                            destAirport = gATCFlt.DestinationAirport
                            towerAssigned = gATC.AssignTowerController(gATCFlt.DestinationAirport)
                        End If

                        If destAirport IsNot Nothing Then
                            ' A flight-following VFR flight is moved to LandingPattern, flight
                            ' following ends, and the distance is spoken as whole miles, e.g. 12.4
                            ' becomes "12 miles". Pattern entry instructions are then appended to
                            ' Rtn and SugRes.
                            If {FlightState.VFRFlightFollowArrival, FlightState.EnRouteVFRFlightFollow, FlightState.DepartureVFRFlightFollowing}.Contains(gATCFlt.State.State) Then
                                gATCFlt.State.State = FlightState.LandingPattern
                                gATCFlt.VFRFlightFollowingActivated = False
                                Rtn &= " You are " & CStr(Round(gAcft(destAirport.Position), 0)) & " miles from " & destAirport.SpokenName & ", radar service terminated."
                                Dim patternGiven = GetPatternEntryInstructions(Rtn, SugRes)
                            End If

                            If towerAssigned Then
                                Rtn &= " Contact tower on " & gATC.SpokenAssignedFreq & ", " & sGetSignOff(False)
                                SugRes = "Contact tower on " & gATC.SpokenAssignedFreq
                                SetFreqParameter("ATCFreq", CStr(gATC.AssignedFreq))
                            Else
                                Rtn &= " No tower at " & destAirport.SpokenName & ", announce your intentions on the common traffic frequency."
                                SugRes = "Roger, will announce on the common traffic frequency."
                            End If

                            ' VFR flights always end in LandingPattern here; IFR flights keep
                            ' their state after the tower handoff.
                            If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then
                                gATCFlt.State.State = FlightState.LandingPattern
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    'Hand a departing flight over to the center controller
    Private Sub rOnReachedDepartureCenterRadius(ByRef Rtn As String, ByRef SugRes As String)
        ' Recorded as long-handled immediately, so this radius trigger is processed once even if
        ' the arrival-setup branch exits early.
        Trace.WriteLine("Start ControllerReachedDeptCenterRadius " & Now.ToLongTimeString)

        gATCFlt.State.LongHandledTriggers.Add("ReachedDepartureCenterRadius")

        Dim climbHandled As Boolean = False

        ' Trigger values are compared against the altitude-change lead time plus the
        ' frequency-change time; a climb due within that window is issued first so it comes before
        ' the frequency change. An arrival setup due within 30 replaces the handoff entirely.
        If gATCFlt.State(FlightTrigger.ReachedNextClimbAltitude) < gAltitudeChangeLeadTimeSec + gFreqChangeTime AndAlso
           gATCFlt.State(FlightTrigger.ReachedNextClimbAltitude) > 0 Then
            rOnReachedNextClimbAltitude(Rtn, SugRes)
            climbHandled = True
        ElseIf gATCFlt.State(FlightTrigger.ReachedArrivalSetup) > 0 AndAlso
               gATCFlt.State(FlightTrigger.ReachedArrivalSetup) < 30 Then
            rOnReachedArrivalSetup(Rtn, SugRes)
            Exit Sub
        End If

        ' The "DepartureCenterHandoff" key lets the handoff block run only once per flight.
        If Not gATCFlt.State.LongHandledTriggers.Contains("DepartureCenterHandoff") Then
            gATCFlt.State.LongHandledTriggers.Add("DepartureCenterHandoff")

            If {FlightState.DepartureIFR, FlightState.DepartureVFRFlightFollowing}.Contains(gATCFlt.State.State) Then

                If gATCFlt.State.ConditionFlags.Contains("ClimbPending") OrElse
                   (gATCFlt.State(FlightTrigger.ReachedNextClimbAltitude) < gAltitudeChangeLeadTimeSec + gFreqChangeTime AndAlso Not climbHandled) Then
                    rOnReachedNextClimbAltitude(Rtn, SugRes)
                    climbHandled = True
                End If

                ' The handoff is spoken only when the current controller is not already a center
                ' and SetATCCenter succeeds.
                If Not (ATC.Type = ATCControllerType.Center) AndAlso gATC.SetATCCenter() Then
                    If Not climbHandled Then
                        ' Last chance to add a climb: only if none was issued above or earlier,
                        ' and Rtn holds no "CLIMB" wording yet.
                        If Not gATCFlt.State.LongHandledTriggers.Contains("ReachedNextClimbAltitude") Then
                            If Not Rtn.ToUpper().Contains("CLIMB") Then
                                If gATCFlt.State(FlightTrigger.ReachedNextClimbAltitude) < gAltitudeChangeLeadTimeSec + gFreqChangeTime Then
                                    rOnReachedNextClimbAltitude(Rtn, SugRes)
                                End If
                            End If
                        End If
                    End If

                    If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.VFR Then
                        If gATCFlt.VFRFlightFollowingActivated Then
                            Rtn &= sGetFlightFollowingPhrase()
                        End If
                    End If

                    Rtn &= " Contact " & gATC.AssignedATCController.SpokenName.Trim() & " on " & gATC.SpokenAssignedFreq & ", " & sGetSignOff(False)

                    ' An empty reply gets "Roger" as a lead-in before the readback is appended.
                    If String.IsNullOrEmpty(SugRes) Then
                        SugRes = "Roger"
                    End If

                    SugRes &= "." & gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq & ", good day."
                    SetFreqParameter("ATCFreq", CStr(gATC.AssignedFreq))
                End If

                ' The enroute state is set even when no handoff was spoken, as long as the flight
                ' was in a departure state.
                If gATCFlt.VFRFlightFollowingActivated Then
                    gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                Else
                    gATCFlt.State.State = FlightState.EnRouteIFR
                End If
            End If
        End If

    End Sub

    'Hand an enroute flight over to the next center or to the destination approach
    Private Sub rOnReachedEnrouteCenterRadius(ByRef Rtn As String, ByRef SugRes As String)
        ' Picks the destination the same way as the tower handler; it drives both the skip test
        ' and the approach handoff.
        Trace.WriteLine("Start ControllerReachedCenterRadius " & Now.ToLongTimeString)

        Dim destAirport As Airport = Nothing

        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
            destAirport = gATCFlightPlan.DestinationAirport
        ElseIf gATCFlt.DestinationAirport IsNot Nothing Then
            destAirport = gATCFlt.DestinationAirport
        End If

        ' The handler does nothing only once an approach handoff has happened at a destination
        ' that has approach controllers.
        If Not gATCFlt.State.LongHandledTriggers.Contains("ApproachHandoff") OrElse
           destAirport Is Nothing OrElse
           destAirport.ApproachControllers.Count <= 0 Then

            ' At most one vertical instruction is chosen, in priority order: an imminent climb,
            ' top of descent within 20 (no lower bound), the next descent step while in
            ' TODDescent, or any climb still owed below cruise when not descending and not already
            ' phrased.
            If gATCFlt.State(FlightTrigger.ReachedNextClimbAltitude) < gAltitudeChangeLeadTimeSec + gFreqChangeTime AndAlso
               gATCFlt.State(FlightTrigger.ReachedNextClimbAltitude) > 0 Then
                rOnReachedNextClimbAltitude(Rtn, SugRes)
            ElseIf gATCFlt.State(FlightTrigger.ReachedTOD) < 20 Then
                rOnReachedTOD(Rtn, SugRes)
            ElseIf gATCFlt.State.State = FlightState.TODDescent AndAlso
                   gATCFlt.State(FlightTrigger.ReachedTODNextAltitude) > 0 AndAlso
                   gATCFlt.State(FlightTrigger.ReachedTODNextAltitude) < 20 Then
                rOnReachedTODNextAltitude(Rtn, SugRes)
            ElseIf Not gATCFlt.State.LongHandledTriggers.Contains("ReachedNextClimbAltitude") AndAlso
                   Not {FlightState.IFRDescent, FlightState.TODDescent, FlightState.STARDescent}.Contains(gATCFlt.State.State) AndAlso
                   gATC.AssignedAltitude < gATC.CruiseAltitude AndAlso
                   Not Rtn.ToUpper().Contains("CLIMB") Then
                rOnReachedNextClimbAltitude(Rtn, SugRes)
            End If

            ' Arrival setup uses a 45 window here, wider than the 30 in the departure handler, and
            ' runs only once.
            If gATCFlt.State(FlightTrigger.ReachedArrivalSetup) > 0 AndAlso
               gATCFlt.State(FlightTrigger.ReachedArrivalSetup) < 45 AndAlso
               Not gATCFlt.State.LongHandledTriggers.Contains("ReachedArrivalSetup") Then
                rOnReachedArrivalSetup(Rtn, SugRes)
            End If

            If destAirport IsNot Nothing Then
                ' Applies to departure and center controllers, and to approach controllers only
                ' while the flight is still departing or enroute IFR.
                If ATC.Type = ATCControllerType.Departure OrElse
                   ({ATCControllerType.App_Dep, ATCControllerType.Approach}.Contains(ATC.Type.Value) AndAlso
                    {FlightState.DepartureIFR, FlightState.DepartureVFRFlightFollowing, FlightState.EnRouteIFR}.Contains(gATCFlt.State.State)) OrElse
                   {ATCControllerType.Center}.Contains(ATC.Type.Value) Then

                    ' Near the approach radius (under 60) both radius triggers are removed from
                    ' the active set so neither fires again, and the approach handler takes over
                    ' the whole transmission.
                    If gATCFlt.State(FlightTrigger.ReachedApproachRadius) < 60 AndAlso
                       Not gATCFlt.State.LongHandledTriggers.Contains("ApproachHandoff") Then
                        gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedCenterRadius)
                        gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedApproachRadius)
                        rOnReachedApproachRadius(Rtn, SugRes)
                        Exit Sub
                    End If

                    ' A contact instruction is given only when the assigned controller's frequency
                    ' differs from the current one.
                    If ATC.Freq <> gATC.AssignedATCController.Freq Then
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.VFR AndAlso gATCFlt.VFRFlightFollowingActivated Then
                            Rtn &= sGetFlightFollowingPhrase()
                        End If

                        Rtn &= " Contact " & gATC.AssignedATCController.SpokenName.Trim() & " on " & gATC.SpokenAssignedFreq & ", " & sGetSignOff(False)

                        If String.IsNullOrEmpty(SugRes) Then
                            SugRes = "Roger"
                        End If

                        SugRes &= ", " & gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq
                        SetFreqParameter("ATCFreq", CStr(gATC.AssignedFreq))
                    End If

                    ' Cleared so the pilot's first call to the next controller counts as a new
                    ' initial contact.
                    InitialContactComplete = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns one of the five phrases at random; Random.Next's upper bound is exclusive, so the
    ''' index is 0 to 4.
    ''' </summary>
    Private Function sGetFlightFollowingPhrase() As String
        Dim phrases As String() = {" Flight following continues.",
                                   " Continue with flight following.",
                                   " Radar service continues.",
                                   " Maintain VFR, flight following continues.",
                                   " Flight following will be handed off."}
        Dim index As Integer = New Random().Next(0, 5)
        Return phrases(index)
    End Function

    Public Sub rOnOffAssignedHeading(ByRef Rtn As String, ByRef SugRes As String)

        'Reset this flag each time a different next waypoint is set
        'It can have been off enroute course on the current leg but if
        'a DIRECT TO clears us to a wpt on another leg then we need to reset
        'that we're off course

        System.Diagnostics.Trace.WriteLine("Start starthandleOffCourse " & Now.ToLongTimeString)

        ' Static locals keep their values between calls: the last measured cross-track distance
        ' and the waypoint the last decision was made against.
        Static mTotalDistanceOffCourse As Single = 0
        Static mLastWaypoint As FPWpt = Nothing

        Dim distOffCourse As Single

        distOffCourse = Abs(gATCFlt.DistanceOffCourse)

        ' Already flagged off course and getting closer, e.g. 2.0 last time and 1.5 now, means the
        ' flight is correcting, so only the distance is updated.
        If gATCFlt.State.IsOffEnrouteCourse AndAlso distOffCourse < mTotalDistanceOffCourse Then
            'Don't issue any offcourse instructions if already off course but
            'flight is now heading towards on course
            mTotalDistanceOffCourse = distOffCourse
        Else
            mTotalDistanceOffCourse = distOffCourse

            ' After the next waypoint changes, an intercept heading is computed and
            ' wind-corrected. It is issued only when the turn exceeds 10 degrees either way and
            ' the bank is under 5 degrees; otherwise mLastWaypoint is left unchanged so a later
            ' call retries. Example: heading 90, intercept 105 gives a 15-degree turn, so a
            ' heading is assigned.
            If mLastWaypoint IsNot Nothing AndAlso Not mLastWaypoint.Equals(gATCFlt.NextWaypoint) Then
                Dim bearingOnCourse = gAcft.GetBearingToOnCourse(gATCFlt.NextWaypoint, 20)
                Dim bearingToOnCourse = gAcft.WindAdjustedHeading(bearingOnCourse)
                If Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, bearingToOnCourse)) > 10 AndAlso Abs(gAcft.BankAngle) < 5 Then
                    gATC.AssignedHeading = RoundedHeading5Deg(bearingToOnCourse)
                    gATC.NewAssignedHeading = gATC.AssignedHeading
                    Rtn &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn)

                    SugRes = "So, steer a heading to intercept your on course " & GenerateHeadingPhonetic(gATC.AssignedHeading) & "."

                    gATCFlt.State.IsOffEnrouteCourse = True
                    mLastWaypoint = gATCFlt.NextWaypoint

                    Exit Sub
                End If
            Else
                ' First call or same waypoint: the waypoint is remembered and PrepareToDescend
                ' builds the prompt. Removing the trigger from HandledTriggers lets it fire again
                ' later.
                mLastWaypoint = gATCFlt.NextWaypoint
                Dim rValue = PrepareToDescend(Rtn, SugRes, mOnOffAssignedHeadingTracking, False, False, TurnDirection.ShortestTurn)
                gATCFlt.State.HandledTriggers.Remove(FlightTrigger.OffCoursePromptToDescend)
                mOnOffAssignedHeadingTracking = Not mOnOffAssignedHeadingTracking
            End If
        End If

    End Sub


    Public Sub rOnOffApproachHeading(ByRef Rtn As String, ByRef SugRes As String)

        ' Logs the assigned and actual headings before any gating, so every invocation is traced.
        System.Diagnostics.Trace.WriteLine("AssignedHeading now " & gATC.AssignedHeading & " AcftHeading " & gAcft.MagHeading & ". Start OffApproachHeading " & Now.ToLongTimeString)

        'Add a small initial delay after any other instruction
        If Now.Subtract(mIssueApproachHeadingInstructionDateTime).TotalSeconds <= 10 Then
            Exit Sub
        End If

        ' Also waits 15 seconds after holding instructions, so two instructions are not stacked.
        If Now.Subtract(mIssueHoldingInstructionsDateTime).TotalSeconds <= 15 Then
            Exit Sub
        End If

        'Controllers waits for pilot to acknowledge instruction...
        Dim rValue = PrepareToDescend(Rtn, SugRes, mOnOffAssignedApproachHTracking, False, False, TurnDirection.ShortestTurn)
        ' Removing the handled trigger lets this prompt fire again; the tracking flag is inverted
        ' after each call, as in rOnOffAssignedHeading.
        gATCFlt.State.HandledTriggers.Remove(FlightTrigger.OffAssignedApproachHeadingPromptToDescend)
        mOnOffAssignedApproachHTracking = Not mOnOffAssignedApproachHTracking

    End Sub

    'Approach Altitude
    Public Sub rOnOffApproachAltitude(ByRef Rtn As String, ByRef SugRes As String)

        'Delay letting the controller know about the wrong altitude
        'so that the pilot has a chance to level off - or correct the lower altitude instructed
        'by the controller.
        'IF enough time has elapsed since we reached assigned approachaltitude...
        If Now.Subtract(mRepeatAltitudeDateTime).TotalSeconds > 30 Then
            'If new assigned altitude is different from assigned altitude then
            'tell pilot flying to go to new assigned altitude
            If gATC.NewAssignedAltitude <> gATC.AssignedAltitude Then
                ' The altitude is rechecked only while the tracking flag is False.
                If Not mOnOffAssignedAltitudeTracking Then
                    System.Diagnostics.Trace.WriteLine("Start CheckAssignedAltitude from _OffAltitudePromptToDescend " & Now.ToLongTimeString())
                    CheckAssignedAltitude(Rtn, SugRes, False, True, False)
                End If
            End If
        End If
    End Sub


End Class
