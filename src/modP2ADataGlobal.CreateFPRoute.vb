' Expands a list of procedure waypoints for one airport into a drawable flight-plan route, adding
' turn arcs, DME arcs, holding patterns and computed positions for legs that have no fixed
' position. A single loop reads each input waypoint, works out the anchor it starts from (the last
' output waypoint, a runway end built for the first SID leg, or the previous input waypoint), then
' branches on the Type of its TERP_Leg tag and appends zero or more waypoints to the result.
' Speeds and climb rate come from gGPSFlightPlan when it is set; gVerticalSpeedSIDSTAR is cleared
' at the start and its entries are removed from the result at the end. Input FPWpt objects are
' often changed in place (Position, Track, Identifier, altitude) and added to the result directly,
' so the caller's list and the returned list share objects. Each waypoint's work has its own Try,
' so a failing leg is logged and dropped while the rest of the route is still built.
Partial Public Module modP2ADataGlobal

    ''' <summary>
    ''' Add Procedure Turn waypoints to the flightplan and return the new FP.
    ''' </summary>
    Public Function CreateFPRoute(ByVal Waypoints As List(Of FPWpt), ByVal Apt As Airport, ByVal RWName As String, ByVal OwnerType As FPWptOwnerType) As List(Of FPWpt)
        ' With no waypoints or no airport, the error is logged and a new empty list is returned
        ' rather than Nothing, so callers can always iterate the result.
        If Waypoints Is Nothing OrElse Waypoints.Count < 1 OrElse Apt Is Nothing Then
            Trace.WriteLine("CreateFPRoute: Undefined waypoints or airport")
            CreateFPRoute = New List(Of FPWpt)
            Exit Function
        End If
        ' A single waypoint is returned unprocessed as the same list instance the caller passed
        ' in, so any change the caller makes to the result also changes its input.
        If Waypoints.Count < 2 Then
            CreateFPRoute = Waypoints
            Exit Function
        End If
        ' The function name serves as the output accumulator. Every case appends to it, and
        ' CreateFPRoute.Last is read throughout as the previous output waypoint, which may be a
        ' generated arc point rather than an input waypoint.
        CreateFPRoute = New List(Of FPWpt)

        ' The list is cleared here and its entries are removed from the route after the loop, so
        ' nothing may clear it between these two points.
        gVerticalSpeedSIDSTAR.Clear()
        Try
            ' These fallbacks apply only when there is no global flight plan. The distance
            ' formulas below divide an altitude change by ClimbRate to get minutes and multiply by
            ' speed / 60 to get nautical miles, so speeds are treated as knots and ClimbRate as
            ' altitude per minute.
            Dim ApproachSpeed As Integer = 180
            Dim DepartureSpeed As Integer = 140
            Dim ClimbRate As Integer = 1000
            If gGPSFlightPlan IsNot Nothing Then
                ' Approach speed is capped at 225, and departure speed is half the planned ground
                ' speed but never below 75. For example, a PlanGrndSpeed of 300 gives 225 and 150,
                ' while a PlanGrndSpeed of 120 gives 120 and 75.
                ApproachSpeed = CInt(Math.Min(gGPSFlightPlan.PlanGrndSpeed, 225))
                DepartureSpeed = CInt(Math.Max(75, gGPSFlightPlan.PlanGrndSpeed / 2))
                ClimbRate = gGPSFlightPlan.ClimbRate
                Dim DescentRate As Integer = gGPSFlightPlan.DescentRate
            End If

            ' The loop runs by index rather than For Each because several cases read the
            ' neighbouring inputs Waypoints(i - 1), Waypoints(i - 2) and Waypoints(i + 1).
            For i = 0 To Waypoints.Count - 1
                ' This per-waypoint Try logs any failure and moves on to the next waypoint, so an
                ' exception drops only this waypoint's output.
                Try
                    Dim wpt As FPWpt = Waypoints.Item(i)
                    ' LastArrWpt is the anchor the current leg starts from. It stays Nothing on
                    ' the first pass unless a runway start point is built below, because the route
                    ' is still empty then.
                    Dim LastArrWpt As FPWpt = Nothing
                    Dim LastPos As GeoPoint
                    Dim FirstAltitude As Integer
                    'Get last position
                    If CreateFPRoute.Count > 0 Then
                        ' Once the route has any entries, the previous output waypoint is the
                        ' anchor. After an arc has been added, that is the arc's last point, not
                        ' the previous input waypoint.
                        LastArrWpt = CreateFPRoute.Last
                    ElseIf Not String.IsNullOrEmpty(RWName) AndAlso OwnerType = FPWptOwnerType.SID AndAlso
                        Not New FPWaypointType() {FPWaypointType.Airport, FPWaypointType.Runway}.Contains(Waypoints.First.Type) Then
                        ' This branch runs only for the first SID waypoint when a runway name is
                        ' given and the first waypoint is neither the airport nor the runway. It
                        ' builds a runway start point so the first leg begins at the runway.
                        Dim Rnw As Runway = Apt.GetRunway(RWName)
                        ' No start point is built when the first waypoint lies within 0.1 NM of
                        ' the runway position.
                        If Rnw IsNot Nothing AndAlso
                            Rnw.Position.DistanceNM(Waypoints.First.Position) > 0.1 Then
                            Dim OppRunwayPos As GeoPoint
                            ' The start point is the opposite runway's position. Without an
                            ' opposite runway, it is projected from this runway's position on the
                            ' reciprocal true heading for LengthFt / 6000 NM. For example, heading
                            ' 270, MagVar 10 and a 9000 ft runway give radial (270 + 180 + 10) Mod
                            ' 360 = 100 and a distance of 1.5 NM.
                            If Rnw.OppositeRunway IsNot Nothing Then
                                OppRunwayPos = Rnw.OppositeRunway.Position
                            Else
                                OppRunwayPos = Geo.GetLatLonOfRadialDistanceNM(Rnw.Position, CSng((Rnw.Heading + 180 + Apt.MagVar) Mod 360), CSng(Rnw.LengthFt / 6000))
                            End If
                            ' The start point is also skipped when that far end is within 0.1 NM
                            ' of the first waypoint, which avoids a zero-length first leg.
                            If OppRunwayPos.DistanceNM(Waypoints.First.Position) > 0.1 Then
                                ' The built waypoint's Tag is the Airport, not a TERP_Leg. Later
                                ' cases test TypeOf Last.Tag, for example case 17 stops when the
                                ' last tag is an Airport, so this point is treated differently
                                ' from procedure legs.
                                Dim gpsWpt As New FPWpt With {.Tag = Apt, .Position = OppRunwayPos, .Type = FPWaypointType.Runway,
                                                              .TargetAltitude = CInt(Rnw.Elevation),
                                                              .OwnerType = FPWptOwnerType.SID,
                                                              .AltitudeConstraint = AltitudeConstraint.NoRestriction,
                                                              .FirstAltitude = CType(Rnw.Elevation, Integer?),
                                                              .Identifier = Apt.ICAO_Code,
                                                              .Name = Rnw.Name,
                                                              .Via = "RWY"}
                                ' Making it the anchor lets the altitude and position block below
                                ' use the runway elevation and position for i = 0.
                                LastArrWpt = gpsWpt
                                CreateFPRoute.Add(LastArrWpt)
                            End If
                        End If
                    ElseIf wpt.Identifier = RWName AndAlso wpt.Via.StartsWith(Literal.STAR) Then
                        ' This branch is reached only while the route is empty: a STAR waypoint
                        ' named after the runway is kept as is, and its leg is not processed.
                        If CreateFPRoute.Count = 0 Then
                            CreateFPRoute.Add(wpt)
                            Continue For
                        End If
                    End If

                    ' LastPos and FirstAltitude are reset on every pass. For i > 0 they come from
                    ' the previous input waypoint, not from the last output, so after an arc
                    ' LastPos and LastArrWpt.Position can differ.
                    LastPos = Nothing
                    FirstAltitude = 0
                    If i > 0 Then
                        LastPos = Waypoints.Item(i - 1).Position
                        ' A missing FirstAltitude on the previous input gives 0. Several cases
                        ' treat 0 as "unknown" and substitute another value.
                        FirstAltitude = If(Waypoints.Item(i - 1).FirstAltitude.HasValue, Waypoints.Item(i - 1).FirstAltitude.Value, 0)
                    ElseIf LastArrWpt IsNot Nothing Then
                        ' At i = 0 the anchor can only be the runway point built above, so
                        ' FirstAltitude becomes that runway's elevation.
                        LastPos = LastArrWpt.Position
                        FirstAltitude = LastArrWpt.TargetAltitude
                    Else
                        ' The last fallback uses the first waypoint's own position. Only when that
                        ' is Nothing for a SID waypoint with an Owner is the position taken from
                        ' the far end of the SID's runway.
                        LastPos = Waypoints.Item(0).Position
                        If LastPos Is Nothing AndAlso i = 0 AndAlso Waypoints.Item(0).OwnerType = FPWptOwnerType.SID Then
                            If Waypoints.Item(0).Owner IsNot Nothing Then
                                ' Owner is cast to SID, so an Owner of another type throws
                                ' InvalidCastException, and the per-waypoint Catch then drops this
                                ' waypoint.
                                Dim S As SID = CType(Waypoints.Item(0).Owner, SID)
                                Dim Rnw As Runway = Apt.GetRunway(S.RunwayName)
                                If Rnw IsNot Nothing Then
                                    If Rnw.OppositeRunway IsNot Nothing Then
                                        LastPos = Rnw.OppositeRunway.Position
                                    Else
                                        LastPos = Geo.GetLatLonOfRadialDistanceNM(Rnw.Position, CSng((Rnw.Heading + 180 + Apt.MagVar) Mod 360), CSng(Rnw.LengthFt / 6000))
                                    End If
                                    ' Here the start altitude is the runway's ElevationFt, while
                                    ' the built start point above uses Rnw.Elevation for its
                                    ' altitudes.
                                    FirstAltitude = CInt(Rnw.ElevationFt)
                                End If
                            End If
                        End If
                    End If

                    ' A waypoint with no Tag adds nothing to the route.
                    If wpt.Tag IsNot Nothing Then
                        Dim Leg As TERP_Leg = TryCast(wpt.Tag, TERP_Leg)
                        ' A tag other than a TERP_Leg keeps only runway-type waypoints, and it
                        ' keeps them unchanged. Every other kind of waypoint with such a tag is
                        ' dropped.
                        If Leg Is Nothing Then
                            If wpt.Type = FPWaypointType.Runway Then
                                CreateFPRoute.Add(wpt)
                            End If
                        Else
                            ' Each case adds zero or more waypoints. A Continue For inside a case
                            ' leaves the inner Try and goes straight to the next input waypoint,
                            ' skipping any statements that follow it in that case.
                            Select Case Leg.Type
                                Case 0
                                    Try
                                        ' A waypoint with the same non-empty identifier as the
                                        ' last output is skipped, which prevents back-to-back
                                        ' duplicates when a leg repeats the previous fix.
                                        If CreateFPRoute.Count > 0 AndAlso Not String.IsNullOrEmpty(wpt.Identifier) AndAlso CreateFPRoute.Last.Identifier = wpt.Identifier Then
                                            Continue For
                                        End If

                                        ' The test is on the leg's Position, not the waypoint's,
                                        ' so a waypoint whose TERP_Leg has no position is dropped
                                        ' even if the FPWpt has one.
                                        If Leg.Position IsNot Nothing AndAlso Not Leg.Position.IsEmpty Then
                                            CreateFPRoute.Add(wpt)
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/WPT_Waypoint")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 1
                                    Try
                                        Dim wptPos As GeoPoint = Nothing

                                        ' Without an anchor that has a non-empty position there is
                                        ' nothing to measure a course from, so the waypoint is
                                        ' added unchanged.
                                        If LastArrWpt IsNot Nothing AndAlso
                                            LastArrWpt.Position IsNot Nothing AndAlso Not LastArrWpt.Position.IsEmpty Then
                                            wptPos = LastArrWpt.Position
                                        Else
                                            CreateFPRoute.Add(wpt)
                                            Continue For
                                        End If

                                        ' The track is the magnetic course from the anchor to this
                                        ' fix. It is stored on the waypoint below so that the next
                                        ' leg can read it as LastArrWpt.Track.
                                        Dim Track As Integer = Geo.GetMagneticCourseDegrees(wptPos, wpt.Position, Apt.MagVar.Value)

                                        ' A turn arc is added only when the anchor has a track,
                                        ' its leg type is not 4, and the turn is sharper than 120
                                        ' degrees. GetTurnArc receives true courses, magnetic
                                        ' course plus MagVar wrapped to 0..359, so track 350 with
                                        ' MagVar 10 becomes (350 + 10 + 360) Mod 360 = 0.
                                        If LastArrWpt.Track <> 0 Then
                                            If CType(LastArrWpt.Tag, TERP_Leg).Type <> 4 Then
                                                If Math.Abs(Geo.TurnToBearingDegrees(LastArrWpt.Track, Track)) > 120 Then
                                                    Dim ArcArray As List(Of FPWpt) = GetTurnArc(Leg, CInt((LastArrWpt.Track + Apt.MagVar + 360) Mod 360), wptPos, CInt((Track + Apt.MagVar + 360) Mod 360), CType(Leg.TurnDirection, TurnDirection), 230, Apt.MagVar.Value, 3)
                                                    CreateFPRoute.AddRange(ArcArray)
                                                End If
                                            End If
                                        End If
                                        ' Writing Track changes the caller's FPWpt object as well,
                                        ' because the same instance is added to the route.
                                        wpt.Track = Track
                                        CreateFPRoute.Add(wpt)
                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/TF_TrackToFix")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 2
                                    Try
                                        Dim CurLeg As TERP_Leg = CType(wpt.Tag, TERP_Leg)
                                        ' If the route is empty or the leg has no turn direction,
                                        ' a positioned leg with no course and no distance is a
                                        ' plain fix and is added as is.
                                        If (CreateFPRoute.Count = 0 OrElse CurLeg.TurnDirection = 0) AndAlso
                                            wpt.Position IsNot Nothing AndAlso Not wpt.Position.IsEmpty AndAlso
                                            CurLeg.MagCourse = 0 AndAlso CurLeg.DistanceNM = 0 Then
                                            CreateFPRoute.Add(wpt)

                                        ElseIf CreateFPRoute.Count > 0 Then
                                            ' A leg with no turn direction but a usable position
                                            ' is added without an arc, and the rest of the case is
                                            ' skipped.
                                            If CurLeg.TurnDirection = 0 AndAlso wpt.Position IsNot Nothing AndAlso Not wpt.Position.IsEmpty Then
                                                CreateFPRoute.Add(wpt)
                                                Continue For
                                            End If
                                            ' Everything below needs the previous output to be a
                                            ' TERP_Leg. Otherwise this waypoint adds nothing.
                                            If TypeOf CreateFPRoute.Last.Tag Is TERP_Leg Then
                                                Dim LastLeg As TERP_Leg = CType(CreateFPRoute.Last.Tag, TERP_Leg)
                                                Dim LastCourse As Double? = LastLeg.MagCourse
                                                ' A missing or zero course on the previous leg is
                                                ' replaced by the magnetic course from the
                                                ' second-to-last output point to the anchor. In this
                                                ' branch the anchor is CreateFPRoute.Last, so this
                                                ' is the course of the last output segment.
                                                If (LastCourse Is Nothing OrElse LastCourse = 0) AndAlso CreateFPRoute.Count > 1 Then
                                                    LastCourse = Geo.GetMagneticCourseDegrees(CreateFPRoute.Item(CreateFPRoute.Count - 2).Position, LastArrWpt.Position, Apt.MagVar.Value)
                                                End If

                                                ' After a previous leg of type 6 in a SID, the
                                                ' waypoint is moved onto the previous output
                                                ' position when the airport's default indexer gives
                                                ' a larger value for that position than for the
                                                ' waypoint's own. The waypoint is then added with no
                                                ' arc.
                                                If LastLeg.Type = 6 AndAlso OwnerType = FPWptOwnerType.SID AndAlso Apt IsNot Nothing AndAlso wpt.Position IsNot Nothing Then
                                                    If Apt(CreateFPRoute.Last.Position) > Apt(wpt.Position) Then
                                                        wpt.Position = CreateFPRoute.Last.Position
                                                    End If
                                                    CreateFPRoute.Add(wpt)

                                                ElseIf CurLeg.TurnDirection > 0 Then
                                                    Dim LastPt As GeoPoint = LastArrWpt.Position
                                                    Dim Speed As Object = IIf(wpt.OwnerType = FPWptOwnerType.SID, DepartureSpeed, ApproachSpeed)
                                                    ' The arc is built only when the turn from the
                                                    ' anchor's track to the leg course, in the leg's
                                                    ' turn direction, exceeds 120 degrees. Its center is
                                                    ' halfway between the anchor and the leg position.
                                                    ' For example, points 4 NM apart give a 2 NM radius
                                                    ' with the center 2 NM along the true bearing from
                                                    ' the anchor.
                                                    If LastCourse IsNot Nothing AndAlso LastCourse > 0 AndAlso CurLeg.Position IsNot Nothing AndAlso
                                                        Geo.TurnToBearingDegrees(LastArrWpt.Track, CSng(CurLeg.MagCourse), CType(CurLeg.TurnDirection, TurnDirection)) > 120 Then
                                                        Dim TurnRadius As Single = LastArrWpt.Position.DistanceNM(CurLeg.Position) / 2
                                                        Dim Pt As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(LastArrWpt.Position,
                                                                  LastArrWpt.Position.BearingToTrue(CurLeg.Position), TurnRadius)
                                                        Dim ArcArray As List(Of FPWpt) = CreateProcedureTurnArc(CurLeg, Pt, LastArrWpt.Position, CurLeg.Position,
                                                                 TurnRadius, CType(CurLeg.TurnDirection, TurnDirection), 3, Apt.MagVar.Value)
                                                        ' The identifier is copied from the last output
                                                        ' before that output is removed. Reversing these two
                                                        ' steps would copy the identifier of the wrong
                                                        ' waypoint.
                                                        ArcArray.First.Identifier = CreateFPRoute.Last.Identifier
                                                        ' The arc starts at the anchor's position, so the
                                                        ' anchor is removed and the arc's first point, now
                                                        ' carrying the anchor's identifier, takes its place.
                                                        ' This avoids a duplicate point at the arc start.
                                                        CreateFPRoute.RemoveAt(CreateFPRoute.Count - 1)
                                                        CreateFPRoute.AddRange(ArcArray)
                                                    End If
                                                    CreateFPRoute.Add(wpt)

                                                ElseIf TypeOf CreateFPRoute.Last.Tag Is TERP_Leg Then
                                                    ' This branch joins the two legs with an arc only
                                                    ' when the last output is within twice
                                                    ' gVectorLegDistance of the leg position. Farther
                                                    ' away, this waypoint adds nothing.
                                                    If CreateFPRoute.Last.Position.DistanceNM(CurLeg.Position) < 2 * gVectorLegDistance Then
                                                        Dim LastLegPt As GeoPoint = LastLeg.Position
                                                        Dim LegPt As GeoPoint = CurLeg.Position
                                                        Dim LastLegBrg As Double? = LastLeg.MagCourse
                                                        Dim LegBrg As Double? = CurLeg.MagCourse
                                                        Dim IntPos As GeoPoint = Nothing
                                                        ' A missing course makes the Nullable comparison
                                                        ' Nothing, which If treats as false. IntPos then
                                                        ' stays Nothing and the midpoint fallback below is
                                                        ' used.
                                                        If LastLegBrg > 0 AndAlso LegBrg > 0 AndAlso CurLeg.TurnDirection > 0 Then
                                                            If CurLeg.TurnDirection = 1 Then
                                                                IntPos = Geo.GetIntersectionOfRadialsDeg(LastLegPt, CDbl((LastLegBrg + 270) Mod 360), LegPt, CDbl((LegBrg + 270) Mod 360))
                                                            Else
                                                                IntPos = Geo.GetIntersectionOfRadialsDeg(LastLegPt, CDbl((LastLegBrg + 90) Mod 360), LegPt, CDbl((LegBrg + 90) Mod 360))
                                                            End If
                                                        End If
                                                        ' When no intersection is found, the midpoint of the
                                                        ' two leg positions is the arc center.
                                                        If IntPos Is Nothing Then
                                                            IntPos = Geo.GetMidPoint(LastLegPt, LegPt)
                                                        End If
                                                        ' The radius is half the distance between the two
                                                        ' leg positions, independent of the center chosen
                                                        ' above. The arc runs from the previous leg's
                                                        ' position to this leg's position.
                                                        Dim TurnRadius As Single = LegPt.DistanceNM(LastLegPt) / 2
                                                        Dim ArcArray As List(Of FPWpt) = CreateProcedureTurnArc(CurLeg, IntPos, LastLegPt, LegPt,
                                                                         TurnRadius, CType(CurLeg.TurnDirection, TurnDirection), 3, Apt.MagVar.Value)
                                                        CreateFPRoute.AddRange(ArcArray)
                                                        ' The track is set only from a positive course, so a
                                                        ' course of 0 leaves any existing Track on the
                                                        ' waypoint unchanged.
                                                        If CurLeg.MagCourse.HasValue AndAlso CurLeg.MagCourse > 0 Then
                                                            wpt.Track = CInt(CurLeg.MagCourse)
                                                        End If
                                                        CreateFPRoute.Add(wpt)
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Leg type 2")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 3
                                    Try
                                        ' This case needs an anchor tagged with a TERP_Leg and a
                                        ' LastPos. Without them, the waypoint is added unchanged
                                        ' at the bottom of the case.
                                        If LastArrWpt IsNot Nothing AndAlso TypeOf LastArrWpt.Tag Is TERP_Leg AndAlso LastPos IsNot Nothing Then
                                            ' Tag is read late-bound. When the anchor has no leg
                                            ' track, the track of the input two places back is
                                            ' copied, but only if that input has the anchor's
                                            ' identifier. When the leg track exists and the
                                            ' anchor's Track is still 0, the leg's track is
                                            ' copied.
                                            If LastArrWpt.Tag.Track Is Nothing Then
                                                If i > 1 Then
                                                    If Waypoints.Count > i - 2 Then
                                                        If Waypoints.Item(i - 2).Identifier = LastArrWpt.Identifier Then
                                                            LastArrWpt.Track = CInt(Waypoints.Item(i - 2).Tag.Track)
                                                        End If
                                                    End If
                                                End If
                                            ElseIf LastArrWpt.Track = 0 Then
                                                LastArrWpt.Track = CInt(LastArrWpt.Tag.Track)
                                            End If

                                            ' The course is measured from LastPos, the previous
                                            ' input position, to the leg position. TurnDeg is the
                                            ' signed turn from the anchor's track, and its sign
                                            ' picks left or right when the leg gives no direction.
                                            Dim Course As Integer = Geo.GetMagneticCourseDegrees(LastPos, Leg.Position, Apt.MagVar.Value)
                                            Dim TurnDeg As Integer = Geo.GetTurnToCourseDegrees(LastArrWpt.Track, Course)
                                            ' For a SID, the target altitude is estimated from the
                                            ' time needed: 180 degrees of turn counts as one
                                            ' minute, and the leg counts as distance /
                                            ' DepartureSpeed * 60 minutes. The result is rounded
                                            ' to the nearest 100. For example, an anchor at 500,
                                            ' ClimbRate 1000, a 90 degree turn (0.5 min) and 5 NM
                                            ' at 150 kt (2 min) give 500 + 2500 = 3000.
                                            If OwnerType = FPWptOwnerType.SID Then
                                                Dim LegDist As Single = LastPos.DistanceNM(Leg.Position)
                                                Dim TurnMin As Double = Math.Abs(TurnDeg) / 180
                                                Dim LegMin As Single = LegDist / DepartureSpeed * 60
                                                ' Math.Round with zero decimals rounds halves to
                                                ' even, so a raw 3050 becomes 30.5, then 30, then
                                                ' 3000.
                                                wpt.TargetAltitude = CInt(Math.Round((LastArrWpt.TargetAltitude + ClimbRate * (TurnMin + LegMin)) / 100, 0) * 100)
                                            End If

                                            ' Turns of 90 degrees or less just take Course as the
                                            ' track. Larger turns may add a half-circle arc first.
                                            If Math.Abs(TurnDeg) > 90 Then
                                                Dim TurnDir As TurnDirection = TurnDirection.ShortestTurn
                                                If Leg.TurnDirection > 0 Then
                                                    TurnDir = CType(Leg.TurnDirection, TurnDirection)
                                                ElseIf TurnDeg < 0 Then
                                                    TurnDir = TurnDirection.TurnLeft
                                                Else
                                                    TurnDir = TurnDirection.TurnRight
                                                End If
                                                ' The arc needs an anchor track and a TurnDir whose
                                                ' value is positive. If either is missing, the
                                                ' waypoint is still added after the If, with no arc
                                                ' and no track update.
                                                If LastArrWpt.Track <> 0 AndAlso TurnDir > 0 Then
                                                    If Math.Abs(TurnDeg) > 90 Then
                                                        Dim TurnRadius As Double = Geo.GetTurnRadius(CSng(IIf(OwnerType = FPWptOwnerType.SID, DepartureSpeed, ApproachSpeed)), 3)
                                                        Dim Radial As Integer
                                                        ' The center lies one turn radius off the anchor,
                                                        ' perpendicular to its track on the turning side:
                                                        ' +270 for a left turn, +90 for a right turn. EndPt
                                                        ' is a second radius along the same radial, so the
                                                        ' arc is a half circle. For example, track 360, a
                                                        ' right turn and a 1 NM radius put the center 1 NM
                                                        ' east and the end 2 NM east.
                                                        If TurnDir = TurnDirection.TurnLeft Then
                                                            Radial = (LastArrWpt.Track + 270) Mod 360
                                                        Else
                                                            Radial = (LastArrWpt.Track + 90) Mod 360
                                                        End If
                                                        Dim CenterPt As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(LastArrWpt.Position, CSng(Radial), CSng(TurnRadius))
                                                        Dim EndPt As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(CenterPt, CSng(Radial), CSng(TurnRadius))
                                                        CreateFPRoute.AddRange(CreateProcedureTurnArc(Leg, CenterPt, LastArrWpt.Position, EndPt, CSng(TurnRadius), TurnDir, 4, Apt.MagVar.Value))
                                                        ' The arc's last point takes the owner and Via of
                                                        ' the waypoint that follows it, so it is grouped
                                                        ' with this procedure.
                                                        CreateFPRoute.Last.OwnerType = wpt.OwnerType
                                                        CreateFPRoute.Last.Via = wpt.Via
                                                    End If
                                                End If
                                                CreateFPRoute.Add(wpt)
                                            Else
                                                wpt.Track = Course
                                                CreateFPRoute.Add(wpt)
                                            End If
                                        Else
                                            ' Without an anchor leg or LastPos, the waypoint is
                                            ' added with no turn or altitude processing.
                                            CreateFPRoute.Add(wpt)
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/DF_DepartFix")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 4
                                    Try
                                        ' The navaid ID is read late-bound from the input
                                        ' waypoint's Tag. Nav is declared As Object, so its
                                        ' Position is also resolved at run time.
                                        Dim Nav As Object = FlightData.GetNavFix(CInt(Waypoints.Item(i).Tag.NavaidNavFix_Id))
                                        ' The arc runs around the navaid at a radius of
                                        ' WPDistance, from the anchor's position to the leg's
                                        ' position. The waypoint itself is not added. Its owner
                                        ' and Via go on the arc's last point, whose Track becomes
                                        ' the magnetic bearing from the anchor to the arc end.
                                        Dim ArcArray As List(Of FPWpt) = CreateDMEArcRoute(Leg, CType(Nav.Position, GeoPoint), LastArrWpt.Position, Leg.Position, CSng(Leg.WPDistance),
                                                                                           CType(Leg.TurnDirection, TurnDirection), 3, Apt.MagVar.Value, True)
                                        CreateFPRoute.AddRange(ArcArray)
                                        CreateFPRoute.Last.OwnerType = wpt.OwnerType
                                        CreateFPRoute.Last.Via = wpt.Via
                                        CreateFPRoute.Last.Track = CInt(LastArrWpt.Position.BearingToMag(CreateFPRoute.Last.Position, Apt.MagVar.Value))
                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/AF_ArcToFix")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 5
                                    Try
                                        ' Without an anchor this leg adds nothing.
                                        If LastArrWpt IsNot Nothing Then

                                            Dim Nav As Object = FlightData.GetNavFix(CInt(Leg.ArcCenterFix_Id))

                                            ' This arc starts at the position of the anchor's Tag
                                            ' (its leg position, not the FPWpt position) and is
                                            ' centred on ArcCenterFix_Id with radius DistanceNM.
                                            ' It uses the center fix's MagVar rather than the
                                            ' airport's.
                                            CreateFPRoute.AddRange(CreateDMEArcRoute(Leg, CType(Nav.Position, GeoPoint), CType(LastArrWpt.Tag.Position, GeoPoint), Leg.Position, CSng(Leg.DistanceNM),
                                                                                     CType(Leg.TurnDirection, TurnDirection), 4, CSng(Nav.MagVar), True))

                                            ' The waypoint itself is not added, so its owner, Via
                                            ' and speed and altitude constraints are copied onto
                                            ' the arc's last point. This keeps the constraints in
                                            ' force at the end of the arc.
                                            CreateFPRoute.Last.OwnerType = wpt.OwnerType
                                            CreateFPRoute.Last.Via = wpt.Via
                                            CreateFPRoute.Last.SpeedConstraint = wpt.SpeedConstraint
                                            CreateFPRoute.Last.FirstSpeed = wpt.FirstSpeed
                                            CreateFPRoute.Last.SecondSpeed = wpt.SecondSpeed
                                            CreateFPRoute.Last.AltitudeConstraint = wpt.AltitudeConstraint
                                            CreateFPRoute.Last.FirstAltitude = wpt.FirstAltitude
                                            CreateFPRoute.Last.SecondAltitude = wpt.SecondAltitude
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/RF_ConstantDmeArc")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 6
                                    Try
                                        ' The leg is projected from the last output, so it is
                                        ' skipped when the route is empty or the last position is
                                        ' empty.
                                        If CreateFPRoute.Count = 0 OrElse CreateFPRoute.Last.Position.IsEmpty Then
                                            Continue For
                                        End If

                                        ' The start altitude falls back first to the last output's
                                        ' TargetAltitude, then to half the leg's altitude. For
                                        ' example, a leg altitude of 3000 with no other value
                                        ' starts from 1500.
                                        If FirstAltitude = 0 Then
                                            FirstAltitude = CreateFPRoute.Last.TargetAltitude
                                        End If
                                        ' The SID speed is 80 percent of DepartureSpeed. IIf
                                        ' returns Object, so Speed and the arithmetic that uses it
                                        ' are late-bound.
                                        Dim Speed As Object = IIf(OwnerType = FPWptOwnerType.SID, DepartureSpeed * 0.8, ApproachSpeed)

                                        If FirstAltitude = 0 Then
                                            FirstAltitude = CInt(Leg.FirstAltitude / 2)
                                        End If
                                        Dim AltDiff As Integer? = Leg.FirstAltitude - FirstAltitude
                                        ' Distance is minutes of climb times speed per minute,
                                        ' scaled by 0.6. For example, a climb from 1000 to 3000 at
                                        ' ClimbRate 1000 takes 2 minutes; at 120 kt that is 4 NM,
                                        ' times 0.6 gives 2.4 NM along the leg's true course.
                                        Dim DistNM As Object = AltDiff / ClimbRate * Speed / 60 * 0.6

                                        If TypeOf Leg Is TERP_Leg Then
                                            Dim Pos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(CreateFPRoute.Last.Position, CSng((Leg.MagCourse + Apt.MagVar + 360) Mod 360), CSng(DistNM))

                                            wpt.Position = Pos
                                            wpt.TargetAltitude = CInt(Leg.FirstAltitude)
                                            ' The identifier is "CA" followed by the target
                                            ' altitude, for example "CA3000".
                                            wpt.Identifier = "CA" & wpt.TargetAltitude.ToString
                                            wpt.Track = CInt(Leg.MagCourse)
                                        End If

                                        If wpt.Position IsNot Nothing AndAlso Not wpt.Position.IsEmpty Then
                                            CreateFPRoute.Add(wpt)
                                        End If
                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/CA_CourseToAltitude")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 7
                                    Try
                                        ' The case is skipped unless the previous output is a
                                        ' TERP_Leg, and also when that leg's Type is 2.
                                        If Not TypeOf CreateFPRoute.Last.Tag Is TERP_Leg Then
                                            Continue For
                                        End If
                                        If CreateFPRoute.Count > 0 Then
                                            If TypeOf CreateFPRoute.Last.Tag Is TERP_Leg Then
                                                If CType(CreateFPRoute.Last.Tag, TERP_Leg).Type = 2 Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                        Dim CFPosition As New GeoPoint(0, 0)
                                        Dim Nav As NavFix = CType(FlightData.GetNavFix(CInt(Leg.NavaidNavFix_Id)), NavFix)

                                        ' With a WPtBearing, the point lies DistanceNM from the
                                        ' navaid on the reciprocal of that bearing made true. For
                                        ' example, bearing 90 with MagVar 0 gives radial 270.
                                        ' Otherwise it is projected DistanceNM along the leg
                                        ' course from the last output.
                                        If Leg.WPtBearing > 0 Then
                                            CFPosition = Geo.GetLatLonOfRadialDistanceNM(Nav.Position, CSng((Leg.WPtBearing + Apt.MagVar + 180) Mod 360), CSng(Leg.DistanceNM))
                                        ElseIf Leg.MagCourse > 0 AndAlso CreateFPRoute.Count > 0 AndAlso CreateFPRoute.Last.Position IsNot Nothing AndAlso
                                            Not CreateFPRoute.Last.Position.IsEmpty Then
                                            CFPosition = Geo.GetLatLonOfRadialDistanceNM(CreateFPRoute.Last.Position, CSng((Leg.MagCourse + Apt.MagVar + 360) Mod 360), CSng(Leg.DistanceNM))
                                        End If

                                        ' CFPosition keeps its initial value unless a branch above
                                        ' sets it. The IsEmpty test then decides whether this
                                        ' waypoint is placed and added.
                                        If Not CFPosition.IsEmpty Then
                                            wpt.Position = CFPosition
                                            If String.IsNullOrEmpty(wpt.Identifier) Then
                                                ' When the waypoint has no identifier, it is
                                                ' labelled with the navaid identifier, a space and
                                                ' the leg distance.
                                                wpt.Identifier = Nav.Identifier & " " & Leg.DistanceNM
                                            End If
                                            CreateFPRoute.Add(wpt)
                                        End If
                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/WA_HeadingToAltitudeTerm")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 8
                                    Try
                                        ' The navaid is the nearest one with the leg's
                                        ' NavaidIdentifier to LastPos, which resolves duplicate
                                        ' identifiers by proximity.
                                        Dim Nav As NavFix = FlightData.GetNearestNavFix(Leg.NavaidIdentifier, LastPos)
                                        If Nav IsNot Nothing Then
                                            If Leg.WPtBearing.HasValue AndAlso LastArrWpt IsNot Nothing AndAlso TypeOf Leg Is TERP_Leg AndAlso LastPos IsNot Nothing Then
                                                If Leg.MagCourse.HasValue Then
                                                    ' The fix is where the leg course from LastPos
                                                    ' crosses the navaid's WPtBearing radial, both
                                                    ' converted to true. When the lines do not
                                                    ' intersect, nothing is added.
                                                    Dim IntPos As GeoPoint = Geo.GetIntersectionOfRadialsDeg(LastPos, CDbl((Leg.MagCourse + Apt.MagVar + 360) Mod 360),
                                                                                                             Nav.Position, CDbl((Leg.WPtBearing + Apt.MagVar + 360) Mod 360))
                                                    If IntPos IsNot Nothing Then
                                                        wpt.Position = IntPos
                                                        If String.IsNullOrEmpty(wpt.Identifier) OrElse wpt.Identifier = "" Then
                                                            ' This label joins the navaid identifier and bearing
                                                            ' with no space, for example "ABC" and 45 give
                                                            ' "ABC45".
                                                            wpt.Identifier = Nav.Identifier & Leg.WPtBearing
                                                        End If
                                                        CreateFPRoute.Add(wpt)
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Leg type 8")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 9
                                    Try
                                        ' This case projects from the last output, so it is
                                        ' skipped when the route is empty or the last position is
                                        ' empty.
                                        If Not TypeOf wpt.Tag Is TERP_Leg OrElse CreateFPRoute.Count = 0 OrElse CreateFPRoute.Last.Position.IsEmpty Then
                                            Continue For
                                        End If
                                        Dim NextLeg As TERP_Leg
                                        ' The index is found by reference with Is, so it normally
                                        ' equals i. When the waypoint is last in the list, or the
                                        ' next input is not a TERP_Leg, nothing is added.
                                        Dim CFIndex As Integer = Waypoints.FindIndex(Function(w) w Is wpt)
                                        If CFIndex < Waypoints.Count - 1 AndAlso CFIndex > -1 Then
                                            If TypeOf Waypoints.Item(CFIndex + 1).Tag Is TERP_Leg Then
                                                NextLeg = CType(Waypoints.Item(CFIndex + 1).Tag, TERP_Leg)
                                                ' When the next leg is an arc of type 4, a point is
                                                ' placed where that arc begins: on the next leg's
                                                ' course radial from its navaid, at its WPDistance.
                                                ' The input waypoint is replaced by a new FPWpt
                                                ' built from the leg, with an empty identifier.
                                                If NextLeg.Type = 4 AndAlso NextLeg.NavaidNavFix_Id.HasValue AndAlso NextLeg.WPDistance > 0 Then
                                                    Dim NavPos As GeoPoint = CType(FlightData.GetNavFix(CInt(NextLeg.NavaidNavFix_Id)).Position, GeoPoint)
                                                    Dim ArcPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(NavPos, CSng((NextLeg.MagCourse + Apt.MagVar + 360) Mod 360), CSng(NextLeg.WPDistance))
                                                    Dim ArcWpt As New FPWpt(CType(wpt.Tag, TERP_Leg))
                                                    ArcWpt.Position = ArcPos
                                                    ArcWpt.Identifier = ""
                                                    ArcWpt.Track = CInt(wpt.Tag.Track)
                                                    CreateFPRoute.Add(ArcWpt)

                                                ElseIf NextLeg.MagCourse > 0 AndAlso NextLeg.Position IsNot Nothing AndAlso Not NextLeg.Position.IsEmpty Then
                                                    ' Before the intercept, a turn arc is added when the
                                                    ' turn from the previous output's leg track to this
                                                    ' leg's track exceeds 100 degrees. The previous
                                                    ' output must also be a TERP_Leg and this leg must
                                                    ' have a positive turn direction.
                                                    If Math.Abs(Geo.TurnToBearingDegrees(CSng(CreateFPRoute.Last.Tag.Track), CSng(wpt.Tag.Track))) > 100 Then
                                                        If CreateFPRoute.Last.TagType = FPWaypointType.TERP_Leg Then
                                                            If wpt.Tag.TurnDirection > 0 Then
                                                                Dim Leg1 As TERP_Leg = CType(CreateFPRoute.Last.Tag, TERP_Leg)
                                                                Dim ArcArray As List(Of FPWpt) = GetTurnArc(Leg1, CInt((CreateFPRoute.Last.Tag.Track + Apt.MagVar) Mod 360), CreateFPRoute.Last.Position,
                                                                                                            CInt((wpt.Tag.Track + Apt.MagVar) Mod 360), CType(wpt.Tag.TurnDirection, TurnDirection), 230, Apt.MagVar.Value, 3)
                                                                CreateFPRoute.AddRange(ArcArray)
                                                            End If
                                                        End If
                                                    End If

                                                    Dim wpt_Lat As Double = CreateFPRoute.Last.Position.Latitude.Value
                                                    Dim wpt_Lng As Double = CreateFPRoute.Last.Position.Longitude.Value
                                                    Dim wpt_Brg As Double = CDbl((wpt.Tag.Track + Apt.MagVar + 360) Mod 360)
                                                    Dim Wpt_Lat_End As Double = NextLeg.Position.Latitude.Value
                                                    Dim Wpt_Lng_End As Double = NextLeg.Position.Longitude.Value
                                                    Dim Wpt_Brg_End As Double = CDbl((NextLeg.MagCourse.Value + Apt.MagVar.Value + 360) Mod 360)

                                                    ' The new point is where this leg's true track from
                                                    ' the last output meets the next leg's true course
                                                    ' through the next leg's position.
                                                    Dim NewPos As GeoPoint = Geo.GetIntersectionOfRadialsDeg(wpt_Lat, wpt_Lng, wpt_Brg, Wpt_Lat_End, Wpt_Lng_End, Wpt_Brg_End)
                                                    ' If the lines do not cross, or they cross more than
                                                    ' 100 NM away, the point is placed 2 NM along this
                                                    ' leg's track instead.
                                                    If NewPos Is Nothing OrElse NewPos.DistanceNM(CreateFPRoute.Last.Position) > 100 Then
                                                        NewPos = Geo.GetLatLonOfRadialDistanceNM(CreateFPRoute.Last.Position, CSng((wpt.Tag.Track + Apt.MagVar + 360) Mod 360), 2)
                                                    End If

                                                    ' A new FPWpt carries the leg, so the input waypoint
                                                    ' itself is never added by this case.
                                                    Dim CFWpt As New FPWpt(CType(wpt.Tag, TERP_Leg))
                                                    CFWpt.Position = NewPos
                                                    CFWpt.Identifier = ""
                                                    CFWpt.Track = CInt(wpt.Tag.Track)
                                                    CreateFPRoute.Add(CFWpt)
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/CF_CourseToFix")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 10
                                    Try
                                        Dim StartPos As GeoPoint = Nothing
                                        ' The climb starts at the anchor when it has a position.
                                        ' Otherwise, when the leg's NavFix Type is 9, its
                                        ' Identifier is looked up as a runway and the runway's far
                                        ' end is used. The leg position is used if that lookup
                                        ' fails or the type differs.
                                        If LastArrWpt IsNot Nothing AndAlso Not LastArrWpt.Position.IsEmpty Then
                                            StartPos = LastArrWpt.Position
                                        ElseIf Leg.NavFix.Type = 9 Then
                                            Dim Rnw As Runway = Apt.GetRunway(Leg.NavFix.Identifier)
                                            If Rnw IsNot Nothing Then
                                                If Rnw.OppositeRunway IsNot Nothing Then
                                                    StartPos = Rnw.OppositeRunway.Position
                                                Else
                                                    StartPos = Geo.GetLatLonOfRadialDistanceNM(Rnw.Position, CSng((Rnw.Heading + 180 + Apt.MagVar) Mod 360), CSng(Rnw.LengthFt / 6000))
                                                End If
                                            Else
                                                StartPos = Leg.Position
                                            End If
                                        Else
                                            StartPos = Leg.Position
                                        End If

                                        ' A point is produced only when the leg has a positive
                                        ' altitude and a course. Otherwise this waypoint is
                                        ' dropped.
                                        If Leg.FirstAltitude.HasValue AndAlso Leg.FirstAltitude > 0 AndAlso Leg.MagCourse.HasValue Then
                                            Dim StartAlt As Integer = 0
                                            ' The climb starts from the anchor's target altitude
                                            ' when positive, otherwise from the airport elevation.
                                            If LastArrWpt IsNot Nothing AndAlso LastArrWpt.TargetAltitude > 0 Then
                                                StartAlt = LastArrWpt.TargetAltitude
                                            Else
                                                StartAlt = CInt(Apt.Elevation)
                                            End If
                                            Dim AltDiff As Integer? = Leg.FirstAltitude - StartAlt
                                            Dim ClimbMin As Double? = AltDiff / ClimbRate
                                            Dim Speed As Object = IIf(OwnerType = FPWptOwnerType.SID, DepartureSpeed, ApproachSpeed)
                                            ' A positive FirstSpeed on the leg replaces the SID or
                                            ' approach speed.
                                            If Leg.FirstSpeed.HasValue AndAlso Leg.FirstSpeed > 0 Then
                                                Speed = Leg.FirstSpeed
                                            End If
                                            ' Distance is speed times climb minutes / 60, but
                                            ' never below 1 NM. For example, 500 to 2500 at
                                            ' ClimbRate 1000 takes 2 minutes; at 150 kt that is 5
                                            ' NM. A descent or no climb still gives 1 NM.
                                            Dim DistNM As Object = Math.Max(1, Speed * ClimbMin / 60)
                                            If TypeOf Leg Is TERP_Leg Then
                                                wpt.Position = Geo.GetLatLonOfRadialDistanceNM(StartPos, CSng((Leg.MagCourse + Apt.MagVar + 360) Mod 360), CSng(DistNM))
                                            End If
                                            CreateFPRoute.Add(wpt)
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/VA_Heading")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 11
                                    Try
                                        Dim PILeg As TERP_Leg = CType(wpt.Tag, TERP_Leg)
                                        Dim Pt As GeoPoint = Nothing
                                        Dim NavIdentifier As String = String.Empty
                                        If TypeOf PILeg Is TERP_Leg Then
                                            ' Without a leg position, the point is placed on the
                                            ' course radial from the leg's navaid at DistanceNM.
                                            ' The label, however, is built from NavaidIdentifier
                                            ' and WPDistance.
                                            If PILeg.Position Is Nothing AndAlso PILeg.MagCourse.HasValue AndAlso
                                                PILeg.NavaidNavFix_Id.HasValue AndAlso PILeg.DistanceNM.HasValue Then
                                                Dim Nav As NavFix = CType(FlightData.GetNavFix(CInt(PILeg.NavaidNavFix_Id)), NavFix)
                                                If Nav IsNot Nothing Then
                                                    Pt = Geo.GetLatLonOfRadialDistanceNM(Nav.Position, CSng((PILeg.MagCourse + Apt.MagVar) Mod 360), CSng(PILeg.DistanceNM))
                                                    NavIdentifier = PILeg.NavaidIdentifier & " " & PILeg.WPDistance
                                                End If
                                            ElseIf PILeg.Position IsNot Nothing AndAlso PILeg.MagCourse.HasValue AndAlso PILeg.MagCourse <> 0 AndAlso
                                                PILeg.DistanceNM.HasValue AndAlso PILeg.DistanceNM > 0 Then
                                                CreateFPRoute.Add(wpt)
                                                Pt = Geo.GetLatLonOfRadialDistanceNM(PILeg.Position, CSng((PILeg.MagCourse + Apt.MagVar) Mod 360), CSng(PILeg.DistanceNM))
                                                NavIdentifier = PILeg.Identifier & " " & PILeg.DistanceNM
                                            End If
                                        End If

                                        ' The extra point is added only when a position and a
                                        ' label were both produced. In the navaid branch the
                                        ' waypoint itself is not added.
                                        If Pt IsNot Nothing AndAlso Not String.IsNullOrEmpty(NavIdentifier) Then
                                            Dim PIWpt As New FPWpt(PILeg) With {.Identifier = NavIdentifier, .Position = Pt}
                                            PIWpt.Tag = PILeg
                                            CreateFPRoute.Add(PIWpt)
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/PI_ProcedureTurn")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 12
                                    Try
                                        ' The waypoint is added, then an end point DistanceNM
                                        ' further along its true course, labelled with the leg
                                        ' identifier and distance. For example, a leg to fix ABC
                                        ' with distance 5 adds "ABC 5" 5 NM along the course.
                                        CreateFPRoute.Add(wpt)
                                        Dim CurLeg As TERP_Leg = CType(wpt.Tag, TERP_Leg)
                                        Dim EndPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(wpt.Position, CSng((CurLeg.MagCourse + Apt.MagVar + 360) Mod 360), CSng(CurLeg.DistanceNM))
                                        Dim EndWpt As New FPWpt(CurLeg) With {.Identifier = CurLeg.Identifier & " " & CurLeg.DistanceNM, .Position = EndPos}
                                        CreateFPRoute.Add(EndWpt)

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Leg type 12")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 13
                                    Try
                                        ' The manual-termination flag goes on the previous output
                                        ' when there is one, so this leg adds no point. Only on an
                                        ' empty route is the waypoint itself flagged and added.
                                        If CreateFPRoute.Count > 0 Then
                                            CreateFPRoute.Last.ManualTermination = True
                                        Else
                                            wpt.ManualTermination = True
                                            CreateFPRoute.Add(wpt)
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Leg type 13")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 14
                                    Try
                                        ' The leg is projected from the last output, so it is
                                        ' skipped when the route is empty or the last position is
                                        ' empty.
                                        If CreateFPRoute.Count = 0 OrElse CreateFPRoute.Last.Position.IsEmpty Then
                                            Continue For
                                        End If

                                        If FirstAltitude = 0 Then
                                            FirstAltitude = CreateFPRoute.Last.TargetAltitude
                                        End If
                                        Dim Speed As Object = IIf(OwnerType = FPWptOwnerType.SID, DepartureSpeed, ApproachSpeed)
                                        Dim AltDiff As Integer? = Leg.FirstAltitude - FirstAltitude
                                        ' Hours of climb (altitude change / ClimbRate / 60, at
                                        ' least 0.001) times speed, scaled by 0.65. For example, a
                                        ' 2000 climb at ClimbRate 1000 takes 0.0333 h; at 150 kt
                                        ' that is 5 NM, times 0.65 gives 3.25 NM.
                                        Dim DistNM As Object = Math.Max(0.001, CDbl(AltDiff / ClimbRate / 60)) * Speed * 0.65

                                        If TypeOf Leg Is TERP_Leg Then
                                            Dim Pos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(CreateFPRoute.Last.Position, CSng((Leg.MagCourse + Apt.MagVar + 360) Mod 360), CSng(DistNM))
                                            wpt.Position = Pos
                                            If String.IsNullOrEmpty(wpt.Identifier) Then
                                                ' An existing identifier is kept; only an empty one
                                                ' becomes "CA" plus the leg altitude.
                                                wpt.Identifier = "CA" & Leg.FirstAltitude.ToString
                                            End If
                                            wpt.TargetAltitude = CInt(Leg.FirstAltitude)
                                        End If

                                        If wpt.Position IsNot Nothing AndAlso Not wpt.Position.IsEmpty Then
                                            CreateFPRoute.Add(wpt)
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Leg type 14")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 15
                                    Try
                                        If CreateFPRoute.Count > 0 Then
                                            If TypeOf CreateFPRoute.Last.Tag Is TERP_Leg Then
                                                ' A leg following a CF_CourseToFix output adds
                                                ' nothing.
                                                If CreateFPRoute.Last.Tag.Type = WaypointType.CF_CourseToFix Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                        Dim FirstPos As New GeoPoint(0, 0)
                                        ' The navaid is looked up by identifier alone, with an
                                        ' empty second argument. If none is found, the distance
                                        ' calculation below throws and the waypoint is dropped.
                                        Dim Nav As NavFix = CType(FlightData.GetNavFix(Leg.NavaidIdentifier, ""), NavFix)
                                        Dim DME As Double = 1
                                        ' The run is the leg's DME distance minus how far the last
                                        ' output already is from the navaid, with 1 NM as the
                                        ' minimum. For example, DME 10 with the last point 6 NM
                                        ' out gives 4 NM, and 12 NM out gives 1 NM.
                                        Dim CrsToDME_Dist As Double = Leg.DistanceNM - CreateFPRoute.Last.Position.DistanceNM(Nav.Position)
                                        Dim FarClosestTurn As Double = Math.Max(DME, CrsToDME_Dist)

                                        If TypeOf Leg Is TERP_Leg Then
                                            If Leg.MagCourse > 0 Then
                                                FirstPos = Geo.GetLatLonOfRadialDistanceNM(CreateFPRoute.Last.Position.Latitude.Value, CreateFPRoute.Last.Position.Longitude.Value,
                                                                                           CSng((Leg.MagCourse + Apt.MagVar + 360) Mod 360), CSng(FarClosestTurn))
                                            End If
                                        End If

                                        If Not FirstPos.IsEmpty Then
                                            ' A new FPWpt built from the leg is added in place of
                                            ' the input waypoint. If it has no identifier, it is
                                            ' labelled with the navaid identifier and the DME
                                            ' distance.
                                            Dim wpt1 As New FPWpt(Leg)
                                            wpt1.Position = FirstPos
                                            If String.IsNullOrEmpty(wpt1.Identifier) Then
                                                wpt1.Identifier = Nav.Identifier & " " & Leg.DistanceNM.ToString
                                            End If
                                            CreateFPRoute.Add(wpt1)
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Waypoints-CD_CourseToDME")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 16
                                    Try
                                        ' The case needs an anchor with a position and a navaid
                                        ' identifier, and the leg must have both a bearing and a
                                        ' course. Otherwise nothing is added.
                                        If LastArrWpt IsNot Nothing AndAlso Not String.IsNullOrEmpty(Leg.NavaidIdentifier) AndAlso
                                            LastArrWpt.Position IsNot Nothing Then
                                            If Leg.WPtBearing.HasValue AndAlso Leg.MagCourse.HasValue Then
                                                Dim Nav As NavFix = FlightData.GetNearestNavFix(Leg.NavaidIdentifier, LastArrWpt.Position)
                                                If Nav IsNot Nothing Then
                                                    ' The fix is where the navaid's true WPtBearing
                                                    ' radial meets the leg's true course from the
                                                    ' anchor. When they do not intersect, the fix is
                                                    ' placed 2 NM along the course from the last output.
                                                    Dim FirstPos As GeoPoint = Geo.GetIntersectionOfRadialsDeg(Nav.Position, CDbl((Leg.WPtBearing + Apt.MagVar + 360) Mod 360),
                                                                                                               LastArrWpt.Position, CDbl((Leg.MagCourse + Apt.MagVar + 360) Mod 360))
                                                    If FirstPos Is Nothing Then
                                                        FirstPos = Geo.GetLatLonOfRadialDistanceNM(CreateFPRoute.Last.Position, CSng((Leg.MagCourse + Apt.MagVar + 360) Mod 360), 2)
                                                    End If

                                                    ' A point more than 100 NM from the navaid is
                                                    ' dropped, which keeps far-off intersections of
                                                    ' nearly parallel lines out of the route.
                                                    If Nav.Position.DistanceNM(FirstPos) < 100 Then
                                                        wpt.Position = FirstPos
                                                        CreateFPRoute.Add(wpt)
                                                    End If
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/FM_FromFix")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 17
                                    Try
                                        ' The case is skipped on an empty route, an empty last
                                        ' position, or when the last output is the airport-tagged
                                        ' runway start point.
                                        If CreateFPRoute.Count = 0 OrElse CreateFPRoute.Last.Position.IsEmpty OrElse
                                            TypeOf CreateFPRoute.Last.Tag Is Airport Then
                                            Continue For
                                        End If
                                        Dim NextLeg As TERP_Leg
                                        ' The next input waypoint is found by reference. This case
                                        ' adds nothing when the waypoint is last in the list or
                                        ' the next tag is not a TERP_Leg.
                                        Dim NextIndex As Integer = Waypoints.FindIndex(Function(w) w Is wpt)
                                        If NextIndex < Waypoints.Count - 1 AndAlso NextIndex > -1 Then
                                            If TypeOf Waypoints.Item(NextIndex + 1).Tag Is TERP_Leg Then
                                                NextLeg = CType(Waypoints.Item(NextIndex + 1).Tag, TERP_Leg)
                                                If Not TypeOf NextLeg Is TERP_Leg OrElse NextLeg.Equals(Waypoints.Last) Then
                                                    Continue For
                                                End If
                                                If NextLeg.MagCourse > 0 AndAlso NextLeg.Position IsNot Nothing AndAlso Not NextLeg.Position.IsEmpty Then
                                                    Dim NextCourse As Double? = (NextLeg.MagCourse + Apt.MagVar) Mod 360
                                                    If TypeOf CreateFPRoute.Last.Tag Is TERP_Leg AndAlso CreateFPRoute.Last.Tag.Track > 0 AndAlso
                                                        TypeOf wpt.Tag Is TERP_Leg AndAlso wpt.Tag.Track > 0 Then
                                                        ' A turn sharper than 100 degrees between the
                                                        ' previous leg track and this leg's track adds a
                                                        ' turn arc. Its final point is then removed, so the
                                                        ' intercept below starts from the second-to-last arc
                                                        ' point.
                                                        If Math.Abs(Geo.TurnToBearingDegrees(CSng(CreateFPRoute.Last.Tag.Track), CSng(wpt.Tag.Track))) > 100 Then
                                                            Dim Leg1 As TERP_Leg = CType(CreateFPRoute.Last.Tag, TERP_Leg)
                                                            Dim ArcArray As List(Of FPWpt) = GetTurnArc(Leg1, CInt((CreateFPRoute.Last.Tag.Track + Apt.MagVar) Mod 360), CreateFPRoute.Last.Position,
                                                                                                        CInt((wpt.Tag.Track + Apt.MagVar) Mod 360), CType(wpt.Tag.TurnDirection, TurnDirection), 230, Apt.MagVar.Value, 3)
                                                            CreateFPRoute.AddRange(ArcArray)
                                                            CreateFPRoute.RemoveAt(CreateFPRoute.Count - 1)
                                                        End If
                                                    End If

                                                    ' The point is where this leg's true course from the
                                                    ' last output meets the reciprocal of the next leg's
                                                    ' true course at the next leg's position.
                                                    Dim NewPos As GeoPoint = Geo.GetIntersectionOfRadialsDeg(CreateFPRoute.Last.Position.Latitude.Value, CreateFPRoute.Last.Position.Longitude.Value,
                                                                                                             CDbl((Leg.MagCourse + Apt.MagVar + 360) Mod 360),
                                                                                                             NextLeg.Position.Latitude.Value, NextLeg.Position.Longitude.Value,
                                                                                                             CDbl((NextCourse + 180) Mod 360))
                                                    ' If the lines do not cross, or they cross more than
                                                    ' 100 NM out, the point is placed 0.5 NM along the
                                                    ' leg course instead.
                                                    If NewPos Is Nothing OrElse NewPos.DistanceNM(CreateFPRoute.Last.Position) > 100 Then
                                                        NewPos = Geo.GetLatLonOfRadialDistanceNM(CreateFPRoute.Last.Position, CSng((Leg.MagCourse + Apt.MagVar + 360) Mod 360), 0.5F)
                                                    End If
                                                    Dim ACWpt As New FPWpt(CType(wpt.Tag, TERP_Leg))
                                                    ACWpt.Position = NewPos
                                                    ACWpt.Identifier = ""
                                                    ACWpt.Track = CInt(wpt.Tag.Track)
                                                    CreateFPRoute.Add(ACWpt)
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/AC_ArcToRadial")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 18
                                    Try
                                        ' When the previous output is a leg, this leg only flags
                                        ' that output as manually terminated, and adds nothing, in
                                        ' three cases: a STAR descent target is set and the leg
                                        ' names the destination airport, or the previous leg's
                                        ' track equals this course, or the previous output's Track
                                        ' equals it.
                                        If CreateFPRoute.Count > 0 AndAlso TypeOf CreateFPRoute.Last.Tag Is TERP_Leg AndAlso TypeOf Leg Is TERP_Leg Then
                                            Dim TerminateLast As Boolean = False
                                            ' This test reads gGPSFlightPlan.DestinationAirport,
                                            ' so it needs the global flight plan whenever the
                                            ' descent target is a STAR waypoint. A failure here is
                                            ' caught below and drops this waypoint.
                                            If modGlobalSpeech.gTargetDescentWpt IsNot Nothing AndAlso
                                                modGlobalSpeech.gTargetDescentWpt.OwnerType = FPWptOwnerType.STAR AndAlso
                                                Leg.Identifier = gGPSFlightPlan.DestinationAirport.ICAO_Code Then
                                                TerminateLast = True
                                            ElseIf CreateFPRoute.Last.Tag.Track = Leg.MagCourse Then
                                                TerminateLast = True
                                            ElseIf CreateFPRoute.Last.Track = Leg.MagCourse Then
                                                TerminateLast = True
                                            End If
                                            If TerminateLast Then
                                                CreateFPRoute.Last.ManualTermination = True
                                                Continue For
                                            End If
                                        End If

                                        ' A positioned leg is flagged and added. If its waypoint
                                        ' sits at the airport position, the flag goes on the
                                        ' previous output instead and no point is added.
                                        If Leg.Position IsNot Nothing AndAlso Not Leg.Position.IsEmpty Then
                                            wpt.ManualTermination = True
                                            If wpt.Position.Matches(Apt.Position) Then
                                                CreateFPRoute.Last.ManualTermination = True
                                            Else
                                                CreateFPRoute.Add(wpt)
                                            End If
                                        ElseIf LastArrWpt IsNot Nothing AndAlso TypeOf Leg Is TERP_Leg Then
                                            If Leg.MagCourse.HasValue AndAlso Leg.MagCourse > 0 Then
                                                Dim Speed As Object = IIf(OwnerType = FPWptOwnerType.SID, DepartureSpeed, ApproachSpeed)
                                                ' The anchor's Track is used first, then its leg's
                                                ' Track. With no track, or no course on this leg,
                                                ' nothing is added.
                                                Dim LastTrack As Integer = LastArrWpt.Track
                                                If LastTrack = 0 AndAlso LastArrWpt.Tag.Track IsNot Nothing Then
                                                    LastTrack = CInt(LastArrWpt.Tag.Track)
                                                End If
                                                If Leg.MagCourse.HasValue AndAlso Leg.MagCourse <> 0 AndAlso LastTrack <> 0 Then
                                                    ' The arc turns from the anchor's track to the leg
                                                    ' course at the chosen speed. Its last point is
                                                    ' labelled with the course, and the waypoint is
                                                    ' moved onto it.
                                                    Dim ArcArray As List(Of FPWpt) = GetTurnArc(Leg, CInt((LastTrack + Apt.MagVar + 360) Mod 360), LastArrWpt.Position,
                                                                                                CInt((Leg.MagCourse + Apt.MagVar + 360) Mod 360), CType(Leg.TurnDirection, TurnDirection),
                                                                                                CInt(Speed), 0, 3)
                                                    ArcArray.Last.Identifier = Leg.MagCourse.ToString
                                                    CreateFPRoute.AddRange(ArcArray)
                                                    wpt.Position = ArcArray.Last.Position
                                                    wpt.ManualTermination = True
                                                    wpt.Track = CInt(Leg.MagCourse)
                                                    ' The waypoint's distance is the arc length plus
                                                    ' 0.25 NM, and its time is that distance / speed in
                                                    ' hours, converted to seconds. For example, 1.75 +
                                                    ' 0.25 = 2 NM at 180 kt gives 40 seconds.
                                                    wpt.TrackDistance = CSng(ArcArray.Sum(Function(w) w.TrackDistance) + 0.25)
                                                    wpt.TrackETE = New TimeSpan(0, 0, CInt(wpt.TrackDistance / Speed * 3600))
                                                    wpt.Identifier = ""
                                                    CreateFPRoute.Add(wpt)
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Leg type 18")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 19
                                    Try
                                        ' The leg's nav fix becomes a waypoint of its own. It is
                                        ' added unless the last output already has both the same
                                        ' position and the same identifier.
                                        Dim NavWpt As New FPWpt(CType(FlightData.GetNavFix(CInt(wpt.NavFix_Id)), NavFix))
                                        If CreateFPRoute.Count = 0 OrElse CreateFPRoute.Count > 0 AndAlso
                                            (Not CreateFPRoute.Last.Position.Matches(NavWpt.Position) OrElse CreateFPRoute.Last.Identifier <> NavWpt.Identifier) Then
                                            CreateFPRoute.Add(NavWpt)
                                        End If
                                        If TypeOf Leg Is TERP_Leg Then
                                            ' InCourse is the leg course made true and OutCourse
                                            ' its reciprocal. A result of 0 is stored as 360, so a
                                            ' course of north is carried as 360 rather than 0.
                                            Dim InCourse As Double? = (Leg.MagCourse + Apt.MagVar + 360) Mod 360
                                            Dim OutCourse As Double? = (InCourse + 180) Mod 360
                                            If InCourse = 0 Then
                                                InCourse = 360
                                            End If
                                            If OutCourse = 0 Then
                                                OutCourse = 360
                                            End If
                                            Dim Speed As Object = IIf(OwnerType = FPWptOwnerType.SID, DepartureSpeed, ApproachSpeed)
                                            ' Everything from here reads Waypoints(i + 1). When
                                            ' this is the last input, the index is out of range,
                                            ' the Catch logs it, and only the nav fix point
                                            ' remains. FarPt is computed but not added to the
                                            ' route.
                                            Dim FarPt As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng((Waypoints.Item(i + 1).Tag.MagCourse + Apt.MagVar + 360) Mod 360),
                                                                                                    Math.Max(3.0F, CSng(Leg.DistanceNM)))
                                            ' The course point sits 0.5 NM along the next leg's
                                            ' true course from the next leg's position. It takes
                                            ' the next waypoint's altitude constraint.
                                            Dim TgtPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(CType(Waypoints.Item(i + 1).Tag.Position, GeoPoint),
                                                                                                     CSng((Waypoints.Item(i + 1).Tag.MagCourse + Apt.MagVar + 360) Mod 360), 0.5F)
                                            Dim CrsWpt As New FPWpt With {.Identifier = Leg.MagCourse.ToString,
                                                                          .Position = TgtPos,
                                                                          .Via = wpt.Via,
                                                                          .OwnerType = FPWptOwnerType.APPR,
                                                                          .Owner = wpt.Owner,
                                                                          .AltitudeConstraint = Waypoints.Item(i + 1).AltitudeConstraint,
                                                                          .FirstAltitude = Waypoints.Item(i + 1).FirstAltitude}
                                            CreateFPRoute.Add(CrsWpt)
                                            ' The turn point lies further along InCourse from the
                                            ' course point by 0.025 * Speed NM, at least 1.5 NM.
                                            ' For example, 180 kt gives 4.5 NM and 60 kt gives 1.5
                                            ' NM.
                                            Dim TurnPt As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(CrsWpt.Position, CSng(InCourse), CSng(Math.Max(1.5, CDbl(0.025 * Speed))))
                                            wpt.Position = TurnPt
                                            wpt.Identifier = ""
                                            CreateFPRoute.Add(wpt)
                                            ' The arc reverses from InCourse to OutCourse. A speed
                                            ' of 0 is replaced by 150. CInt rounds 2.5 to even, so
                                            ' speeds above 200 pass 2 as the last argument, and
                                            ' other speeds pass 3.
                                            CreateFPRoute.AddRange(GetTurnArc(Leg, CInt(InCourse), TurnPt, CInt(OutCourse), CType(Leg.TurnDirection, TurnDirection),
                                                                              CInt(IIf(Speed = 0, 150, Speed)), 0, CInt(IIf(Speed > 200, 2.5, 3))))
                                            CreateFPRoute.Last.Via = wpt.Via
                                            CreateFPRoute.Last.Identifier = ""
                                            ' The closing point is where the outbound course from
                                            ' the arc end meets the next leg's true course through
                                            ' that leg's NavFix position. Nothing is added when
                                            ' the lines do not cross.
                                            Dim NewTargetPos As GeoPoint = Geo.GetIntersectionOfRadialsDeg(CreateFPRoute.Last.Position, OutCourse.Value,
                                                                                                          CType(Waypoints.Item(i + 1).Tag.NavFix.Position, GeoPoint),
                                                                                                          CDbl((Waypoints.Item(i + 1).Tag.MagCourse + Apt.MagVar + 360) Mod 360))
                                            If NewTargetPos IsNot Nothing Then
                                                Dim CFSubTypeWpt As New FPWpt With {.Identifier = Leg.Identifier + " " + IIf(Leg.DistanceNM.HasValue, Leg.DistanceNM.ToString, ""),
                                                                                    .Position = NewTargetPos,
                                                                                    .Via = wpt.Via,
                                                                                    .OwnerType = FPWptOwnerType.APPR,
                                                                                    .Owner = wpt.Owner,
                                                                                    .AltitudeConstraint = Waypoints.Item(i + 1).AltitudeConstraint,
                                                                                    .FirstAltitude = Waypoints.Item(i + 1).FirstAltitude}
                                                CreateFPRoute.Add(CFSubTypeWpt)
                                            End If
                                        End If

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/WD_HeadingToDistanceTerm")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case 20, 21, 22
                                    Try
                                        If Not TypeOf Leg Is TERP_Leg Then
                                            Continue For
                                        End If
                                        ' The hold uses the MagVar of the nearest navaid with the
                                        ' leg's identifier, or the airport MagVar when none is
                                        ' found.
                                        Dim Nav As NavFix = FlightData.GetNearestNavFix(Leg.Identifier, Leg.Position)
                                        Dim HoldMagVar As Single
                                        If Nav Is Nothing Then
                                            HoldMagVar = Apt.MagVar.Value
                                        Else
                                            HoldMagVar = Nav.MagVar.Value
                                        End If

                                        Dim LegLength As Single
                                        ' When LegDistanceType is 1, the outbound length depends
                                        ' on the leg's speed or altitude. With SpeedConstraint 1
                                        ' it is FirstSpeed / 60, so 210 gives 3.5 NM. Otherwise it
                                        ' is 6 NM above 10000 and 4 NM at or below. With any other
                                        ' LegDistanceType, a positive DistanceNM is used, or 4 NM.
                                        If Leg.LegDistanceType = 1 Then
                                            If Leg.SpeedConstraint = 1 Then
                                                LegLength = CSng(Leg.FirstSpeed / 60)
                                            ElseIf Leg.FirstAltitude > 10000 Then
                                                LegLength = 6
                                            Else
                                                LegLength = 4
                                            End If
                                        ElseIf Leg.DistanceNM.HasValue AndAlso Leg.DistanceNM > 0 Then
                                            LegLength = CSng(Leg.DistanceNM)
                                        Else
                                            LegLength = 4
                                        End If

                                        Dim Speed As Object = IIf(OwnerType = FPWptOwnerType.SID, DepartureSpeed, ApproachSpeed)
                                        ' The turn radius uses 2.5 above 200 kt and 3 otherwise as
                                        ' its second argument. Here CSng keeps 2.5 as 2.5.
                                        Dim TurnRadius As Double = Geo.GetTurnRadius(CSng(Speed), CSng(IIf(Speed > 200, 2.5, 3)))
                                        Dim InCourse As Double? = (Leg.MagCourse + Apt.MagVar + 360) Mod 360
                                        Dim OutCourse As Double? = (InCourse + 180) Mod 360
                                        If OutCourse = 0 Then
                                            OutCourse = 360
                                        End If
                                        If InCourse = 0 Then
                                            InCourse = 360
                                        End If

                                        Dim AbeamPt, OutboundEndPt, InboundStartPt, CenterPt, OutCenterPt As GeoPoint
                                        ' Turn direction 1 puts the hold on the InCourse - 90
                                        ' side, and any other value on the +90 side. The abeam
                                        ' point is one diameter from the fix and the turn center
                                        ' one radius. For example, InCourse 90, direction 2,
                                        ' radius 1 and length 4 place the abeam point 2 NM south
                                        ' of the fix and the inbound start 4 NM west of the fix.
                                        Select Case Leg.TurnDirection
                                            Case 1
                                                AbeamPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng((InCourse - 90 + 360) Mod 360), CSng(TurnRadius * 2))
                                                CenterPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng((InCourse - 90 + 360) Mod 360), CSng(TurnRadius))
                                                ' The outbound end is LegLength from the abeam point
                                                ' along OutCourse. The second turn center and the
                                                ' inbound start are each LegLength along OutCourse
                                                ' from the first center and from the fix.
                                                OutCenterPt = Geo.GetLatLonOfRadialDistanceNM(CenterPt, CSng(OutCourse Mod 360), LegLength)
                                                OutboundEndPt = Geo.GetLatLonOfRadialDistanceNM(AbeamPt, CSng(OutCourse Mod 360), LegLength)
                                                InboundStartPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng(OutCourse Mod 360), LegLength)
                                            Case 2
                                                AbeamPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng((InCourse + 90) Mod 360), CSng(TurnRadius * 2))
                                                CenterPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng((InCourse + 90 + 360) Mod 360), CSng(TurnRadius))
                                                OutCenterPt = Geo.GetLatLonOfRadialDistanceNM(CenterPt, CSng(OutCourse Mod 360), LegLength)
                                                OutboundEndPt = Geo.GetLatLonOfRadialDistanceNM(AbeamPt, CSng(OutCourse Mod 360), LegLength)
                                                InboundStartPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng(OutCourse Mod 360), LegLength)
                                            Case Else
                                                AbeamPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng((InCourse + 90) Mod 360), CSng(TurnRadius * 2))
                                                CenterPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng((InCourse + 90 + 360) Mod 360), CSng(TurnRadius))
                                                OutCenterPt = Geo.GetLatLonOfRadialDistanceNM(CenterPt, CSng(OutCourse Mod 360), LegLength)
                                                OutboundEndPt = Geo.GetLatLonOfRadialDistanceNM(AbeamPt, CSng(OutCourse Mod 360), LegLength)
                                                InboundStartPt = Geo.GetLatLonOfRadialDistanceNM(Leg.Position, CSng(OutCourse Mod 360), LegLength)
                                        End Select

                                        ' The hold is added in order: the fix, the turn to abeam,
                                        ' the outbound end, the turn back, the inbound start, and
                                        ' the fix again. The fix therefore appears at both ends of
                                        ' the pattern.
                                        CreateFPRoute.Add(New FPWpt(Leg))
                                        CreateFPRoute.AddRange(CreateProcedureTurnArc(Leg, CenterPt, Leg.Position, AbeamPt, CSng(TurnRadius), CType(Leg.TurnDirection, TurnDirection), 9, HoldMagVar))
                                        CreateFPRoute.Last.OwnerType = wpt.OwnerType
                                        CreateFPRoute.Last.Via = wpt.Via
                                        CreateFPRoute.Last.Track = CInt(OutCourse)
                                        CreateFPRoute.Add(New FPWpt With {.Position = OutboundEndPt, .Tag = Leg, .Track = CInt(OutCourse), .Identifier = "", .Name = "", .OwnerType = OwnerType})
                                        CreateFPRoute.AddRange(CreateProcedureTurnArc(Leg, OutCenterPt, OutboundEndPt, InboundStartPt, CSng(TurnRadius), CType(Leg.TurnDirection, TurnDirection), 9, HoldMagVar))
                                        CreateFPRoute.Last.OwnerType = wpt.OwnerType
                                        CreateFPRoute.Last.Via = wpt.Via
                                        CreateFPRoute.Last.Track = CInt(InCourse)
                                        CreateFPRoute.Add(New FPWpt With {.Position = InboundStartPt, .Tag = Leg, .Track = CInt(InCourse), .Identifier = "", .Name = "", .OwnerType = OwnerType})
                                        CreateFPRoute.Add(New FPWpt(Leg))

                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Leg type 20-22")
                                        Trace.WriteLine(ex.ToString)
                                    End Try

                                Case Else
                                    Try
                                        ' Unhandled leg types add the original waypoint unless it
                                        ' repeats the previous input in both identifier and
                                        ' position.
                                        If Not (i > 0 AndAlso wpt.Identifier = Waypoints.Item(i - 1).Identifier AndAlso
                                            wpt.Position.Matches(Waypoints.Item(i - 1).Position)) Then
                                            CreateFPRoute.Add(Waypoints.Item(i))
                                        End If
                                    Catch ex As Exception
                                        Trace.WriteLine("ERROR: CreateFPRoute/Type Unaccounted For")
                                        Trace.WriteLine(ex.ToString)
                                    End Try
                            End Select
                        End If
                    End If
                Catch ex As Exception
                    ' A failure anywhere in this waypoint's handling is logged, and the loop
                    ' continues with the next waypoint.
                    Trace.WriteLine("CreateFPRoute: Select Case Leg.Type")
                    Trace.WriteLine(ex.ToString)
                End Try
            Next
        Catch ex As Exception
            ' An error outside the per-waypoint handling ends the loop early. The route built so
            ' far is still cleaned and returned.
            Trace.WriteLine("CreateFPRoute")
            Trace.WriteLine(ex.ToString)
        End Try
        ' Each entry of gVerticalSpeedSIDSTAR is removed from the route, walking backwards through
        ' the list. Remove returns False for an entry not in the route, and that result is
        ' ignored, so such entries are skipped silently.
        For i = gVerticalSpeedSIDSTAR.Count - 1 To 0 Step -1
            Dim v = CreateFPRoute.Remove(gVerticalSpeedSIDSTAR(i))
        Next

        Return CreateFPRoute
    End Function
End Module
