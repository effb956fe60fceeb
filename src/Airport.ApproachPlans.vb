' Chooses arrival procedures for the airport. VFR setup picks a runway and builds its traffic
' pattern from the aircraft position. For IFR, final approaches are looked up by runway, type,
' full name and transition, and a preferred approach type is chosen per runway from a fixed
' precedence list or by random rotation. Recommended plans are built from the last useful waypoint
' of the flight plan. The fields mRecommendedSTARPlan, mRecommendedApproachPlan and
' preferredApprType are shared between these methods and are filled lazily or cached.
Option Strict Off
Option Explicit On


Partial Public Class Airport

    ''' <summary>
    ''' Filled lazily by GetLastWptFromFlightPlan when a STAR is wanted and the RecommendedSTARPlan
    ''' property is Nothing; cleared by VFR setup.
    ''' </summary>
    Private mRecommendedSTARPlan As STARPlan
    ''' <summary>
    ''' Empty means not chosen yet, and GetPreferredApproachPlan then calls SetPreferredApprType.
    ''' "RNAV" is the fallback when no usable type is found.
    ''' </summary>
    Friend preferredApprType As String

    Public Sub SetUpVFRArrivalOperations(ByVal AcftPos As GeoPoint, Optional ByVal RequestedRWName As String = "")
        ' Both recommended plans are dropped so a VFR arrival does not keep IFR plans from an
        ' earlier setup.
        mRecommendedSTARPlan = Nothing
        mRecommendedApproachPlan = Nothing
        If Not String.IsNullOrEmpty(RequestedRWName) Then
            SetVFRArrivalRunway(GetRunway(RequestedRWName), True)
        Else
            SetVFRArrivalRunway(Nothing, False)
        End If
        ' A requested name that matches no runway leaves this Nothing, so the runway is chosen
        ' again without a request; the calls below need a non-null runway.
        If VFRArrivalRunway Is Nothing Then
            SetVFRArrivalRunway(Nothing, False)
        End If
        ' The pattern must be built for this position before VFRPattern reads it back;
        ' ActiveVFRPattern and ActivePattern then hold the same object.
        VFRArrivalRunway.SetVFRPattern(AcftPos)
        ActiveVFRPattern = VFRArrivalRunway.VFRPattern(AcftPos)
        ActivePattern = ActiveVFRPattern
        AirportOperationsType = FlightPlanType.VFR
        AirportVFRArrivalOperationsSetupComplete = True
    End Sub

    ''' <summary>
    ''' Builds a new plan each call without touching the cache. The STAR is used for the start
    ''' waypoint only when one is passed in. Returns Nothing when no matching final approach exists,
    ''' and sets a transition only if the approach did not bring its own.
    ''' </summary>
    Public Function CreateRecommendedApproachPlan(ByVal RWName As String, ByVal ApprType As String, ByVal FP As FltPlan, ByVal RecommendedSTARPlan As STARPlan) As Object
        Dim FP1 As FINALApproach = GetRecommendedApproach(RWName, ApprType, GetLastWptFromFlightPlan(FP, RecommendedSTARPlan IsNot Nothing), "")
        If FP1 Is Nothing Then
            CreateRecommendedApproachPlan = Nothing
            Exit Function
        End If
        Dim AppPlan As ApproachPlan
        AppPlan = New ApproachPlan(FP1)
        If AppPlan.ApproachTransition Is Nothing Then
            AppPlan.SetRecommendedTransition(FP, RecommendedSTARPlan)
        End If
        CreateRecommendedApproachPlan = AppPlan
    End Function

    Private mRecommendedApproachPlanWithoutSTAR As ApproachPlan
    Public ReadOnly Property RecommendedApproachPlanWithoutSTAR As ApproachPlan
        Get
            Return mRecommendedApproachPlanWithoutSTAR
        End Get
    End Property

    Private mRecommendedApproachPlan As ApproachPlan
    Public ReadOnly Property RecommendedApproachPlan As ApproachPlan
        Get
            Return mRecommendedApproachPlan
        End Get
    End Property

    ''' <summary>
    ''' Takes the first approach in FINALApproaches order that matches runway name, type and
    ''' transition. If none matches, it retries without the transition and clears TransitionName, so
    ''' SetTransition receives an empty name. Without a declared return type the result is an
    ''' Object.
    ''' </summary>
    Public Function GetApproachPlan(ByVal ApprTypeName As String, ByVal RwyName As String, ByVal TransitionName As String)
        Dim AppPlan As ApproachPlan
        Dim FINALAppr As FINALApproach = Nothing
        If Not String.IsNullOrEmpty(TransitionName) Then
            FINALAppr = (From A In FINALApproaches Where A.Runway IsNot Nothing AndAlso A.Runway.Name = RwyName AndAlso A.TypeName = ApprTypeName AndAlso A.GetTransition(TransitionName) IsNot Nothing Select A).FirstOrDefault()
        Else
            FINALAppr = (From A In FINALApproaches Where A.Runway IsNot Nothing AndAlso A.Runway.Name = RwyName AndAlso A.TypeName = ApprTypeName Select A).FirstOrDefault()
        End If
        If FINALAppr Is Nothing Then
            If Not String.IsNullOrEmpty(TransitionName) Then
                'try without the transition
                TransitionName = ""
                FINALAppr = (From A In FINALApproaches Where A.Runway IsNot Nothing AndAlso A.Runway.Name = RwyName AndAlso A.TypeName = ApprTypeName Select A).FirstOrDefault()
            End If
        End If
        If FINALAppr IsNot Nothing Then
            AppPlan = New ApproachPlan(FINALAppr)
            AppPlan.SetTransition(TransitionName)
            Return AppPlan
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches on FullName and skips approaches with no runway. Unlike the runway overload there is
    ''' no retry without the transition, so an unknown transition name yields Nothing.
    ''' </summary>
    Public Function GetApproachPlan(ByVal ApprFullName As String, ByVal TransitionName As String)
        Dim AppPlan As ApproachPlan
        Dim FINALAppr As FINALApproach = Nothing
        If Not String.IsNullOrEmpty(TransitionName) Then
            FINALAppr = (From A In FINALApproaches Where A.Runway IsNot Nothing AndAlso A.FullName = ApprFullName AndAlso A.GetTransition(TransitionName) IsNot Nothing Select A).FirstOrDefault()
        Else
            FINALAppr = (From A In FINALApproaches Where A.Runway IsNot Nothing AndAlso A.FullName = ApprFullName Select A).FirstOrDefault()
        End If
        If FINALAppr IsNot Nothing Then
            AppPlan = New ApproachPlan(FINALAppr)
            AppPlan.SetTransition(TransitionName)
            Return AppPlan
        End If
        Return Nothing
    End Function

    Public Function GetRecommendedApproachPlan(ByVal ApprType As String, ByVal FP As FltPlan, ByVal UseRecommendedSTAR As Boolean) As ApproachPlan
        ' The IFR arrival runway must exist before its Name is read on the next line.
        If IFRArrivalRunway Is Nothing Then SetIFRArrivalRunway(Nothing, False)
        Return GetRecommendedApproachPlan(IFRArrivalRunway.Name, ApprType, FP, UseRecommendedSTAR)
    End Function
    ''' <summary>
    ''' The cached plan is reused only when both type and runway match; otherwise
    ''' SetRecommendedApproachPlan rebuilds it and the refreshed field is returned. The final True
    ''' flag is passed when the pilot or the arrival runway is forced.
    ''' </summary>
    Public Function GetRecommendedApproachPlan(ByVal RWName As String, ByVal ApprType As String, ByVal FP As FltPlan, ByVal UseRecommendedSTAR As Boolean) As ApproachPlan
        If mRecommendedApproachPlan IsNot Nothing Then
            If mRecommendedApproachPlan.TypeName = ApprType AndAlso mRecommendedApproachPlan.RunwayName = RWName Then
                Return mRecommendedApproachPlan
            End If
        End If
        Dim RWY As Runway = GetRunway(RWName)
        If gForcePilotRunwaySelect OrElse gForceArrRwy Then
            SetRecommendedApproachPlan(FP, ApprType, UseRecommendedSTAR, UseRecommendedSTAR, RWY, True)
        Else
            Dim pRes As Boolean = SetRecommendedApproachPlan(FP, ApprType, UseRecommendedSTAR, UseRecommendedSTAR, RWY, False)
        End If
        Return mRecommendedApproachPlan
    End Function

    ''' <summary>
    ''' Takes the last waypoint from the recommended STAR, then the route, then the SID, and finally
    ''' the destination, moving on while the result is still Nothing. A trailing waypoint whose
    ''' Identifier equals MAX_VNAV_START_WPTS is skipped. For example, route A, B, X with X carrying
    ''' that identifier gives B, while a route holding only X falls through to the SID.
    ''' </summary>
    Private Function GetLastWptFromFlightPlan(ByVal FP As FltPlan, ByVal UseRecommendedSTAR As Boolean) As FPWpt
        If FP Is Nothing Then
            GetLastWptFromFlightPlan = Nothing
            Exit Function
        End If
        ' ActiveArrivalRunway.Name is needed below to find the STAR.
        If ActiveArrivalRunway Is Nothing Then SetIFRArrivalRunway(Nothing, False)
        Dim LASTWPT As FPWpt = Nothing
        If UseRecommendedSTAR AndAlso RecommendedSTARPlan Is Nothing Then
            mRecommendedSTARPlan = FindRecommendedSTARPlan(ActiveArrivalRunway.Name, FP)
        End If
        If UseRecommendedSTAR AndAlso mRecommendedSTARPlan IsNot Nothing Then
            If mRecommendedSTARPlan.ActiveWaypoints.Count > 0 Then
                LASTWPT = mRecommendedSTARPlan.ActiveWaypoints.Last
                If LASTWPT.Identifier = MAX_VNAV_START_WPTS Then
                    If mRecommendedSTARPlan.ActiveWaypoints.Count > 1 Then
                        LASTWPT = mRecommendedSTARPlan.ActiveWaypoints(mRecommendedSTARPlan.ActiveWaypoints.Count - 2)
                    Else
                        LASTWPT = Nothing ' null instead of VNAV START
                    End If
                End If
            End If
        End If

        If LASTWPT Is Nothing Then
            If FP.ActiveRouteWpts.Count > 0 Then
                LASTWPT = FP.ActiveRouteWpts.Last
                If LASTWPT.Identifier = MAX_VNAV_START_WPTS Then
                    If FP.ActiveRouteWpts.Count > 1 Then
                        LASTWPT = FP.ActiveRouteWpts(FP.ActiveRouteWpts.Count - 2)
                    Else
                        LASTWPT = Nothing ' null instead of VNAV START
                    End If
                End If
            End If
        End If
        If LASTWPT Is Nothing Then
            If FP.ActiveSIDPlan IsNot Nothing Then
                If FP.ActiveSIDPlan.ActiveWaypoints.Count > 0 Then
                    LASTWPT = FP.ActiveSIDPlan.ActiveWaypoints.Last
                    If LASTWPT.Identifier = MAX_VNAV_START_WPTS Then
                        If FP.ActiveSIDPlan.ActiveWaypoints.Count > 1 Then
                            LASTWPT = FP.ActiveSIDPlan.ActiveWaypoints(FP.ActiveSIDPlan.ActiveWaypoints.Count - 2)
                        Else
                            LASTWPT = Nothing ' null instead of VNAV START
                        End If
                    End If
                End If
            End If
        End If
        If LASTWPT Is Nothing Then
            'we should have and end SID waypoint or a destination airport waypoint in the flight plan waypoint list
            If FP.DestinationAirport IsNot Nothing Then
                If FP.Route.Count = 0 Then
                    FP.Route.Add(New FPWpt(FP.DestinationAirport))
                End If
                LASTWPT = FP.Route.First
            End If
        End If
        Return LASTWPT
    End Function

    ''' <summary>
    ''' Static locals in an instance method last for this Airport object, so the per-runway history
    ''' of picked types survives between calls. Empty type names are removed before any choice.
    ''' </summary>
    Public Sub SetPreferredApprType(ByVal RWName As String)
        Static mSelectedApproachTypes As New Dictionary(Of String, List(Of String))
        Static RA As Random
        Dim FINALApprs As List(Of String) = (From A In FINALApproaches Where A.Runway IsNot Nothing AndAlso A.Runway.Name = RWName Select A.TypeName).Distinct.ToList
        FINALApprs.RemoveAll(Function(t) String.IsNullOrEmpty(t))

        If FINALApprs Is Nothing OrElse FINALApprs.Count = 0 Then
            preferredApprType = "RNAV"
        Else
            ' Random mode rotates through the types not yet picked for this runway. With ILS, RNAV
            ' and VOR, three calls give three different types; the fourth finds none left, clears
            ' the history and draws from all three again.
            If gRandomizeApproachTypes Then
                Dim lApprsCopy As New List(Of String)
                If mSelectedApproachTypes.ContainsKey(RWName) Then
                    Dim preselectedApproachTypes As List(Of String) = mSelectedApproachTypes(RWName)
                    lApprsCopy = FINALApprs.Except(preselectedApproachTypes).ToList
                Else
                    'First time for THIS RUNWAY NAME
                    lApprsCopy.AddRange(FINALApprs)
                End If
                If lApprsCopy Is Nothing OrElse lApprsCopy.Count = 0 Then
                    mSelectedApproachTypes.Remove(RWName)
                    lApprsCopy.AddRange(FINALApprs)
                End If

                If RA Is Nothing Then RA = New Random()
                Dim iIdx As Integer = RA.Next(0, lApprsCopy.Count)
                Dim aType As String = lApprsCopy(iIdx)

                If Not mSelectedApproachTypes.ContainsKey(RWName) Then
                    mSelectedApproachTypes.Add(RWName, New List(Of String))
                End If
                mSelectedApproachTypes(RWName).Add(aType)
                preferredApprType = aType
            Else
                If FINALApprs Is Nothing OrElse FINALApprs.Count = 0 Then
                    preferredApprType = "RNAV"
                Else
                    ' Scans only indexes 0 to 9 of gApprTypePrecedence, so that list must hold at
                    ' least ten entries. The first entry offered by the runway wins; if none of
                    ' the ten is offered, X reaches 10 and "RNAV" is used.
                    Dim X As Integer = 0
                    Do While X < 10
                        If FINALApprs.Contains(gApprTypePrecedence(X)) Then
                            Exit Do
                        End If
                        X = X + 1
                    Loop
                    If X < 10 AndAlso X > -1 Then
                        preferredApprType = gApprTypePrecedence(X)
                    Else
                        preferredApprType = "RNAV"
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' preferredApprType is computed only when empty. A later call for another runway keeps the old
    ''' type, and the shortest-plan fallback covers a runway that lacks it.
    ''' </summary>
    Public Function GetPreferredApproachPlan(ByVal RWName As String, ByVal LastWpt As FPWpt) As ApproachPlan
        If String.IsNullOrEmpty(preferredApprType) Then
            SetPreferredApprType(RWName)
        End If
        Dim FINALApprs As List(Of FINALApproach) = (From A In FINALApproaches Where A.Runway IsNot Nothing AndAlso A.Runway.Name = RWName Select A).ToList
        Dim buff As New List(Of ApproachPlan)
        ' Every approach to the runway is turned into a plan and initialised from LastWpt, so the
        ' transition and PlanLenFromAcftToRW reflect that start point.
        For Each A As FINALApproach In FINALApprs
            Dim appP As New ApproachPlan(A)
            appP.Init(LastWpt, False)
            buff.Add(appP)
        Next
        Dim BestApp As ApproachPlan = Nothing
        ' With no LastWpt the result is Nothing even when approaches exist. Otherwise the order
        ' is: preferred type with a named transition, then any plan of the preferred type, then
        ' the shortest plan from the aircraft to the runway.
        If LastWpt IsNot Nothing Then
            BestApp = (From A In buff Where A.ApproachTransition IsNot Nothing AndAlso A.ApproachTransition.TransitionName <> "" AndAlso A.TypeName = preferredApprType Select A).FirstOrDefault()
            If BestApp Is Nothing Then
                If buff.Any(Function(a) a.TypeName = preferredApprType) Then
                    BestApp = (From A In buff Where A.TypeName = preferredApprType Select A).FirstOrDefault
                Else
                    BestApp = (From A In buff Order By A.PlanLenFromAcftToRW Select A).FirstOrDefault
                End If
            End If
        End If
        Return BestApp
    End Function

End Class
