' Builds the IFR arrival setup for a flight plan: it picks the arrival runway, then decides which
' STAR and approach to fly, and can drop a STAR that would take the aircraft out of its way.
' AssignRunwayApproachAndSTAR does the full selection. ReconcileSTAR re-runs only the
' STAR-versus-approach checks for a given STAR. Both share the two plan fields: ReconcileSTAR
' reads the approach already held in mActiveApproachPlan, so it does nothing useful until an
' approach has been assigned. A small VFR routine sets the departure runway and marks VFR
' departure setup complete.
Imports P2A2021

Partial Public Class Airport

    ''' <summary>
    ''' Approach chosen by the last assignment. It is read and may be replaced by ReconcileSTAR, so
    ''' whichever routine runs last decides its value.
    ''' </summary>
    Private mActiveApproachPlan As ApproachPlan
    ''' <summary>
    ''' STAR paired with mActiveApproachPlan. Nothing means the arrival goes straight to the
    ''' approach with no STAR.
    ''' </summary>
    Private mActiveSTARPlan As STARPlan

    ''' <summary>
    ''' Returns True on every path, so callers get no failure signal from the result; the work is in
    ''' the side effects on the runway, the two plan fields, FP.ActiveApproachPlan and FP.Route.
    ''' ForceSTAR only matters when the flight plan has no STAR and ATC assigns STARs.
    ''' ApproachCreate turns on the later STAR-versus-approach reconciliation.
    ''' </summary>
    Private Function AssignRunwayApproachAndSTAR(FP As FltPlan, cd As String, ForceSTAR As Boolean, ApproachCreate As Boolean, Optional FCArrivalRwy As Runway = Nothing, Optional ForceReset As Boolean = False) As Boolean

        '11/30/2010 Initial version of the rtn.

        If (gForcePilotRunwaySelect OrElse ForceReset) AndAlso FCArrivalRwy IsNot Nothing Then
            SetIFRArrivalRunway(FCArrivalRwy, True)
        ElseIf gForceArrRwy Then
            If UserSelectedArrRwy IsNot Nothing Then
                SetIFRArrivalRunway(UserSelectedArrRwy, True)
            ElseIf gForcePilotRunwaySelect AndAlso FP.ActiveApproachPlan IsNot Nothing Then
                SetIFRArrivalRunway(FP.ActiveApproachPlan.Runway, True)
            ElseIf FCArrivalRwy IsNot Nothing Then
                SetIFRArrivalRunway(FCArrivalRwy, True)
            Else
                ' No runway is passed here, so FCArrivalRwy is filled from ActiveArrivalRunway
                ' afterwards. That gives the approach-type lookup below a runway to work from.
                SetIFRArrivalRunway(Nothing, False)
                FCArrivalRwy = ActiveArrivalRunway
            End If
        ElseIf gForcePilotRunwaySelect AndAlso FP.ActiveApproachPlan IsNot Nothing Then
            SetIFRArrivalRunway(FP.ActiveApproachPlan.Runway, True)
        ElseIf FCArrivalRwy IsNot Nothing Then
            SetIFRArrivalRunway(FCArrivalRwy, True)
        Else
            SetIFRArrivalRunway(Nothing, False)
            FCArrivalRwy = ActiveArrivalRunway
        End If

        ' With no approach type code given, the preferred type for the chosen runway is used.
        ' If(...) takes FCArrivalRwy when set and falls back to IFRArrivalRunway.
        If String.IsNullOrEmpty(cd) Then
            SetPreferredApprType(If(FCArrivalRwy, IFRArrivalRunway).Name)
            cd = PreferredApprType
        End If

        ' Shortcut path when the runway was forced or ATC assigns neither STARs nor approaches.
        ' The flight plan's own STAR and approach are kept if they fit the selected runway, and
        ' the method may return before anything is rebuilt.
        If (gForcePilotRunwaySelect Or gForceArrRwy) OrElse
        (Not gATCAssignsSTARs AndAlso Not gATCAssignsApproaches) Then


            ' A STAR for another runway is cleared rather than converted here. If no early return
            ' happens, it is rebuilt after the reset below.
            If FP.ActiveSTARPlan IsNot Nothing Then
                If FP.ActiveSTARPlan.RunwayName = IFRArrivalRunway.Name Then
                    mActiveSTARPlan = FP.ActiveSTARPlan
                Else
                    mActiveSTARPlan = Nothing
                End If
            End If
            If FP.ActiveApproachPlan IsNot Nothing Then
                If FP.ActiveApproachPlan.RunwayName = IFRArrivalRunway.Name Then
                    ' The pattern types are not reused as they stand. They go down the else branch
                    ' and are converted to an equivalent approach for the selected runway.
                    If FP.ActiveApproachPlan.Type <> ApproachType.VFRPattern AndAlso
                       FP.ActiveApproachPlan.Type <> ApproachType.VFROverheadPattern Then
                        mActiveApproachPlan = FP.ActiveApproachPlan
                        ' The method returns early only when a STAR was kept or ATC does not hand
                        ' out STARs; otherwise it falls through to look for one.
                        If Not mActiveSTARPlan Is Nothing OrElse Not gATCAssignsSTARs Then Return True
                    Else
                        mActiveApproachPlan = GetEquivalentApproachPlan(IFRArrivalRunway, FP.ActiveApproachPlan, GetPreviousArrivalWpt(FP, True))
                        FP.ActiveApproachPlan = mActiveApproachPlan
                        If FP.ActiveSTARPlan Is Nothing Then Return True
                    End If
                Else
                    ' The runway changed, so the filed approach is mapped onto the new runway from
                    ' the previous arrival waypoint. The flight plan is updated to match.
                    mActiveApproachPlan = GetEquivalentApproachPlan(IFRArrivalRunway, FP.ActiveApproachPlan, GetPreviousArrivalWpt(FP, True))
                    FP.ActiveApproachPlan = mActiveApproachPlan
                    If FP.ActiveSTARPlan Is Nothing Then Return True
                End If
            End If
        End If

        ' Full selection starts here from empty plans, with ActiveArrivalRunway kept in step with
        ' the IFR arrival runway.
        mActiveSTARPlan = Nothing
        mActiveApproachPlan = Nothing
        ActiveArrivalRunway = IFRArrivalRunway '2/19/2014

        ' STAR choice: the filed STAR is kept when it serves this runway. Otherwise the same STAR
        ' name and enroute transition are mapped to the new runway. With no filed STAR, one is
        ' picked only when ATC assigns STARs and ForceSTAR is set.
        If FP.ActiveSTARPlan IsNot Nothing Then
            If FP.ActiveSTARPlan.RunwayName = IFRArrivalRunway.Name Then
                mActiveSTARPlan = FP.ActiveSTARPlan
            Else
                mActiveSTARPlan = GetEquivalentSTARPlan(IFRArrivalRunway.Name, FP.ActiveSTARPlan.Name, FP.ActiveSTARPlan.EnrouteTransitionName, FP)
            End If
        Else
            If gATCAssignsSTARs Then
                If ForceSTAR = True Then
                    mActiveSTARPlan = GetBestSTARPlan(IFRArrivalRunway.Name, FP)
                End If
            End If
        End If

        ' A filed approach is reused only if both the runway and the type code match cd. When ATC
        ' assigns approaches, its transition is then re-picked to join the chosen STAR.
        If FP.ActiveApproachPlan IsNot Nothing Then
            If FP.ActiveApproachPlan.RunwayName = IFRArrivalRunway.Name AndAlso FP.ActiveApproachPlan.ApproachTypeName = cd Then
                mActiveApproachPlan = FP.ActiveApproachPlan
                If gATCAssignsApproaches Then
                    mActiveApproachPlan.SetRecommendedTransition(FP, mActiveSTARPlan)
                End If
            Else
                ' When the approach must be rebuilt, it is anchored at the STAR's last waypoint if
                ' a STAR has waypoints. PrevWpt stays Nothing otherwise.
                Dim PrevWpt As FPWpt = Nothing
                If Not mActiveSTARPlan Is Nothing Then
                    If mActiveSTARPlan.ActiveWaypoints.Count > 0 Then
                        PrevWpt = mActiveSTARPlan.ActiveWaypoints.Last
                    End If
                End If
                ' Same type, different runway: map the filed approach across. A different type:
                ' create the recommended approach of type cd instead.
                If FP.ActiveApproachPlan.TypeName = cd Then
                    mActiveApproachPlan = GetEquivalentApproachPlan(IFRArrivalRunway, FP.ActiveApproachPlan, PrevWpt)
                Else
                    mActiveApproachPlan = CreateRecommendedApproachPlan(IFRArrivalRunway.Name, cd, FP, mActiveSTARPlan)
                End If
            End If
        Else
            mActiveApproachPlan = CreateRecommendedApproachPlan(IFRArrivalRunway.Name, cd, FP, mActiveSTARPlan)
        End If

        ' The STAR/approach reconciliation below runs only without forced STAR assignment and when
        ' ApproachCreate is set.
        If Not gForceSTARAssignment Then
            If ApproachCreate Then
                ' With evaluates mActiveSTARPlan once. The dot members keep referring to the STAR
                ' chosen above even after mActiveSTARPlan is set to Nothing inside the block,
                ' which the code relies on after the jumps to SkipSTARCheck.
                With mActiveSTARPlan
                    If mActiveSTARPlan IsNot Nothing AndAlso Not mActiveApproachPlan Is Nothing AndAlso gATCAssignsSTARs AndAlso gATCAssignsApproaches Then
                        Dim PrevWpt As FPWpt = GetPreviousArrivalWpt(FP, False)
                        Dim StartWpt As FPWpt = .ActiveWaypoints.First
                        Dim MaxAtOrAboveAlt As Integer = .AtOrAboveAltitudeConstraints.Max
                        ' The position-argument indexer is used as a distance throughout (it is
                        ' summed with TotalDistance below). For example, with a
                        ' departure-to-destination distance of 100, a STAR starting more than 115
                        ' from the departure airport is dropped.
                        If StartWpt(FP.DepartureAirport.Position) > FP.DepartureAirport(FP.DestinationAirport.Position) + 15 Then
                            mActiveSTARPlan = Nothing
                            GoTo SkipSTARCheck
                        ElseIf gAcft IsNot Nothing AndAlso
                        Not gAcft.OnGround AndAlso MaxAtOrAboveAlt > FP.CruiseAltitude + 2000 Then
                            mActiveSTARPlan = Nothing
                            GoTo SkipSTARCheck
                        ElseIf Not gATCFlt Is Nothing AndAlso
                        Not gATCFlt.NextWaypoint Is Nothing AndAlso
                        gATCFlt.NextWaypoint.Identifier = mActiveApproachPlan.ActiveWaypoints.First.Identifier Then
                            mActiveSTARPlan = Nothing
                            GoTo SkipSTARCheck
                        End If
                        ' Side effect: the STAR's first waypoint gets its Track set to the
                        ' magnetic course from the previous waypoint. A turn of more than 90
                        ' degrees between the two tracks, for example 090 then 250, counts as a
                        ' reversal.
                        If StartWpt.Identifier <> PrevWpt.Identifier Then
                            StartWpt.Track = Geo.GetMagneticCourseDegrees(PrevWpt.Position, StartWpt.Position, MagVar)
                            If PrevWpt.Track > 0 Then
                                If Math.Abs(Geo.TurnToBearingDegrees(PrevWpt.Track, StartWpt.Track)) > 90 Then
                                    ' After a SID the STAR is dropped. Otherwise the route is
                                    ' trimmed backwards from PrevWpt, removing waypoints that lie
                                    ' closer to the runway than the STAR start. Trimming stops at
                                    ' the first waypoint that does not, and Route(0) is never
                                    ' removed.
                                    If PrevWpt.OwnerType = FPWptOwnerType.SID Then
                                        mActiveSTARPlan = Nothing
                                    Else
                                        Dim i As Integer = FP.Route.IndexOf(PrevWpt)
                                        If i > 0 Then
                                            For j = i To 1 Step -1
                                                If FP.Route(j)(IFRArrivalRunway.Position) < StartWpt(IFRArrivalRunway.Position) Then
                                                    FP.Route.RemoveAt(j)
                                                Else
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
SkipSTARCheck:
                        If Not mActiveSTARPlan Is Nothing Then
                            ' Maps the approach so that it starts from the STAR's last waypoint,
                            ' to see how the two join.
                            Dim NewSTARApp As ApproachPlan = GetEquivalentApproachPlan(mActiveApproachPlan.Runway, mActiveApproachPlan, .ActiveWaypoints.Last)
                            ' If the mapped approach begins where the STAR begins, the STAR adds
                            ' nothing. It is dropped and the approach is rebuilt from the last
                            ' enroute waypoint, else the SID's end, else the first route waypoint,
                            ' with a transition chosen without a STAR.
                            If NewSTARApp.ActiveWaypoints.First.Identifier = StartWpt.Identifier Then
                                mActiveSTARPlan = Nothing
                                If FP.ActiveRouteWpts.Count > 0 Then
                                    PrevWpt = FP.ActiveRouteWpts.Last
                                ElseIf Not FP.ActiveSIDPlan Is Nothing Then
                                    PrevWpt = FP.ActiveSIDPlan.ActiveWaypoints.Last
                                Else
                                    PrevWpt = FP.Route(0)
                                End If
                                NewSTARApp = GetEquivalentApproachPlan(mActiveApproachPlan.Runway, mActiveApproachPlan, PrevWpt)
                                NewSTARApp.SetRecommendedTransition(FP, Nothing)
                                mActiveApproachPlan = NewSTARApp
                            ElseIf NewSTARApp.ActiveWaypoints.First.Identifier = .ActiveWaypoints.Last.Identifier Then
                                mActiveApproachPlan = NewSTARApp
                            Else
                                ' Neither join works, so the STAR is weighed against going direct
                                ' to the current approach start.
                                Dim Wpt As FPWpt = mActiveApproachPlan.ActiveWaypoints.First
                                If FP.ActiveRouteWpts.Count > 0 Then
                                    PrevWpt = FP.ActiveRouteWpts.Last
                                End If
                                ' A last route waypoint with this coded identifier is passed over
                                ' in favour of the one before it. With only one route waypoint
                                ' there is no previous waypoint.
                                If Not PrevWpt Is Nothing AndAlso PrevWpt.Identifier = P2ATxtCode("@#[*41*]#@") Then
                                    If FP.ActiveRouteWpts.Count > 1 Then
                                        PrevWpt = FP.ActiveRouteWpts(FP.ActiveRouteWpts.Count - 2)
                                    Else
                                        PrevWpt = Nothing
                                    End If
                                End If
                                ' Distances are measured from the previous waypoint, or from the
                                ' departure airport when there is none.
                                Dim ReconcilePos As GeoPoint = FP.DepartureAirport.Position
                                If PrevWpt IsNot Nothing Then ReconcilePos = PrevWpt.Position
                                If .ActiveWaypoints.Last.Identifier <> Wpt.Identifier Then
                                    ' Route length via the STAR is the distance to the STAR start
                                    ' plus the STAR length plus the approach length. Going direct
                                    ' is the distance to the approach start plus the approach
                                    ' length.
                                    Dim DistToNewApp As Single = ReconcilePos(.ActiveWaypoints.FirstOrDefault.Position) + .TotalDistance + mActiveApproachPlan.TotalDistance
                                    Dim DistToOrigApp As Single = ReconcilePos(mActiveApproachPlan.ActiveWaypoints.FirstOrDefault.Position) + mActiveApproachPlan.TotalDistance
                                    ' The STAR counts as a detour only when it is more than 25
                                    ' percent longer. For example, a direct length of 40 gives a
                                    ' limit of 50, so 55 qualifies.
                                    If DistToNewApp > 1.25 * DistToOrigApp Then
                                        Dim TURNTOHDG As Integer = Geo.GetMagneticCourseDegrees(ReconcilePos, mActiveApproachPlan.ActiveWaypoints.FirstOrDefault.Position, MagVar)
                                        ' The rebuild happens only if the direct course is within
                                        ' 70 degrees of the runway heading. The STAR is dropped
                                        ' only when a new approach is actually returned.
                                        If TURNTOHDG > 0 Then
                                            If Math.Abs(Geo.TurnToBearingDegrees(TURNTOHDG, mActiveApproachPlan.Runway.Heading)) < 70 Then
                                                Dim NewApp = FP.DestinationAirport.CreateRecommendedApproachPlan(mActiveApproachPlan.RunwayName, mActiveApproachPlan.ApproachTypeName, FP, mActiveSTARPlan)
                                                If Not NewApp Is Nothing Then
                                                    mActiveSTARPlan = Nothing
                                                    mActiveApproachPlan = NewApp
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf Not PrevWpt Is Nothing AndAlso PrevWpt.Identifier = Wpt.Identifier Then
                                    mActiveSTARPlan = Nothing
                                End If
                                ' Intercept check: the angle between the course from the STAR's
                                ' end to the approach start and the approach's first leg. If the
                                ' STAR ends within 0.1 of the approach start, the second approach
                                ' waypoint is aimed at instead. This needs at least two approach
                                ' waypoints.
                                If Not mActiveSTARPlan Is Nothing AndAlso Not mActiveApproachPlan Is Nothing Then
                                    Dim TURNTOHDG As Integer = Geo.GetMagneticCourseDegrees(mActiveSTARPlan.ActiveWaypoints.Last.Position, mActiveApproachPlan.ActiveWaypoints.First.Position, MagVar)
                                    If mActiveSTARPlan.ActiveWaypoints.Last.Position(mActiveApproachPlan.ActiveWaypoints.First.Position) < 0.1 Then
                                        TURNTOHDG = Geo.GetMagneticCourseDegrees(mActiveSTARPlan.ActiveWaypoints.Last.Position, mActiveApproachPlan.ActiveWaypoints(1).Position, MagVar)
                                    End If
                                    Dim AppAngle As Integer = Math.Abs(Geo.GetTurnToCourseDegrees(TURNTOHDG, Geo.GetMagneticCourseDegrees(mActiveApproachPlan.ActiveWaypoints.First.Position, mActiveApproachPlan.ActiveWaypoints(1).Position, MagVar)))
                                    ' Only sharp joins over 90 degrees are examined, and the STAR
                                    ' is only dropped if coming from the previous waypoint gives a
                                    ' gentler join.
                                    If AppAngle > 90 AndAlso Not PrevWpt Is Nothing Then

                                        Dim PrevAppAngle As Integer = Math.Abs(Geo.GetTurnToCourseDegrees(Geo.GetMagneticCourseDegrees(PrevWpt.Position, mActiveApproachPlan.ActiveWaypoints.First.Position, MagVar), Geo.GetMagneticCourseDegrees(mActiveApproachPlan.ActiveWaypoints.First.Position, mActiveApproachPlan.ActiveWaypoints(1).Position, MagVar)))

                                        If PrevAppAngle < AppAngle Then
                                            ' For these approach types, the STAR is dropped if any
                                            ' of three tests holds. The first is that the previous
                                            ' waypoint is nearer the approach start than the STAR
                                            ' end. The second is that the previous waypoint's join
                                            ' is under 90 while the STAR's is over and the STAR
                                            ' end is not manually terminated. The third is that
                                            ' the previous join is under 45 and the previous
                                            ' waypoint is less than twice as far, for example 15
                                            ' against a STAR end at 10.
                                            If {ApproachType.GPS, ApproachType.ILS, ApproachType.RNAV, ApproachType.LDA, ApproachType.IGS}.Contains(mActiveApproachPlan.Type) Then
                                                If PrevWpt.Position(mActiveApproachPlan.ActiveWaypoints.First.Position) < mActiveSTARPlan.ActiveWaypoints.Last.Position(mActiveApproachPlan.ActiveWaypoints.First.Position) OrElse
                                                (PrevAppAngle < 90 AndAlso AppAngle > 90 AndAlso Not mActiveSTARPlan.ActiveWaypoints.Last.ManualTermination) OrElse
                                                (PrevAppAngle < 45 AndAlso PrevWpt.Position(mActiveApproachPlan.ActiveWaypoints.First.Position) < 2 * mActiveSTARPlan.ActiveWaypoints.Last.Position(mActiveApproachPlan.ActiveWaypoints.First.Position)) Then
                                                    mActiveSTARPlan = Nothing
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                ' Last chance: if the airport's recommended approach from the STAR
                                ' end uses a transition named after the STAR's first waypoint,
                                ' that approach is built directly and the STAR is no longer
                                ' needed.
                                If Not mActiveSTARPlan Is Nothing Then
                                    Dim NewAR As FINALApproach = mActiveSTARPlan.Airport.GetRecommendedApproach(mActiveSTARPlan.RunwayName, mActiveApproachPlan.ApproachTypeName.Trim, mActiveSTARPlan.ActiveWaypoints.LastOrDefault, mActiveSTARPlan.ActiveWaypoints.LastOrDefault.Identifier)
                                    If Not NewAR Is Nothing Then
                                        If Not String.IsNullOrEmpty(NewAR.ActiveApproachTransitionName) Then
                                            If NewAR.ActiveApproachTransitionName = mActiveSTARPlan.ActiveWaypoints.FirstOrDefault.Identifier Then
                                                mActiveApproachPlan = New ApproachPlan(NewAR)
                                                mActiveSTARPlan = Nothing
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End With
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Applies the same drop-or-keep tests as the assignment above to a supplied STAR against the
    ''' approach already in mActiveApproachPlan. It writes the survivor to mActiveSTARPlan only when
    ''' an approach is held; with no STAR or no approach, mActiveSTARPlan is left as it was. If ATC
    ''' does not assign both STARs and approaches, the STAR is stored unchanged.
    ''' </summary>
    Sub ReconcileSTAR(FP As FltPlan, RecSTARPlan As STARPlan)
        If RecSTARPlan IsNot Nothing Then
            If mActiveApproachPlan IsNot Nothing Then
                Dim ArrRwy As Runway = mActiveApproachPlan.Runway
                Dim AndSTARPlan As STARPlan = RecSTARPlan
                If AndSTARPlan IsNot Nothing AndAlso Not mActiveApproachPlan Is Nothing AndAlso gATCAssignsSTARs AndAlso gATCAssignsApproaches Then
                    Dim PrevWpt As FPWpt = GetPreviousArrivalWpt(FP, False)
                    Dim StartWpt As FPWpt = AndSTARPlan.ActiveWaypoints.First
                    Dim MaxAtOrAboveAlt As Integer = AndSTARPlan.AtOrAboveAltitudeConstraints.Max
                    If StartWpt(FP.DepartureAirport.Position) > FP.DepartureAirport(FP.DestinationAirport.Position) + 15 Then
                        AndSTARPlan = Nothing
                        GoTo SkipSTARCheck
                    ElseIf gAcft IsNot Nothing AndAlso
                    Not gAcft.OnGround AndAlso MaxAtOrAboveAlt > FP.CruiseAltitude + 2000 Then
                        AndSTARPlan = Nothing
                        GoTo SkipSTARCheck
                    ElseIf Not gATCFlt Is Nothing AndAlso
                    Not gATCFlt.NextWaypoint Is Nothing AndAlso
                    gATCFlt.NextWaypoint.Identifier = mActiveApproachPlan.ActiveWaypoints.First.Identifier Then
                        AndSTARPlan = Nothing
                        GoTo SkipSTARCheck
                    End If
                    If StartWpt.Identifier <> PrevWpt.Identifier Then
                        StartWpt.Track = Geo.GetMagneticCourseDegrees(PrevWpt.Position, StartWpt.Position, MagVar)
                        If PrevWpt.Track > 0 Then
                            If Math.Abs(Geo.TurnToBearingDegrees(PrevWpt.Track, StartWpt.Track)) > 90 Then
                                If PrevWpt.OwnerType = FPWptOwnerType.SID Then
                                    AndSTARPlan = Nothing
                                Else
                                    Dim i As Integer = FP.Route.IndexOf(PrevWpt)
                                    If i > 0 Then
                                        For j = i To 1 Step -1
                                            ' Same backward trim as above: route waypoints nearer
                                            ' the approach runway than the STAR start are removed
                                            ' until the first one that is not, leaving Route(0) in
                                            ' place.
                                            If FP.Route(j)(ArrRwy.Position) < StartWpt(ArrRwy.Position) Then
                                                FP.Route.RemoveAt(j)
                                            Else
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
SkipSTARCheck:
                    If Not AndSTARPlan Is Nothing Then
                        ' Unlike the full assignment, the test approach here is anchored at the
                        ' STAR's first waypoint, so the first branch fires when the approach
                        ' itself starts from there.
                        Dim NewSTARApp As ApproachPlan = GetEquivalentApproachPlan(mActiveApproachPlan.Runway, mActiveApproachPlan, StartWpt)
                        If NewSTARApp.ActiveWaypoints.First.Identifier = StartWpt.Identifier Then
                            AndSTARPlan = Nothing
                            If FP.ActiveRouteWpts.Count > 0 Then
                                PrevWpt = FP.ActiveRouteWpts.Last
                            ElseIf Not FP.ActiveSIDPlan Is Nothing Then
                                PrevWpt = FP.ActiveSIDPlan.ActiveWaypoints.Last
                            Else
                                PrevWpt = FP.Route(0)
                            End If
                            NewSTARApp = GetEquivalentApproachPlan(mActiveApproachPlan.Runway, mActiveApproachPlan, PrevWpt)
                            NewSTARApp.SetRecommendedTransition(FP, Nothing)
                            mActiveApproachPlan = NewSTARApp
                        ElseIf NewSTARApp.ActiveWaypoints.First.Identifier = AndSTARPlan.ActiveWaypoints.Last.Identifier Then
                            mActiveApproachPlan = NewSTARApp
                        Else
                            ' PrevWpt is not replaced by the last route waypoint here; it stays as
                            ' returned by GetPreviousArrivalWpt, and the departure airport stands
                            ' in when it is Nothing.
                            Dim Wpt As FPWpt = mActiveApproachPlan.ActiveWaypoints.First
                            Dim ReconcilePos As GeoPoint = FP.DepartureAirport.Position
                            If PrevWpt IsNot Nothing Then ReconcilePos = PrevWpt.Position
                            If AndSTARPlan.ActiveWaypoints.Last.Identifier <> Wpt.Identifier Then
                                Dim DistToNewApp As Single = ReconcilePos(AndSTARPlan.ActiveWaypoints.FirstOrDefault.Position) + AndSTARPlan.TotalDistance + mActiveApproachPlan.TotalDistance
                                Dim DistToOrigApp As Single = ReconcilePos(mActiveApproachPlan.ActiveWaypoints.FirstOrDefault.Position) + mActiveApproachPlan.TotalDistance
                                If DistToNewApp > 1.25 * DistToOrigApp Then
                                    ' The turn heading here is taken from PrevWpt's own position,
                                    ' not from ReconcilePos.
                                    Dim TURNTOHDG As Integer = Geo.GetMagneticCourseDegrees(PrevWpt.Position, mActiveApproachPlan.ActiveWaypoints.FirstOrDefault.Position, MagVar)
                                    If TURNTOHDG > 0 Then
                                        If Math.Abs(Geo.TurnToBearingDegrees(TURNTOHDG, mActiveApproachPlan.Runway.Heading)) < 70 Then
                                            ' The recommended approach is built against the
                                            ' supplied STAR. If one is returned, the STAR is
                                            ' dropped.
                                            Dim NewApp = FP.DestinationAirport.CreateRecommendedApproachPlan(mActiveApproachPlan.RunwayName, mActiveApproachPlan.ApproachTypeName, FP, RecSTARPlan)
                                            If Not NewApp Is Nothing Then
                                                AndSTARPlan = Nothing
                                                mActiveApproachPlan = NewApp
                                            End If
                                        End If
                                    End If
                                End If
                            ElseIf Not PrevWpt Is Nothing AndAlso PrevWpt.Identifier = Wpt.Identifier Then
                                AndSTARPlan = Nothing
                            End If
                            ' Course of the approach's first leg, computed before the STAR is
                            ' checked. It needs an approach with at least two waypoints.
                            Dim TURNTOHDG2 As Integer = Geo.GetMagneticCourseDegrees(mActiveApproachPlan.ActiveWaypoints.First.Position, mActiveApproachPlan.ActiveWaypoints(1).Position, MagVar)
                            If Not AndSTARPlan Is Nothing AndAlso Not mActiveApproachPlan Is Nothing Then
                                Dim STARAngle2End As Integer = Math.Abs(Geo.GetTurnToCourseDegrees(Geo.GetMagneticCourseDegrees(AndSTARPlan.ActiveWaypoints.Last.Position, mActiveApproachPlan.ActiveWaypoints.First.Position, MagVar), TURNTOHDG2))
                                If STARAngle2End > 90 AndAlso Not PrevWpt Is Nothing Then

                                    Dim PrevAppAngle As Integer = Math.Abs(Geo.GetTurnToCourseDegrees(Geo.GetMagneticCourseDegrees(PrevWpt.Position, mActiveApproachPlan.ActiveWaypoints.First.Position, MagVar), TURNTOHDG2))

                                    ' Same drop rules as the full assignment, without the
                                    ' manual-termination test: a previous waypoint closer to the
                                    ' approach start, or a join under 45 degrees at less than
                                    ' twice the STAR end's distance.
                                    If PrevAppAngle < STARAngle2End Then
                                        If {ApproachType.GPS, ApproachType.ILS, ApproachType.RNAV, ApproachType.LDA, ApproachType.IGS}.Contains(mActiveApproachPlan.Type) Then
                                            If PrevWpt.Position(mActiveApproachPlan.ActiveWaypoints.First.Position) < AndSTARPlan.ActiveWaypoints.Last.Position(mActiveApproachPlan.ActiveWaypoints.First.Position) OrElse
                                            (PrevAppAngle < 45 AndAlso PrevWpt.Position(mActiveApproachPlan.ActiveWaypoints.First.Position) < 2 * AndSTARPlan.ActiveWaypoints.Last.Position(mActiveApproachPlan.ActiveWaypoints.First.Position)) Then
                                                AndSTARPlan = Nothing
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            If Not AndSTARPlan Is Nothing Then
                                ' If the recommended approach's transition is named after the
                                ' STAR's first waypoint, that approach replaces the current one
                                ' and the STAR is dropped.
                                Dim NewAR As FINALApproach = AndSTARPlan.Airport.GetRecommendedApproach(AndSTARPlan.RunwayName, mActiveApproachPlan.ApproachTypeName.Trim, AndSTARPlan.ActiveWaypoints.LastOrDefault, AndSTARPlan.ActiveWaypoints.LastOrDefault.Identifier)
                                If Not NewAR Is Nothing Then
                                    If Not String.IsNullOrEmpty(NewAR.ActiveApproachTransitionName) Then
                                        If NewAR.ActiveApproachTransitionName = AndSTARPlan.ActiveWaypoints.FirstOrDefault.Identifier Then
                                            mActiveApproachPlan = New ApproachPlan(NewAR)
                                            AndSTARPlan = Nothing
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Whatever survived, possibly Nothing, becomes the active STAR.
                mActiveSTARPlan = AndSTARPlan
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets up the airport, then chooses the VFR departure runway. The requested runway is used
    ''' only when ForceRwy is set and a name is given; otherwise no runway is passed and the choice
    ''' is left to SetVFRDepartureRunway. It then marks the airport as running VFR with departure
    ''' setup complete.
    ''' </summary>
    Overloads Sub SetUpVFRDepartureOperations(Optional ByVal RequestedRWName As String = "", Optional ForceRwy As Boolean = False)

        'If this is done and was previously skipped due to SkipAirport Setups, need to correct here.
        SetUpAirport(Nothing, Nothing)

        '03/31/2013
        If Not ForceRwy OrElse String.IsNullOrEmpty(RequestedRWName) Then
            SetVFRDepartureRunway(Nothing, False)
        Else
            ' The name is looked up as given; the result is passed on even if the lookup finds
            ' nothing.
            Dim rw As Runway = GetRunway(RequestedRWName)
            SetVFRDepartureRunway(rw, True)
        End If

        ' These flags are set last, after the airport and runway setup calls.
        AirportOperationsType = FlightPlanType.VFR
        AirportVFRDepartureOperationsSetupComplete = True

        'a) VFR Departure pattern and climb out setup (should already be done)

    End Sub


End Class

