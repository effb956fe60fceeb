Partial Public Class Controller
    Private mAssigningWaypointAltitude As Boolean
    Private mClearedForApproachTime As Date
    Private cb2cd2824f44347029461ae40601157ea As Integer
    Private c7855e64cf17d5feaf30d7d727632f8d5 As Integer
    Private mApproachCourseHeading As Single
    Private mLastApproachHeading As Single
    Private mTODWaypointSearchDone As Boolean
    Private mTODWaypointIndex As Object

    ''' <summary>
    ''' Returns early through ReportInitialDescentAtSameAlertAltitude until ReportAtDescentPoint has
    ''' been long-handled. After that, the altitude report is given only when there is a flight
    ''' plan, an assigned approach with a transition, Report.Altitude is not yet handled, and the
    ''' flight is not in a STAR, approach-descent or cleared-for-approach state.
    ''' </summary>
    Private Sub SITrap(ByRef inResults As String, ByRef inPilotResults As String)
        If gATCFlt.State.LongHandledTriggers.Contains(ReportAtDescentPoint) = False Then
            ReportInitialDescentAtSameAlertAltitude(inResults, inPilotResults)
            Return
        End If

        Trace.WriteLine("Report Initial Descent: " & Now.ToLongTimeString)
        If gATCFlightPlan IsNot Nothing AndAlso gATC.AssignedApproach IsNot Nothing Then
            If gATC.AssignedApproach.ApproachTransition IsNot Nothing Then
                'Don't say if already reported.
                If gATCFlt.State.LongHandledTriggers.Contains(Report.Altitude) = False Then
                    'Using the aircraft arriving at the IAF or point aircraft is turning onto final approach course
                    If {FlightState.STARArrival, FlightState.STARDescent, FlightState.APPRDescent, FlightState.ClearedForApproach}.Contains(gATCFlt.State.State) = False Then
                        ' The trigger is added before the report is made, so every later pass sees
                        ' it and skips, and the report is given at most once.
                        gATCFlt.State.LongHandledTriggers.Add(Report.Altitude)
                        Me.ReportAlert2AlertAltitude(inResults, inPilotResults, True)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the STAR waypoint where descent should begin and may cut off the STAR waypoints after
    ''' it. It always leaves mTODWaypointSearchDone set.
    ''' </summary>
    Private Sub SITrapSTARSetNextTODWaypoint()
        ' Finds the first waypoint whose target altitude, ASD restriction or max speed differs
        ' from its predecessor's; FindIndex gives -1 when none does.
        mTODWaypointIndex = gATC.AssignedSTAR.ActiveWaypoints.FindIndex(Function(wpt) wpt.PreviousWaypoint IsNot Nothing AndAlso
                                                               (wpt.PreviousWaypoint.TargetAltitude <> wpt.TargetAltitude OrElse
                                                                wpt.PreviousWaypoint.ASDRestriction <> wpt.ASDRestriction OrElse
                                                                wpt.MaxSpeed <> wpt.PreviousWaypoint.MaxSpeed))

        ' When no change was found (-1) or it fell on index 0, a geometric fallback is used, but
        ' only under the three approach conditions below.
        If mTODWaypointIndex <= 0 Then
            If gATC.AssignedApproach IsNot Nothing AndAlso
                    (Math.Abs(gATC.AssignedApproach(gATCFlightPlan)) > 90 OrElse
                     gATC.AssignedApproach.Type = ApproachType.VisualStraightIn OrElse
                     (gATC.AssignedSTAR.ActiveWaypoints.Count > 1 AndAlso gATC.AssignedSTAR.ActiveWaypoints(gATC.AssignedSTAR.ActiveWaypoints.Count - 2).Identifier <> FAWypoint AndAlso {WptMAWP, WptVectorAfterMAWP, WptVectorToFinal}.Contains(gATC.AssignedSTAR.ActiveWaypoints(gATC.AssignedSTAR.ActiveWaypoints.Count - 2).Tag))) Then
                'Try find STAR point that is about 90 degrees to approach track if not then find last point before overhead
                'allowing for right turn onto final
                If gATC.AssignedSTAR.ActiveWaypoints.Count > 2 Then
                    ' Reciprocal of the track of the final approach route's second leg, kept in
                    ' 0–359: a track of 270 gives 90, and 200 gives 20.
                    Dim InboundTrack As Integer = (gATC.AssignedApproach.FinalApproachRoute(1).Track + 180) Mod 360
                    ' Walks backwards so the latest qualifying waypoint wins; stopping at 1 keeps
                    ' Indx - 1 a valid index.
                    For Indx As Integer = gATC.AssignedSTAR.ActiveWaypoints.Count - 1 To 1 Step -1
                        'This IF bit if 2 waypoints close together.
                        If gATC.AssignedSTAR.ActiveWaypoints(Indx).ManualTermination = False OrElse Indx < 2 OrElse gATC.AssignedSTAR.ActiveWaypoints(Indx - 2).IsOverflyWaypoint = False Then
                            ' A non-Nothing intersection means the leg flown from the previous
                            ' waypoint on this waypoint's track crosses the inbound radial drawn
                            ' through the initial fix.
                            If Geo.GetIntersectionOfRadialsDeg(gATC.AssignedApproach.InitialFixWpt.Position, InboundTrack, gATC.AssignedSTAR.ActiveWaypoints(Indx - 1).Position, gATC.AssignedSTAR.ActiveWaypoints(Indx).Track) IsNot Nothing Then
                                mTODWaypointIndex = Indx
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Second fallback, which also reaches index 0: the latest waypoint where the
                ' approach's value for its position is under 70 in magnitude. If none qualifies,
                ' the index keeps its earlier value.
                If mTODWaypointIndex <= 0 Then
                    'Go from last waypoint and look for a point less than 70 degrees from approach track
                    For Indx As Integer = gATC.AssignedSTAR.ActiveWaypoints.Count - 1 To 0 Step -1
                        If Math.Abs(gATC.AssignedApproach(gATC.AssignedSTAR.ActiveWaypoints(Indx).Position)) < 70 Then
                            mTODWaypointIndex = Indx
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        'don't bother if already at last STAR waypoint
        If mTODWaypointIndex > -1 AndAlso mTODWaypointIndex < gATC.AssignedSTAR.ActiveWaypoints.Count - 1 Then
            Dim Wpt As FPWpt = gATC.AssignedSTAR.ActiveWaypoints(mTODWaypointIndex)
            Dim FinalWaypoint As FPWpt = gATC.AssignedApproach.FinalApproachRoute.First
            If FinalWaypoint IsNot Nothing Then
                ' The distance used below is the value the TOD waypoint's Position gives for the
                ' first final-approach waypoint's position.
                Dim RemDist As Single = Wpt.Position(FinalWaypoint.Position)
                Dim InFtTillTOD As Single = Wpt.TargetAltitude - FinalWaypoint.TargetAltitude
                ' Example: 6000 ft to lose over 20 gives 300 × 250 / 60 = 1250. With a zero
                ' distance, Single division gives infinity (or NaN when the height is also zero),
                ' and either way the test below is false.
                Dim DescTime As Single = Math.Ceiling((InFtTillTOD / RemDist) * 250.0F / 60.0F)
                Dim DescRate As Single = gFPlnDescentRate

                'if this point is not close to 3:1 and TOD point
                If DescTime <= DescRate * 1.1 Then
                    ' Removes every waypoint after the TOD one: with 8 waypoints and index 5, the
                    ' count is 8 - 5 - 1 = 2, so indexes 6 and 7 go.
                    gATC.AssignedSTAR.ActiveWaypoints.RemoveRange(mTODWaypointIndex + 1, gATC.AssignedSTAR.ActiveWaypoints.Count - mTODWaypointIndex - 1)
                End If
            End If
        End If
        ' Set whether or not a waypoint was found or any were removed, so the search is not
        ' repeated.
        mTODWaypointSearchDone = True
    End Sub

    ''' <summary>
    ''' Runs the TOD search lazily on first use. It then fires the descent-point handling once the
    ''' next waypoint sits at or beyond the TOD index in the STAR. Without a TOD index, it fires
    ''' when the next waypoint is the first active approach waypoint.
    ''' </summary>
    Private Sub SITrapReportedAtInitialDescentAlertPoint(ByRef inResults As String, ByRef inPilotResults As String)
        Trace.WriteLine("Descent Rate: " & Now.ToLongTimeString)
        If gATCFlightPlan IsNot Nothing Then
            If mTODWaypointSearchDone = False Then
                SITrapSTARSetNextTODWaypoint()
            End If
            If mTODWaypointIndex > -1 Then
                ' IndexOf gives -1 when the next waypoint is not in the STAR list, so nothing
                ' fires once the flight has left the STAR.
                If gATC.AssignedSTAR.ActiveWaypoints.IndexOf(gATCFlt.NextWaypoint) >= mTODWaypointIndex Then
                    ReportedAtInitialDescentAlertPoint(inResults, inPilotResults)
                End If
            Else
                If gATC.AssignedApproach.ActiveWaypoints.IndexOf(gATCFlt.NextWaypoint) = 0 Then
                    ReportedAtInitialDescentAlertPoint(inResults, inPilotResults)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Adds no text to inResults; it only changes trigger state so the pending descent reports are
    ''' treated as done.
    ''' </summary>
    Private Sub ReportedAtInitialDescentAlertPoint(ByRef inResults As String, ByRef inPilotResults As String)
        Trace.WriteLine("ReportAtDescentPoint: " & Now.ToLongTimeString)
        If gATCFlightPlan IsNot Nothing Then
            'Set this so that report check for reaching TOD altitude returns
            gATCFlt.State.LongHandledTriggers.Add(Request.ReportAtAltitude)
            gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedTODNextAltitude)
            ' This also stops SITrap from giving its altitude report later.
            gATCFlt.State.LongHandledTriggers.Add(Report.Altitude)
        End If
    End Sub

    ''' <summary>
    ''' Assigns the next waypoint's target altitude as is, with no flight-level conversion, and lets
    ''' CheckAssignedAltitude issue it. The flag is raised only for the length of that call.
    ''' </summary>
    Private Sub SITrapSetNextVectorToFinalPoint(ByRef inResults As String, ByRef inPilotResults As String)
        Trace.WriteLine("Arrive at alert altitude: " & Now.ToLongTimeString)
        mAssigningWaypointAltitude = True
        gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
        Me.CheckAssignedAltitude(inResults, inPilotResults, True, True, False)
        mAssigningWaypointAltitude = False
    End Sub

    ''' <summary>
    ''' Advances to the next approach waypoint and branches three ways. A VORTAC waypoint on an IFR
    ''' vectored arrival gets an approach clearance. A VORTAC waypoint on a vectored visual approach
    ''' gets a turn, a descent, a clearance and a tower handoff. Any other waypoint gets a turn and
    ''' a descent toward it.
    ''' </summary>
    Private Sub SITrapArriveAtVector(ByRef inResults As String, ByRef inPilotResults As String)
        Trace.WriteLine("Arrive at vector: " & gATCFlt.NextWaypoint.Identifier & " @ " & Now.ToLongTimeString)
        gATCFlt.State.LongHandledTriggers.Add(Report.Arrival)
        cb2cd2824f44347029461ae40601157ea = 0
        c7855e64cf17d5feaf30d7d727632f8d5 = 0
        IsNewWaypoint = True
        gATCFlt.State.IsOffApproachCourse = False
        ' Must come after the resets and before any read of NextWaypoint, because every branch
        ' below works from the newly set waypoint.
        gATCFlt.SetNextApproachWaypoint()

        If gATCFlt.NextWaypoint.Identifier = VORTACWptID Then
            If gATCFlt.State.State = FlightState.IFRVectoredArrival Then
                mClearedForApproachTime = Now
                If gATCFlt.NextWaypoint.PreviousWaypoint IsNot Nothing Then
                    ' Magnetic bearing of the leg from the previous waypoint to the next, using
                    ' the waypoint's magnetic variation, corrected for wind and rounded to 5
                    ' degrees. With no previous waypoint, the bearing is taken from the aircraft's
                    ' own position.
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)))
                Else
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)))
                End If
                ' The heading is set directly instead of through DoTurnToNewHeading, so no
                ' separate turn phrase is produced and the heading appears only in the clearance
                ' text.
                gATC.AssignedHeading = gATC.NewAssignedHeading
                mApproachCourseHeading = gATC.NewAssignedHeading
                mLastApproachHeading = gATC.NewAssignedHeading
                gATCFlt.State.TimeReportedOffCourse = Now

                'AC cleared to a lower altitude than currently assigned.
                If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                    ' Descends to the first final-approach waypoint's altitude, not to the next
                    ' waypoint's target altitude that the test above used.
                    gATC.NewAssignedAltitude = gATC.AssignedApproach.FinalApproachRoute.First.TargetAltitude
                    gATC.AssignedAltitude = gATC.NewAssignedAltitude
                    If gATCFlt.State.LongHandledTriggers.Contains("") Then
                        gNextAssignedAltitude = gATC.AssignedAltitude
                    End If
                End If

                inResults &= "" & gATC.AssignedApproach.TypeName & "" & gATC.AssignedApproach.Runway.SpokenName & "" & GenerateHeadingPhonetic(gATC.NewAssignedHeading) & ""
                inPilotResults = "" & gATC.AssignedApproach.TypeName & "" & gATC.AssignedApproach.Runway.SpokenName & "" & GenerateHeadingPhonetic(gATC.NewAssignedHeading)
                ' The state changes only after the clearance text has been built.
                gATCFlt.State.State = FlightState.ClearedForApproach

            ElseIf gATCFlt.State.State = FlightState.VectoredVisualApproach Then
                If gATCFlt.NextWaypoint.PreviousWaypoint IsNot Nothing Then
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)))
                Else
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)))
                End If
                mApproachCourseHeading = gATC.NewAssignedHeading
                mLastApproachHeading = gATC.NewAssignedHeading
                Me.DoTurnToNewHeading(inResults, inPilotResults, False, True, False, TurnDirection.ShortestTurn)

                'AC cleared to a lower altitude than currently assigned.
                If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                    mAssigningWaypointAltitude = True
                    gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                    ' Altitudes above TransitionAltitude are converted to flight-level form before
                    ' CheckAssignedAltitude phrases them.
                    If gATC.NewAssignedAltitude > TransitionAltitude Then
                        gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
                    End If
                    CheckAssignedAltitude(inResults, inPilotResults, True, True, False)
                    mAssigningWaypointAltitude = False
                End If

                ' Appends to whatever DoTurnToNewHeading and CheckAssignedAltitude have already
                ' put into inResults.
                inResults &= " cleared to the " & gATC.AssignedApproach.Runway.SpokenName
                If String.IsNullOrEmpty(inPilotResults) Then
                    inPilotResults = "Cleared for the " & gATC.AssignedApproach.Runway.SpokenName
                Else
                    inPilotResults &= "" & gATC.AssignedApproach.Runway.SpokenName
                End If

                ' The handoff happens only when there is no controller, or when the current
                ' controller is not one of the tower-type controllers listed.
                If gATC.AssignedATCController Is Nothing OrElse Not {ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Dep, ATCControllerType.Twr_Apr, ATCControllerType.Twr_FSS, ATCControllerType.Twr_Uni, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Gnd_Twr, ATCControllerType.Clr_Twr}.Contains(gATC.AssignedATCController.Type.Value) Then
                    'Contact TOWER
                    If gATC.AssignTowerController(gATC.AssignedApproach.Airport) Then
                        With gATC.AssignedATCController
                            inResults &= " then contact " & .TypeName & " on " & .SpokenFreq & DotSpace
                            If String.IsNullOrEmpty(inPilotResults) Then
                                inPilotResults = "Contact " & .SpokenFreq
                            Else
                                inPilotResults &= AndSpace & .SpokenFreq
                            End If
                        End With

                        ' Stores the newly assigned frequency, as a string, under the CallInSight
                        ' speech parameter.
                        SetSpeechParameter(Parameters.CallInSight, CStr(gATC.AssignedFreq))
                    End If
                End If
            End If
        Else
            ' The identifier is lowercased before the comparison, and a matching waypoint is
            ' replaced by its subsequent waypoint before the heading is worked out.
            If gATCFlt.NextWaypoint.Identifier.ToLower = STARTag Then
                gATCFlt.NextWaypoint = gATCFlt.NextWaypoint.SubsequentWaypoint
            End If
            If gATCFlt.NextWaypoint.PreviousWaypoint IsNot Nothing Then
                gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)))
            Else
                gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)))
            End If
            mApproachCourseHeading = gATC.NewAssignedHeading
            mLastApproachHeading = gATC.NewAssignedHeading
            Me.DoTurnToNewHeading(inResults, inPilotResults, False, True, False, TurnDirection.ShortestTurn)
            If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                mAssigningWaypointAltitude = True
                gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                If gATC.NewAssignedAltitude > TransitionAltitude Then
                    gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
                End If
                CheckAssignedAltitude(inResults, inPilotResults, True, True, False)
                mAssigningWaypointAltitude = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the larger of the approach's initial descent altitude and the highest terrain along
    ''' the path plus gIFRPatternAGL plus 500. The result is rounded to the nearest 100 and capped
    ''' at the current assigned altitude, and it is issued only when it changes that altitude.
    ''' </summary>
    Private Sub ReportedAtAltitudeSetMAAltitude(ByRef inResults As String, ByRef inPilotResults As String)
        Const Header As String = "Missed Approach Altitude: "
        Dim AltAtStartOfMAZone As Integer = gATCFlt.State.ApproachInitialDescentAltitude
        ' The local Now hides the Now function for the rest of this method.
        Dim Now As Date = Date.Now
        Trace.WriteLine(String.Concat(Header, Now.ToLongTimeString))

        ' The path starts at the aircraft and follows the assigned heading made true by adding the
        ' destination airport's magnetic variation. Its length is the value gAcft gives for the
        ' next waypoint's position.
        Dim AltAtMissedApp As Integer =
                (Geo.GetMaxElevationAlongPath(gAcft.Position, gATC.AssignedHeading + gATCFlightPlan.DestinationAirport.MagVar, gAcft(gATCFlt.NextWaypoint.Position), 0.5, 2.0F) + gIFRPatternAGL + 500)
        AltAtStartOfMAZone = Math.Max(AltAtStartOfMAZone, AltAtMissedApp)

        ' Math.Round uses banker's rounding: 2349 gives 2300, 2450 gives 24.5 and then 2400, and
        ' 2550 gives 2600.
        AltAtStartOfMAZone = Math.Round(Math.Round(AltAtStartOfMAZone / 100, 0) * 100)
        ' Taking the minimum means this step can only lower the assigned altitude, never raise it.
        gATC.NewAssignedAltitude = Math.Min(AltAtStartOfMAZone, gATC.AssignedAltitude)
        If gATC.NewAssignedAltitude <> gATC.AssignedAltitude Then
            If gATC.NewAssignedAltitude > TransitionAltitude Then
                gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
            End If
            CheckAssignedAltitude(inResults, inPilotResults, False, True, False)
        End If
    End Sub

End Class
