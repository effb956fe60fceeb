Partial Public Class FltPlan

    ''' <summary>
    ''' Returns the index just after the last inserted waypoint. For example, StartIndx 3 with four
    ''' waypoints inserted returns 7. It returns 0 when nothing can be inserted.
    ''' </summary>
    Private Function InsertFltPlanInActivePlan(FltPlan As List(Of FPWpt), StartIndx As Integer) As Integer

        Dim FltPlanIndx As Integer
        Dim Indx As Integer
        Dim TempWpt As FPWpt = Nothing

        ' Remove all existing  Approach waypoints
        ActiveRouteWpts.RemoveAll(Function(x) x.OwnerType = FPWptOwnerType.Approach)

        ' Approach waypoints have already been removed above, so an empty plan or an out-of-range
        ' StartIndx still clears them before returning 0.
        If FltPlan.Count = 0 Or
            StartIndx > ActiveRouteWpts.Count Then
            Return 0
        End If

        FltPlanIndx = 0
        Indx = StartIndx

        If ActiveRouteWpts.Count > StartIndx Then
            ' check and remove duplicate start wpt
            If StartIndx > 0 AndAlso FltPlan.First.Equals(ActiveRouteWpts(StartIndx - 1)) Then
                ' This removes the item from the caller's list, not from a copy.
                FltPlan.RemoveAt(0)
            End If
            ' Check and remove duplicate ending wpt
            If FltPlan.Count > 0 Then
                ' The route's copy is dropped so that the inserted copy takes its place and gets
                ' linked by the code after the loop.
                If FltPlan.Last.Equals(ActiveRouteWpts(StartIndx)) Then
                    ' Remove it since it is already in the route
                    ActiveRouteWpts.RemoveAt(StartIndx)
                End If
            End If
        End If

        ' Insert the flight plan waypoints in the existing route, beginning at Indx
        While FltPlanIndx < FltPlan.Count
            TempWpt = FltPlan(FltPlanIndx)

            If Indx > 0 Then
                ' A waypoint without a position is skipped. The decrement cancels the increment
                ' below, so the next waypoint goes into the same slot.
                If TempWpt.Position IsNot Nothing Then
                    If ActiveRouteWpts.Count >= Indx Then
                        If Not TempWpt.Equals(ActiveRouteWpts(Indx - 1)) Then
                            TempWpt.PreviousWaypoint = ActiveRouteWpts(Indx - 1)
                            ActiveRouteWpts(Indx - 1).SubsequentWaypoint = TempWpt
                            ActiveRouteWpts.Insert(Indx, TempWpt)
                        End If
                    Else
                        ' A waypoint appended past the end is not linked to its neighbours here.
                        ActiveRouteWpts.Add(TempWpt)
                    End If
                Else
                    Indx -= 1
                End If
            ElseIf Indx = 0 Then
                ' At the front of the route, the departure airport itself is not inserted.
                If TempWpt.Identifier.Contains(DepartureAirportICAOCode) = False Then
                    ActiveRouteWpts.Insert(0, TempWpt)
                End If
            End If
            Indx += 1
            FltPlanIndx += 1
        End While

        ' This links the last inserted waypoint to the waypoint that now follows it. If that
        ' waypoint has the same identifier, it is removed, and the link skips to the one after it.
        If Indx < ActiveRouteWpts.Count Then
            If TempWpt IsNot Nothing Then
                If TempWpt.Identifier = ActiveRouteWpts(Indx).Identifier Then
                    ' duplicate waypoint
                    ActiveRouteWpts.RemoveAt(Indx)
                    If Indx < ActiveRouteWpts.Count Then
                        ActiveRouteWpts(Indx).PreviousWaypoint = TempWpt
                        TempWpt.SubsequentWaypoint = ActiveRouteWpts(Indx)
                    End If
                Else
                    ActiveRouteWpts(Indx).PreviousWaypoint = TempWpt
                    TempWpt.SubsequentWaypoint = ActiveRouteWpts(Indx)
                End If
            End If
        End If

        Return Indx

    End Function

    ''' <summary>
    ''' Nothing changes unless both the planned ground speed and the cruise altitude are positive.
    ''' </summary>
    Public Sub CalcEnrouteSpeedsAndAltitudesAndRemoveTOD()

        If PlanGrndSpeed <= 0 OrElse CruiseAltitude <= 0 Then
            Return
        End If
        ' Add target speed and altitude based on user provided speed and/or altitude constraints
        For Each FPW In ActiveRouteWpts
            If FPW.SpeedConstraint = SpeedConstraint.AllAircraft AndAlso FPW.FirstSpeed IsNot Nothing Then
                FPW.TargetSpeed = CInt(FPW.FirstSpeed)
            ElseIf FPW.SecondSpeed IsNot Nothing AndAlso CBool(FPW.SecondSpeed) Then
                FPW.TargetSpeed = CInt(FPW.SecondSpeed)
            Else
                ' Only unset speeds or earlier calculated speeds are overwritten. This keeps
                ' user-set speeds across repeated calls.
                If FPW.TargetSpeed <= 0 OrElse (FPW.TargetSpeed > 0 AndAlso FPW.TargetSpeedCalculated = True) Then
                    FPW.TargetSpeed = CInt(PlanGrndSpeed)
                    FPW.TargetSpeedCalculated = True
                End If
            End If
            ' Constraint codes of 9 and above, or any constraint while airway restrictions are
            ' ignored, get the cruise altitude.
            If CInt(FPW.AltitudeConstraint) < 9 AndAlso
                modP2ADataGlobal.gIgnoreAirwayAltitudeRestrictions = False Then
                Select Case FPW.AltitudeConstraint
                    Case AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.BetweenAlt1AndAlt2
                        ' if AppTrans. Alt is higher than cruise altitude for ARR
                        ' if AppTrans. Alt is lower than cruise altitude for DEP
                        ' if NOT AppTrans. Set FPW Target Alt using FPW alt1 and alt2
                        If FPW.OwnerType = FPWptOwnerType.SID OrElse FPW.OwnerType = FPWptOwnerType.STAR Then
                            If FPW.TargetAltitude > FPW.FirstAltitude Then
                                ' Alt1 is above planned Cruiue Altitude - change Cruise for this segment to the highest of alt1 and 2
                                FPW.TargetAltitude = modP2ADataGlobal.CalculateBearingBasedAltitude(CInt(FPW.SecondAltitude), RouteBearing, Type = FlightPlanType.VFR, False)
                            ElseIf FPW.TargetAltitude < FPW.SecondAltitude Then
                                ' Alt1 is below planned Cruiue Altitude - change Cruise for this segment to the lowest of alt1 and 2
                                FPW.TargetAltitude = modP2ADataGlobal.CalculateBearingBasedAltitude(CInt(FPW.FirstAltitude), RouteBearing, Type = FlightPlanType.VFR, True)
                            End If
                        Else
                            If FPW.TargetAltitude > FPW.SecondAltitude Then
                                ' Alt2 is below planned Cruiue Altitude - change Cruise for this segment to lower of alt1 and 2
                                FPW.TargetAltitude = modP2ADataGlobal.CalculateBearingBasedAltitude(CInt(FPW.SecondAltitude), RouteBearing, Type = FlightPlanType.VFR, False)
                            ElseIf FPW.TargetAltitude < FPW.FirstAltitude Then
                                ' Resulting Cruiue Altitude is above alt2 - change Cruise for this segment to higher of alt1 and 2
                                FPW.TargetAltitude = modP2ADataGlobal.CalculateBearingBasedAltitude(CInt(FPW.FirstAltitude), RouteBearing, Type = FlightPlanType.VFR, True)
                            End If
                        End If
                    Case AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.AboveAltitude1
                        ' if AppTrans. Alt is higher than cruise altitude for ARR
                        If FPW.TargetAltitude < FPW.FirstAltitude Then
                            FPW.TargetAltitude = CInt(FPW.FirstAltitude)
                        Else
                            FPW.TargetAltitude = CruiseAltitude
                        End If
                    Case AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.AtAltitude1
                        FPW.TargetAltitude = CInt(FPW.FirstAltitude)
                    Case AltitudeConstraint.ATC_BelowAltitude, AltitudeConstraint.BelowAltitude1
                        ' if AppTrans. Alt is lower than cruise altitude for ARR
                        If FPW.TargetAltitude > FPW.FirstAltitude Then
                            FPW.TargetAltitude = CInt(FPW.FirstAltitude)
                        Else
                            FPW.TargetAltitude = Math.Min(CruiseAltitude, CInt(FPW.FirstAltitude))
                        End If
                    Case Else
                        FPW.TargetAltitude = CruiseAltitude
                        FPW.TargetAltitudeCalculated = True
                End Select
            Else
                FPW.TargetAltitude = CruiseAltitude
                FPW.TargetAltitudeCalculated = True
            End If
        Next
        'Set proper target altitude based on cruise altitude
        For I = ActiveRouteWpts.Count - 2 To 0 Step -1
            If ActiveRouteWpts(I).TargetAltitudeCalculated = True Then
                ActiveRouteWpts(I).TargetAltitude = Math.Min(ActiveRouteWpts(I + 1).TargetAltitude, ActiveRouteWpts(I).TargetAltitude)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the route index of the first STAR waypoint, or else the first approach waypoint, or
    ''' else the last index. That is -1 for an empty route.
    ''' </summary>
    Private Function CalcRouteTODIndex() As Integer

        Dim FPTODIndx As Integer

        ' if not top of descent WPT or APP Entry WPT was passed calculate endpoints
        FPTODIndx = Route.Count - 1

        ' Check if STAR is active and if an ACTIVE STAR wpt is in the route
        ' if so, This is the last flight plan wpt.
        If ActiveSTARPlan IsNot Nothing Then
            Dim FPWptSTAR = ActiveSTARPlan.ActiveWaypoints.Where(Function(f) f.OwnerType = FPWptOwnerType.STAR).Select(Function(f) f).FirstOrDefault
            If FPWptSTAR IsNot Nothing Then
                ' IndexOf gives -1 when this waypoint is not in Route. The value is then not Count
                ' - 1, so the approach check is skipped and -1 is returned.
                FPTODIndx = Route.IndexOf(FPWptSTAR)
            End If
        End If
        ' If TOD wpt was not initiated, check the approach list for the next step
        If FPTODIndx = Route.Count - 1 Then
            If ActiveApproachPlan IsNot Nothing Then
                Dim FPWptAPP = ActiveApproachPlan.ActiveWaypoints.Where(Function(f) f.OwnerType = FPWptOwnerType.Approach).Select(Function(f) f).FirstOrDefault
                If FPWptAPP IsNot Nothing Then
                    FPTODIndx = Route.IndexOf(FPWptAPP)

                End If
            End If
        End If
        Return FPTODIndx

    End Function
    ''' <summary>
    ''' Returns the index of the last SID waypoint, or 0 when there is no SID with at least two
    ''' waypoints. Item 0 is the runway or airport, and the loop stops at 1.
    ''' </summary>
    Private Function ProcessIntoSID() As Integer
        Dim SIDStartIndx As Integer

        If ActiveSIDPlan Is Nothing Then
            Return 0
        End If
        If ActiveSIDPlan.ActiveWaypoints Is Nothing Then
            Return 0
        End If
        If ActiveSIDPlan.ActiveWaypoints.Count < 2 Then
            Return 0
        End If

        ' Set AltToReach to current altitude for when the departure airport is not in the FP
        Dim AltitudeCrossingAirport As Integer = CruiseAltitude
        'Check if any route wpts have been set, use first route pt alt if available
        If ActiveRouteWpts IsNot Nothing AndAlso
            ActiveRouteWpts.Count > 0 Then
            ' The first route waypoint's altitude is used only when it is below cruise.
            If ActiveRouteWpts.First.TargetAltitude < CruiseAltitude Then
                AltitudeCrossingAirport = ActiveRouteWpts.First.TargetAltitude
            End If
        End If
        Dim GroundSpeed = CInt(PlanGrndSpeed)
        Dim SpeedConstraintPresent As SpeedConstraint = SpeedConstraint.NoRestriction
        With ActiveSIDPlan.ActiveWaypoints
            If .First.Type = FPWaypointType.Runway OrElse .First.Type = FPWaypointType.Airport Then
                .First.TargetAltitude = .First.Tag.TargetAltitude
                .First.TargetSpeed = 0
            End If
            ' This walks backwards from the last SID waypoint. Each waypoint without a constraint
            ' inherits the altitude carried from the waypoint after it.
            For I = .Count - 1 To 1 Step -1
                If CruiseAltitude > 0 Then
                    .Item(I).TargetAltitudeCalculated = False
                    ' Codes of 9 and above enter the Select even without a first altitude. None of
                    ' its cases match them, so the target they already hold is carried back
                    ' unchanged.
                    If (.Item(I).AltitudeConstraint <> AltitudeConstraint.NoRestriction AndAlso
                        .Item(I).FirstAltitude IsNot Nothing) OrElse
                        CInt(.Item(I).AltitudeConstraint) >= CInt(9) Then
                        Select Case .Item(I).AltitudeConstraint
                            Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                                .Item(I).TargetAltitude = AltitudeCrossingAirport
                            Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude
                                .Item(I).TargetAltitude = CInt(.Item(I).FirstAltitude)
                            Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude
                                .Item(I).TargetAltitude = CInt(.Item(I).FirstAltitude)
                            Case AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.BetweenAlt1AndAlt2
                                If .Item(I).TargetAltitude > .Item(I).FirstAltitude Then
                                    .Item(I).TargetAltitude = CInt(.Item(I).FirstAltitude)
                                ElseIf .Item(I).TargetAltitude < .Item(I).SecondAltitude Then
                                    .Item(I).TargetAltitude = CInt(.Item(I).SecondAltitude)
                                End If
                        End Select
                    Else
                        .Item(I).TargetAltitude = AltitudeCrossingAirport
                        .Item(I).TargetAltitudeCalculated = False
                    End If
                    AltitudeCrossingAirport = .Item(I).TargetAltitude
                End If
                If PlanGrndSpeed > 0 Then
                    ' Once an AllAircraft constraint is met, every earlier waypoint also clamps
                    ' the running speed, so speed can only fall towards the runway. For example,
                    ' running 280 with first 230 and second 210 gives Max(210, Min(230, 280)) =
                    ' 230.
                    If .Item(I).SpeedConstraint = SpeedConstraint.AllAircraft OrElse
                        SpeedConstraintPresent = SpeedConstraint.AllAircraft Then
                        SpeedConstraintPresent = SpeedConstraint.AllAircraft
                        If .Item(I).FirstSpeed IsNot Nothing Then
                            If CInt(.Item(I).FirstSpeed) > 0 Then
                                If .Item(I).SecondSpeed IsNot Nothing AndAlso CInt(.Item(I).SecondSpeed) > 0 Then
                                    GroundSpeed = Math.Max(CInt(.Item(I).SecondSpeed), Math.Min(CInt(.Item(I).FirstSpeed), GroundSpeed))
                                Else
                                    GroundSpeed = Math.Min(CInt(.Item(I).FirstSpeed), GroundSpeed)
                                End If
                            End If
                        End If
                        .Item(I).TargetSpeed = GroundSpeed
                        .Item(I).TargetSpeedCalculated = False
                        Continue For
                    ElseIf .Item(I).SecondSpeed IsNot Nothing AndAlso CBool(.Item(I).SecondSpeed) Then
                        .Item(I).TargetSpeed = CInt(.Item(I).SecondSpeed)
                        GroundSpeed = .Item(I).TargetSpeed
                        .Item(I).TargetSpeedCalculated = False
                        Continue For
                    Else
                        ' Below 10000 ft, the speed is capped at 250.
                        If .Item(I).TargetAltitude > 10000 Then
                            .Item(I).TargetSpeed = CInt(PlanGrndSpeed)
                        Else
                            ' This is to bee consistent with MSFS Default behavior but is a problem in a scenario containing obstacles.
                            .Item(I).TargetSpeed = CInt(Math.Min(PlanGrndSpeed, 250))
                        End If
                    End If
                End If
            Next
            SIDStartIndx = .Count - 1
        End With
        Return SIDStartIndx
    End Function

    Private Sub CalcInactiveDistGSTime(ByRef UseFPW As FPWpt)
        ' The link to the previous waypoint is rebuilt from Route order. The first waypoint, or
        ' one that is not in Route, gets no distance or time.
        If UseFPW.PreviousWaypoint Is Nothing OrElse (UseFPW.TargetSpeed = 0 AndAlso PlanGrndSpeed = 0) Then
            Dim WptIndx As Integer
            WptIndx = Route.IndexOf(UseFPW)
            If WptIndx >= 1 Then
                UseFPW.PreviousWaypoint = Route.Item(WptIndx - 1)
                Route.Item(WptIndx - 1).SubsequentWaypoint = UseFPW
            Else
                Exit Sub
            End If
        End If
        If UseFPW.TargetSpeed = 0 Then
            UseFPW.TargetSpeed = CInt(PlanGrndSpeed)
            UseFPW.TargetSpeedCalculated = True
        End If


        If UseFPW.PreviousWaypoint.Position IsNot Nothing Then
            If UseFPW.Position IsNot Nothing Then
                UseFPW.TrackDistance = UseFPW.PreviousWaypoint.Position.DistanceTo(UseFPW.Position)
                If UseFPW.TargetSpeed > 0 Then
                    ' TrackETE keeps its old value when the distance or speed is zero.
                    If UseFPW.TrackDistance > 0 Then
                        ' For example, 10 at 240 gives 2.5 minutes, which becomes 2 min 30 s. A
                        ' seconds value that rounds to 60 is carried into the minutes by TimeSpan.
                        Dim totalMinutes As Single = (UseFPW.TrackDistance / UseFPW.TargetSpeed) * 60 ' convert nm to minutes
                        Dim snds As Single = totalMinutes Mod 1
                        snds *= 60 ' convert fraction of minute to seconds
                        UseFPW.TrackETE = New TimeSpan(0, CInt(Math.Floor(totalMinutes)), CInt(Math.Round(snds)))
                    End If
                End If
            End If
        End If

    End Sub

End Class
