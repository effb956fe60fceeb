' Rebuilds the flight plan's ordered Route list from scratch. It joins the departure segment (SID
' or departure airport), the enroute, STAR and approach waypoints, dropping bypassed entries and
' the overlaps where segments meet. After assembly it relinks each waypoint's
' PreviousWaypoint/SubsequentWaypoint chain, may add great-circle points, and runs the climb,
' descent-stack and top-of-descent calculations before totalling PlanETE and PlanDistance.
' BuildFlightPlanDescentStack is called from inside BuildFPRoute once Route is in order, and
' assigns per-leg distances and target speeds. The gBuildingFPRoute flag is True only while a
' build is running, including one that fails.
Imports System.Xml.Serialization

Partial Public Class FltPlan
    ''' <summary>
    ''' When True, the build keeps the existing CloneID instead of issuing a new Guid;
    ''' CloningFlightPlan has the same effect.
    ''' </summary>
    Private CloneMode As Boolean

    ''' <summary>
    ''' Nothing happens unless both airports are set. Passing False skips only the top-of-descent
    ''' calculation. Exceptions are caught and traced, leaving Route as far as the build got.
    ''' </summary>
    Public Sub BuildFPRoute(Optional CalcTOD As Boolean = True)

        If Me.DepartureAirport IsNot Nothing Then
            If Me.DestinationAirport IsNot Nothing Then

                Try
                    ' Set before any work and cleared in Finally, so it is reset even when an
                    ' exception is traced.
                    gBuildingFPRoute = True

                    Dim nextwp As FPWpt

                    ' The old top-of-descent point is spliced out before Route is cleared: its leg
                    ' distance is folded into the following waypoint, which is relinked to the
                    ' TOD's predecessor and given a new course. E.g. a 40 NM leg to the TOD and 25
                    ' NM beyond it become one 65 NM leg.
                    If TODWaypoint IsNot Nothing Then
                        Dim idx As Object = GetWaypointIndex(TODWaypoint, 0)
                        If idx > -1 Then
                            If idx < Route.Count Then
                                nextwp = Route(idx + 1)
                                nextwp.TrackDistance += TODWaypoint.TrackDistance
                                nextwp.PreviousWaypoint = TODWaypoint.PreviousWaypoint
                                TODWaypoint.PreviousWaypoint.SubsequentWaypoint = nextwp
                                Dim magvar As Double = nextwp.MagVar
                                ' Zero variation on the waypoint falls back to the aircraft's
                                ' nearest land airport; with no aircraft, 0 is used.
                                If magvar = 0 Then
                                    If gAcft IsNot Nothing Then
                                        magvar = gAcft.NearestLandAirport.MagVar
                                    End If
                                End If
                                nextwp.Track = Geo.GetMagneticCourseDegrees(nextwp.PreviousWaypoint.Position, nextwp.Position, magvar)
                            End If
                        End If
                    End If

                    ' Everything below appends to the emptied Route in departure-to-destination
                    ' order.
                    Me.Route.Clear()

                    Dim rtewpts As New List(Of FPWpt)

                    If Me.ActiveRouteWpts.Count > 0 Then
                        ' Bypassed enroute waypoints are removed from the source list itself, not
                        ' only from this build, before enroute speeds and altitudes are computed.
                        Me.ActiveRouteWpts.RemoveAll(Function(w As FPWpt) w.Bypass = True)
                        CalcEnrouteSpeedsAndAltitudesAndRemoveTOD()
                    End If

                    If Me.ActiveSIDPlan IsNot Nothing Then
                        ' SID waypoints lead the route; with no SID, a single waypoint built from
                        ' the departure airport takes their place.
                        Me.ActiveSIDPlan.Init(False)

                        Me.ActiveSIDPlan.ActiveWaypoints.RemoveAll(Function(w As FPWpt) w.Bypass = True)

                        Dim sidthralcapidx = CalcSIDThrustRedAlt()

                        Me.Route.AddRange(Me.ActiveSIDPlan.ActiveWaypoints)
                    Else
                        If Me.DepartureAirport IsNot Nothing Then
                            Me.Route.Add(New FPWpt(Me.DepartureAirport) With {.OwnerType = FPWptOwnerType.DepartureAirport})

                        End If
                    End If

                    If Me.ActiveRouteWpts.Count > 0 Then
                        ' Walks backward so RemoveAt does not shift indexes still to be visited;
                        ' consecutive equal waypoints collapse to one and the links are repaired
                        ' around the gap. E.g. A, B, B, C becomes A, B, C with B linked to C.
                        For i = Me.ActiveRouteWpts.Count - 1 To 1 Step -1
                            If Me.ActiveRouteWpts(i - 1).Equals(Me.ActiveRouteWpts(i)) Then
                                Me.ActiveRouteWpts.RemoveAt(i)
                                ' The last one removed leaves none at i to link.
                                If i = Me.ActiveRouteWpts.Count Then Continue For

                                If i < Me.ActiveRouteWpts.Count - 1 Then
                                    Me.ActiveRouteWpts(i + 1).PreviousWaypoint = Me.ActiveRouteWpts(i)
                                    Me.ActiveRouteWpts(i).SubsequentWaypoint = Me.ActiveRouteWpts(i + 1)
                                End If
                            End If

                            Me.ActiveRouteWpts(i).PreviousWaypoint = Me.ActiveRouteWpts(i - 1)
                            Me.ActiveRouteWpts(i - 1).SubsequentWaypoint = Me.ActiveRouteWpts(i)

                        Next

                        rtewpts.AddRange(Me.ActiveRouteWpts)
                        If Me.Route.Count > 0 Then
                            ' Trims the enroute list up to and including the first waypoint named
                            ' like the route's current end, so the junction is not repeated. E.g.
                            ' a SID ending at FIXA with enroute DEP, FIXA, FIXB leaves only FIXB.
                            ' With no match nothing is trimmed.
                            Dim qq = (From q In rtewpts Where q.Identifier = Me.Route.Last.Identifier Select q).FirstOrDefault
                            If qq IsNot Nothing Then
                                Dim idx = rtewpts.IndexOf(qq)
                                rtewpts.RemoveRange(0, idx + 1)
                            End If

                            If Me.ActiveSIDPlan IsNot Nothing Then
                                If Me.ActiveSIDPlan.ActiveWaypoints.Count > 0 Then
                                    ' With a non-empty SID already in Route, SID-owned entries in
                                    ' the enroute list would duplicate it.
                                    rtewpts.RemoveAll(Function(w As FPWpt) w.OwnerType = FPWptOwnerType.SID)
                                End If
                            End If
                        End If
                        Me.Route.AddRange(rtewpts)

                    End If

                    If Me.ActiveSTARPlan IsNot Nothing Then
                        ' An active STAR with no waypoints is initialized here so it can be merged
                        ' below.
                        If Me.ActiveSTARPlan.ActiveWaypoints.Count = 0 Then
                            Me.ActiveSTARPlan.Init(True)
                        End If
                    End If

                    Dim lst As FPWpt

                    If Me.ActiveSTARPlan IsNot Nothing Then
                        If Me.ActiveSTARPlan.ActiveWaypoints IsNot Nothing Then
                            If Me.ActiveSTARPlan.ActiveWaypoints.Count > 0 Then

                                Me.ActiveSTARPlan.ActiveWaypoints.RemoveAll(Function(w As FPWpt) w.Bypass = True)

                                If Me.Route.Count > 0 Then
                                    Dim starwpts As New List(Of FPWpt)
                                    starwpts.AddRange(Me.ActiveSTARPlan.ActiveWaypoints)

                                    If Me.ActiveRouteWpts.Count > 0 Then
                                        ' lst marks where the STAR takes over: the last enroute
                                        ' waypoint also in the STAR, or, with no enroute
                                        ' waypoints, the SID's last waypoint when it shares the
                                        ' STAR's first identifier. Route is cut from lst onward so
                                        ' the STAR's own copy replaces it.
                                        lst = (From q In Me.ActiveRouteWpts Where starwpts.Contains(q) Select q).LastOrDefault
                                    ElseIf Me.ActiveSIDPlan IsNot Nothing Then
                                        If Me.ActiveSIDPlan.ActiveWaypoints.Count > 0 Then
                                            If Me.ActiveSIDPlan.ActiveWaypoints.Last.Identifier = Me.ActiveSTARPlan.ActiveWaypoints.First.Identifier Then
                                                lst = Me.ActiveSIDPlan.ActiveWaypoints.Last
                                            End If
                                        End If
                                    End If

                                    If lst IsNot Nothing Then
                                        Dim idx = Me.Route.IndexOf(lst)

                                        If idx > -1 Then
                                            If idx < Me.Route.Count Then
                                                Me.Route.RemoveRange(idx, Me.Route.Count - idx)
                                            End If
                                        End If
                                    End If

                                    If Me.DestinationAirport IsNot Nothing Then
                                        If Me.ActiveRouteWpts.Count > 0 Then
                                            ' With enroute waypoints present, STAR-owned entries
                                            ' and entries carrying the destination ICAO code are
                                            ' taken out of Route before the STAR is appended.
                                            Me.Route.RemoveAll(Function(w As FPWpt) w.OwnerType = FPWptOwnerType.STAR)

                                            Dim destwpts = From q In Me.ActiveRouteWpts Where q.Identifier = Me.DestinationAirportICAOCode Select q
                                            Me.Route.RemoveAll(Function(w As FPWpt) destwpts.Contains(w))

                                        End If
                                    End If

                                    ' The STAR's first leg is measured from whatever now ends
                                    ' Route, using the destination's magnetic variation; the
                                    ' Position indexer taking another position supplies the
                                    ' TrackDistance value.
                                    Me.ActiveSTARPlan.ActiveWaypoints.First.Track = Geo.GetMagneticCourseDegrees(Me.Route.Last.Position, Me.ActiveSTARPlan.ActiveWaypoints.First.Position, Me.DestinationAirport.MagVar)
                                    Me.ActiveSTARPlan.ActiveWaypoints.First.TrackDistance = Me.Route.Last.Position(Me.ActiveSTARPlan.ActiveWaypoints.First.Position)
                                    Me.Route.AddRange(Me.ActiveSTARPlan.ActiveWaypoints)
                                End If
                            End If
                        End If
                    End If

                    If Me.ActiveApproachPlan IsNot Nothing Then
                        ' A vectored approach keeps its waypoints as they are; a visual
                        ' straight-in starts from Route's last waypoint, other types from no given
                        ' point.
                        If Not gApproachIsVectored Then
                            If Me.ActiveApproachPlan.Type <> ApproachType.VisualStraightIn Then
                                Me.ActiveApproachPlan.Init(Nothing, False)
                            Else
                                Me.ActiveApproachPlan.Init(Me.Route.Last, False)
                            End If
                        End If

                        ' If initialization yields no waypoints, the approach is built from the
                        ' destination airport instead.
                        If Me.ActiveApproachPlan.ActiveWaypoints Is Nothing OrElse Me.ActiveApproachPlan.ActiveWaypoints.Count = 0 Then
                            Me.ActiveApproachPlan.InitApproach(Me.DestinationAirport)
                        End If

                        If Me.ActiveApproachPlan.ActiveWaypoints IsNot Nothing AndAlso Me.ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                            Me.ActiveApproachPlan.ActiveWaypoints.RemoveAll(Function(w As FPWpt) w.Bypass = True)

                            If Me.ActiveApproachPlan.ActiveWaypoints.Count > 1 Then
                                ' VFR pattern and VFR overhead approaches skip the approach
                                ' calculation here; the call near the end of the build still runs
                                ' for every plan.
                                If Not {ApproachType.VFROverheadPattern, ApproachType.VFRPattern}.Contains(Me.ActiveApproachPlan.Type) Then
                                    CalcAPPRSpeedsAndAltitudesAndETE()
                                End If
                            End If

                            If Me.Route.Count > 0 Then
                                ' Finds the join point: the first APPR-owned waypoint already in
                                ' Route, else the approach's first non-APPR waypoint. Route is cut
                                ' from the last reference-identical occurrence, so the approach's
                                ' copy replaces everything from there on.
                                Dim waybefore = Me.Route.Where(Function(q) q.OwnerType = FPWptOwnerType.APPR).FirstOrDefault
                                If waybefore Is Nothing Then
                                    waybefore = Me.ActiveApproachPlan.ActiveWaypoints.Where(Function(q) q.OwnerType <> FPWptOwnerType.APPR).FirstOrDefault
                                End If

                                If waybefore IsNot Nothing Then
                                    Dim idx = Me.Route.FindLastIndex(Function(w As FPWpt) ReferenceEquals(w, waybefore))
                                    If idx > -1 Then
                                        If idx < Me.Route.Count Then
                                            Me.Route.RemoveRange(idx, Me.Route.Count - idx)
                                        End If
                                    End If
                                End If

                                ' Links and measures the approach's first leg from the route's
                                ' end, using the destination's magnetic variation.
                                Me.ActiveApproachPlan.ActiveWaypoints.First.PreviousWaypoint = Me.Route.Last
                                Me.Route.Last.SubsequentWaypoint = Me.ActiveApproachPlan.ActiveWaypoints.First

                                Me.ActiveApproachPlan.ActiveWaypoints.First.Track = Me.Route.Last.Position.BearingToMag(Me.ActiveApproachPlan.ActiveWaypoints.First.Position, Me.DestinationAirport.MagVar)
                                Me.ActiveApproachPlan.ActiveWaypoints.First.TrackDistance = Me.Route.Last.Position(Me.ActiveApproachPlan.ActiveWaypoints.First.Position)

                            End If

                            If Me.ActiveApproachPlan.ActiveWaypoints.Count > 1 Then
                                ' Recomputes each leg course along the final approach route from
                                ' the point before it; index 0 keeps its course since it has no
                                ' predecessor in that list.
                                For i = 1 To Me.ActiveApproachPlan.FinalApproachRoute.Count - 1
                                    Me.ActiveApproachPlan.FinalApproachRoute(i).Track = Geo.GetMagneticCourseDegrees(Me.ActiveApproachPlan.FinalApproachRoute(i - 1).Position, Me.ActiveApproachPlan.FinalApproachRoute(i).Position, Me.ActiveApproachPlan.Airport.MagVar)
                                Next
                            End If

                            Me.Route.AddRange(Me.ActiveApproachPlan.ActiveWaypoints)

                            ' The route's last point is renamed to the destination ICAO code when
                            ' the route has more than one waypoint and a code is set.
                            If Me.Route.Count > 1 Then
                                If Not String.IsNullOrEmpty(Me.DestinationAirportICAOCode) Then
                                    Me.Route.Last.Identifier = Me.DestinationAirportICAOCode
                                End If
                            End If
                        Else
                            ' With no approach waypoints, the destination airport closes the route
                            ' at the previous waypoint's target speed.
                            If Me.DestinationAirport IsNot Nothing Then
                                If Me.Route.Count > 0 Then
                                    Dim dw As New FPWpt(Me.DestinationAirport) With {.OwnerType = FPWptOwnerType.DestinationAirport, .TargetSpeed = Me.Route.Last.TargetSpeed}
                                    Me.Route.Add(dw)
                                End If
                            End If
                        End If
                    Else
                        If Me.DestinationAirport IsNot Nothing Then
                            If Me.Route.Count > 0 Then
                                Dim dw As New FPWpt(Me.DestinationAirport) With {.OwnerType = FPWptOwnerType.DestinationAirport, .TargetSpeed = Me.Route.Last.TargetSpeed}

                                With dw
                                    ' The magnetic course is the true bearing minus the
                                    ' destination's variation; e.g. true 090 with variation 5
                                    ' gives 085.
                                    Dim trk As Single = Me.Route.Last.Position.BearingToTrue(dw.Position)
                                    .Track = trk - Me.DestinationAirport.MagVar
                                    dw.TrackDistance = Me.Route.Last.Position.Item(dw.Position)
                                End With

                                Me.Route.Add(dw)
                            End If
                        End If
                    End If

                    If Me.Route.Count > 1 Then
                        If Me.ActiveSTARPlan IsNot Nothing Then
                            ' A STAR none of whose waypoints survived the merge moves to
                            ' InactiveSTARPlan and stops being active.
                            If Me.Route.FindIndex(Function(a As FPWpt) a.OwnerType = FPWptOwnerType.STAR) < 0 Then
                                Me.InactiveSTARPlan = Me.ActiveSTARPlan
                                Me.ActiveSTARPlan = Nothing
                            End If
                        End If

                        ' Links every neighbouring pair in Route's current order before the
                        ' great-circle and performance steps run.
                        For i = 1 To Me.Route.Count - 1
                            Me.Route(i).PreviousWaypoint = Me.Route(i - 1)
                            Me.Route(i - 1).SubsequentWaypoint = Me.Route(i)
                        Next

                        If Me.DestinationAirport IsNot Nothing Then
                            If Me.DepartureAirport IsNot Nothing Then
                                ' Airports more than 1500 NM apart get great-circle waypoints,
                                ' with a leg length of 350 when none is set.
                                If Geo.GetDistanceNM(Me.DestinationAirport.Position, Me.DepartureAirport.Position) > 1500 Then
                                    If Me.GCRLegDistance = 0 Then
                                        Me.GCRLegDistance = 350
                                    End If
                                    BuildGCRWayPoints()
                                End If
                            End If
                        End If

                        ' Performance steps need a cruise altitude, a planned ground speed and
                        ' both airports; step climb runs only for IFR plans.
                        If Me.CruiseAltitude > 0 Then
                            If Me.PlanGrndSpeed > 0 Then
                                If Me.DestinationAirport IsNot Nothing Then
                                    If Me.DepartureAirport IsNot Nothing Then

                                        If Me.Type = FlightPlanType.IFR Then
                                            CalcStepClimb()
                                        End If

                                        CalculateClimb()

                                        BuildFlightPlanDescentStack()

                                        If CalcTOD = True Then
                                            If gAcft IsNot Nothing Then
                                                If gAcft.OnGround = False Then
                                                    ' Top of descent uses the aircraft's current ground
                                                    ' speed in flight, and 0 on the ground or with no
                                                    ' aircraft.
                                                    CalculateTODDescent(gAcft.GSKts)
                                                Else
                                                    CalculateTODDescent(0)
                                                End If
                                            Else
                                                CalculateTODDescent(0)
                                            End If
                                        End If

                                    End If
                                End If
                            End If
                        End If

                        ' Relinks after the steps above so the chain matches Route's order as it
                        ' now stands.
                        For i = 1 To Me.Route.Count - 1
                            Me.Route(i).PreviousWaypoint = Me.Route(i - 1)
                            Me.Route(i - 1).SubsequentWaypoint = Me.Route(i)
                        Next
                    End If

                    ' Approach and STAR speeds and altitudes are recalculated on every build,
                    ' whatever the route's length.
                    CalcAPPRSpeedsAndAltitudesAndETE()

                    CalcSTARSpeedsAndAltitudes()

                    ' A final pass drops any bypassed waypoint still in Route, whichever segment
                    ' it came from.
                    Me.Route.RemoveAll(Function(q) q.Bypass = True)

                    ' Waypoints with exactly zero ETE are dropped before the totals are summed; the
                    ' route's first waypoint has no leg (so no ETE) and stays, and so does a waypoint
                    ' with no target speed yet (a plan without cruise speed), whose ETE is unknown.
                    Dim firstWpt As FPWpt = Me.Route.FirstOrDefault
                    Me.Route.RemoveAll(Function(w As FPWpt) w.TrackETE = TimeSpan.Zero AndAlso w.TargetSpeed > 0 AndAlso w IsNot firstWpt)

                    ' Totals come from the final Route and replace those from
                    ' BuildFlightPlanDescentStack; minutes are summed as doubles, so fractions are
                    ' kept.
                    Me.PlanETE = TimeSpan.FromMinutes(Me.Route.Sum(Function(r) r.TrackETE.TotalMinutes))

                    PlanDistance = Me.Route.Sum(Function(r) r.TrackDistance)

                    ' Each ordinary rebuild gets a fresh CloneID; builds during cloning keep the
                    ' existing one.
                    If Me.CloningFlightPlan = False AndAlso Me.CloneMode = False Then
                        CloneID = Guid.NewGuid
                    End If
                Catch ex As Exception
                    ' The failure is traced along with the exception text and not rethrown, so
                    ' callers see no error.
                    Trace.WriteLine(A.L(41644))
                    Trace.WriteLine(ex.ToString)
                Finally
                    gBuildingFPRoute = False
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives each waypoint after the first its leg distance and a target speed, then sums
    ''' PlanDistance and PlanETE; the first waypoint gets none of these. It relinks each pair as it
    ''' goes, so it relies only on Route's order.
    ''' </summary>
    Private Sub BuildFlightPlanDescentStack()
        Me.PlanDistance = 0
        Me.PlanETE = New TimeSpan
        For i = 1 To Me.Route.Count - 1
            Dim wp = Me.Route(i)
            wp.PreviousWaypoint = Me.Route(i - 1)
            Me.Route(i - 1).SubsequentWaypoint = wp
            ' A predecessor without a position leaves the leg distance and speed unchanged, though
            ' this waypoint's ETE is still added.
            If wp.PreviousWaypoint.Position IsNot Nothing Then
                wp.TrackDistance = wp.Position(wp.PreviousWaypoint.Position)
                Me.PlanDistance += wp.TrackDistance

                ' AndAlso binds tighter than OrElse, so this reads (below 10000 with a calculated
                ' speed) or the final waypoint. E.g. a calculated 280 at 8000 becomes 250; a final
                ' waypoint with speed 0 gets 250.
                If wp.TargetAltitude < 10000 AndAlso wp.TargetSpeedCalculated = True OrElse i = Me.Route.Count - 1 Then
                    If wp.TargetSpeed > 0 Then
                        wp.TargetSpeed = Math.Min(250, wp.TargetSpeed)
                    Else
                        wp.TargetSpeed = 250
                    End If
                Else
                    ' A waypoint at or above 10000 followed by one below gets CalcApproachSpeed
                    ' for that pair (Route(i) is wp). Other cases fly PlanGrndSpeed, including
                    ' waypoints below 10000 whose speed was not calculated.
                    If wp.TargetAltitude >= 10000 AndAlso i < Me.Route.Count - 1 Then
                        If Me.Route(i + 1).TargetAltitude < 10000 Then
                            wp.TargetSpeed = CalcApproachSpeed(Me.Route(i), Me.Route(i + 1))
                        Else
                            wp.TargetSpeed = PlanGrndSpeed
                        End If
                    Else
                        wp.TargetSpeed = PlanGrndSpeed
                    End If

                End If
            End If

            ' CalcETE runs for every waypoint after the first, positioned or not, and its TrackETE
            ' is accumulated into PlanETE.
            wp.CalcETE()
            Me.PlanETE = Me.PlanETE.Add(wp.TrackETE)
        Next

    End Sub

End Class
