' Picks the airport's arrival and departure runways and the approach, STAR and SID that go with
' them, then writes the choices into a flight plan and into gATC. SetUpForArrival is the arrival
' entry point: IFR plans go through SetUpIFRArrivalOperations, which sets the runway with
' SetIFRArrivalRunway and then calls AssignRunwayApproachAndSTAR, and VFR plans go through
' SetUpVFRArrivalOperations. The runway choice depends on shared state: UserSelectedArrRwy and
' UserSelectedDepRwy, plus the global flags gForceArrRwy, gForceDepRwy, gForcePilotRunwaySelect
' and gMatchSIMRwy. ChangeArrivalRunway and ChangeDepartureRunway set these flags, so later setups
' keep the pilot's runway. Departures pass through SetUpForIFRDeparture, which first picks the
' runway and then a SID that fits it.
Partial Public Class Airport
    ''' <summary>
    ''' Passed to AssignRunwayApproachAndSTAR as the approach type, right after SetPreferredApprType
    ''' runs for the chosen IFR runway.
    ''' </summary>
    Friend mRequestedApprType As String
    ''' <summary>
    ''' The SID that fits the active departure runway. It is cleared at the start of every
    ''' SetUpForIFRDeparture call.
    ''' </summary>
    Private mDepartureSIDPlan As SIDPlan

    ''' <summary>
    ''' The runway is chosen in this order: a forced request, then the user's runway when a force
    ''' flag is set, then the simulator's active runway, then GetIFRArrivalRunway, then
    ''' GetArrivalRunway. Except on the forced path, the result is also copied to
    ''' ActiveArrivalRunway at the end.
    ''' </summary>
    Public Sub SetIFRArrivalRunway(Optional RequestedRwy As Runway = Nothing, Optional ForceRequest As Boolean = False)
        IFRArrivalRunway = Nothing
        If RequestedRwy IsNot Nothing AndAlso ForceRequest Then
            IFRArrivalRunway = RequestedRwy
            ActiveArrivalRunway = IFRArrivalRunway
            Exit Sub
        End If

        ' The GPS plan's approach runway wins over its STAR runway. If the plan has neither, the
        ' earlier UserSelectedArrRwy is kept.
        If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveApproachPlan IsNot Nothing Then
            UserSelectedArrRwy = gGPSFlightPlan.ActiveApproachPlan.Runway
        ElseIf gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveSTARPlan IsNot Nothing Then
            UserSelectedArrRwy = gGPSFlightPlan.ActiveSTARPlan.Runway
        End If


        If UserSelectedArrRwy IsNot Nothing AndAlso (gForceArrRwy OrElse gForcePilotRunwaySelect) Then
            IFRArrivalRunway = UserSelectedArrRwy
            ActiveArrivalRunway = UserSelectedArrRwy
        Else
            ' Pilot runway selection turns off simulator matching. With that flag on and no user
            ' runway, the code falls through to the fallbacks below.
            If gSim IsNot Nothing AndAlso Not gForcePilotRunwaySelect AndAlso gMatchSIMRwy Then
                Dim rn = gSim.GetSIMActiveRunwayName(ICAO_Code, True)
                If Not String.IsNullOrEmpty(rn) Then
                    IFRArrivalRunway = GetRunway(rn)
                End If
            End If

            ' Also reached when the simulator name does not resolve, because GetRunway then leaves
            ' this Nothing.
            If IFRArrivalRunway Is Nothing Then
                Dim rw = GetIFRArrivalRunway()
                If rw Is Nothing Then rw = GetArrivalRunway()
                IFRArrivalRunway = rw
            End If
        End If
        ActiveArrivalRunway = IFRArrivalRunway
    End Sub
    ''' <summary>
    ''' Works like the IFR version, with two differences: it has no GPS-plan step, and its only
    ''' fallback is GetArrivalRunway. ActiveArrivalRunway is cleared first, so a stale runway never
    ''' survives.
    ''' </summary>
    Public Sub SetVFRArrivalRunway(Optional RequestedRwy As Runway = Nothing, Optional ForceRequest As Boolean = False)
        VFRArrivalRunway = Nothing
        ActiveArrivalRunway = Nothing
        If RequestedRwy IsNot Nothing AndAlso ForceRequest Then
            VFRArrivalRunway = RequestedRwy
            ActiveArrivalRunway = RequestedRwy
            Exit Sub
        End If

        If UserSelectedArrRwy IsNot Nothing AndAlso (gForceArrRwy OrElse gForcePilotRunwaySelect) Then
            VFRArrivalRunway = UserSelectedArrRwy
            ActiveArrivalRunway = UserSelectedArrRwy
        Else
            If gSim IsNot Nothing AndAlso Not gForcePilotRunwaySelect AndAlso gMatchSIMRwy Then
                Dim rn = gSim.GetSIMActiveRunwayName(ICAO_Code, True)
                If Not String.IsNullOrEmpty(rn) Then
                    VFRArrivalRunway = GetRunway(rn)
                End If
            End If

            If VFRArrivalRunway Is Nothing Then
                VFRArrivalRunway = GetArrivalRunway()
            End If

            ActiveArrivalRunway = VFRArrivalRunway

        End If
    End Sub
    ''' <summary>
    ''' Returns False only when FP is Nothing. For example, if ATC assigns approaches and the plan's
    ''' approach runway is not in ArrivalRunways, the recommended approach is used in its place.
    ''' </summary>
    Public Function SetUpForArrival(FP As FltPlan, Optional UpdateFltPlan As Boolean = True, Optional PreliminarySetup As Boolean = True, Optional ReqRWName As String = "", Optional StarIsOptional As Boolean = True, Optional ApprType As String = "") As Boolean
        If FP Is Nothing Then Return False

        Dim MyStar As STARPlan = Nothing
        Dim MyApproach As ApproachPlan = Nothing

        ' STAR and approach selection happens only for IFR plans. VFR leaves MyStar Nothing.
        If FP.Type = FlightPlanType.IFR Then '20200714 IFR only
            If String.IsNullOrEmpty(ReqRWName) Then
                SetUpIFRArrivalOperations(FP, Nothing, False)
            Else
                Dim rw = GetRunway(ReqRWName)
                SetUpIFRArrivalOperations(FP, rw, True)
            End If

            If gATCAssignsApproaches Then
                If FP.ActiveApproachPlan IsNot Nothing AndAlso ArrivalRunways.Contains(FP.ActiveApproachPlan.Runway) Then
                    MyApproach = FP.ActiveApproachPlan
                Else
                    MyApproach = Me.RecommendedApproachPlan
                End If
            Else
                'pilot has ability to change approaches.
                If FP.ActiveApproachPlan IsNot Nothing Then
                    MyApproach = FP.ActiveApproachPlan
                Else
                    MyApproach = Me.RecommendedApproachPlan
                End If
            End If

            If gATCAssignsSTARs Then
                ' A STAR marked NO_RUNWAY_ASSIGNED is kept even though no arrival runway matches
                ' it.
                If FP.ActiveSTARPlan IsNot Nothing AndAlso (ArrivalRunways.Contains(FP.ActiveSTARPlan.Runway) OrElse
                                FP.ActiveSTARPlan.RunwayName = NO_RUNWAY_ASSIGNED) Then
                    MyStar = FP.ActiveSTARPlan
                Else
                    MyStar = Me.RecommendedSTARPlan
                End If
            Else
                If FP.ActiveSTARPlan IsNot Nothing Then
                    MyStar = FP.ActiveSTARPlan
                Else
                    MyStar = Me.RecommendedSTARPlan
                End If
            End If
        Else
            SetUpVFRArrivalOperations(gAcft.Position, ReqRWName)
        End If

        ' Covers the VFR path and the case where the plan had no approach.
        If MyApproach Is Nothing Then MyApproach = Me.RecommendedApproachPlan

        ' Visual straight-in approaches are never written into the flight plan.
        If UpdateFltPlan AndAlso MyApproach IsNot Nothing AndAlso gATCAssignsApproaches AndAlso MyApproach.Type <> ApproachType.VisualStraightIn Then
            FP.ActiveApproachPlan = MyApproach
        End If

        If MyApproach IsNot Nothing AndAlso
        MyStar IsNot Nothing AndAlso
        UpdateFltPlan AndAlso gATCAssignsSTARs Then

            ' A STAR starting at the approach's first fix is dropped and the plan's STAR cleared.
            ' The comparison is skipped if either has no active waypoints.
            If MyStar.ActiveWaypoints.Any AndAlso MyApproach.ActiveWaypoints.Any AndAlso
            MyStar.ActiveWaypoints.First.Identifier = MyApproach.ActiveWaypoints.First.Identifier Then
                MyStar = Nothing
            End If
            FP.ActiveSTARPlan = MyStar
        End If

        If gATC IsNot Nothing Then
            gATC.PlannedApproach = MyApproach
            gATC.PlannedArrivalRunway = Me.ActiveArrivalRunway
            gATC.PlannedSTAR = MyStar
            ' A preliminary setup only fills the Planned fields. The Assigned fields are copied
            ' from them only on a final setup.
            If Not PreliminarySetup Then
                gATC.AssignedRunway = Me.ActiveArrivalRunway
                gATC.AssignedApproach = gATC.PlannedApproach
                gATC.AssignedSTAR = gATC.PlannedSTAR
            End If
        End If

        Return True
    End Function
    ''' <summary>
    ''' A forced runway goes straight to SetIFRArrivalRunway. When the pilot controls the runway, or
    ''' ATC assigns neither STARs nor approaches, the runway comes from the plan's approach, else
    ''' from its STAR. Otherwise the usual selection runs.
    ''' </summary>
    Public Sub SetUpIFRArrivalOperations(FP As FltPlan, Optional RequestedRwy As Runway = Nothing, Optional ForceRequest As Boolean = False)
        If ForceRequest AndAlso RequestedRwy IsNot Nothing Then
            SetIFRArrivalRunway(RequestedRwy, True)
        ElseIf gForceArrRwy OrElse gForcePilotRunwaySelect OrElse (Not gATCAssignsSTARs AndAlso Not gATCAssignsApproaches) Then  'if the pilot wants to select the rwy keep it. if the ATCwants to assign the approaches, they control the rwy.
            If FP IsNot Nothing AndAlso (FP.ActiveApproachPlan IsNot Nothing OrElse FP.ActiveSTARPlan IsNot Nothing) Then
                If FP.ActiveApproachPlan IsNot Nothing Then
                    ActiveArrivalRunway = FP.ActiveApproachPlan.Runway
                Else
                    ActiveArrivalRunway = FP.ActiveSTARPlan.Runway
                End If
                IFRArrivalRunway = Me.ActiveArrivalRunway
            Else
                SetIFRArrivalRunway(Nothing, False)
            End If
        Else
            SetIFRArrivalRunway(Nothing, False)
        End If

        ' Resyncs IFRArrivalRunway, because the pilot branch sets ActiveArrivalRunway directly.
        IFRArrivalRunway = Me.ActiveArrivalRunway
        If FP IsNot Nothing Then
            SetPreferredApprType(IFRArrivalRunway.Name)
            Call AssignRunwayApproachAndSTAR(FP, mRequestedApprType, True, gATCAssignsSTARs, IFRArrivalRunway, ForceRequest)
            Me.AirportOperationsType = FlightPlanType.IFR
            Me.AirportIFRArrivalOperationsSetupComplete = True
        End If
    End Sub
    Public Sub SetUpIFRDepartureOperations(ByVal FP As FltPlan, Optional ByVal RequestedRWName As String = "", Optional ForceRwy As Boolean = False)
        Trace.WriteLine("RequestedRWName=" & RequestedRWName)
        ' No setup happens without a destination airport.
        If FP Is Nothing Then Exit Sub
        If FP.DestinationAirport Is Nothing Then Exit Sub
        ' Uses the named runway if one is given, else UserSelectedDepRwy. The request is forced if
        ' either the caller or gForceDepRwy asks for it.
        SetUpForIFRDeparture(FP, gAutoLoadRecommendedProcedures, IIf(String.IsNullOrEmpty(RequestedRWName), UserSelectedDepRwy, GetRunway(RequestedRWName)), ForceRwy OrElse gForceDepRwy)

        Me.AirportOperationsType = FlightPlanType.IFR
        Me.AirportIFRDepartureOperationsSetupComplete = True
    End Sub
    ''' <summary>
    ''' Setting gForceArrRwy makes later SetIFRArrivalRunway and SetVFRArrivalRunway calls keep this
    ''' runway. AssignRunwayApproachAndSTAR gets True for its two flags only when a STAR is assigned
    ''' and the flight is en route IFR. The plan then takes the recommended approach and STAR and is
    ''' validated.
    ''' </summary>
    Public Sub ChangeArrivalRunway(RwyName As String, ByRef FP As FltPlan, Optional UpdateFPL As Boolean = False)
        UserSelectedArrRwy = GetRunway(RwyName)
        gForceArrRwy = True
        If gATC.AssignedSTAR IsNot Nothing AndAlso
        gATCFlt.State.State = FlightState.EnRouteIFR Then
            Call AssignRunwayApproachAndSTAR(FP, "", True, True, UserSelectedArrRwy, gForceArrRwy)
        Else
            Call AssignRunwayApproachAndSTAR(FP, "", False, False, UserSelectedArrRwy, gForceArrRwy)
        End If
        FP.ActiveApproachPlan = Me.RecommendedApproachPlan
        FP.ActiveSTARPlan = Me.RecommendedSTARPlan

        FP.Validate(True, 0, False)
    End Sub
    Public Sub ChangeDepartureRunway(RwyName As String, ByRef FP As FltPlan, Optional UpdateFPL As Boolean = False)
        ' gForceDepRwy stays set, so later departure setups keep this runway.
        UserSelectedDepRwy = GetRunway(RwyName)
        gForceDepRwy = True
        SetUpForIFRDeparture(FP, UpdateFPL, UserSelectedDepRwy, gForceDepRwy)
        FP.Validate(True, 0, False)
    End Sub

    Public Async Sub SetUpForDeparture(FP As FltPlan, Optional ReqRwyName As String = "", Optional ForceDepRwy As Boolean = False)
        Me.SetUpForIFRDeparture(FP, gAutoLoadRecommendedProcedures, GetRunway(ReqRwyName), ForceDepRwy)
        ' The callers read the departure runway from gATC.AssignedRunway afterwards.
        AssignRunway(FP)
    End Sub

    ''' <summary>
    ''' Because FP is ByVal, the fallback to gATCFlightPlan and then gGPSFlightPlan does not replace
    ''' the caller's variable.
    ''' </summary>
    Public Sub SetUpForIFRDeparture(FP As FltPlan, Optional UpdateFPL As Boolean = False, Optional RequestedRwy As Runway = Nothing, Optional ForceRequest As Boolean = False)
        mDepartureSIDPlan = Nothing
        If RequestedRwy IsNot Nothing AndAlso ForceRequest Then
            SetIFRDepartureRunway(RequestedRwy, True)
        Else
            Call SetIFRDepartureRunway(Nothing, False)
        End If

        If FP Is Nothing Then
            FP = gATCFlightPlan
            If FP Is Nothing Then
                FP = gGPSFlightPlan
            End If
        End If
        If FP IsNot Nothing AndAlso Me.ActiveDepartureRunway IsNot Nothing Then
            If FP.ActiveSIDPlan IsNot Nothing Then
                ' When the plan's SID belongs to another runway, this looks up the SID for the
                ' active runway that has the same enroute transition.
                If FP.ActiveSIDPlan.RunwayName <> Me.ActiveDepartureRunway.Name Then
                    mDepartureSIDPlan = GetSIDPlan(ActiveDepartureRunway.Name, FP.ActiveSIDPlan.EnrouteTransitionName)
                Else
                    mDepartureSIDPlan = FP.ActiveSIDPlan
                End If
            End If
            ' A SID is planned when none is recommended yet for this runway and ATC assigns SIDs.
            If (Me.RecommendedSIDPlan Is Nothing OrElse Me.RecommendedSIDPlan.RunwayName <> Me.ActiveDepartureRunway.Name) AndAlso gATCAssignSIDs Then
                SetPlannedSID(Me.ActiveDepartureRunway.Name, FP)
            End If
        End If

        ' The plan receives RecommendedSIDPlan, not mDepartureSIDPlan.
        If UpdateFPL AndAlso FP IsNot Nothing Then
            FP.SetActiveSIDPlan(Me.RecommendedSIDPlan)
        End If
    End Sub
End Class
