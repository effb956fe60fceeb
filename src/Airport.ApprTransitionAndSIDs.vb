Imports System.Device.Location
Imports System.Speech.Synthesis
Imports System.Xml.Serialization
Imports Geo = P2A2021.Geodesy
Imports Equin.ApplicationFramework
Imports System.Net.Http
Imports GMap.NET
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel.DataAnnotations
Partial Public Class Airport

    Private c_RecommendedSTARPlan As STARPlan

    ''' <summary>
    ''' Picks an approach transition to join from the last route waypoint and stores it in
    ''' Appr.ActiveAPPRTransition. Returns Nothing when either argument is Nothing or no transition
    ''' fits.
    ''' </summary>
    Public Function AddRecommendedApprTransition(ByRef Appr As FINALApproach, LastRouteWpt As FPWpt) As APPRTransition
        If Appr Is Nothing OrElse LastRouteWpt Is Nothing Then Return Nothing
        Dim FoundTrans As Boolean = False
        If RecommendedSTARPlan IsNot Nothing Then
            ' If the recommended STAR plan ends in a manual termination, no transition is chosen.
            ' Control jumps to the final check with none set, so Nothing is returned.
            If RecommendedSTARPlan.ActiveWaypoints.Last.ManualTermination Then
                'if the RecStar plan created a manually terminated SID plan, stop
                Appr.ActiveAPPRTransition = Nothing
                GoTo ProcessTransitions
            End If
        End If
        If Appr.Transitions.Count > 1 Then
            'Common Airways procedures
            Dim NamedFoundTransList = (From item In Appr.Transitions Where item.Named).ToList
            If NamedFoundTransList Is Nothing OrElse NamedFoundTransList.Count = 0 Then
                'no named transitions connected to the terminal waypoint, look for a Random Connection  
                If RecommendedSTARPlan IsNot Nothing Then
                    Dim RandomFoundTransList = (From item In Appr.Transitions Where item.Random).ToList
                    If RandomFoundTransList.Count > 0 Then
                        'random departure procedure found
                        Appr.ActiveAPPRTransition = RandomFoundTransList.FirstOrDefault
                        ' The STAR plan is cleared once a random transition is taken.
                        c_RecommendedSTARPlan = Nothing 'since we could not match the Departure Procedure transition to an enroute leg, Null out the STARPlan
                        FoundTrans = True
                    End If
                End If
                If Appr.ActiveAPPRTransition Is Nothing Then
                    'random transition not found, so...
                    If LastRouteWpt IsNot Nothing Then
                        If LastRouteWpt.Position IsNot Nothing Then
                            If Not LastRouteWpt.Position.IsEmpty Then
                                'go thru transitions until returned list is empty and choose one closest to the last route waypoint
                                Appr.ActiveAPPRTransition = (From item In Appr.Transitions Order By item.TotalDistance(LastRouteWpt.Position)).FirstOrDefault
                                ' Without an enroute fix on the chosen transition, the second
                                ' comparison is skipped.
                                If Not Appr.ActiveAPPRTransition.ActiveWaypoints.Any(Function(x) x.IsEnrouteFix = True) Then GoTo ProcessTransitions 'not a common route, skip the next section
                                Dim nearestWpt As APPRTransition = (From item In Appr.Transitions Order By item.TotalDistance(LastRouteWpt.Position)).FirstOrDefault
                                If nearestWpt.TotalDistance < Appr.ActiveAPPRTransition.TotalDistance Then
                                    'check if there is a new closest transition to the last route wpt, by nm 
                                    Appr.ActiveAPPRTransition = nearestWpt
                                End If
                                GoTo ProcessTransitions
                            End If
                        End If
                    End If
                    ' Without a usable last route position, fall back to the transition that is
                    ' shortest overall.
                    Appr.ActiveAPPRTransition = (From item In Appr.Transitions Order By item.TotalDistance).FirstOrDefault 'set as route closest transition from a list of transitions, by nm
                End If
            ElseIf NamedFoundTransList.Count > 1 Then
                'more than 1 transition found
                If LastRouteWpt IsNot Nothing Then
                    If LastRouteWpt.Position IsNot Nothing AndAlso Not LastRouteWpt.Position.IsEmpty Then
                        Appr.ActiveAPPRTransition = (From item In NamedFoundTransList Order By item.TotalDistance(LastRouteWpt.Position)).FirstOrDefault 'set as route closest transition
                        GoTo ProcessTransitions
                    End If
                End If
                Appr.ActiveAPPRTransition = (From item In NamedFoundTransList Order By item.TotalDistance).FirstOrDefault 'set as route closest transition
            Else
                'only 1 transition found
                Appr.ActiveAPPRTransition = NamedFoundTransList.FirstOrDefault
            End If
        ElseIf Appr.Transitions.Count = 1 Then
            ' With a single transition, it is used outright when its first leg is the last route
            ' waypoint. Otherwise it is kept only when joining the approach from the route needs a
            ' turn of more than 90 degrees. For example, a route course of 090 against a first
            ' approach segment of 270 keeps it, while 090 against 120 drops it.
            If Appr.Transitions.First.TERP_Legs.First.Identifier = LastRouteWpt.Identifier Then
                Appr.ActiveAPPRTransition = Appr.Transitions.First
            Else
                Dim RtCrs = Geo.GetTrueCourseDegrees(LastRouteWpt.Position, Appr.ActiveApproachRoute.First.Position)
                ' This needs at least two points in ActiveApproachRoute.
                Dim ApprCrs = Geo.GetTrueCourseDegrees(Appr.ActiveApproachRoute.First.Position, Appr.ActiveApproachRoute(1).Position)
                If Math.Abs(Geo.TurnToBearingDegrees(RtCrs, ApprCrs)) > 90 Then
                    Appr.ActiveAPPRTransition = Appr.Transitions.First
                Else
                    Appr.ActiveAPPRTransition = Nothing
                End If
            End If
        ElseIf Appr.Transitions.Count = 0 Then
            Appr.ActiveAPPRTransition = Nothing
        End If
ProcessTransitions:
        ' A random transition set above skips this distance check.
        If Not FoundTrans Then
            If Appr.ActiveAPPRTransition IsNot Nothing AndAlso LastRouteWpt IsNot Nothing Then
                If Appr.ActiveAPPRTransition.TERP_Legs.First.Position IsNot Nothing Then
                    If Appr.InitialFix IsNot Nothing AndAlso Appr.InitialFix.Position IsNot Nothing Then
                        ' Drop the transition when its first leg lies farther from the last route
                        ' waypoint than the approach's initial fix. The approach is then joined at
                        ' the initial fix.
                        If LastRouteWpt.Position(Appr.ActiveAPPRTransition.TERP_Legs.First.Position) > LastRouteWpt.Position(Appr.InitialFix.Position) Then
                            Appr.ActiveAPPRTransition = Nothing
                        End If
                    End If
                End If
            End If
        End If
        Return Appr.ActiveAPPRTransition
    End Function

#Region "SIDs"

    Private c_RecommendedSIDPlan As SIDPlan
    Public ReadOnly Property RecommendedSIDPlan As SIDPlan
        Get
            Return c_RecommendedSIDPlan
        End Get
    End Property

    ''' <summary>
    ''' Uses the first named SID that has this enroute transition and serves the runway. Returns
    ''' Nothing if there is none.
    ''' </summary>
    Public Function GetSIDPlan(RwyName As String, EnrouteTransName As String) As SIDPlan
        Dim FixList = (From item In SIDs Where item.Named AndAlso item.EnrouteTransName = EnrouteTransName Select item.Name).ToList
        Dim nearestSID = (From item In SIDs Where FixList.Contains(item.Name) Select item Where item.RunwayName = RwyName Select item).FirstOrDefault
        If nearestSID IsNot Nothing Then Return CreateSIDPlan(RwyName, nearestSID.Name, EnrouteTransName) Else Return Nothing
    End Function
    Public Function GetSIDPlan(SIDName As String, RwyName As String, EnrouteTransName As String) As SIDPlan
        'create the SID Plan based on user choices
        Dim FixList = (From item In SIDs Where item.Name = SIDName Select item).ToList
        Dim nearestSID = (From item In FixList Where item.RunwayName = RwyName Select item).ToList
        If nearestSID.Count = 0 Then Return Nothing
        ' A SID entry with no enroute transition counts as a match, since it is a common
        ' procedure.
        Dim SID2Use = (From item In nearestSID Where item.EnrouteTransName = EnrouteTransName OrElse String.IsNullOrEmpty(item.EnrouteTransName) Select item).FirstOrDefault
        If SID2Use Is Nothing Then Return Nothing
        ' If no entry of this SID carries the requested transition, the plan is built with an
        ' empty transition name.
        If (From item In SIDs Where item.Name = SIDName AndAlso item.EnrouteTransName = EnrouteTransName Select item).FirstOrDefault Is Nothing Then Return CreateSIDPlan(RwyName, SID2Use.Name, "") 'There was no matching enroute segment and the SID is the only possible selection
        'the SID was found 
        Return CreateSIDPlan(RwyName, SID2Use.Name, EnrouteTransName)
    End Function

    Public Function GetRecommendedSIDPlan(RWYName As String, FP As FltPlan) As SIDPlan
        If FP Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(RWYName) Then
            ' Selects a departure runway first, so that reading its Name below has a runway to
            ' read from.
            If Me.ActiveDepartureRunway Is Nothing Then SetIFRDepartureRunway(Nothing, False)
            RWYName = Me.ActiveDepartureRunway.Name
        End If
        SetUpForIFRDeparture(FP, False, GetRunway(RWYName), True)
        ' Returns whatever the field holds after the IFR departure setup call.
        Return c_RecommendedSIDPlan
    End Function

    Public Function GetEquivalentSIDPlan(RwyName As String, SidName As String, EnrouteTransName As String, FP As FltPlan) As SIDPlan
        'if the same enroute transition is available for the runway, choose a SID that connects to it
        'otherwise get new selection for SID
        Dim SIDList = GetRunway(RwyName).SIDs
        Dim newSelectedSID As SID
        ' Only SIDs that define an enroute transition waypoint count as connecting to the
        ' transition.
        If (From item In SIDList Where item.EnrouteTransitionWpt IsNot Nothing Select TransName = item.EnrouteTransName Distinct).ToList.Contains(EnrouteTransName) Then
            'An enroute SID fix is defined for the route created with the selected enroute control fix
            newSelectedSID = (From item In SIDList Where item.EnrouteTransName = EnrouteTransName Select item).FirstOrDefault
            If newSelectedSID Is Nothing Then
                Return GetRecommendedSIDPlan(RwyName, FP)
            Else
                Return CreateSIDPlan(RwyName, newSelectedSID.Name, EnrouteTransName)
            End If
        Else
            'only a common SID procedure is defined for this enroute control fix
            'the SID does not connect to the selected enroute control fix on any runway 
            'get the closest nav fix to the APD boundary SID
            If Not String.IsNullOrEmpty(EnrouteTransName) Then
                ' The nav fix is looked up by the transition name, nearest to this airport's
                ' position.
                Dim navfix = FlightData.GetNearestNavFix(EnrouteTransName, Position)
                If navfix IsNot Nothing Then
                    'Find the end legs of all SIDs, closest to the nav fix first
                    Dim SIDList2 = (From item In SIDList Where item.CommonLegs.Any Select Leg = item.CommonLegs.Last Distinct Order By Leg.Position(navfix.Position)).ToList
                    If SIDList2.Count > 0 Then
                        Dim bestSid = (From item In SIDList Where item.CommonLegs.Contains(SIDList2.First) Select item).FirstOrDefault
                        ' The connection point passed on is the identifier of the chosen common
                        ' leg, not the enroute transition name.
                        Return CreateSIDPlan(RwyName, bestSid.Name, SIDList2.First.Identifier) 'create a new SID plan with connection point
                    End If
                End If
            End If
            ' Use the recommended plan when no connection can be found.
            Return GetRecommendedSIDPlan(RwyName, FP) 'cannot find enroute sid fix
        End If
    End Function

#End Region

End Class
