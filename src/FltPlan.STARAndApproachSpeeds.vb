' Computes planning target speeds, target altitudes, track distances and en-route times for the
' waypoints of the active STAR and approach procedures, and writes the results onto each FPWpt.
' The STAR calculation runs forward from the cruise altitude and planning ground speed, then steps
' backward to shape descents toward the last altitude-constrained waypoint, and may pop up a
' bearing-based altitude warning. The approach calculation starts from whatever target speed and
' altitude the last STAR waypoint currently holds, so its results follow from an earlier STAR
' calculation. It then walks the approach's altitude-constrained waypoints in order, using each as
' a floor. Two helpers supply a default en-route speed and a speed blended across the 10000
' altitude boundary.
Imports System.Math

Partial Public Class FltPlan

    ''' <summary>
    ''' Holds the altitude from the most recent pass-3 warning in CalcSTARSpeedsAndAltitudes; it is
    ''' only assigned when that warning fires.
    ''' </summary>
    Private mBearingBasedAltitude As Integer

    ''' <summary>
    ''' Returns True whenever the STAR has at least one active waypoint, even if a zero cruise
    ''' altitude or planning speed skipped every pass. Returns False when there is no STAR or it has
    ''' no waypoints.
    ''' </summary>
    Public Function CalcSTARSpeedsAndAltitudes() As Boolean
        '----------------------------------------------------------------------------------------------
        'Purpose:   Calculate Planning Speed, Track, Target Altitudes for STAR Waypoints, using
        '               processed Planning Speed, Cruise Altitude, Provides All speed constraint
        '----------------------------------------------------------------------------------------------
        If Not ActiveSTARPlan Is Nothing Then
            ' All three checks must pass before DisplayRoute is indexed below, since a missing
            ' STAR plan would make the later lookups meaningless.
            If Not ActiveSTARPlan.ActiveWaypoints Is Nothing Then
                If ActiveSTARPlan.ActiveWaypoints.Count > 0 Then
                    Dim STARStartIndex As Integer
                    ' FindLastIndex returns -1 when no waypoint has NextIsNewProcedure set, so the
                    ' +1 yields 0 and the first DisplayRoute entry is used.
                    STARStartIndex = Me.DisplayRoute.FindLastIndex(Function(X) X.NextIsNewProcedure) + 1
                    Dim altLastRouteWpt As Integer
                    altLastRouteWpt = Me.DisplayRoute(STARStartIndex).TargetAltitude
                    ' CurrAlt carries the previous waypoint's target altitude forward and starts
                    ' at cruise. CurrSpeed starts at the planning ground speed truncated to
                    ' Integer.
                    Dim CurrAlt As Integer = Me.CruiseAltitude
                    Dim CurrSpeed As Integer = CInt(Me.PlanGrndSpeed)
                    ' Once an AllAircraft speed constraint is met, this stays AllAircraft for the
                    ' rest of the loop. Every later waypoint then repeats the locked speed.
                    Dim PrevSpeedConstraint As SpeedConstraint = SpeedConstraint.NoRestriction
                    With ActiveSTARPlan.ActiveWaypoints
                        If Me.CruiseAltitude > 0 Then
                            'Pass 1 of 3: Assign Target Speeds
                            If Me.PlanGrndSpeed > 0 Then
                                ' Pass 1 visits waypoints in order because CurrSpeed, CurrAlt and
                                ' the AllAircraft lock all depend on earlier waypoints.
                                For X As Integer = 0 To .Count - 1
                                    If .Item(X).SpeedConstraint = SpeedConstraint.AllAircraft _
                                    OrElse PrevSpeedConstraint = SpeedConstraint.AllAircraft Then
                                        'This waypoint must be flown exactly at the FirstSpeed
                                        'Any subsequent waypoints, no matter their speed constraint must be flown
                                        'at this speed until another AllAircraft speed constraint is hit.
                                        PrevSpeedConstraint = SpeedConstraint.AllAircraft
                                        ' A FirstSpeed of zero keeps the speed already locked. For
                                        ' example, a 210 constraint followed by an AllAircraft
                                        ' waypoint with FirstSpeed 0 keeps both at 210.
                                        If .Item(X).FirstSpeed > 0 Then CurrSpeed = CInt(.Item(X).FirstSpeed)
                                        .Item(X).TargetSpeed = CurrSpeed
                                        ' False marks the speed as published, so the 10000 speed
                                        ' cap at the end of this iteration leaves it alone.
                                        .Item(X).TargetSpeedCalculated = False
                                    Else

                                        'The speed constraint may be BetweenSpeed1AndSpeed2, but we're not
                                        '   going to use the second speed for planning.  The displayed
                                        '   speed constraint will let pilots limit to this second speed anyway
                                        'ATC Speed Constraints CANNOT be an ATC_BetweenSpeed1AndSpeed2 constraint
                                        'ATC Speed Constraints CANNOT be AtSpeed1 - they are ATC_AtSpeed1s
                                        If .Item(X).SecondSpeed Then
                                            ' Any nonzero SecondSpeed converts to True in the
                                            ' condition above, and that speed is used as a fixed,
                                            ' non-calculated target.
                                            .Item(X).TargetSpeed = CInt(.Item(X).SecondSpeed)
                                            .Item(X).TargetSpeedCalculated = False
                                        Else
                                            ' With CurrSpeed at zero or below, the waypoint falls
                                            ' back to the planning ground speed whatever its
                                            ' constraint is.
                                            If CurrSpeed > 0 Then
                                                If .Item(X).SpeedConstraint = SpeedConstraint.NoRestriction Then
                                                    .Item(X).TargetSpeed = CurrSpeed
                                                    .Item(X).TargetSpeedCalculated = True
                                                Else
                                                    'ATC Speed constraints may be NoRestriction, AtSpeed1 (Equal) or ATC_BetweenSpeed1and speed2s (FsPlan term NoRestriction)
                                                    'and may show in the STARS plan, but we will not use them for planning, only for published speed (display)
                                                    .Item(X).TargetSpeed = CInt(Me.PlanGrndSpeed)
                                                    .Item(X).TargetSpeedCalculated = True
                                                End If
                                            Else
                                                .Item(X).TargetSpeed = CInt(Me.PlanGrndSpeed)
                                                .Item(X).TargetSpeedCalculated = True
                                            End If
                                        End If
                                    End If
                                    ' TrackDistance and TrackETE are computed only once. A
                                    ' waypoint that already has a nonzero distance keeps both its
                                    ' stored distance and ETE.
                                    If .Item(X).TrackDistance = 0 Then
                                        '   Calculate Track Distance if not already
                                        Dim PrevWpt As FPWpt
                                        If X = 0 Then
                                            ' The first STAR waypoint takes its predecessor from
                                            ' DisplayRoute, so it must appear there at index 1 or
                                            ' later.
                                            PrevWpt = Me.DisplayRoute(Me.DisplayRoute.IndexOf(.Item(X)) - 1)
                                        Else
                                            PrevWpt = .Item(X - 1)
                                        End If
                                        .Item(X).TrackDistance = PrevWpt.Position(.Item(X).Position)
                                        ' Hours are distance divided by TargetSpeed. For example,
                                        ' 30 distance units at a target speed of 240 gives 0.125
                                        ' h, which is 7.5 minutes.
                                        .Item(X).TrackETE = TimeSpan.FromHours(.Item(X).TrackDistance / .Item(X).TargetSpeed)
                                    End If
                                    ' The search starts at X inclusive, so a waypoint with its own
                                    ' altitude constraint targets itself. A result of -1 means no
                                    ' constraint lies ahead.
                                    Dim NextWptWithAltConstraint As Integer = .FindIndex(X, Function(x1) x1.HasAltitudeConstraint)
                                    If .Item(X).TrackETE.TotalMinutes > 0 Then
                                        If NextWptWithAltConstraint > -1 Then
                                            Select Case .Item(NextWptWithAltConstraint).AltitudeConstraint
                                                Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                                                    ' Above-type constraints can only raise the target.
                                                    ' With a current target of 9000 and a constraint of
                                                    ' 11000, the result is 11000.
                                                    .Item(X).TargetAltitude = Max(.Item(X).TargetAltitude, .Item(NextWptWithAltConstraint).FirstAltitude.Value)
                                                Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude
                                                    .Item(X).TargetAltitude = .Item(NextWptWithAltConstraint).FirstAltitude
                                                Case AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.BetweenAlt1AndAlt2
                                                    'We want to max because often the next waypoint is a VOR on the same
                                                    'airway, and the airway might be ascending
                                                    .Item(X).TargetAltitude = Max(.Item(X).TargetAltitude, .Item(NextWptWithAltConstraint).SecondAltitude.Value)
                                            End Select
                                        End If
                                    Else
                                        ' A waypoint with no positive ETE keeps the previous
                                        ' waypoint's altitude, which is cruise for the first
                                        ' waypoint.
                                        .Item(X).TargetAltitude = CurrAlt
                                    End If
                                    .Item(X).TargetAltitudeCalculated = True
                                    ' Later waypoints use this as the altitude they inherit when
                                    ' their ETE is zero.
                                    CurrAlt = .Item(X).TargetAltitude

                                    If .Item(X).TargetSpeedCalculated Then
                                        ' Only calculated speeds are capped. At or below 10000 the
                                        ' cap is the lesser of 250 and the planning ground speed,
                                        ' so a 180 plan speed stays 180.
                                        If .Item(X).TargetAltitude <= 10000 Then
                                            .Item(X).TargetSpeed = CInt(Min(250, Me.PlanGrndSpeed))
                                        Else
                                            ' Item X+1 has not yet been visited by this pass, so
                                            ' its TargetAltitude here is the value it held before
                                            ' this call.
                                            If X < .Count - 1 AndAlso .Item(X + 1).TargetAltitude <= 10000 AndAlso .Item(X).TargetAltitude > 10000 Then
                                                .Item(X).TargetSpeed = CalcDescentGSatTargetAlt(.Item(X), .Item(X + 1))
                                            Else
                                                .Item(X).TargetSpeed = CInt(Me.PlanGrndSpeed)
                                            End If
                                        End If
                                    End If
                                Next

                                'Pass 2 of 3, now assign target altitudes
                                'if we can calculate it while backwards-seeking

                                'Find the last waypoint with a defined altitude
                                'Then step backwards from there computing climbs and descents
                                'Pilots can plan to cross these waypoints at a different altitude, but
                                'this default calculation of backward-climbs or descents will at least
                                'keep them from severely busting their en route altimeter
                                Dim PrevAltWptIndex As Integer
                                ' The result is -1 when no STAR waypoint has an altitude
                                ' constraint, in which case the backward loop works on the whole
                                ' list.
                                PrevAltWptIndex = .FindLastIndex(Function(x1) x1.HasAltitudeConstraint)

                                'We're going to do the descent calculations here
                                For X As Integer = .Count - 1 To 1 Step -1
                                    If X > PrevAltWptIndex Then
                                        If .Item(X).AltitudeConstraint = AltitudeConstraint.NoRestriction Then
                                            If PrevAltWptIndex > -1 Then
                                                ' This sets the predecessor to what it could descend
                                                ' from at DescentRate per ETE minute, capped at the
                                                ' last constrained waypoint's target. For example,
                                                ' at 5000 with a 4-minute ETE and a DescentRate of
                                                ' 1000, the result is 9000, capped to 8000 if the
                                                ' constraint target is 8000.
                                                .Item(X - 1).TargetAltitude = CInt(Min(.Item(PrevAltWptIndex).TargetAltitude, .Item(X).TargetAltitude + .Item(X).TrackETE.TotalMinutes * Me.DescentRate))
                                            Else
                                                ' With no constrained waypoint at all, the cap is
                                                ' the cruise altitude instead.
                                                .Item(X - 1).TargetAltitude = CInt(Min(Me.CruiseAltitude, .Item(X).TargetAltitude + .Item(X).TrackETE.TotalMinutes * Me.DescentRate))
                                            End If
                                        End If
                                    End If
                                Next

                                'Pass 3 of 3, warn if a published at-or-above altitude is higher than the cruise altitude
                                Dim AtOrAboveAlts As List(Of Integer) = ActiveSTARPlan.AtOrAboveAltitudeConstraints
                                If AtOrAboveAlts.Count > 0 Then
                                    ' Only the highest at-or-above constraint matters, because it
                                    ' is the only one compared against cruise.
                                    Dim HighestAtOrAboveAlt As Integer = AtOrAboveAlts.Max()
                                    ' A RouteBearing of 0 skips the warning entirely, so no
                                    ' bearing-based altitude is computed in that case.
                                    If Me.CruiseAltitude < HighestAtOrAboveAlt AndAlso Me.RouteBearing <> 0 Then
                                        mBearingBasedAltitude = CalculateBearingBasedAltitude(HighestAtOrAboveAlt, Me.RouteBearing, Me.Type = FlightPlanType.VFR, True)
                                        ' Only the computed altitude number appears in the message
                                        ' box, as an exclamation with an OK button owned by this
                                        ' form.
                                        MessageBox.Show(Me, "" & CStr(mBearingBasedAltitude) & "", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    End If
                                End If
                            End If
                        End If
                    End With
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns 250, or 280 when a callsign exists and reports IsHeavy. It is used as the speed
    ''' below 10000 in the descent blend.
    ''' </summary>
    Private Function DefaultEnrouteSpeed() As Integer
        Dim CurrSpeed As Integer = 250
        If Not gCallSign Is Nothing Then
            If gCallSign.IsHeavy Then CurrSpeed = 280
        End If
        Return CurrSpeed
    End Function

    ''' <summary>
    ''' Returns a speed rounded to a multiple of 5. Missing waypoints, zero altitudes or a zero next
    ''' ETE fall back to the default en-route speed.
    ''' </summary>
    Private Function CalcDescentGSatTargetAlt(ByVal CurrWpt As FPWpt, ByVal NextWpt As FPWpt) As Integer
        '-------------------------------------------------------------------------------
        'Purpose:   Calculate the appropriate ground speed at the target altitude
        '-------------------------------------------------------------------------------
        Dim DefaultSpeed As Integer = DefaultEnrouteSpeed()
        Dim ThisResult As Integer
        If CurrWpt Is Nothing OrElse NextWpt Is Nothing _
            OrElse CurrWpt.TargetAltitude = 0 _
            OrElse NextWpt.TargetAltitude = 0 _
            OrElse NextWpt.TrackETE = New TimeSpan Then
            Return DefaultSpeed
        ElseIf NextWpt.TargetAltitude < 10000 AndAlso CurrWpt.TargetAltitude >= 10000 Then
            ' Minutes needed to reach 10000 at DescentRate. From 14000 at 1000 per minute, this
            ' gives 4.
            Dim FpToGoTo10000 As Double = (CurrWpt.TargetAltitude - 10000) / Me.DescentRate
            If FpToGoTo10000 < NextWpt.TrackETE.TotalMinutes Then
                Dim FracPct As Double = FpToGoTo10000 / NextWpt.TrackETE.TotalMinutes
                ' The result weights the current speed by the fraction of the leg flown above
                ' 10000. With 4 of 8 minutes, a 300 current speed and a 250 default, the result is
                ' 0.5*300 + 0.5*250 = 275.
                ThisResult = CInt(FracPct * CurrWpt.TargetSpeed + (1.0 - FracPct) * DefaultSpeed)
            Else
                ' If the descent to 10000 takes at least the whole leg, the aircraft stays above
                ' 10000, so the planning ground speed is kept.
                ThisResult = CInt(Me.PlanGrndSpeed)
            End If
        ElseIf CurrWpt.TargetAltitude <= 10000 Then
            ThisResult = CInt(Min(CurrWpt.TargetSpeed, DefaultSpeed))
        Else
            ThisResult = CInt(Min(CurrWpt.TargetSpeed, Me.PlanGrndSpeed))
        End If
        ' Math.Round uses banker's rounding by default. For example, 272 becomes 54.4, rounds to
        ' 54, and returns 270.
        Return CInt(Round(ThisResult / 5, 0) * 5)
    End Function

    ''' <summary>
    ''' Returns 0 for VFR pattern approaches, missing or empty approaches, and any exception.
    ''' Otherwise it returns SID, route and STAR waypoint counts plus the approach count minus one.
    ''' </summary>
    Public Function CalcAPPRSpeedsAndAltitudesAndETE() As Integer
        '------------------------------------------------------------------------------------------------------
        'Purpose:
        '   Calculate Planning Speed, Track, Target Altitudes for APPR Waypoints,
        '       using processed Planning Speed, Cruise Altitude, Provides All speed constraint
        '   This will use speed and alt constraints on the APPR wpts to calculate the APPR wpts,
        '       starting from the last STAR wpt's target speed and altitude
        '------------------------------------------------------------------------------------------------------
        Try
            If Not Me.ActiveApproachPlan Is Nothing Then
                Select Case ActiveApproachPlan.Type
                    Case ApproachType.VFRPattern, ApproachType.VFROverheadPattern
                        Return 0
                End Select
                If Not Me.ActiveApproachPlan Is Nothing Then
                    If Not Me.ActiveApproachPlan.ActiveWaypoints Is Nothing Then
                        If Me.ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                            Dim CurrAlt As Integer = Me.CruiseAltitude
                            ' Descent in this method is fixed at 700 per ETE minute, independent
                            ' of DescentRate.
                            Dim MaxDescentRate As Integer = 700
                            Dim PlanSpeed As Integer = CInt(Me.PlanGrndSpeed)
                            If Not Me.ActiveSTARPlan Is Nothing Then
                                If Not Me.ActiveSTARPlan.ActiveWaypoints Is Nothing Then
                                    If Me.ActiveSTARPlan.ActiveWaypoints.Count > 0 Then
                                        ' Starting from the STAR's last targets keeps the approach
                                        ' continuous with the STAR calculation's output.
                                        CurrAlt = Me.ActiveSTARPlan.ActiveWaypoints.Last.TargetAltitude
                                        PlanSpeed = Me.ActiveSTARPlan.ActiveWaypoints.Last.TargetSpeed
                                        Dim PrevSpeedConstraint As SpeedConstraint = Me.ActiveSTARPlan.ActiveWaypoints.Last.SpeedConstraint
                                    End If
                                End If
                            End If
                            With Me.ActiveApproachPlan.ActiveWaypoints
                                'Grab the altitude constraint waypoints
                                Dim altWpts As List(Of FPWpt) = Me.ActiveApproachPlan.AltitudeConstrainedWaypoints
                                Dim NextInboundAltCstrdWptIndex As Integer = -1
                                ' Waypoints up to and including the first arc waypoint are skipped
                                ' for altitude assignment. A result of -1 means none are skipped.
                                Dim PrevAltWptIndex As Integer = .FindIndex(Function(d2) d2.Position.IsArc)
                                Dim NextInboundAltCstrd As Integer = 0
                                Dim ThisAGL As Integer = 0
                                If altWpts.Count > 0 Then
                                    ' Constrained waypoints are matched back to list positions by
                                    ' name, so the first waypoint with a matching name is the one
                                    ' used.
                                    NextInboundAltCstrdWptIndex = Me.ActiveApproachPlan.ActiveWaypoints.FindIndex(Function(d2) d2.Name = altWpts(0).Wpt.NAME)
                                End If
                                'For each waypoint, grab its speed and alt constraints
                                For X As Integer = 0 To .Count - 2
                                    If .Item(X).SpeedConstraint = SpeedConstraint.AllAircraft Then
                                        'This waypoint must be flown exactly at the FirstSpeed
                                        'Any subsequent waypoints, no matter their speed constraint must be flown
                                        'at this speed until another AllAircraft speed constraint is hit.
                                        If .Item(X).FirstSpeed > 0 Then PlanSpeed = CInt(.Item(X).FirstSpeed)
                                        .Item(X).TargetSpeed = PlanSpeed
                                        .Item(X).TargetSpeedCalculated = False
                                    Else
                                        ' As in the STAR pass, any nonzero SecondSpeed is taken as
                                        ' a fixed target speed.
                                        If .Item(X).SecondSpeed Then
                                            .Item(X).TargetSpeed = CInt(.Item(X).SecondSpeed)
                                            .Item(X).TargetSpeedCalculated = False
                                        Else
                                            If PlanSpeed > 0 AndAlso .Item(X).SpeedConstraint = SpeedConstraint.NoRestriction Then
                                                .Item(X).TargetSpeed = PlanSpeed
                                                .Item(X).TargetSpeedCalculated = True
                                            Else
                                                'SpeedConstraint must be AtSpeed1, or ATC_BetweenSpeed1and 2
                                                'ATC speed constraints are most likely NOT AtSpeed1, but ATC_BetweenSpeed1and 2
                                                If .Item(X).TargetSpeed = 0 Then
                                                    .Item(X).TargetSpeed = CInt(Me.PlanGrndSpeed)
                                                    .Item(X).TargetSpeedCalculated = True
                                                End If
                                            End If
                                        End If
                                    End If

                                    If X > PrevAltWptIndex Then
                                        ' Once X moves past the current constrained waypoint, the
                                        ' tracking advances to the next one in altWpts order, so
                                        ' ThisAGL always reflects the next constraint ahead.
                                        If NextInboundAltCstrdWptIndex > -1 AndAlso X > NextInboundAltCstrdWptIndex Then
                                            If NextInboundAltCstrd < altWpts.Count - 1 Then
                                                'Note that the last inbound altitude constrained wpt was reached, get the next one
                                                NextInboundAltCstrd += 1
                                                NextInboundAltCstrdWptIndex = Me.ActiveApproachPlan.ActiveWaypoints.FindIndex(Function(d2) d2.Name = altWpts(NextInboundAltCstrd).Wpt.NAME)
                                            End If
                                        End If
                                        If NextInboundAltCstrd > altWpts.Count - 1 Then NextInboundAltCstrdWptIndex = -1
                                        If NextInboundAltCstrdWptIndex > -1 Then
                                            If NextInboundAltCstrdWptIndex < Me.ActiveApproachPlan.ActiveWaypoints.Count Then
                                                If Not Me.ActiveApproachPlan.ActiveWaypoints.Item(NextInboundAltCstrdWptIndex).FirstAltitude Is Nothing Then
                                                    ' ThisAGL becomes the floor for calculated
                                                    ' altitudes, equal to the next constrained
                                                    ' waypoint's FirstAltitude, or 0 when that is
                                                    ' Nothing.
                                                    ThisAGL = Me.ActiveApproachPlan.ActiveWaypoints.Item(NextInboundAltCstrdWptIndex).FirstAltitude
                                                Else
                                                    ThisAGL = 0
                                                End If
                                            End If
                                        End If
                                        ' Together the two tests accept any constraint other than
                                        ' NoRestriction, as long as FirstAltitude has a value.
                                        If (.Item(X).AltitudeConstraint = AltitudeConstraint.AtAltitude1 OrElse .Item(X).AltitudeConstraint <> AltitudeConstraint.NoRestriction) _
                                        AndAlso Not .Item(X).FirstAltitude Is Nothing Then
                                            Dim ConstrainedAlt As Object
                                            If X = NextInboundAltCstrdWptIndex Then
                                                ' The constrained waypoint being targeted uses its
                                                ' own floor directly as the candidate altitude.
                                                ConstrainedAlt = ThisAGL
                                            ElseIf .Item(X).TrackETE.TotalMinutes > 0 Then
                                                ' The TrackETE read here is whatever was stored
                                                ' before this call, since distances and ETEs are
                                                ' only recomputed after this loop. The candidate
                                                ' descends 700 per minute, rounds to 100, never
                                                ' climbs, and never goes below the floor. For
                                                ' example, 6000 with 3 minutes gives 3900, and with
                                                ' 6 minutes gives 1800, raised to a 2500 floor.
                                                ConstrainedAlt = Max(Min(Round((CurrAlt - .Item(X).TrackETE.TotalMinutes * MaxDescentRate) / 100, 0) * 100, CurrAlt), ThisAGL)
                                            Else
                                                ConstrainedAlt = CurrAlt
                                            End If
                                            Select Case .Item(X).AltitudeConstraint
                                                Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                                                    If ConstrainedAlt < .Item(X).FirstAltitude Then
                                                        .Item(X).TargetAltitude = .Item(X).FirstAltitude
                                                    Else
                                                        .Item(X).TargetAltitude = CInt(ConstrainedAlt)
                                                    End If
                                                Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude
                                                    .Item(X).TargetAltitude = .Item(X).FirstAltitude
                                                Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude
                                                    If ConstrainedAlt > .Item(X).FirstAltitude Then
                                                        .Item(X).TargetAltitude = .Item(X).FirstAltitude
                                                    Else
                                                        .Item(X).TargetAltitude = CInt(ConstrainedAlt)
                                                    End If
                                                Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                                                    If ConstrainedAlt > .Item(X).FirstAltitude OrElse ConstrainedAlt < .Item(X).SecondAltitude Then
                                                        ' The condition treats FirstAltitude as the top and
                                                        ' SecondAltitude as the bottom. An out-of-range
                                                        ' candidate becomes the midpoint rounded down to
                                                        ' 100: top 5000 and bottom 3500 give
                                                        ' truncate(7.5)*100 + 3500 = 4200.
                                                        .Item(X).TargetAltitude = Convert.ToInt32((Math.Truncate(CDec((.Item(X).FirstAltitude - .Item(X).SecondAltitude) / 200)) * 100 + .Item(X).SecondAltitude).Value)
                                                    Else
                                                        .Item(X).TargetAltitude = CInt(ConstrainedAlt)
                                                    End If
                                            End Select
                                        Else
                                            If .Item(X).TrackETE.TotalMinutes > 0 Then
                                                ' Unconstrained waypoints use the same
                                                ' 700-per-minute descent with its floor. Only this
                                                ' branch marks the altitude as calculated.
                                                .Item(X).TargetAltitude = CInt(Max(Min(Round((CurrAlt - .Item(X).TrackETE.TotalMinutes * MaxDescentRate) / 100, 0) * 100, CurrAlt), ThisAGL))
                                            Else
                                                .Item(X).TargetAltitude = CurrAlt
                                            End If
                                            .Item(X).TargetAltitudeCalculated = True
                                        End If
                                        CurrAlt = .Item(X).TargetAltitude
                                        ' The 250 cap below 10000 applies only to calculated
                                        ' speeds, so published speeds are kept.
                                        If .Item(X).TargetAltitude < 10000 AndAlso .Item(X).TargetSpeedCalculated Then .Item(X).TargetSpeed = Min(250, .Item(X).TargetSpeed)
                                    End If
                                Next

                                'Track distance and time from the last waypoint before the approach
                                Dim LastASWpt As FPWpt
                                ' The leg into the first approach waypoint starts from the last
                                ' waypoint of the STAR, else the route, else the SID, else a
                                ' waypoint built from the departure airport.
                                If Not Me.ActiveSTARPlan Is Nothing AndAlso Me.ActiveSTARPlan.ActiveWaypoints.Count > 0 Then
                                    LastASWpt = Me.ActiveSTARPlan.ActiveWaypoints.Last
                                Else
                                    If Me.ActiveRouteWpts.Count > 0 Then
                                        LastASWpt = Me.ActiveRouteWpts.Last
                                    Else
                                        If Not Me.ActiveSIDPlan Is Nothing AndAlso Me.ActiveSIDPlan.ActiveWaypoints.Count > 0 Then
                                            LastASWpt = Me.ActiveSIDPlan.ActiveWaypoints.Last
                                        Else
                                            LastASWpt = New FPWpt(Me.DepartureAirport)
                                        End If
                                    End If
                                End If
                                .Item(0).TrackDistance = LastASWpt.Position(.Item(0).Position)
                                ' ETE is in whole seconds, computed as distance / speed * 3600.
                                ' Unlike later legs, this one has no speed floor.
                                .Item(0).TrackETE = New TimeSpan(0, 0, CInt(.Item(0).TrackDistance / .Item(0).TargetSpeed * 3600))
                                For X As Integer = 1 To .Count() - 1
                                    .Item(X).TrackDistance = Max(0.1, .Item(X - 1).Position(.Item(X).Position))
                                    ' Distances are floored at 0.1 and speeds at 150. For example,
                                    ' 0.1 at a speed of 120 uses 150 and gives 2.4 s, rounded to 2
                                    ' s.
                                    .Item(X).TrackETE = New TimeSpan(0, 0, CInt(.Item(X).TrackDistance / Max(150, .Item(X).TargetSpeed) * 3600))
                                Next
                                ' This runs after the ETE loop, so the last leg's ETE was already
                                ' computed with the 150 floor.
                                If .Last.TargetSpeed = 0 Then .Last.TargetSpeed = .Item(.Count - 2).TargetSpeed
                                Dim WptCount As Integer
                                If Not Me.ActiveSIDPlan Is Nothing Then WptCount = Me.ActiveSIDPlan.ActiveWaypoints.Count
                                If Not Me.ActiveRouteWpts Is Nothing Then WptCount += Me.ActiveRouteWpts.Count
                                If Not Me.ActiveSTARPlan Is Nothing Then WptCount += Me.ActiveSTARPlan.ActiveWaypoints.Count
                                ' The minus one leaves the final approach waypoint out of the
                                ' total.
                                WptCount += .Count() - 1
                                'Check terrain elevation
                                If Me.ActiveApproachPlan.ActiveWaypoints(0).Identifier = "HOOD" Then
                                    Dim MinAGL As Integer
                                    ' This reads the waypoint-1 target altitude set by the loop
                                    ' above, so it must run after that loop and needs at least two
                                    ' approach waypoints.
                                    MinAGL = Geo.GetMaxElevation(Me.ActiveApproachPlan.ActiveWaypoints(0).Position, Me.ActiveApproachPlan.ActiveWaypoints(1).Position, 1, 100)
                                    MinAGL = MinAGL + gMinApproachAGL
                                    ' The check only raises the target, never lowers it, when the
                                    ' highest terrain plus gMinApproachAGL exceeds it.
                                    If MinAGL > Me.ActiveApproachPlan.ActiveWaypoints(1).TargetAltitude Then
                                        Me.ActiveApproachPlan.ActiveWaypoints(1).TargetAltitude = MinAGL
                                    End If
                                End If
                                Return WptCount
                            End With
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            ' Failures are written to the trace output with the method label, and the function
            ' falls through to return 0.
            System.Diagnostics.Trace.WriteLine("CalcAPPRSpeedsAndAlt()" & ex.ToString)
        End Try
        Return 0
    End Function

End Class
