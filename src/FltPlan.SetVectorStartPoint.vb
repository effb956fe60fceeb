' Decides where an IFR arrival leaves the filed route and starts either the published approach or
' radar vectors. The result is a waypoint plus a lead time in seconds ahead of it, stored in
' ApprStartWpt/ApprStartLeadSeconds or VectorStartWpt/VectorStartLeadSeconds. SetVectorStartPoint
' makes sure an approach plan is active, reinitialises it and rebuilds the route, then picks a
' start from STAR, route and approach geometry. Each lead time is a multiple of the time needed to
' fly gVectorLegDistance. It then derives ArrivalStartPoint with GetPointBeforeWpt, which walks
' backward along Route, sets ArrivalStartAltitude and sets the global gApproachIsVectored. The
' remaining members format the TOD distance and descent rate for display.
Imports System.Xml.Serialization
Imports HelperFunctions.Geomagnetism
Imports P2A2021.Geo

Partial Public Class FltPlan

    ''' <summary>
    ''' ForceVectors makes several branches prefer vectors, and at the end it guarantees a vector
    ''' start at the first final-approach fix when no other vector start was chosen.
    ''' </summary>
    Public Sub SetVectorStartPoint(Optional ByVal ForceVectors As Boolean = False)
        ' Both outputs are cleared first so values from an earlier call cannot survive, and a VFR
        ' plan returns with both left as Nothing.
        VectorStartWpt = Nothing
        ApprStartWpt = Nothing
        If Type = FlightPlanType.VFR Then
            Exit Sub
        End If
        If ActiveApproachPlan Is Nothing Then
            If DestinationAirport IsNot Nothing Then
                ' Arrival operations are set up lazily, once per airport, before the preferred
                ' approach is looked up for the IFR arrival runway and the last route waypoint.
                If Not DestinationAirport.AirportIFRArrivalOperationsSetupComplete Then
                    DestinationAirport.SetUpIFRArrivalOperations(Me, Nothing, False)
                End If
                ActiveApproachPlan = DestinationAirport.GetPreferredApproachPlan(DestinationAirport.IFRArrivalRunway.Name, Route.Last)
            ElseIf gAcft IsNot Nothing AndAlso Not gAcft.OnGround Then
                VectorStartWpt = New FPWpt With {
                    .Position = gAcft.Position,
                    .TargetAltitude = gAcft.IndicatedAltitudeMSL,
                    .Identifier = "Current Position"
                }
                VectorStartLeadSeconds = 1
                Exit Sub
            End If

        End If
        ' Reached with no plan when there is no destination and the aircraft is on the ground or
        ' absent, or when the preferred-approach lookup found nothing.
        If ActiveApproachPlan Is Nothing Then Exit Sub

        ' A visual straight-in is rebuilt from its own airport, type, transition and runway names,
        ' while other approach types go through Init.
        If ActiveApproachPlan.Type = ApproachType.VisualStraightIn Then
            ActiveApproachPlan.InitApproach(ActiveApproachPlan.Airport, ActiveApproachPlan.ApproachTypeName,
                                            ActiveApproachPlan.ApproachTransitionName, ActiveApproachPlan.RunwayName)
        Else
            ActiveApproachPlan.Init(Nothing, True)
        End If
        ' The route is rebuilt after the approach is initialised and before any waypoint geometry
        ' below is read.
        BuildFPRoute(True)

        ' Ground speed is capped at 230 for lead-time maths. For example, a 300 ground speed and a
        ' gVectorLegDistance of 10 give 10 / 230 * 3600 ≈ 156.5 s for timeToLead.
        Dim apprSpeed = Math.Min(PlanGrndSpeed, 230)
        Dim timeToLead As Double = gVectorLegDistance / apprSpeed * 3600

        If ActiveApproachPlan Is Nothing Then ActiveApproachPlan = RecommendedApproachPlan(DestinationAirport.ArrivalRunwayName)
        ' This branch runs only when the STAR shares a waypoint identifier with the final approach
        ' route, meaning the STAR feeds the final approach directly.
        If ActiveSTARPlan IsNot Nothing AndAlso ActiveSTARPlan.ActiveWaypoints.Any(Function(w) ActiveApproachPlan.FinalApproachRoute.Any(Function(r) r.Identifier = w.Identifier)) Then

            ' Find returns the first match in STAR order, not necessarily the last STAR waypoint.
            Dim lastApprSTARWpt = ActiveSTARPlan.ActiveWaypoints.Find(Function(w) ActiveApproachPlan.FinalApproachRoute.Any(Function(r) r.Identifier = w.Identifier))
            If ActiveApproachPlan.ApproachTransition Is Nothing Then
                ' This is the turn needed from the STAR's track at that waypoint onto the final
                ' approach course, taken from the second final-approach waypoint.
                Dim strDist As Double = Math.Abs(GetTurnToCourseDegrees(lastApprSTARWpt.Track, ActiveApproachPlan.FinalApproachRoute(1).Track))
                If strDist >= 90 Then
                    ' The lateral distance of the STAR waypoint from the line through the first
                    ' two approach waypoints decides whether there is room for vectors, with 0.8
                    ' vector legs as the limit.
                    Dim offset = Math.Abs(GetDistanceOffCourseNM(ActiveApproachPlan.ActiveWaypoints(0).Position, ActiveApproachPlan.ActiveWaypoints(1).Position, lastApprSTARWpt.Position))
                    If offset > gVectorLegDistance * 0.8 Then
                        VectorStartWpt = lastApprSTARWpt
                        ' The lead is half the leg's ETE, capped at timeToLead. For example, an
                        ' ETE of 200 s with timeToLead 156.5 gives 100 s; a zero ETE falls back to
                        ' the smaller of 30 s and timeToLead.
                        If lastApprSTARWpt.TrackETE.TotalSeconds > 0 Then
                            VectorStartLeadSeconds = Math.Min(timeToLead, lastApprSTARWpt.TrackETE.TotalSeconds / 2)
                        Else
                            VectorStartLeadSeconds = Math.Min(30, timeToLead)
                        End If
                    ElseIf lastApprSTARWpt.Identifier.ToLower.Contains("courtesy arr") Then
                        VectorStartWpt = lastApprSTARWpt.PreviousWaypoint
                        VectorStartLeadSeconds = 10
                    Else
                        ApprStartWpt = lastApprSTARWpt
                        ApprStartLeadSeconds = timeToLead * 2
                    End If
                ElseIf Math.Abs(ActiveApproachPlan(lastApprSTARWpt.Position)) < 100 Then
                    ApprStartLeadSeconds = timeToLead
                    ApprStartWpt = lastApprSTARWpt
                ElseIf Math.Abs(ActiveApproachPlan(lastApprSTARWpt.Position)) > 130 Then
                    VectorStartWpt = lastApprSTARWpt
                    VectorStartLeadSeconds = timeToLead * 4.5
                Else
                    VectorStartWpt = lastApprSTARWpt
                    VectorStartLeadSeconds = timeToLead * 2.5
                End If
            Else
                ' With a transition, the approach starts at its first waypoint if the STAR touches
                ' any approach waypoint; otherwise it starts at the shared STAR waypoint.
                ApprStartLeadSeconds = timeToLead
                If ActiveSTARPlan.ActiveWaypoints.Any(Function(w) ActiveApproachPlan.ActiveWaypoints.Any(Function(w2) w.Identifier = w2.Identifier)) Then
                    ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                Else
                    ApprStartWpt = lastApprSTARWpt
                End If
            End If
        End If
        ' Only reached when the STAR branch above did not run, because there is no STAR or the
        ' STAR never meets the final approach route.
        If ApprStartWpt Is Nothing AndAlso VectorStartWpt Is Nothing Then

            ' The magnitude of the plan's indexed value for this flight plan drives the 70 and 120
            ' thresholds below.
            Dim approachIntercept = Math.Abs(ActiveApproachPlan(Me))

            Dim lastRouteWpt As FPWpt
            ' The route exit point is chosen in priority order: SUCED in the approach, the first
            ' transition waypoint when there is no STAR, the first approach waypoint for a long
            ' approach that turns, the last STAR waypoint, the last enroute waypoint, the last SID
            ' waypoint, and finally the departure airport.
            If ActiveApproachPlan.ActiveWaypoints.Any(Function(w As FPWpt) w.Identifier = "SUCED") Then
                lastRouteWpt = ActiveApproachPlan.ActiveWaypoints.Find(Function(w) w.Identifier = "SUCED")
            ElseIf ActiveApproachPlan.ApproachTransition IsNot Nothing AndAlso ActiveSTARPlan Is Nothing Then
                lastRouteWpt = ActiveApproachPlan.ApproachTransition.ActiveWaypoints.FirstOrDefault()
            ElseIf ActiveSTARPlan Is Nothing AndAlso ActiveApproachPlan.ActiveWaypoints.Count > 3 AndAlso
                            ActiveApproachPlan.ActiveWaypoints(1).Track <> ActiveApproachPlan.ActiveWaypoints.Last.Track Then
                lastRouteWpt = ActiveApproachPlan.ActiveWaypoints.First()
            ElseIf ActiveSTARPlan IsNot Nothing Then
                lastRouteWpt = ActiveSTARPlan.ActiveWaypoints.LastOrDefault()
            Else
                If ActiveRouteWpts.Count > 0 Then
                    lastRouteWpt = ActiveRouteWpts.LastOrDefault()
                ElseIf ActiveSIDPlan IsNot Nothing Then
                    lastRouteWpt = ActiveSIDPlan.ActiveWaypoints.LastOrDefault()
                Else
                    lastRouteWpt = New FPWpt(DepartureAirport)
                End If
            End If

            ' If the exit point is itself the first final-approach fix, the geometry must be
            ' measured from a waypoint before it. Each branch steps back by a different means, and
            ' the single-waypoint transition case instead drops the transition.
            If lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier AndAlso lastRouteWpt.PreviousWaypoint IsNot Nothing Then
                lastRouteWpt = lastRouteWpt.PreviousWaypoint
            ElseIf lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier AndAlso ActiveSTARPlan Is Nothing AndAlso ActiveApproachPlan.ApproachTransition IsNot Nothing AndAlso ActiveApproachPlan.ApproachTransition.ActiveWaypoints.Count > 1 Then
                lastRouteWpt = ActiveApproachPlan.ApproachTransition.ActiveWaypoints(ActiveApproachPlan.ApproachTransition.ActiveWaypoints.Count - 2)
            ElseIf lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier AndAlso ActiveSTARPlan Is Nothing AndAlso ActiveApproachPlan.ApproachTransition IsNot Nothing AndAlso ActiveApproachPlan.ApproachTransition.ActiveWaypoints.Count <= 1 Then
                ActiveApproachPlan.ApproachTransition = Nothing
            ElseIf lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier AndAlso ActiveApproachPlan.ActiveWaypoints.Count > 0 AndAlso
            ActiveApproachPlan.ActiveWaypoints(1).Track <> ActiveApproachPlan.ActiveWaypoints.Last.Track Then
                lastRouteWpt = ActiveApproachPlan.ActiveWaypoints(0)
            ElseIf lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier AndAlso ActiveSTARPlan IsNot Nothing Then
                lastRouteWpt = ActiveSTARPlan.ActiveWaypoints(ActiveSTARPlan.ActiveWaypoints.Count - 2)
            ElseIf lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier AndAlso ActiveRouteWpts.Count > 1 Then
                lastRouteWpt = ActiveRouteWpts(ActiveRouteWpts.Count - 2)
            ElseIf lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier AndAlso ActiveSIDPlan IsNot Nothing Then
                lastRouteWpt = ActiveSIDPlan.ActiveWaypoints(ActiveSIDPlan.ActiveWaypoints.Count - 2)
            ElseIf lastRouteWpt.Identifier = ActiveApproachPlan.FinalApproachRoute.First.Identifier Then
                lastRouteWpt = New FPWpt(DepartureAirport)
            End If
            ' Zero-length legs are skipped backward so that the Track used below belongs to a real
            ' leg; the walk stops at the first waypoint with no predecessor.
            While lastRouteWpt IsNot Nothing AndAlso lastRouteWpt.TrackDistance = 0 AndAlso lastRouteWpt.PreviousWaypoint IsNot Nothing
                lastRouteWpt = lastRouteWpt.PreviousWaypoint
            End While

            ' lastAccessWpt starts equal to lastRouteWpt, may be moved further back in the no-STAR
            ' vector branch, and is used for the destination-distance check in the direct-approach
            ' branch.
            Dim lastAccessWpt = lastRouteWpt

            If ActiveApproachPlan.ApproachTransition IsNot Nothing Then
                If ActiveApproachPlan.ActiveWaypoints.Any(Function(w) w.Identifier = "SUCED") Then
                    Dim wpt = ActiveApproachPlan.ActiveWaypoints.Find(Function(w) w.Identifier = "SUCED")
                    ' This is the magnetic bearing from SUCED to the first final fix, truncated to
                    ' whole degrees because it is stored as an Integer.
                    Dim bearingToFinalApprFix As Integer = wpt.Position.BearingToMag(ActiveApproachPlan.FinalApproachRoute.First.Position, ActiveApproachPlan.Airport.MagVar)
                    Dim strDist As Double = Math.Abs(GetTurnToCourseDegrees(wpt.Track, bearingToFinalApprFix))
                    If strDist >= 90 Then
                        Dim offset = Math.Abs(GetDistanceOffCourseNM(ActiveApproachPlan.FinalApproachRoute(0).Position, ActiveApproachPlan.FinalApproachRoute(1).Position, wpt.Position))
                        ' In every SUCED case both an approach start and a vector start are set,
                        ' so the approach is not treated as vectored. Only the vector lead
                        ' changes: 3× when SUCED lies more than two legs off the final course, 2×
                        ' otherwise, 1× for a small indexed value, and 2.5× in the remaining case.
                        If offset > gVectorLegDistance * 2 Then
                            ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                            ApprStartLeadSeconds = timeToLead * 2
                            VectorStartWpt = wpt
                            VectorStartLeadSeconds = timeToLead * 3
                        Else
                            ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                            ApprStartLeadSeconds = timeToLead * 2
                            VectorStartWpt = wpt
                            VectorStartLeadSeconds = timeToLead * 2
                        End If
                    ElseIf Math.Abs(ActiveApproachPlan(wpt.Position)) < 100 Then
                        VectorStartLeadSeconds = timeToLead
                        VectorStartWpt = wpt
                        ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                        ApprStartLeadSeconds = timeToLead * 2
                    Else
                        ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                        ApprStartLeadSeconds = timeToLead * 2
                        VectorStartWpt = wpt
                        VectorStartLeadSeconds = timeToLead * 2.5
                    End If
                ElseIf ActiveApproachPlan.ApproachTransition.ActiveWaypoints.First.Identifier = lastRouteWpt.Identifier Then
                    ApprStartLeadSeconds = 2 * timeToLead
                    ApprStartWpt = lastRouteWpt
                Else
                    If approachIntercept > 120 AndAlso Not ActiveApproachPlan.ActiveWaypoints.Any(Function(w) w.Identifier = "SUCED") Then
                        Dim distOffCourse = Math.Abs(GetDistanceOffCourseNM(ActiveApproachPlan.ActiveWaypoints(0).Position, ActiveApproachPlan.ActiveWaypoints(1).Position, lastRouteWpt.Position))
                        ' The route end lies more than two vector legs off the approach's first
                        ' leg, so vectors are added ahead of the approach; otherwise the approach
                        ' alone starts with a 2.5× lead.
                        If distOffCourse > 2 * gVectorLegDistance Then
                            VectorStartWpt = lastRouteWpt
                            VectorStartLeadSeconds = timeToLead * 2.5
                            ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                            ApprStartLeadSeconds = timeToLead * 2
                        Else
                            ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                            ApprStartLeadSeconds = timeToLead * 2.5
                        End If
                    ElseIf Not ForceVectors AndAlso Not (approachIntercept > 70 AndAlso
                        ActiveApproachPlan.ApproachTransition Is Nothing AndAlso Not ActiveApproachPlan.ActiveWaypoints.Any(Function(w) w.Identifier = "SUCED")) Then
                        ApprStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                        ApprStartLeadSeconds = timeToLead * 1.5
                    Else
                        VectorStartLeadSeconds = timeToLead * 3
                        VectorStartWpt = lastRouteWpt
                    End If
                End If
            ElseIf ForceVectors OrElse approachIntercept > 70 OrElse ActiveApproachPlan.Type = ApproachType.VisualStraightIn Then
                If ActiveSTARPlan IsNot Nothing Then
                    If approachIntercept > 120 Then
                        Dim distOffCourse = Math.Abs(GetDistanceOffCourseNM(ActiveApproachPlan.ActiveWaypoints(0).Position, ActiveApproachPlan.ActiveWaypoints(1).Position, lastRouteWpt.Position))
                        If distOffCourse > 2 * gVectorLegDistance Then
                            VectorStartWpt = lastRouteWpt
                            VectorStartLeadSeconds = timeToLead * 2.5
                        ElseIf Math.Abs(GetTurnToCourseDegrees(lastRouteWpt.Track, ActiveApproachPlan.ActiveWaypoints(0).Track)) < 90 Then
                            VectorStartWpt = lastRouteWpt
                            VectorStartLeadSeconds = timeToLead * 2.5
                        Else
                            ApprStartWpt = lastRouteWpt
                            ApprStartLeadSeconds = timeToLead * 2.5
                        End If
                    Else
                        VectorStartWpt = lastRouteWpt
                        VectorStartLeadSeconds = timeToLead * 2.5
                    End If
                    ' If the STAR end is closer to the destination than to the first final fix,
                    ' vectors move to that fix, with extra lead for twice the final route length.
                    ' For example, a 5 NM final at 230 adds 10 / 230 * 3600 ≈ 156.5 s.
                    If lastRouteWpt.Position(DestinationAirport.Position) < lastRouteWpt(ActiveApproachPlan.FinalApproachRoute.First.Position) Then
                        Dim routeDist = ActiveApproachPlan.FinalApproachRoute.First.Position(ActiveApproachPlan.FinalApproachRoute.Last.Position) * 2
                        VectorStartLeadSeconds = timeToLead * 2.5 + routeDist / apprSpeed * 3600
                        VectorStartWpt = ActiveApproachPlan.FinalApproachRoute.First
                    End If
                Else
                    ' When the route end is farther from the departure airport than the end of the
                    ' final approach, lastAccessWpt walks back to the first waypoint that is not
                    ' farther. Vectors then start at the first final fix with a 2× lead plus the
                    ' time for twice the final route length.
                    If DepartureAirport(lastRouteWpt.Position) > DepartureAirport(ActiveApproachPlan.FinalApproachRoute.Last.Position) Then
                        lastAccessWpt = lastRouteWpt
                        While lastAccessWpt.PreviousWaypoint IsNot Nothing AndAlso DepartureAirport(lastAccessWpt.Position) > DepartureAirport(ActiveApproachPlan.FinalApproachRoute.Last.Position)
                            lastAccessWpt = lastAccessWpt.PreviousWaypoint
                        End While
                        Dim routeDist = ActiveApproachPlan.FinalApproachRoute.First.Position(ActiveApproachPlan.FinalApproachRoute.Last.Position) * 2
                        VectorStartLeadSeconds = timeToLead * 2 + routeDist / apprSpeed * 3600
                        VectorStartWpt = ActiveApproachPlan.FinalApproachRoute.First
                    ElseIf lastRouteWpt.Position(ActiveApproachPlan.ActiveWaypoints.First.Position) > 25 Then
                        If ActiveApproachPlan.Type = ApproachType.VisualStraightIn Then
                            VectorStartWpt = ActiveApproachPlan.ActiveWaypoints.Find(Function(w) w.Type = FPWaypointType.MissedApproachStep)
                        Else
                            VectorStartWpt = ActiveApproachPlan.ActiveWaypoints.First
                        End If
                        VectorStartLeadSeconds = timeToLead * 4
                    Else
                        VectorStartWpt = lastRouteWpt
                        VectorStartLeadSeconds = timeToLead * 2.5
                    End If
                End If
            Else
                ' The approach is entered directly with a 1.2× lead, which doubles to 2.4× when
                ' lastAccessWpt is closer to the destination than to the approach start.
                ApprStartLeadSeconds = timeToLead * 1.2
                If ActiveSTARPlan IsNot Nothing Then
                    ApprStartWpt = ActiveSTARPlan.ActiveWaypoints.Last
                Else
                    ApprStartWpt = ActiveApproachPlan.FinalApproachRoute.First
                End If
                If lastAccessWpt(DestinationAirport.Position) < lastAccessWpt(ApprStartWpt.Position) Then
                    ApprStartLeadSeconds *= 2
                End If
            End If
        End If
        ' The ForceVectors guarantee: any approach start is discarded so the result counts as
        ' vectored.
        If ForceVectors AndAlso VectorStartWpt Is Nothing Then
            ApprStartWpt = Nothing
            ApprStartLeadSeconds = 0
            VectorStartLeadSeconds = timeToLead * 3
            VectorStartWpt = ActiveApproachPlan.FinalApproachRoute.First
        End If
        If ApprStartWpt IsNot Nothing Then
            ArrivalStartAltitude = ApprStartWpt.TargetAltitude
            If VectorStartWpt IsNot Nothing Then
                ' When both starts exist, ArrivalStartPoint lies VectorStartLeadSeconds of flying
                ' before ApprStartWpt. For example, 313 s at 230 is 313 * 230 / 3600 ≈ 20 along
                ' the route.
                ArrivalStartPoint = GetPointBeforeWpt(ApprStartWpt, VectorStartLeadSeconds * apprSpeed / 3600)
            End If
        Else
            ' For the vectored case, SetUpVectoredApproach is run on the Clone result, and only
            ' when no minimum vector altitude is set yet; that minimum becomes
            ' ArrivalStartAltitude.
            Dim tempPlan As ApproachPlan = ActiveApproachPlan.Clone
            ArrivalStartPoint = GetPointBeforeWpt(VectorStartWpt, VectorStartLeadSeconds * apprSpeed / 3600)
            If tempPlan.MinVectorStartAltitude = 0 Then
                tempPlan.SetUpVectoredApproach(ArrivalStartPoint, VectorStartWpt.Track, Me)
            End If
            ArrivalStartAltitude = tempPlan.MinVectorStartAltitude
        End If

        ' The approach counts as vectored only when a vector start exists and no approach start
        ' was chosen.
        gApproachIsVectored = (ApprStartWpt Is Nothing AndAlso VectorStartWpt IsNot Nothing)
        If gApproachIsVectored Then
            Trace.WriteLine("Vector start lead seconds: " & VectorStartLeadSeconds & " start pt: " & VectorStartWpt.Identifier)
            ' A top-of-descent point is replaced by its next waypoint, and the lead is extended by
            ' the time to fly between them at PlanGrndSpeed rather than the capped speed; with no
            ' next waypoint the TOD point is kept.
            If VectorStartWpt.Type = FPWaypointType.TOD Then
                If VectorStartWpt.SubsequentWaypoint Is Nothing Then
                    Exit Sub
                Else
                    VectorStartLeadSeconds += VectorStartWpt.Position(VectorStartWpt.SubsequentWaypoint.Position) / PlanGrndSpeed * 3600
                    VectorStartWpt = VectorStartWpt.SubsequentWaypoint
                    Exit Sub
                End If
            End If
        Else
            Trace.WriteLine("Appr start lead seconds: " & ApprStartLeadSeconds & " start pt: " & ApprStartWpt.Identifier)
            ' Likewise, an approach start at TOD moves to the next waypoint, adding that
            ' waypoint's leg ETE to the lead.
            If ApprStartWpt.Type = FPWaypointType.TOD Then
                If ApprStartWpt.SubsequentWaypoint IsNot Nothing Then
                    ApprStartLeadSeconds += ApprStartWpt.SubsequentWaypoint.TrackETE.TotalSeconds
                    ApprStartWpt = ApprStartWpt.SubsequentWaypoint
                End If
            End If
            If VectorStartWpt IsNot Nothing Then
                Trace.WriteLine("Vector start lead seconds: " & VectorStartLeadSeconds & " start pt: " & VectorStartWpt.Identifier)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set by SetVectorStartPoint only when a vector start exists; otherwise it keeps its earlier
    ''' value.
    ''' </summary>
    Public Property ArrivalStartPoint As GeoPoint
    Public Property ArrivalStartAltitude As Integer

    ''' <summary>
    ''' The method walks backward from startWpt through Route, subtracting each waypoint's
    ''' TrackDistance from dist until a leg is longer than what remains. It returns (0,0) when
    ''' startWpt is not in Route, and Route(0).Position when dist exceeds the whole route.
    ''' </summary>
    Public Function GetPointBeforeWpt(startWpt As FPWpt, dist As Double) As GeoPoint
        Dim ll As GeoPoint = New GeoPoint(0, 0)
        Dim routeIdx = Route.IndexOf(startWpt)
        If routeIdx < 0 Then
            Return ll
        Else
            ' For example, if startWpt has a TrackDistance of 8, its predecessor 6, and dist is
            ' 10, the walk leaves 2 at the predecessor and the point lies 2 back from it. A leg
            ' exactly equal to the remaining distance is consumed, so the walk moves one waypoint
            ' further.
            While routeIdx >= 0 AndAlso Route(routeIdx).TrackDistance <= dist
                dist -= Route(routeIdx).TrackDistance
                routeIdx -= 1
            End While
            If routeIdx >= 0 Then
                ' The reciprocal of the track plus MagVar, wrapped to 0–359, gives the backward
                ' bearing. For example, track 270 with MagVar 10 gives 460 Mod 360 = 100.
                ll = GetLatLonOfRadialDistanceNM(Route(routeIdx).Position, (Route(routeIdx).Track + 180 + Route(routeIdx).MagVar) Mod 360, dist)
                Return ll
            Else
                Return Route(0).Position
            End If
        End If
    End Function

    Public ReadOnly Property FormatedTODDistance
        Get
            ' A zero or negative distance shows as "?" instead of a number.
            If _TODDistance > 0 Then
                Return Format(TODDistance, "0.0") & " nm"
            Else
                Return "?"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Excluded from XML serialization, so it is not saved with the plan.
    ''' </summary>
    <XmlIgnore()> Public Property TODDistance As Single

        Get
            Return _TODDistance
        End Get
        Set(value As Single)
            _TODDistance = value
        End Set

    End Property

    Private _TODDistance As Single

    Public ReadOnly Property FormatedDescentRate()
        Get
            ' A rate that is not positive displays as "?".
            If _DescentRate > 0 Then
                Return Format(_DescentRate, "0") & " fpm"
            Else
                Return "?"
            End If
        End Get
    End Property

    Private _DescentRate As Integer

End Class
