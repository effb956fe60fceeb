' Chooses an arrival procedure (STAR) for a runway and the transition at which to join it, judged
' from a reference point in the flight plan. getSTARPlan takes getRecommendedSTAR's choice. For CF
' or CT segment types it ranks that STAR's transition legs against GetLastWaypoint's result and
' passes the lowest-ranked leg to CreateSTARPlan. GetRecommendedSTARWithNearestTransition instead
' ranks whole STARs by their transition waypoint's Position value from a given point.
Imports GMap.NET
Partial Public Class Airport

    Private Function getSTARPlan(RWY As String, fp As FltPlan) As Object
        Dim m = getRecommendedSTAR(RWY, fp)
        If Not m Is Nothing Then
            If m.STARSegmentType = STARSegmentType.CF OrElse m.STARSegmentType = STARSegmentType.CT Then
                Dim DataBuidl As List(Of TERP_Leg) = STARTransitionTERP_Legs(m.Name, RWY)
                ' An empty leg list falls through to the STAR's own transition waypoint name,
                ' which is also used for every other segment type.
                If DataBuidl.Count > 0 Then
                    Dim PositionAtStart As FPWpt = GetLastWaypoint(fp)
                    Dim t1 = From l In DataBuidl
                             Order By l.Position(PositionAtStart)
                             Select l
                    ' FirstOrDefault always yields the leg with the smallest Position value,
                    ' because the list holds at least one leg.
                    Dim BestTerpLeg As TERP_Leg = t1.FirstOrDefault
                    Return CreateSTARPlan(RWY, m.Name, BestTerpLeg.Identifier)

                End If
            End If
            Return CreateSTARPlan(RWY, m.Name, m.TransitionWptName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the STAR with the nearest Transition to the provided geopoint
    ''' </summary>
    Public Function GetRecommendedSTARWithNearestTransition(ByVal RWYName As String,
                                                            ByVal Pos As GeoPoint) As STAR


        Dim s As STAR = Nothing

        Dim e = (From st In STARs
                 Where String.IsNullOrEmpty(st.RunwayName) OrElse st.RunwayName = RWYName
                 Select st.RunwayName).ToList.Distinct

        Dim sta = (From st In STARs
                   Where String.IsNullOrEmpty(st.RunwayName) OrElse st.RunwayName = RWYName
                   Select st).ToList


        ' Because the comparison is strict, a tie keeps the STAR that appears first in STARs.
        Dim entryPos As Single = Single.MaxValue

        For Each k As STAR In sta
            If k.TransitionWaypoint.Position(Pos) < entryPos Then
                If String.IsNullOrEmpty(k.RunwayName) OrElse k.RunwayName = RWYName Then
                    entryPos = k.TransitionWaypoint.Position(Pos)
                    s = k
                End If
            End If
        Next

        ' Returns Nothing when no STAR has an empty runway name or one matching RWYName.
        Return s

    End Function

    ''' <summary>
    ''' Returns the last waypoint in either the FMS, The SID Plan or the route used for the 
    ''' origin waypoint
    ''' </summary>
    Private Function GetLastWaypoint(fp As FltPlan) As FPWpt
        Dim startPositionWpt As FPWpt = Nothing
        Dim wpts As New List(Of FPWpt)
        wpts.AddRange(fp.ActiveRouteWpts)
        ' Drops waypoints flagged PBD or Runway, and those flagged DCT unless the type is exactly
        ' Airway.
        wpts.RemoveAll(Function(x) (x.PointType And FPWptType.PBD) OrElse
                       (Not x.PointType = FPWptType.Airway) AndAlso (x.PointType And FPWptType.DCT) OrElse
                       (x.PointType And FPWptType.Runway))
        If wpts.Count > 0 Then
            startPositionWpt = wpts.Last
        End If

        ' With no usable route waypoint, the last active SID waypoint is used.
        If startPositionWpt Is Nothing Then
            'Airway based Route
            Dim sid As SIDPlan = fp.ActiveSIDPlan
            If Not sid Is Nothing Then
                If sid.ActiveWaypoints.Count > 0 Then
                    startPositionWpt = sid.ActiveWaypoints.Last
                End If
            End If

        End If

        ' The first route waypoint is the last resort, so the result is Nothing only when all
        ' three sources are empty.
        If startPositionWpt Is Nothing Then
            If fp.Route.Count > 0 Then
                startPositionWpt = fp.Route.First
            End If
        End If
        Return startPositionWpt

    End Function

End Class
