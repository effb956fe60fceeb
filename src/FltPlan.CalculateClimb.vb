' Works out target altitudes along the route's climb and picks the top-of-climb waypoint.
' CalculateClimb first lets UpdateCruiseAlt set altitudes on the active SID's waypoints. It then
' extrapolates each later waypoint's altitude from the one before it, using iClimbFPM and the leg
' time, and clamps the result to SID at/below limits and to waypoint constraints. The first
' waypoint that reaches CruiseAltitude becomes TOCWaypoint, and afterwards no waypoint is left
' above cruise.
Imports P2A2021
Imports System.Math

Partial Public Class FltPlan
    ''' <summary>
    ''' Multiplied by the minutes flown on a leg to give the altitude gained on that leg in
    ''' CalculateClimb.
    ''' </summary>
    Private iClimbFPM As Integer

    Public Sub CalculateClimb()
        Dim wpts As New List(Of FPWpt)
        Dim atbelowconstraints As New List(Of FPWpt)
        wpts.AddRange(Route)
        ' Start is the first index the climb loop recomputes; without a SID the loop climbs from
        ' index 0. With a SID it becomes the index of the SID's last active waypoint, or -1 if
        ' Route does not hold it.
        Dim Start As Integer = 1
        If ActiveSIDPlan IsNot Nothing Then
            ' This runs before the constraints are read so that SID waypoints already carry the
            ' target altitudes the loop's first leg climbs from.
            UpdateCruiseAlt()
            atbelowconstraints = ActiveSIDPlan.AtBelowOrBetweenAltitudeConstrainedWaypoints
            Start = wpts.IndexOf(ActiveSIDPlan.ActiveWaypoints.Last)
        End If
        Dim IASAtAlt As Integer = CalculateClimbIAS()
        ' The last waypoint is never climbed to. With an active approach, the climb stops just
        ' before the approach's first active waypoint, so approach altitudes are left alone.
        Dim iEnd As Integer = wpts.Count - 2
        If ActiveApproachPlan IsNot Nothing Then
            If ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                iEnd = wpts.IndexOf(ActiveApproachPlan.ActiveWaypoints.First) - 1
            End If
        End If
        ' A SID or approach waypoint missing from Route gives -1 here; TOCWaypoint is then cleared
        ' and no altitudes change.
        If Start < 0 OrElse iEnd < 0 Then
            TOCWaypoint = Nothing
            Exit Sub
        End If
        ' For example, with two waypoints iEnd is 0, so the cruise altitude goes straight onto the
        ' first waypoint.
        If wpts.Count < 3 OrElse (iEnd - Start < 1 AndAlso wpts.Find(Function(p As FPWpt) p.TargetSpeed < 80 OrElse p.TrueAirspeed < 80) Is Nothing) Then
            'There is not enough data in the climb profile to calculate it, just issue a TOC Waypoint and Exit 
            wpts(iEnd).TargetAltitude = CruiseAltitude
            TOCWaypoint = wpts(iEnd)
        Else
            ' A SID ending at the route's first waypoint leaves Start at 0; that waypoint has no
            ' previous one to climb from, so the climb starts at the next.
            For i As Integer = Math.Max(Start, 1) To iEnd
                If wpts(i).TrackDistance = 0 AndAlso i > 0 Then wpts(i).TrackDistance = wpts(i - 1).Position(wpts(i).Position)
                ' d is minutes on the leg: distance over speed times 60. It uses the waypoint's
                ' own TargetSpeed, or the climb IAS when that is 0. For example, 20 at 240 gives 5
                ' minutes, and iClimbFPM of 2000 then adds 10000.
                Dim d As Object = (wpts(i).TrackDistance / IIf(wpts(i).TargetSpeed > 0, wpts(i).TargetSpeed, IASAtAlt)) * 60
                Dim test As Object = wpts(i - 1).TargetAltitude + (iClimbFPM * d)

                ' Rounding gets coarser with height. For example, 12340 climbing from 9000 rounds
                ' to 12000, 1230 rounds to 1000, and 430 rounds to 400 but never below the
                ' previous waypoint. Math.Round rounds halves to even, so 12500 gives 12000.
                If test > 10000 AndAlso test - wpts(i - 1).TargetAltitude > 1000 Then
                    wpts(i).TargetAltitude = Math.Round(test / 1000, 0) * 1000
                ElseIf test > 500 Then
                    wpts(i).TargetAltitude = Math.Round(test / 500, 0) * 500
                Else
                    wpts(i).TargetAltitude = Math.Max(Math.Round(test / 100, 0) * 100, wpts(i - 1).TargetAltitude)
                End If

                ' Only the earliest remaining SID at/below constraint is checked, and it caps
                ' every waypoint up to and including itself. Once the loop reaches it, it is
                ' removed so the next constraint takes over.
                If atbelowconstraints.Count > 0 Then
                    Dim ConstrainedPositionIndex As Integer = wpts.IndexOf(atbelowconstraints.First)
                    If ConstrainedPositionIndex >= i Then
                        If wpts(ConstrainedPositionIndex).FirstAltitude < wpts(i).TargetAltitude Then
                            wpts(i).TargetAltitude = wpts(ConstrainedPositionIndex).FirstAltitude
                        End If
                    End If
                    If ConstrainedPositionIndex = i Then
                        atbelowconstraints.RemoveAt(0)
                    End If
                End If
                ' On airway waypoints only between constraints are applied, and only while
                ' gIgnoreAirwayAltitudeRestrictions is False; SecondAltitude is the upper bound
                ' and FirstAltitude the lower.
                If wpts(i).OwnerType = FPWptOwnerType.Airway Then
                    If gIgnoreAirwayAltitudeRestrictions = False Then
                        Select Case wpts(i).AltitudeConstraint
                            Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2

                                If wpts(i).OwnerType = FPWptOwnerType.SID OrElse wpts(i).OwnerType = FPWptOwnerType.STAR Then
                                    If wpts(i).TargetAltitude > wpts(i).FirstAltitude Then
                                        wpts(i).TargetAltitude = wpts(i).FirstAltitude
                                    ElseIf wpts(i).TargetAltitude < wpts(i).SecondAltitude Then
                                        wpts(i).TargetAltitude = wpts(i).SecondAltitude
                                    End If
                                Else 'Enroute Airway 
                                    If wpts(i).TargetAltitude > wpts(i).SecondAltitude Then
                                        wpts(i).TargetAltitude = wpts(i).SecondAltitude
                                    ElseIf wpts(i).TargetAltitude < wpts(i).FirstAltitude Then
                                        wpts(i).TargetAltitude = wpts(i).FirstAltitude
                                    End If
                                End If
                        End Select
                    End If
                Else 'Site Constraints
                    Select Case wpts(i).AltitudeConstraint
                        Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                            wpts(i).TargetAltitude = Max(wpts(i).TargetAltitude, wpts(i).FirstAltitude.Value)
                        Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude
                            wpts(i).TargetAltitude = wpts(i).FirstAltitude
                        Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude
                            wpts(i).TargetAltitude = Min(wpts(i).TargetAltitude, wpts(i).FirstAltitude.Value)
                        Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                            ' For SID and STAR waypoints the bounds are swapped: FirstAltitude is
                            ' the ceiling and SecondAltitude the floor.
                            If wpts(i).OwnerType = FPWptOwnerType.SID OrElse wpts(i).OwnerType = FPWptOwnerType.STAR Then
                                If wpts(i).TargetAltitude > wpts(i).FirstAltitude Then
                                    wpts(i).TargetAltitude = wpts(i).FirstAltitude
                                ElseIf wpts(i).TargetAltitude < wpts(i).SecondAltitude Then
                                    wpts(i).TargetAltitude = wpts(i).SecondAltitude
                                End If
                            Else 'Enroute Airway 
                                If wpts(i).TargetAltitude > wpts(i).SecondAltitude Then
                                    wpts(i).TargetAltitude = wpts(i).SecondAltitude
                                ElseIf wpts(i).TargetAltitude < wpts(i).FirstAltitude Then
                                    wpts(i).TargetAltitude = wpts(i).FirstAltitude
                                End If
                            End If
                    End Select
                End If

                ' Constraints are applied before this check, so a capped waypoint can keep the
                ' climb below cruise and push the top of climb further along. If no waypoint
                ' reaches cruise, TOCWaypoint is left unchanged.
                If wpts(i).TargetAltitude >= CruiseAltitude Then
                    wpts(i).TargetAltitude = CruiseAltitude
                    TOCWaypoint = wpts(i)
                    Exit For
                End If
            Next
            ' This covers every waypoint, including SID and approach waypoints outside the loop's
            ' range.
            For i As Integer = 0 To wpts.Count - 1
                If wpts(i).TargetAltitude > CruiseAltitude Then wpts(i).TargetAltitude = CruiseAltitude
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets climb target altitudes on the active SID's waypoints up to the first at, below or
    ''' between constraint, or up to its last waypoint if there is none. CruiseAltitude itself is
    ''' not changed.
    ''' </summary>
    Private Sub UpdateCruiseAlt()

        If ActiveSIDPlan IsNot Nothing Then
            Dim wpts As List(Of FPWpt) = ActiveSIDPlan.ActiveWaypoints
            Dim CruiseAlt As Integer = CruiseAltitude
            Dim index As Integer = wpts.FindIndex(Function(p) p.AltitudeConstraint = AltitudeConstraint.AtAltitude1 OrElse p.AltitudeConstraint = AltitudeConstraint.BelowAltitude1 OrElse p.AltitudeConstraint = AltitudeConstraint.BetweenAlt1AndAlt2)
            If index = -1 Then index = wpts.Count - 1
            ' Leg time assumes a ground speed of at most 250. For example, a 10-unit leg at 250
            ' takes 2.4 minutes.
            Dim iGrndSpeed As Single = Math.Min(250, PlanGrndSpeed)
            For x As Integer = 1 To index
                If wpts(x).TrackDistance = 0 Then
                    wpts(x).TrackDistance = wpts(x)(wpts(x - 1).Position)
                    ' The leg time is only filled when the distance was missing; otherwise the
                    ' waypoint's existing TrackETE is used.
                    wpts(x).TrackETE = TimeSpan.FromMinutes(CDbl((wpts(x).TrackDistance / iGrndSpeed) * 60))
                End If
                ' iDist is altitude gained, leg minutes times ClimbRate, added to the previous
                ' waypoint's target altitude.
                Dim iDist As Double = wpts(x).TrackETE.TotalMinutes * ClimbRate
                Dim nextConstraint As FPWpt = ActiveSIDPlan.GetNextAtOrBelowAltConstrainedWpt(wpts(x))
                Select Case wpts(x).AltitudeConstraint
                    Case AltitudeConstraint.NoRestriction
                        wpts(x).TargetAltitude = wpts(x - 1).TargetAltitude + iDist
                    Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                        wpts(x).TargetAltitude = Max(wpts(x - 1).TargetAltitude + iDist, wpts(x).FirstAltitude.Value)
                    Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BelowAltitude
                        wpts(x).TargetAltitude = Math.Min(wpts(x - 1).TargetAltitude + iDist, wpts(x).FirstAltitude.Value)
                    Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                        wpts(x).TargetAltitude = Min(wpts(x).SecondAltitude.Value, Max(wpts(x - 1).TargetAltitude + iDist, wpts(x).FirstAltitude.Value))
                End Select
                ' The result is rounded to the nearest 100. It is then capped by the next
                ' at-or-below constraint, so no SID waypoint sits above a limit still ahead.
                wpts(x).TargetAltitude = Round(Round(wpts(x).TargetAltitude / 100, 0) * 100)
                If nextConstraint IsNot Nothing Then wpts(x).TargetAltitude = Min(nextConstraint.FirstAltitude.Value, wpts(x).TargetAltitude)
            Next
        End If
    End Sub

End Class
