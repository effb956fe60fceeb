' Chooses departure and arrival procedure plans for the airport. SetSIDPlan filters the airport's
' SIDs by runway and takes a reference waypoint from the flight plan route. It then tries several
' candidate searches and stores a plan in _SIDPlan only when the candidate's last leg passes a
' Position-based threshold, otherwise leaving it Nothing. GetSTARPlan and GetEquivalentSTARPlan
' look up STARs by name and build plans through CreateSTARPlan, dropping or substituting the
' enroute transition when it cannot be matched. When no substitute is found, the lookup falls back
' to GetRecommendedSTARPlan, which prepares the arrival runway and approach type, runs the status
' check and returns _RecommendedSTARPlan.
Partial Public Class Airport

    ''' <summary>
    ''' GetRecommendedSTARPlan fills this from the IFR arrival runway name only while it is Nothing
    ''' or empty, so once set it keeps its value across later calls.
    ''' </summary>
    Friend _PreferredApprType As String
    Private _SIDPlan As SIDPlan
    ''' <summary>
    ''' This file only reads it; GetRecommendedSTARPlan returns its value as it stands after
    ''' CheckAircraftandClearanceStatuses has run.
    ''' </summary>
    Private _RecommendedSTARPlan As STARPlan

    ''' <summary>
    ''' Every early exit sets _SIDPlan to Nothing, so a failed call clears a plan left from an
    ''' earlier runway or flight plan rather than keeping it.
    ''' </summary>
    Private Sub SetSIDPlan(ByVal RWName As String, ByVal FP As FltPlan)
        If FP Is Nothing OrElse String.IsNullOrEmpty(RWName) Then
            _SIDPlan = Nothing
            Return
        End If

        Dim RW As Runway = GetRunway(RWName)
        If RW Is Nothing Then
            _SIDPlan = Nothing
            Return
        End If

        ' Names are deduplicated because several SID records can share one name on a runway; only
        ' the count is used below.
        Dim RWSIDStrs As List(Of String) = SIDs.Where(Function(s) s.RunwayName = RWName).Select(Function(s) s.Name).Distinct().ToList()

        If RWSIDStrs.Count = 0 Then
            _SIDPlan = Nothing
            Return
        End If

        Dim RWSIDTrans As List(Of SID) = SIDTransitions(RWName)
        ' Takes the first route waypoint whose Navaid differs from the runway name, so a route
        ' starting at the runway yields its second entry; this waypoint is the reference for every
        ' comparison below.
        Dim FPWpt As FPWpt = FP.Route.Where(Function(w) w.Navaid <> RWName).Select(Function(w) w).FirstOrDefault
        If FPWpt Is Nothing Then
            _SIDPlan = Nothing
            Return
        End If
        Dim SIDStrs As SID = Nothing
        ' Candidates are searched in three tiers, each only if the previous found nothing: a
        ' transition SID named like FP.STARName, then any airport SID whose transition waypoint
        ' matches FP.STARRunway, then the runway's transition SIDs with an approach transition,
        ' ordered by Position.
        If RWSIDTrans.Count > 0 Then
            SIDStrs = RWSIDTrans.Where(Function(s) FP.STARName = s.Name).Select(Function(s) s).FirstOrDefault
            If SIDStrs Is Nothing Then
                SIDStrs = SIDs.Where(Function(s) s.TransitionWaypoint IsNot Nothing AndAlso FP.STARRunway = s.TransitionWaypoint.Identifier).Select(Function(s) s).OrderBy(Function(s) FPWpt.Position(s.ActiveApproachTransition.Position)).FirstOrDefault
            End If

            If SIDStrs Is Nothing Then
                SIDStrs = RWSIDTrans.Where(Function(s) Not s.ActiveApproachTransition Is Nothing).OrderBy(Function(s) Position(s.ActiveApproachTransition.Position)).Select(Function(s) s).FirstOrDefault
            End If
        End If

        If SIDStrs IsNot Nothing AndAlso FPWpt IsNot Nothing Then
            ' The candidate is accepted only if its final leg's value at the waypoint is below the
            ' airport's own value plus 15; with the airport at 40, a final leg at 54 qualifies and
            ' one at 55 does not.
            If SIDStrs.TERP_Legs.Last.Position IsNot Nothing AndAlso SIDStrs.TERP_Legs.Last.Position(FPWpt.Position) < Position(FPWpt.Position) + 15 Then
                _SIDPlan = CreateSIDPlan(RWName, SIDStrs.Name, SIDStrs.TransitionWaypoint.Identifier)
                Return
            End If
        End If

        ' Fallback over the runway's own SIDs, preferring the one named by
        ' FP.ActiveSIDRouteLoaded, else the runway's first SID; the threshold here is 10 rather
        ' than 15.
        If RWSIDStrs.Count > 0 AndAlso FPWpt IsNot Nothing Then
            Dim BackUpRunwaySIDS As List(Of SID) = RW.SIDs
            Dim SIDTrans As SID = BackUpRunwaySIDS.Where(Function(s) FP.ActiveSIDRouteLoaded = s.Name AndAlso s.ActiveApproachTransition IsNot Nothing).Select(Function(s) s).OrderBy(Function(s) FPWpt.Position(s.ActiveApproachTransition.Position)).FirstOrDefault
            If SIDTrans Is Nothing Then
                SIDTrans = BackUpRunwaySIDS.FirstOrDefault
            End If
            If SIDTrans IsNot Nothing Then
                If SIDTrans.TERP_Legs.Last.Position IsNot Nothing AndAlso FPWpt IsNot Nothing Then
                    If FPWpt.Position IsNot Nothing Then
                        ' Compares the last ActiveSIDRoute entry, not the TERP leg checked above;
                        ' with the airport at 40, a route end at 49 builds the plan and 50 clears
                        ' it.
                        If SIDTrans.ActiveSIDRoute.Last.Position(FPWpt.Position) < Position(FPWpt.Position) + 10 Then
                            _SIDPlan = CreateSIDPlan(RWName, SIDTrans.Name, SIDTrans.TransitionWaypoint.Identifier)
                            Return
                        Else
                            _SIDPlan = Nothing
                            Return
                        End If
                    End If
                End If
            End If
            _SIDPlan = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Creates a SIDPlan that holds a reference to the SID being followed as well as the enroute transition waypoint and the runway.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CreateSIDPlan(ByVal RWName As String, ByVal SIDName As String, ByVal SIDEnrouteTransitionName As String) As SIDPlan
        Dim Plan As New SIDPlan With {
            .RunwayName = RWName,
            .Name = SIDName,
            .EnrouteTransitionName = SIDEnrouteTransitionName
        }
        ' InitSID receives this airport only after all three names are assigned, so it works from
        ' the names just set.
        Plan.InitSID(Me)
        Return Plan
    End Function


#Region "STAR"

    Public ReadOnly Property RecommendedSTARPlan As STARPlan
        Get
            Return _RecommendedSTARPlan
        End Get
    End Property

    ''' <summary>
    ''' This function provides a new STARPlan for the STAR of the given name, runway and enroute transition from the airport DB.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetSTARPlan(ByVal STARName As String, ByVal RwyName As String, ByVal EnrouteTransName As String) As STARPlan

        Dim MatchingSTARs As List(Of STAR) = STARs.Where(Function(s) s.Name = STARName).Select(Function(s) s).ToList()

        If MatchingSTARs.Count = 0 Then
            Return Nothing
        End If

        ' An empty transition builds the plan with an empty transition name and skips the match
        ' below.
        If String.IsNullOrEmpty(EnrouteTransName) Then
            Return CreateSTARPlan(RwyName, STARName, "")
        End If

        ' The transition is checked against every STAR of the requested name; if none lists it, the
        ' plan is built without a transition.
        Dim RWStartStrs As STAR = MatchingSTARs.Where(Function(s) s.TransitionWaypoint IsNot Nothing AndAlso EnrouteTransName = s.TransitionWaypoint.Identifier).Select(Function(s) s).FirstOrDefault
        If RWStartStrs Is Nothing Then
            Return CreateSTARPlan(RwyName, STARName, "")
        Else
            Return CreateSTARPlan(RwyName, STARName, EnrouteTransName)
        End If

    End Function

    Public Function GetEquivalentSTARPlan(ByVal RwyName As String, ByVal STARName As String, ByVal EnrouteTransName As String, ByVal FP As FltPlan) As STARPlan

        ' At most one distinct name, STARName itself, can result, so StarsObjects holds every STAR
        ' record with that name.
        Dim STARStrings As IEnumerable(Of String) = STARs.Where(Function(s) s.Name = STARName).Select(Function(s) s.Name).ToList().Distinct()
        If STARStrings.Count = 0 Then
            Return Nothing
        End If


        Dim StarsObjects As List(Of STAR) = STARs.Where(Function(s) STARStrings.Contains(s.Name)).Select(Function(s) s).ToList()
        If StarsObjects.Count = 0 Then
            Return Nothing
        End If

        Dim EnrouteSTARStrings As List(Of String) = StarsObjects.Where(Function(s) s.TransitionWaypoint IsNot Nothing).Select(Function(s) s.TransitionWaypoint.Identifier).Distinct().ToList()

        ' With no transition given, the first leg identifier of the first STAR with that name is
        ' used instead, so a STAR whose first leg is also a listed transition can still match
        ' below.
        If String.IsNullOrEmpty(EnrouteTransName) Then
            Dim RouteSTAR As STAR = STARs.Where(Function(s) s.Name = STARName).Select(Function(s) s).FirstOrDefault
            If RouteSTAR IsNot Nothing Then
                EnrouteTransName = RouteSTAR.TERP_Legs.FirstOrDefault.Identifier
            End If
        End If

        ' When the transition is one the named STARs list, the plan is built with it directly.
        If EnrouteSTARStrings.Contains(EnrouteTransName) Then

            Dim BackUpStarsRoute As STAR = StarsObjects.Where(Function(s) s.TransitionWaypoint IsNot Nothing AndAlso s.TransitionWaypoint.Identifier = EnrouteTransName).Select(Function(s) s).FirstOrDefault
            If BackUpStarsRoute Is Nothing Then
                BackUpStarsRoute = StarsObjects.Where(Function(s) s.Name = STARName).Select(Function(s) s).FirstOrDefault
            End If

            If BackUpStarsRoute IsNot Nothing Then
                Return CreateSTARPlan(RwyName, BackUpStarsRoute.Name, EnrouteTransName)
            End If

            Return GetRecommendedSTARPlan(FP, RwyName)
        End If

        If Not String.IsNullOrEmpty(EnrouteTransName) Then

            ' Otherwise the transition name is resolved to the nav fix nearest this airport, and
            ' the STARs' distinct first legs are ordered by their Position value at that fix; the
            ' first leg's identifier becomes the new transition.
            Dim STARWpt As FPWpt = FlightData.GetNearestNavFix(EnrouteTransName, Position)

            If STARWpt IsNot Nothing Then
                Dim NearestLegs As List(Of TERP_Leg) = StarsObjects.Where(Function(s) s.TERP_Legs.First.Position IsNot Nothing).Select(Function(s) s.TERP_Legs.First).Distinct().OrderBy(Function(l) l.Position(STARWpt.Position)).ToList()

                If NearestLegs.Count > 0 Then

                    Dim NewSTAR As STAR = StarsObjects.Where(Function(s) s.TERP_Legs.First.Identifier = NearestLegs.First.Identifier).Select(Function(s) s).FirstOrDefault
                    If NewSTAR Is Nothing Then
                        ' If no STAR begins with that leg, any STAR containing it anywhere is
                        ' taken.
                        NewSTAR = StarsObjects.Where(Function(s) s.TERP_Legs.Any(Function(l) l.Identifier = NearestLegs.First.Identifier)).Select(Function(s) s).FirstOrDefault
                    End If

                    If NewSTAR IsNot Nothing Then
                        Return CreateSTARPlan(RwyName, NewSTAR.Name, NearestLegs.First.Identifier)
                    End If
                End If

            End If

        End If

        ' Any path that builds no plan ends with the recommended plan for the same runway.
        Return GetRecommendedSTARPlan(FP, RwyName)

    End Function


    Public Function GetRecommendedSTARPlan(ByVal FP As FltPlan, Optional ByVal RWName As String = "") As STARPlan

        ' An empty runway name passes Nothing with False to SetIFRArrivalRunway; a named one is
        ' looked up and passed with True.
        If String.IsNullOrEmpty(RWName) Then
            SetIFRArrivalRunway(Nothing, False)
        Else
            Dim RW As Runway = GetRunway(RWName)
            SetIFRArrivalRunway(RW, True)
        End If

        If String.IsNullOrEmpty(_PreferredApprType) Then
            SetPreferredApprType(IFRArrivalRunway.Name)
        End If

        ' The returned plan is read only after this call, so the order of these two steps decides
        ' what the caller receives.
        CheckAircraftandClearanceStatuses(FP, _PreferredApprType, True, True, Nothing, False)

        Return RecommendedSTARPlan

    End Function

#End Region

End Class
