' Tracks the aircraft's progress along the active GPS flight plan and exposes the navigation
' figures derived from it: the next waypoint, distances, times, the ETA and a flight timer. A
' once-per-second call drives updateFPTracking, which decides when the current waypoint counts as
' reached and hands the successor to SetNextWaypoint. SetNextWaypoint skips "rf" waypoints, marks
' earlier ones as passed and announces the change. SetNearestActiveWaypoint re-anchors tracking
' from the aircraft's position whenever no usable next waypoint is known. During vectored or
' cleared-approach ATC states, the ATC flight's own next waypoint and destination distance take
' priority over the plan's values.
Imports SGLib
Public Class GPS
    Public StateMachine As P2A2021.GPSStateMachine = New P2A2021.GPSStateMachine(GPSState.Initialized)
    Friend gCurrentGPSFlightPlan As FltPlan
    Friend gFPRouteSegmentIndex As Integer
    Public LoadedApproach As ApproachPlan
    Private mNextLeg As TERP_Leg
    Private mVNAVOn As Boolean
    Private mDistanceToNextWaypoint As Single

    Private _SecondsCounter As Integer = 0

    Public Event GPSStateChanged(OldState As GPSState, NewState As GPSState)

    Public Sub New()
        ' Passes the approach-activated and flight-plan-activated states to CheckTriggers, each
        ' with the same three triggers: leaving the approach course, returning to it, and reaching
        ' the final approach waypoint.
        StateMachine.CheckTriggers(GPSState.ApproachActivated, GPSTrigger.OffApproachCourse, GPSTrigger.ReturnedToCourse, GPSTrigger.ReachedFinalApproachWaypoint)
        StateMachine.CheckTriggers(GPSState.FPLActivated, GPSTrigger.OffApproachCourse, GPSTrigger.ReturnedToCourse, GPSTrigger.ReachedFinalApproachWaypoint)
    End Sub

    Public Property NextLeg As TERP_Leg
        Get
            Return mNextLeg
        End Get
        Set(value As TERP_Leg)
            mNextLeg = value
        End Set
    End Property

    Public Property VNAV_Engaged As Boolean
        Get
            Return mVNAVOn
        End Get
        Set(value As Boolean)
            mVNAVOn = value
        End Set
    End Property

    Public Sub ActivateFlightPlan()

    End Sub

    Protected Sub rOnFirstGPSAPPRWaypointReached()

    End Sub

    Protected Sub rOnReachedFinalApproachWaypoint()

    End Sub

    Public Sub onSecondTimerFired()
        ' Tracking is skipped until the ATC flight has left its Initialized state, so no waypoint
        ' sequencing happens before a flight is under way.
        If gATCFlt.State.State <> FlightState.Initialized Then
            updateFPTracking()
        End If

    End Sub

    ReadOnly Property NextWayPointIdentifier As String
        Get
            ' Returns the upper-cased identifier, or an empty string when there is no next
            ' waypoint.
            If NextWaypoint IsNot Nothing Then
                Return NextWaypoint.Identifier.ToUpper
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property ElapsedTimerString As String
        Get
            Return ElapsedFlightTime.ToString
        End Get
    End Property

    ReadOnly Property ElapsedFlightTime As TimeSpan
        Get
            ' There are three cases: never started gives zero; running gives sim time minus the
            ' start; stopped gives the frozen span saved by StopFlightTimer.
            If mFlightTimerStart Is Nothing Then
                Return New TimeSpan(0)
            ElseIf mFlightTimeStop Is Nothing Then
                Return gSim.SimTimeDate.Subtract(mFlightTimerStart)
            Else
                Return mFlightTimeStop
            End If
        End Get
    End Property

    Private mFlightTimerStart As Date?
    Private mFlightTimeStop As TimeSpan?
    ReadOnly Property FlightTimerRunning As Boolean
        Get
            ' The timer counts as running only when it has a start time and no frozen stop value.
            If mFlightTimerStart IsNot Nothing AndAlso
               mFlightTimeStop Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Start or resume a flight timer. 
    ''' Once the timer is started, the ElapsedFlightTime prop
    ''' returns the time lapsed since the StartFlightTimer or (if 
    ''' StopFlightTimer was called) since the elapsed
    ''' time of the last StopFlightTimer call.
    ''' </summary>
    Public Sub StartFlightTimer()
        If gSim Is Nothing Then
            Exit Sub
        End If
        ' When resuming, the start is moved back by the frozen span so that elapsed time
        ' continues. For example, stopped at 00:20 and restarted at sim time 11:00, the start
        ' becomes 10:40, so at 11:05 the elapsed time reads 00:25.
        If mFlightTimeStop Is Nothing Then
            mFlightTimerStart = gSim.SimTimeDate
        Else
            mFlightTimerStart = gSim.SimTimeDate.Subtract(mFlightTimeStop)
            mFlightTimeStop = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Stop a previously started flight timer. Calling StartFlightTimer
    ''' after this does not reset the ElapsedFlightTime but continues from
    ''' the time it was stopped. Use ClearFlightTimer to start the cycle
    ''' anew.
    ''' </summary>
    Public Sub StopFlightTimer()
        ' Freezes the current elapsed span. Because ElapsedFlightTime returns this value while it
        ' is set, the displayed time stops advancing.
        mFlightTimeStop = ElapsedFlightTime
    End Sub

    ''' <summary>
    ''' Clears the timer: if this method is called, calling StartFlightTimer
    ''' after it starts a new cycle: ElapsedFlightTime returns the time 
    ''' elapsed since StartFlightTimer was called.
    ''' </summary>
    Public Sub ClearFlightTimer()
        mFlightTimerStart = Nothing
        mFlightTimeStop = Nothing
    End Sub

    ReadOnly Property FormattedETA As String
        Get
            Dim ETA As TimeSpan
            Dim LT As TimeSpan = LocalTime
            ' TimeToDestination is in minutes and CInt rounds it to whole minutes. For example,
            ' local time 14:30:00 plus 45.6 minutes becomes 46 minutes, giving 15:16:00. The sum
            ' is not wrapped at midnight, so the result can show a day component.
            ETA = LT.Add(New TimeSpan(0, CInt(TimeToDestination), 0))
            Return ETA.ToString
        End Get
    End Property

    ReadOnly Property LocalTime As TimeSpan
        Get
            Return gSim.SimTimeDate.TimeOfDay
        End Get
    End Property

    Public Property NextWaypoint As FPWpt
        Get
            ' While the ATC flight is in a vectored or cleared-approach state and has its own next
            ' waypoint, that waypoint is returned. The setter only writes the local field, so an
            ' assignment made in those states is not visible until the state changes.
            If (New FlightState() {FlightState.VectoredVisualApproach,
                 FlightState.IFRVectoredArrival,
                 FlightState.ClearedForVectoredApproach,
                 FlightState.ClearedForApproach,
                 FlightState.ClearedToLand}).Contains((gATCFlt.State.State)) AndAlso
                (gATCFlt.NextWaypoint IsNot Nothing) Then
                Return gATCFlt.NextWaypoint
            Else
                Return mAPPRNextWaypoint
            End If
        End Get
        Set(value As FPWpt)
            mAPPRNextWaypoint = value
        End Set
    End Property

    Private mAPPRNextWaypoint As FPWpt
    Private objPreviousWaypoint As FPWpt

#Region "Next WPT Setting"
    Private Sub updateFPTracking()
        ' Several guards must all hold before any sequencing: a plan exists, the route is not
        ' being rebuilt, the aircraft exists, the route has at least two entries, and the
        ' "FlightEnding" trigger has not been handled.
        If (gGPSFlightPlan Is Nothing) Then
            Exit Sub
        End If
        If Not gBuildingFPRoute AndAlso gAcft IsNot Nothing AndAlso gGPSFlightPlan.Route IsNot Nothing Then
            If gGPSFlightPlan.Route.Count >= 2 Then
                If Not gATCFlt.State.LongHandledTriggers.Contains("FlightEnding") Then
                    If gAcft.OnGround Then
                        ' On the ground at the departure airport, the next waypoint is pinned to
                        ' the second route entry and the first is marked passed. The method
                        ' returns without the airborne checks.
                        If gAcft.NearestLandAirport Is gGPSFlightPlan.DepartureAirport Then
                            If NextWaypoint Is gGPSFlightPlan.Route(1) Then
                                Exit Sub
                            End If
                            NextWaypoint = gGPSFlightPlan.Route(1) 'The waypoint AFTER departure airport
                            objPreviousWaypoint = gGPSFlightPlan.Route(0)
                            objPreviousWaypoint.Passed = True
                            SetNextWaypoint(NextWaypoint)
                            Exit Sub
                        End If
                    End If
                    If Not gAcft.OnGround Then
                        ' Airborne without a next waypoint, tracking re-anchors from the
                        ' aircraft's position. A waypoint with no successor leaves nothing to turn
                        ' toward, so sequencing stops.
                        If NextWaypoint Is Nothing Then
                            SetNearestActiveWaypoint()
                        End If
                        If NextWaypoint Is Nothing OrElse NextWaypoint.NextWaypoint Is Nothing Then
                            Exit Sub
                        End If
                        ' A stored distance of zero means no baseline yet. This tick only records
                        ' the distance, because the checks below compare it with the next tick's
                        ' distance to detect that the aircraft is moving away.
                        If mDistanceToNextWaypointLastMeasure = 0 AndAlso NextWaypoint IsNot Nothing Then
                            mDistanceToNextWaypointLastMeasure = gAcft.GetDistanceToGeoPoint(NextWaypoint.Position)
                            Exit Sub
                        Else
                            Dim OverFlyOrTrackRadius As Double
                            ' Consecutive entries with the same identifier and a zero-length leg
                            ' are collapsed. The duplicate takes over the first entry's track,
                            ' distance and time, and becomes the next waypoint.
                            If NextWaypoint.NextWaypoint.TrackDistance = 0 Then
                                If NextWaypoint.Identifier = NextWaypoint.NextWaypoint.Identifier Then
                                    Dim followingWpt As FPWpt = NextWaypoint.NextWaypoint
                                    With followingWpt
                                        .Track = NextWaypoint.Track
                                        .TrackDistance = NextWaypoint.TrackDistance
                                        .TrackETE = NextWaypoint.TrackETE
                                        NextWaypoint.Passed = True
                                        SetNextWaypoint(followingWpt)
                                    End With
                                    If NextWaypoint Is Nothing OrElse NextWaypoint.NextWaypoint Is Nothing Then
                                        Exit Sub
                                    End If
                                End If
                            End If
                            ' The capture radius is derived from DistanceForTurn and never drops
                            ' below 0.2. Overfly waypoints use a quarter of it, turns under 110
                            ' use half, and sharper turns use the full value. For example, a value
                            ' of 1.0 on a 60 turn gives 0.5, while 0.3 gives 0.15, which is raised
                            ' to 0.2.
                            OverFlyOrTrackRadius = 0.2
                            If NextWaypoint.IsOverflyWaypoint Then
                                OverFlyOrTrackRadius = Math.Max(gATCFlt.DistanceForTurn(NextWaypoint.Track, NextWaypoint.NextWaypoint.Track, gAcft.GSKts) / 4, 0.2)
                            Else
                                If Math.Abs(Geo.TurnToBearingDegrees(NextWaypoint.Track, NextWaypoint.NextWaypoint.Track)) < 110 Then
                                    OverFlyOrTrackRadius = Math.Max(gATCFlt.DistanceForTurn(NextWaypoint.Track, NextWaypoint.NextWaypoint.Track, gAcft.GSKts) / 2, 0.2)
                                Else
                                    OverFlyOrTrackRadius = Math.Max(gATCFlt.DistanceForTurn(NextWaypoint.Track, NextWaypoint.NextWaypoint.Track, gAcft.GSKts), 0.2)
                                End If
                            End If
                            ' A next waypoint that is no longer in the plan, for instance after
                            ' the route changed, forces a fresh nearest-waypoint search instead of
                            ' sequencing.
                            If gGPSFlightPlan.GetWaypointIndex(NextWaypoint, 0) = -1 Then
                                objPreviousWaypoint = NextWaypoint
                                SetNearestActiveWaypoint()
                            ElseIf gAcft.GetDistanceToGeoPoint(NextWaypoint.Position) < OverFlyOrTrackRadius Then
                                objPreviousWaypoint = NextWaypoint
                                NextWaypoint.Passed = True
                                SetNextWaypoint(NextWaypoint.NextWaypoint)
                            Else
                                ' The loop runs at most once; the final Exit While ends it. Each
                                ' block can advance to the successor only when the waypoint's
                                ' TurnToPosition magnitude exceeds 90 and its distance has grown
                                ' since the last tick. That combination means the aircraft has
                                ' passed the waypoint and is moving away from it.
                                While True
                                    If PositionIsPastSegment(gAcft.Position, NextWaypoint.PreviousWaypoint, NextWaypoint) Then

                                        If Math.Abs(gAcft.TurnToPosition(NextWaypoint.Position)) > 90 Then
                                            If mDistanceToNextWaypointLastMeasure < gAcft.GetDistanceToGeoPoint(NextWaypoint.Position) Then
                                                objPreviousWaypoint = NextWaypoint
                                                NextWaypoint.Passed = True
                                                SetNextWaypoint(NextWaypoint.NextWaypoint)
                                                Exit While
                                            End If
                                        End If
                                    End If
                                    ' This case covers being abeam the inbound segment within
                                    ' three turn radii at a 2.5 turn rate, with the following
                                    ' waypoint ahead (TurnToPosition magnitude under 90). The next
                                    ' block applies the same test to the outbound segment.
                                    If PositionIsAbeamSegment(gAcft.Position, NextWaypoint.PreviousWaypoint, NextWaypoint) Then
                                        If gAcft(NextWaypoint.Position) < Geo.GetTurnRadius(gAcft.TASKts, 2.5) * 3 Then
                                            If Math.Abs(gAcft.TurnToPosition(NextWaypoint.NextWaypoint.Position)) < 90 Then
                                                If Math.Abs(gAcft.TurnToPosition(NextWaypoint.Position)) > 90 Then
                                                    If mDistanceToNextWaypointLastMeasure < gAcft.GetDistanceToGeoPoint(NextWaypoint.Position) Then
                                                        objPreviousWaypoint = NextWaypoint
                                                        NextWaypoint.Passed = True
                                                        SetNextWaypoint(NextWaypoint.NextWaypoint)
                                                        Exit While
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    If PositionIsAbeamSegment(gAcft.Position, NextWaypoint, NextWaypoint.NextWaypoint) Then
                                        If gAcft(NextWaypoint.Position) < Geo.GetTurnRadius(gAcft.TASKts, 2.5) * 3 Then
                                            If Math.Abs(gAcft.TurnToPosition(NextWaypoint.NextWaypoint.Position)) < 90 Then
                                                If Math.Abs(gAcft.TurnToPosition(NextWaypoint.Position)) > 90 Then
                                                    If mDistanceToNextWaypointLastMeasure < gAcft.GetDistanceToGeoPoint(NextWaypoint.Position) Then
                                                        objPreviousWaypoint = NextWaypoint
                                                        NextWaypoint.Passed = True
                                                        SetNextWaypoint(NextWaypoint.NextWaypoint)
                                                        Exit While
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    Exit While
                                End While
                            End If
                        End If
                    End If
                    ' Refreshes the baseline distance every tick, so the next tick's "moving away"
                    ' comparison uses the latest figure.
                    If Not NextWaypoint Is Nothing Then
                        mDistanceToNextWaypointLastMeasure = gAcft.GetDistanceToGeoPoint(NextWaypoint.Position)
                    End If
                End If
            End If
        End If
    End Sub

    Private mDistanceToNextWaypointLastMeasure As Object = 0
    Public Sub SetNextWaypoint(NxtWpt As FPWpt)
        ' Re-selecting the current waypoint does nothing. In that case the distance baseline is
        ' not reset and no change event is raised.
        If NextWaypoint Is NxtWpt Then
            Exit Sub
        End If
        If (NxtWpt IsNot Nothing) AndAlso
           (NxtWpt.Identifier.ToLower.StartsWith("rf") OrElse
            NxtWpt.Via.ToLower.StartsWith("rf")) Then
            ' Waypoints whose identifier or Via starts with "rf", in any case, are marked passed
            ' and skipped by following SubsequentWaypoint. If the chain runs out, the next
            ' waypoint becomes Nothing.
            Do While (Not NxtWpt Is Nothing) AndAlso
                     (NxtWpt.Identifier.ToLower.StartsWith("rf") OrElse
                      NxtWpt.Via.ToLower.StartsWith("rf"))
                NxtWpt.Passed = True
                NxtWpt = NxtWpt.SubsequentWaypoint
            Loop
        End If

        NextWaypoint = NxtWpt
        ' Sets a new distance baseline for the chosen waypoint, or zero when there is no waypoint
        ' or aircraft. Zero makes updateFPTracking treat the next tick as a first measurement.
        If (NxtWpt IsNot Nothing) AndAlso (gAcft IsNot Nothing) Then
            mDistanceToNextWaypointLastMeasure = gAcft.GetDistanceToGeoPoint(NxtWpt.Position)
        Else
            mDistanceToNextWaypointLastMeasure = 0
        End If

        'Marks all waypoints that precede the new NextWaypoint as PASSED:
        If (NxtWpt Is Nothing) = False Then
            Dim x As FPWpt = NxtWpt.PreviousWaypoint
            ' The backward walk stops at the first waypoint whose identifier contains the
            ' departure or destination ICAO code, and that waypoint is left unmarked. The change
            ' event fires only when a non-null waypoint was chosen.
            Do While (Not x Is Nothing) AndAlso (
                     Not x.Identifier.Contains(gGPSFlightPlan.DepartureAirportICAOCode) AndAlso
                     Not x.Identifier.Contains(gGPSFlightPlan.DestinationAirportICAOCode)
                     )
                x.Passed = True
                x = x.PreviousWaypoint
            Loop
            gOnActiveGPSWaypointChanged(NxtWpt)
        End If
    End Sub

#Region "Next Wpt Measure"
    Public ReadOnly Property DistanceToNextWaypoint As Single
        Get
            If (gAcft Is Nothing) OrElse (NextWaypoint Is Nothing) Then
                Return 0
            End If

            ' In vectored or cleared-approach states, the distance is measured to the ATC flight's
            ' waypoint. Otherwise it is measured to the plan's next waypoint.
            If gATCFlt.NextWaypoint IsNot Nothing Then
                If (New FlightState() {FlightState.VectoredVisualApproach,
                               FlightState.IFRVectoredArrival,
                               FlightState.ClearedForVectoredApproach,
                               FlightState.ClearedForApproach,
                               FlightState.ClearedToLand}).Contains((gATCFlt.State.State)) Then
                    Return gAcft(gATCFlt.NextWaypoint.Position)
                End If
            End If
            If NextWaypoint IsNot Nothing Then
                Return gAcft(NextWaypoint.Position)
            End If
            Return 0

        End Get
    End Property

    Public ReadOnly Property DistanceToTOD As Single
        Get
            If NextWaypoint Is Nothing Then
                Return 0
            End If
            ' A waypoint named "TOD" is measured directly. Otherwise the plan's TODDistance is
            ' subtracted from the distance to destination and the result is floored at zero. For
            ' example, 150 - 40 gives 110, while 30 - 40 gives 0.
            If NextWaypoint.Identifier = "TOD" Then
                Return DistanceToNextWaypoint
            End If
            If Not gGPSFlightPlan Is Nothing Then
                Dim answer As Single = DistanceToDestination - gGPSFlightPlan.TODDistance
                Return Math.Max(0, answer)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property TimeToTOD As Single
        Get
            ' Below 30 kts ground speed the time is reported as zero. This avoids huge or infinite
            ' values on the ground. For example, 120 NM at 240 kts gives 30 minutes.
            If (Not gAcft Is Nothing) AndAlso
           (gAcft.GSKts > 30) AndAlso
           (DistanceToTOD > 0) Then
                Return Math.Round((DistanceToTOD / (gAcft.GSKts) * 60), 2)
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property FormattedDistanceToTOD As String
        Get
            If DistanceToTOD() <= 0 Then
                Return ""
            Else
                Return Format(DistanceToTOD(), "##0.00") & " NM"
            End If
        End Get
    End Property

    Public ReadOnly Property FormattedTimeToTOD As String
        Get
            ' Minutes are rendered as hours, minutes and seconds; 30.5 becomes 00:30:30. The "hh"
            ' part shows only the hour component, so whole days are dropped.
            Return TimeSpan.FromMinutes(TimeToTOD).ToString("hh\:mm\:ss")
        End Get
    End Property

    Public ReadOnly Property DistanceToDestination As Single
        Get
            If (New FlightState() {FlightState.VectoredVisualApproach,
                 FlightState.IFRVectoredArrival,
                 FlightState.ClearedForVectoredApproach,
                 FlightState.ClearedForApproach,
                 FlightState.ClearedToLand}).Contains((gATCFlt.State.State)) Then
                ' In vectored or cleared-approach states, the ATC flight's own destination
                ' distance is used unchanged.
                Return gATCFlt.DistanceToDestination
            End If

            ' Reading this property can move the next waypoint, because with no next waypoint and
            ' at least two route entries it calls SetNearestActiveWaypoint.
            If NextWaypoint Is Nothing AndAlso Not gGPSFlightPlan Is Nothing Then
                If gGPSFlightPlan.Route.Count > 1 Then
                    SetNearestActiveWaypoint()
                End If
            End If

            If NextWaypoint Is Nothing Then
                Return 0
            End If

            If (gGPSFlightPlan IsNot Nothing) Then
                ' The total is the sum of the TrackDistance of every route entry after the next
                ' waypoint, plus the direct distance to it. For a five-entry route with the next
                ' waypoint at index 2, legs 3 and 4 are added. When the waypoint is not found
                ' (index -1), only the direct distance counts.
                Dim idx As Object = gGPSFlightPlan.GetWaypointIndex(NextWaypoint, 0)
                Dim dtd As Single
                If idx > -1 Then
                    If idx < gGPSFlightPlan.Route.Count - 1 Then
                        For x = idx + 1 To gGPSFlightPlan.Route.Count - 1
                            dtd += gGPSFlightPlan.Route(x).TrackDistance
                        Next
                    End If
                End If
                ' Assigning to the property name sets the getter's return value in Visual Basic.
                DistanceToDestination = dtd + DistanceToNextWaypoint
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property DesiredTrackToNextWaypointString As Object
        Get
            If NextWaypoint IsNot Nothing Then
                ' The track is formatted to three digits with a degree sign; 45 becomes "045°".
                ' Without a waypoint, dashes are shown.
                Return Format(NextWaypoint.Track, "000") & Chr(176)
            Else
                Return "---" & Chr(176)
            End If
        End Get
    End Property

    Public ReadOnly Property FormattedTimeToNextWaypoint As String
        Get
            Return TimeSpan.FromMinutes(TimeToNextWaypoint).ToString("hh\:mm\:ss")
        End Get
    End Property

    Public ReadOnly Property TimeToNextWaypoint As Single
        Get
            If (Not gAcft Is Nothing) AndAlso (gAcft.GSKts > 30) AndAlso (DistanceToNextWaypoint > 0) Then
                Return Math.Round((DistanceToNextWaypoint / (gAcft.GSKts) * 60), 2)
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property FormattedTimeToDestination As String
        Get
            Dim ts As TimeSpan
            ts = TimeSpan.FromMinutes(TimeToDestination)
            Return ts.ToString("hh\:mm\:ss")
        End Get
    End Property

    Public ReadOnly Property TimeToDestination As Single
        Get
            ' The same 30 kts floor applies here. The upper bound also excludes a destination
            ' distance equal to Single.MaxValue.
            If (Not gAcft Is Nothing) AndAlso
               gAcft.GSKts > 30 AndAlso
               DistanceToDestination > 0 AndAlso
               DistanceToDestination < Single.MaxValue Then
                Return Math.Round((DistanceToDestination / gAcft.GSKts * 60), 2)
            End If
            Return 0
        End Get
    End Property
#End Region

#End Region

#Region "ACFT Position Setting"
    Public Sub SetNearestActiveWaypoint()
        'Finds Waypoint on flightplan nearest to current Acft position

        If gSim IsNot Nothing Then
            If gSim.IsConnected AndAlso gAcft IsNot Nothing Then
                If gAcft.Position IsNot Nothing Then
                    If Not gAcft.Position.IsEmpty Then
                        Dim wbpt As FPWpt = Nothing

                        If gGPSFlightPlan IsNot Nothing Then

                            If gGPSFlightPlan.Route IsNot Nothing Then

                                If gGPSFlightPlan.DepartureAirport IsNot Nothing Then

                                    Dim nearestAP As Airport = gAcft.NearestLandAirport
                                    ' On the ground at the departure airport, the airport is
                                    ' matched by ICAO code and the second route entry is selected,
                                    ' as in updateFPTracking.
                                    If gAcft.OnGround AndAlso (nearestAP IsNot Nothing) Then
                                        If nearestAP.ICAO_Code = gGPSFlightPlan.DepartureAirport.ICAO_Code Then
                                            If gGPSFlightPlan.Route.Count > 1 Then
                                                gGPSFlightPlan.Route(0).Passed = True
                                                SetNextWaypoint(gGPSFlightPlan.Route(1))
                                            End If
                                            Exit Sub
                                        End If
                                    End If
                                    ' When the next waypoint is the last route entry and the one
                                    ' before it is passed, the method leaves the selection
                                    ' unchanged rather than searching again near the destination.
                                    If gGPSFlightPlan.Route.IndexOf(NextWaypoint) = gGPSFlightPlan.Route.Count - 1 AndAlso
                                           gGPSFlightPlan.Route(gGPSFlightPlan.Route.Count - 2).Passed Then
                                        Exit Sub 'do not enable GPSArmed when reaching dest
                                    End If
                                    wbpt = gGPSFlightPlan.FindNextWaypoint(gAcft.Position, gAcft.MagHeading)
                                End If
                            End If
                        End If
                        If wbpt IsNot Nothing Then
                            If wbpt.Identifier = gGPSFlightPlan.Route.Last.Identifier Then
                                Trace.WriteLine("Next WPT is LAST WPT: " & wbpt.Identifier & " RWY")
                            End If
                        End If
                        ' A found waypoint is accepted only if it is in the route. It is assigned
                        ' directly, so unlike SetNextWaypoint no "rf" skipping or passed-marking
                        ' happens. The baseline and the change event are still updated.
                        If wbpt IsNot Nothing Then
                            If Not wbpt Is NextWaypoint Then
                                If gGPSFlightPlan.Route.Contains(wbpt) Then
                                    NextWaypoint = wbpt
                                    mDistanceToNextWaypointLastMeasure = gAcft.GetDistanceToGeoPoint(NextWaypoint.Position)
                                    gOnActiveGPSWaypointChanged(NextWaypoint)
                                End If
                            End If
                        End If
                        Exit Sub
                    End If
                End If
            End If
        End If
        If gGPSFlightPlan IsNot Nothing Then
            If gGPSFlightPlan.Route.Count > 1 Then
                gGPSFlightPlan.Route(0).Passed = True
                SetNextWaypoint(gGPSFlightPlan.Route(1))
            End If
        End If
    End Sub

    Private Sub SetupWaypointsConnections()
        If (gGPSFlightPlan IsNot Nothing) Then
            ' Links each route entry to the one before it; the first entry's PreviousWaypoint is
            ' not touched. An empty or single-entry route runs no iterations.
            For x = 1 To gGPSFlightPlan.Route.Count - 1
                gGPSFlightPlan.Route(x).PreviousWaypoint = gGPSFlightPlan.Route(x - 1)
            Next
        End If

    End Sub

    Private Sub SetupGPSNavData(ByVal NewFlightPlan As FltPlan)
        ' Nav data is set up only when airborne. On the ground, updateFPTracking and
        ' SetNearestActiveWaypoint handle the departure case instead.
        If (gSim Is Nothing) OrElse (gAcft Is Nothing) OrElse (gAcft.OnGround) Then
            Exit Sub
        End If
        SetNearestActiveWaypoint()
    End Sub
#End Region

End Class
