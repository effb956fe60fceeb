' Rebuilds the arrival altitude profile by walking the active STAR backward from its last waypoint
' toward a given waypoint, writing TargetAltitude onto the waypoint objects the STAR holds.
' ApplyArrvConstraints estimates each leg's time from speed and raises the lower fix's altitude by
' the descent rate. It then clamps the result to the waypoint's own restriction or to the
' innermost remaining constraint, and can extend the walk into the leading part of the active
' approach. ApplyArrvConstraints2 instead splits the walk into segments between constrained
' waypoints and spreads each segment's altitude change over its distance or time. Both take
' constraints from the end of the STAR's AltitudeConstrainedWaypoints list and remove each one
' once the walk has passed it, so the innermost constraint governs the current stretch.
Imports System.Math

Partial Public Class FltPlan

    ''' <summary>
    ''' Instance field of FltPlan; neither method below reads it directly, both use Me.DescentRate,
    ''' which they multiply by leg minutes.
    ''' </summary>
    Private m_DescentRate As Integer

    'TRACON Approach/Arrv
    Private Sub ApplyArrvConstraints(dwpt As FPWpt, optimAlt As Integer)

        ' Without a STAR there are no waypoints to profile, so nothing is changed.
        If Me.ActiveSTARPlan Is Nothing Then Exit Sub

        ' A new list holds the same waypoint objects, so altitudes written through it land on the
        ' STAR's waypoints, while approach waypoints can be appended without growing the STAR's
        ' own list.
        Dim wptlst As New List(Of FPWpt)
        wptlst.AddRange(Me.ActiveSTARPlan.ActiveWaypoints)

        ' Constraints are consumed from the end of this list as the backward walk passes them,
        ' through the RemoveAt at the end of each loop step.
        Dim constrdList As List(Of FPWpt) = Me.ActiveSTARPlan.AltitudeConstrainedWaypoints

        Dim constraintIDX As Integer = -1
        If constrdList.Count > 0 Then
            constraintIDX =
                wptlst.FindIndex(Function(x) Not IsNothing(x) AndAlso
                                             x.AltitudeConstraint <> AltitudeConstraint.NoRestriction AndAlso
                                             x.AltitudeConstraint <> AltitudeConstraint.UserSet_NoRest AndAlso
                                             x.TargetAltitude = constrdList.Last.TargetAltitude)
        End If

        Dim endIDX As Integer = wptlst.Count - 1
        ' The walk runs from the last waypoint back to dwpt; if dwpt is not on the STAR or the
        ' STAR is empty, no altitudes are written.
        Dim startIDX As Integer = wptlst.IndexOf(dwpt)

        If endIDX >= 0 AndAlso startIDX >= 0 Then

            'Consider IAF..
            Dim entryAlt As Integer = GetTransitionAlt()

            'CHECK IF LAST WPT IS CONSTRAINED...no need to scan till the end.
            If {AltitudeConstraint.NoRestriction, AltitudeConstraint.UserSet_NoRest}.Contains(
                wptlst.Last.AltitudeConstraint) Then

                'CHECK 4 APPROACH ALTITUDE RESTRICTIONs
                If Not Me.ActiveApproachPlan Is Nothing Then

                    ' An unrestricted STAR end gives no low anchor, so the profile is extended
                    ' into the approach up to the approach waypoint whose target altitude matches
                    ' the last at-or-below constraint.
                    Dim apprchConstrdList As List(Of FPWpt) = Me.ActiveApproachPlan.AtOrBelowAltitudeConstrainedWaypoints

                    ' With no such constraint the index stays 0, so only the first approach
                    ' waypoint is appended; if FindIndex finds nothing it returns -1 and
                    ' GetRange(0, 0) appends none.
                    Dim apprchconstraintIDX As Integer = 0
                    If apprchConstrdList.Count > 0 Then
                        apprchconstraintIDX =
                            Me.ActiveApproachPlan.ActiveWaypoints.FindIndex(
                                Function(x) Not IsNothing(x) AndAlso x.AltitudeConstraint <> AltitudeConstraint.NoRestriction AndAlso
                                            x.AltitudeConstraint <> AltitudeConstraint.UserSet_NoRest AndAlso
                                            x.TargetAltitude =
                                                apprchConstrdList.Last.TargetAltitude)
                    End If

                    wptlst.AddRange(Me.ActiveApproachPlan.ActiveWaypoints.GetRange(0, apprchconstraintIDX + 1))
                    ' endIDX now points at the last appended approach waypoint, e.g. a STAR of 6
                    ' waypoints (endIDX 5) plus approach index 2 gives endIDX 8.
                    endIDX += apprchconstraintIDX + 1

                End If

            End If

            ' Each step sets waypoint i from waypoint i+1, which is already final, so the order
            ' must stay backward; the waypoint at endIDX keeps its existing altitude as the
            ' anchor.
            For i As Integer = endIDX - 1 To startIDX Step -1

                Dim LastTargetConstraintIDX As Integer
                If constrdList.Count > 0 Then
                    ' Recomputed every step because constrdList shrinks; this is the first
                    ' waypoint whose target altitude equals the innermost constraint's, or -1 when
                    ' none remain.
                    LastTargetConstraintIDX =
                        wptlst.FindIndex(Function(x) Not IsNothing(x) AndAlso constrdList.Last.TargetAltitude = x.TargetAltitude)
                Else
                    LastTargetConstraintIDX = -1
                End If

                'ESTIMATING SPEED 4 TRACON
                Dim spd2use = IIf(wptlst(i).TargetSpeed > 0, wptlst(i).TargetSpeed, Me.PlanGrndSpeed)
                ' Leg time in minutes from the next leg's distance and a speed per hour, e.g. 18
                ' over 240 gives 4.5.
                Dim estDur = (wptlst(i + 1).TrackDistance / spd2use) * 60

                'MODIFIED AS THE IDEA OF SEPARATION
                ' With an optimal altitude given, a leg into a fix above 10000 ft (or an optimal
                ' altitude below the transition altitude) is timed at the plan's speed instead.
                If optimAlt > 0 Then
                    If wptlst(i + 1).TargetAltitude > 10000 OrElse optimAlt < entryAlt Then
                        estDur = ((wptlst(i + 1).TrackDistance / Me.PlanGrndSpeed) * 60)
                    End If
                End If

                ' Climbing backward: the lower fix's altitude plus descent rate times leg minutes,
                ' e.g. 6000 + 1500 × 4.5 = 12750.
                Dim targetAlt = wptlst(i + 1).TargetAltitude + (Me.DescentRate * estDur)

                ' Above 10000 the value snaps to the nearest 1000 (12750 becomes 13000), otherwise
                ' to the nearest 500, and it never exceeds dwpt's altitude.
                If targetAlt > 10000 Then
                    wptlst(i).TargetAltitude = Math.Min(dwpt.TargetAltitude, Math.Round(targetAlt / 1000, 0) * 1000)
                Else
                    wptlst(i).TargetAltitude = Math.Min(dwpt.TargetAltitude, Math.Round(targetAlt / 500, 0) * 500)
                End If

                ' The waypoint's own restriction wins over the estimate; unrestricted waypoints
                ' fall to Case Else and are capped by the innermost constraint instead.
                Select Case wptlst(i).AltitudeConstraint

                    Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude,
                         AltitudeConstraint.UserSet_AboveAlt

                        ' An at-or-above restriction raises the estimate to its floor; when the
                        ' estimate already clears it and another constraint lies behind the
                        ' innermost one, that earlier constraint caps it.
                        If wptlst(i).TargetAltitude < wptlst(i).FirstAltitude Then
                            wptlst(i).TargetAltitude = wptlst(i).FirstAltitude
                        ElseIf constrdList.Count > 1 Then

                            ' Matches on Navaid against the second-last constraint; the
                            ' constraint-type checks test that constraint, not x.
                            Dim aIdx As Integer =
                                    wptlst.FindIndex(Function(x) Not IsNothing(x) AndAlso x.Navaid = constrdList(constrdList.Count - 2).Navaid AndAlso
                                                         constrdList(constrdList.Count - 2).AltitudeConstraint <> AltitudeConstraint.NoRestriction AndAlso
                                                         constrdList(constrdList.Count - 2).AltitudeConstraint <> AltitudeConstraint.UserSet_NoRest)

                            Select Case wptlst(aIdx).AltitudeConstraint

                                Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude,
                                    AltitudeConstraint.UserSet_AtAlt
                                    If wptlst(i).TargetAltitude > wptlst(aIdx).FirstAltitude Then wptlst(i).TargetAltitude = wptlst(aIdx).FirstAltitude

                                Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude,
                                    AltitudeConstraint.UserSet_BelowAlt

                                    If wptlst(i).TargetAltitude > wptlst(aIdx).FirstAltitude Then wptlst(i).TargetAltitude = wptlst(aIdx).FirstAltitude

                                Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2,
                                    AltitudeConstraint.UserSet_BetweenAlt1AndAlt2

                                    ' Outside the window the altitude goes to its midpoint, e.g. a
                                    ' window of 6000 to 8000 gives 7000.
                                    If wptlst(i).TargetAltitude > wptlst(aIdx).FirstAltitude OrElse
                                        wptlst(i).TargetAltitude < wptlst(aIdx).SecondAltitude Then
                                        wptlst(i).TargetAltitude =
                                            wptlst(aIdx).SecondAltitude + (wptlst(aIdx).FirstAltitude - wptlst(aIdx).SecondAltitude) / 2
                                    End If

                            End Select
                        End If

                    Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude,
                         AltitudeConstraint.UserSet_AtAlt

                        ' An at restriction pins the altitude to FirstAltitude whatever the
                        ' estimate was.
                        If wptlst(i).TargetAltitude <> wptlst(i).FirstAltitude Then wptlst(i).TargetAltitude = wptlst(i).FirstAltitude

                    Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude,
                         AltitudeConstraint.UserSet_BelowAlt

                        If wptlst(i).TargetAltitude > wptlst(i).FirstAltitude Then wptlst(i).TargetAltitude = wptlst(i).FirstAltitude

                    Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2,
                         AltitudeConstraint.UserSet_BetweenAlt1AndAlt2

                        If wptlst(i).TargetAltitude > wptlst(i).FirstAltitude OrElse
                           wptlst(i).TargetAltitude < wptlst(i).SecondAltitude Then
                            wptlst(i).TargetAltitude = wptlst(i).SecondAltitude + (wptlst(i).FirstAltitude - wptlst(i).SecondAltitude) / 2
                        End If

                    Case Else

                        ' With no constraints left (-1) the estimate stands unchanged.
                        If LastTargetConstraintIDX > -1 Then
                            Select Case wptlst(LastTargetConstraintIDX).AltitudeConstraint

                                Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude,
                                    AltitudeConstraint.UserSet_AtAlt

                                    If wptlst(i).TargetAltitude > wptlst(LastTargetConstraintIDX).FirstAltitude Then _
                                        wptlst(i).TargetAltitude = wptlst(LastTargetConstraintIDX).FirstAltitude

                                Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude,
                                    AltitudeConstraint.UserSet_BelowAlt

                                    If wptlst(i).TargetAltitude > wptlst(LastTargetConstraintIDX).FirstAltitude Then _
                                        wptlst(i).TargetAltitude = wptlst(LastTargetConstraintIDX).FirstAltitude

                                Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2,
                                    AltitudeConstraint.UserSet_BetweenAlt1AndAlt2
                                    If wptlst(i).TargetAltitude > wptlst(LastTargetConstraintIDX).FirstAltitude OrElse
                                        wptlst(i).TargetAltitude < wptlst(LastTargetConstraintIDX).SecondAltitude Then
                                        wptlst(i).TargetAltitude =
                                            wptlst(LastTargetConstraintIDX).SecondAltitude +
                                            (wptlst(LastTargetConstraintIDX).FirstAltitude - wptlst(LastTargetConstraintIDX).SecondAltitude) / 2
                                    End If

                            End Select
                        End If

                End Select

                ' Once the walk reaches the innermost constraint's waypoint that constraint is
                ' dropped, so waypoints before it are capped by the next one.
                If i = LastTargetConstraintIDX Then constrdList.RemoveAt(constrdList.Count - 1)
            Next
        End If

    End Sub

    'TRACON Approach/Arrv [ STAR, App/Iap, Ctx.Transition ]
    Private Sub ApplyArrvConstraints2(cwpt As FPWpt)

        If Me.ActiveSTARPlan Is Nothing Then Exit Sub

        ' Unlike the first method, this works on the STAR's own list, with no approach waypoints
        ' added.
        Dim wptlst As List(Of FPWpt) = Me.ActiveSTARPlan.ActiveWaypoints
        Dim constrdList As List(Of FPWpt) = Me.ActiveSTARPlan.AltitudeConstrainedWaypoints
        ' Overwritten on each constrained step by the index of the waypoint matching the innermost
        ' constraint.
        Dim constraintIDX As Integer = wptlst.Count - 1
        ' The last waypoint's current altitude is the first anchor; each segment climbs from its
        ' anchor up to the next constraint.
        Dim lastConstraintALT = wptlst.Last.TargetAltitude

        Dim endIDX As Integer = wptlst.Count - 1
        Dim startIDX As Integer = wptlst.IndexOf(cwpt)

        ' Nothing to plan when cwpt is the final waypoint or is not on the STAR.
        If startIDX < 0 OrElse startIDX >= endIDX Then Exit Sub

        ' duration sums leg distances and estdist_mins sums leg ETE minutes for the segment being
        ' built; both reset after each constraint.
        Dim duration As Single = 0
        Dim estdist_mins As Single = 0

        For i As Integer = endIDX - 1 To startIDX Step -1
            ' With no constraints left, distances still accumulate but no altitude is written for
            ' the remaining waypoints.
            If constrdList.Count = 0 Then
                duration += wptlst(i).TrackDistance
                Continue For
            End If

            ' Position of the innermost remaining constraint, found by Navaid.
            constraintIDX = wptlst.FindIndex(Function(x) Not IsNothing(x) AndAlso x.Navaid = constrdList.Last.Navaid)

            ' Moves the For variable itself down to the constrained waypoint, summing each leg on
            ' the way; the For loop then carries on below it, e.g. from i = 7 to a constraint at 4
            ' adds legs 8, 7, 6 and 5.
            While i >= constraintIDX AndAlso (i < wptlst.Count - 1 AndAlso i > -1)
                duration += wptlst(i + 1).TrackDistance
                estdist_mins += wptlst(i + 1).TrackETE.TotalMinutes
                i -= 1
            End While
            ' Back onto the constrained waypoint.
            i += 1

            ' A zero-length segment writes nothing, but the constraint is still dropped and the
            ' anchor reset below.
            If duration > 0 Then
                Select Case wptlst(i).AltitudeConstraint
                    Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.BelowAltitude1,
                    AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BelowAltitude,
                    AltitudeConstraint.UserSet_AtAlt, AltitudeConstraint.UserSet_BelowAlt

                        Dim dalt As Integer = constrdList.Last.FirstAltitude - lastConstraintALT
                        ' A constraint at or below the anchor needs no climb; Exit Select also
                        ' leaves endIDX where it was, so the next segment ends at the same
                        ' waypoint.
                        If dalt <= 0 Then Exit Select

                        ' Altitude per unit of distance, e.g. 6000 over 30 gives 200, so a 12-unit
                        ' leg above a 3000 waypoint gets 5400.
                        Dim aper_nm As Single = dalt / duration
                        ' Writes from the segment end back to the constrained waypoint, each
                        ' rounded to 100, so the constrained waypoint lands near its
                        ' FirstAltitude.
                        For j As Integer = Math.Min(wptlst.Count - 2, endIDX - 1) To i Step -1
                            wptlst(j).TargetAltitude = Math.Round((wptlst(j + 1).TargetAltitude +
                                                        (aper_nm * wptlst(j + 1).TrackDistance)) / 100, 0) * 100
                        Next

                        ' The constrained waypoint becomes the end of the next segment.
                        endIDX = i                              'switch the pointer

                    Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude,
                        AltitudeConstraint.UserSet_AboveAlt

                        Dim dalt As Integer = constrdList.Last.FirstAltitude - lastConstraintALT
                        ' dalt / DescentRate is the minutes the climb needs at the descent rate;
                        ' if that exceeds the segment's flying minutes, the change is spread by
                        ' distance as above.
                        If (dalt / Me.DescentRate) > estdist_mins Then
                            Dim aper_nm As Single = dalt / duration
                            For j As Integer = Math.Min(wptlst.Count - 2, endIDX - 1) To i Step -1
                                wptlst(j).TargetAltitude = Math.Round((wptlst(j + 1).TargetAltitude +
                                                            (aper_nm * wptlst(j + 1).TrackDistance)) / 100, 0) * 100
                            Next

                        Else
                            ' Otherwise each leg climbs by descent rate times its ETE minutes,
                            ' which can put the constrained waypoint above its floor, e.g. 1500 ×
                            ' 4 minutes adds 6000 on that leg.
                            For j As Integer = Math.Min(wptlst.Count - 2, endIDX - 1) To i Step -1
                                wptlst(j).TargetAltitude = Math.Round((wptlst(j + 1).TargetAltitude +
                                                            (Me.DescentRate * wptlst(j + 1).TrackETE.TotalMinutes)) / 100, 0) * 100
                            Next
                        End If

                        endIDX = i            'switch the pointer

                    Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2,
                        AltitudeConstraint.UserSet_BetweenAlt1AndAlt2

                        ' Aims for the window's midpoint, e.g. 6000 to 8000 from an anchor of 3000
                        ' gives 4000.
                        Dim dalt As Integer = CInt(constrdList.Last.SecondAltitude +
                                                   (constrdList.Last.FirstAltitude - constrdList.Last.SecondAltitude) / 2) - lastConstraintALT

                        If dalt > 0 Then
                            Dim aper_nm As Single = dalt / duration
                            For j As Integer = Math.Min(wptlst.Count - 2, endIDX - 1) To i Step -1
                                wptlst(j).TargetAltitude = Math.Round((wptlst(j + 1).TargetAltitude +
                                                        (aper_nm * wptlst(j + 1).TrackDistance)) / 100, 0) * 100
                            Next
                        End If

                        ' Unlike the at or below case, the pointer moves even when dalt is not
                        ' positive.
                        endIDX = i            'switch the pointer
                End Select
            End If

            'clear the constraint
            constrdList.RemoveAt(constrdList.Count - 1)

            'refresh vars
            lastConstraintALT = wptlst(i).TargetAltitude
            ' The constrained waypoint's altitude, just set above, anchors the next segment, whose
            ' sums start again from zero.
            duration = 0
            estdist_mins = 0

        Next
    End Sub
End Class
