' Works out where the descent from cruise altitude begins, adds a TOD waypoint to Route at that
' point, and sets target altitudes and speeds for the waypoints that lead down to EndWpt. All the
' work is done on ClbWpts, a list built from Route without its TOC and SimpleWaypoint entries, so
' that each pair of neighbours in it is one real leg. When the descent fits into the leg just
' before the end waypoint, the TOD is placed by straight-line distance. Otherwise the ComplexCase
' loop walks backwards from EndWpt, building altitude at the descent rate until StartAlt is
' reached, and then enforces altitude constraints on the waypoints before that point. The method
' shares TODWaypoint, TODDistance, HaveToCalculateDescent and Route with the rest of FltPlan, and
' TODDistance is only added to here except when the TOD cannot be placed at all.
Imports System.Net.Http
Imports System.ServiceModel
Imports System.Web.UI
Imports System.Web


Partial Public Class FltPlan

    Public Sub CalculateDescent(ByVal StartWpt As FPWpt,
                                ByVal StartAlt As Integer,
                                ByVal EndWpt As FPWpt,
                                Optional ActualGndSpeed As Integer = 0)

        If gFlightPlanLoading Then Exit Sub 'we are still loading the flightplan so don't try to change it now

        ' A zero or negative start altitude or descent rate, or a missing waypoint, leaves the
        ' method before the resets below, so the previous TODWaypoint and HaveToCalculateDescent
        ' values are kept.
        If StartAlt <= 0 Then Exit Sub
        If DescentRate <= 0 Then Exit Sub
        If EndWpt Is Nothing Then Exit Sub
        If StartWpt Is Nothing Then Exit Sub

        ' Any exception is traced and ends the calculation with no TODWaypoint, which the caller
        ' reads as a failed descent. Changes already made to Route, the waypoints and
        ' TODDistance stay in place.
        Try
            ' HaveToCalculateDescent is cleared here and is only set to True once the loop has
            ' placed a TOD; the loop reads it to know whether it is still above or already below
            ' that TOD.
            HaveToCalculateDescent = False
            TODWaypoint = Nothing
            Dim ClbWpts As New List(Of FPWpt)
            ' ClbWpts is a separate list, so the RemoveAll calls below do not change Route.
            ' Changes to the waypoints it holds, and InsertWaypoint calls, are what reach the
            ' plan.
            ClbWpts.AddRange(Me.Route)

            ClbWpts.RemoveAll(Function(x) x.Type = FPWaypointType.TOC)
            ClbWpts.RemoveAll(Function(x) x.Type = FPWaypointType.SimpleWaypoint)

            Dim IdxEndWpt As Integer
            Dim IdxlastStarWpt As Integer

            If EndWpt.AltitudeConstraint = AltitudeConstraint.BetweenAlt1AndAlt2 Or
               EndWpt.AltitudeConstraint = AltitudeConstraint.UserSet_BetweenAlt1AndAlt2 Or
               EndWpt.AltitudeConstraint = AltitudeConstraint.ATC_BetweenAlt1AndAlt2 Then
                Dim tWpt = EndWpt
                ' A between-constraint altitude is set close to the middle of the band, rounded
                ' down to 100 ft. For example, First 8000 and Second 6300 give a band of 1700,
                ' altSteps 8.5, truncated to 8, and a target of 800 + 6300 = 7100. This assumes
                ' FirstAltitude is the upper limit.
                Dim altband = EndWpt.FirstAltitude.Value - EndWpt.SecondAltitude.Value
                Dim altSteps = altband / 200
                tWpt.TargetAltitude = CInt(Math.Truncate(altSteps) * 100 + EndWpt.SecondAltitude.Value)
            Else
                ' With no FirstAltitude, the end waypoint keeps whatever TargetAltitude it already
                ' had.
                If EndWpt.FirstAltitude IsNot Nothing Then EndWpt.TargetAltitude = EndWpt.FirstAltitude
            End If

            ' Both tests are evaluated because Or does not short-circuit. The first waypoint that
            ' matches EndWpt's Identifier or its Via is taken, so an earlier waypoint that only
            ' shares the Via can be chosen.
            IdxEndWpt = ClbWpts.FindIndex(Function(x) x.Identifier = EndWpt.Identifier Or
                                         x.Via = EndWpt.Via)

            If IdxEndWpt = -1 Then
                IdxEndWpt = ClbWpts.FindIndex(Function(x) x.Identifier = EndWpt.Identifier)
                ' As a last resort the index of the first waypoint whose Type has the numeric
                ' value 1 is used; if there is none the index stays -1 and the method exits below.
                If IdxEndWpt = -1 Then IdxEndWpt = ClbWpts.FindIndex(Function(x) x.Type = 1)

            End If

            ' FindLastIndex returns the last STAR waypoint in route order.
            IdxlastStarWpt = (ClbWpts.FindLastIndex(Function(x) x.OwnerType = FPWptOwnerType.STAR))
            ' When the last STAR waypoint is the end waypoint, the end moves to the first airport
            ' waypoint and the STAR index to the end waypoint.
            If IdxlastStarWpt = IdxEndWpt Then
                ' This can give -1 when the list has no AIRPORT waypoint, and the IdxEndWpt check
                ' below then exits.
                IdxEndWpt = ClbWpts.FindIndex(Function(x) x.OwnerType = FPWptOwnerType.AIRPORT)
                IdxlastStarWpt = ClbWpts.FindIndex(Function(x) x.Identifier = EndWpt.Identifier)
            End If

            ' When there is a STAR, the end waypoint must come right after the last STAR waypoint,
            ' otherwise the method exits. With no STAR (IdxlastStarWpt = -1) any found end index
            ' is accepted.
            If IdxEndWpt >= 0 Then
                If IdxlastStarWpt >= 0 Then
                    If IdxEndWpt > IdxlastStarWpt Then
                        If (IdxEndWpt - IdxlastStarWpt) = 1 Then
                            If ClbWpts.Find(Function(x) x.OwnerType = FPWptOwnerType.STAR) Is Nothing Then
                                Exit Sub
                            End If
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            Else
                Exit Sub
            End If

            ' A ground speed passed in by the caller wins; zero or less falls back to
            ' GetActualGrndSpeedOrAvg. This speed is only used for the speed blending and the TOD
            ' speed in the loop.
            Dim Actualgrndspd As Integer = If(ActualGndSpeed > 0, ActualGndSpeed, GetActualGrndSpeedOrAvg())

            ' The earlier checks only let the gap between the end index and the last STAR index
            ' differ from 1 when there is no STAR. So this jump to the loop is for a route with no
            ' STAR and no APPR waypoint that has more than two entries and whose second waypoint
            ' is not already at cruise.
            If ClbWpts.Count <> 2 Then
                If (IdxEndWpt - IdxlastStarWpt) <> 1 Then
                    If ClbWpts.Find(Function(x) x.OwnerType = FPWptOwnerType.APPR) Is Nothing Then
                        If ClbWpts(1).TargetAltitude <> CruiseAltitude Then
                            'an appr wpt may have already been added. This may give a wrong calculation of the tod if so.
                            GoTo ComplexCase
                        End If
                    End If
                End If
            End If

            ' d1 is the distance in NM needed to descend from cruise to the second waypoint's
            ' target altitude, which is never taken below gMinApproachAGL. Minutes are the
            ' altitude drop divided by DescentRate, and minutes times knots over 60 gives NM. For
            ' example, 35000 to 5000 at 2000 ft/min is 15 min, and at 420 kt that is 105 NM. A
            ' negative drop is clamped to 0.
            Dim d1 As Double = Math.Max((CruiseAltitude - Math.Max(ClbWpts(1).TargetAltitude, gMinApproachAGL)) / DescentRate, 0) * PlanGrndSpeed / 60
            ' d2 is the length of the first leg, taken from Position(...) between the first two
            ' waypoints. For longer lists it is replaced below by the leg from the last STAR
            ' waypoint to the end waypoint.
            Dim d2 As Single = ClbWpts(0).Position(ClbWpts(1).Position)
            ' A longer list with no STAR has no single leg to place the TOD on, so it goes to the
            ' step-down loop.
            If ClbWpts.Count > 2 AndAlso IdxlastStarWpt < 0 Then GoTo ComplexCase
            If ClbWpts.Count > 2 Then d2 = ClbWpts(IdxlastStarWpt).Position(ClbWpts(IdxEndWpt).Position)

            Dim CmpwptLatLon As GeoPoint = Nothing

            ' Only a descent shorter than the chosen leg is placed directly. Otherwise TODWaypoint
            ' stays Nothing and the method returns without reaching ComplexCase.
            If d1 < d2 Then 'We can descend to the First Wpt

                If ClbWpts.Count > 2 Then 'add the TOD between the STAR wpts

                    ' The TOD lies d1 NM before the end waypoint, measured from the last STAR
                    ' waypoint along the bearing to the end. This uses the end waypoint's stored
                    ' TrackDistance as the leg length: a 50 NM leg with d1 = 30 puts the TOD 20 NM
                    ' from the STAR waypoint.
                    CmpwptLatLon = Geo.GetLatLonOfRadialDistanceNM(ClbWpts(IdxlastStarWpt).Position,
                                                         ClbWpts(IdxlastStarWpt).Position.BearingToTrue(ClbWpts(IdxEndWpt).Position),
                                                         ClbWpts(IdxEndWpt).TrackDistance - d1)
                    TODWaypoint = New FPWpt With {.Type = FPWaypointType.TOD,
                                                          .TargetSpeed = CInt(PlanGrndSpeed),
                                                          .TargetSpeedCalculated = True,
                                                          .TrackDistance = ClbWpts(IdxEndWpt).TrackDistance - d1,
                                                          .OwnerType = FPWptOwnerType.Temporary,
                                                          .Position = CmpwptLatLon,
                                                          .Via = gDoneSearching,
                                                          .Track = ClbWpts(IdxEndWpt).Track,
                                                          .Name = TOD_Identifier,
                                                          .Identifier = TOD_Identifier,
                                                          .TargetAltitude = CruiseAltitude, ' need to model VFR etc ,
                                                          .TargetAltitudeCalculated = True}
                    ' The Route index is read before InsertWaypoint so the TOD goes in just ahead
                    ' of the end waypoint. The end waypoint's leg is then shortened to d1, the
                    ' part after the TOD, in both ClbWpts and Route.
                    Dim ix As Integer = Me.Route.IndexOf(ClbWpts(IdxEndWpt))
                    ClbWpts(IdxEndWpt).TrackDistance = d1
                    Route(ix).TrackDistance = CSng(d1) 'this is for the mappane that uses the trkdist in the route, not the clbwpts list
                    TODDistance += d1
                    InsertWaypoint(ix, TODWaypoint)
                Else
                    ' For a two-waypoint list the same placement is measured from the first
                    ' waypoint toward the second, again d1 NM before the second.
                    CmpwptLatLon = Geo.GetLatLonOfRadialDistanceNM(ClbWpts(0).Position,
                                                         ClbWpts(0).Position.BearingToTrue(ClbWpts(1).Position),
                                                         ClbWpts(1).TrackDistance - d1)
                    TODWaypoint = New FPWpt With {.Type = FPWaypointType.TOD,
                                                          .TargetSpeed = CInt(PlanGrndSpeed),
                                                          .TargetSpeedCalculated = True,
                                                          .TrackDistance = ClbWpts(1).TrackDistance - d1,
                                                          .OwnerType = FPWptOwnerType.Temporary,
                                                          .Position = CmpwptLatLon,
                                                          .Via = gDoneSearching,
                                                          .Track = ClbWpts(1).Track,
                                                          .Name = TOD_Identifier,
                                                          .Identifier = TOD_Identifier,
                                                          .TargetAltitude = CruiseAltitude, ' need to model VFR etc ,
                                                          .TargetAltitudeCalculated = True}
                    ClbWpts(1).TrackDistance = d1
                    TODDistance += d1
                    ' The TOD goes just ahead of ClbWpts(1) in Route.
                    InsertWaypoint(Me.Route.IndexOf(ClbWpts(1)), TODWaypoint)
                    ' The first waypoint's TargetSpeed is cleared once the TOD is placed on the
                    ' leg after it.
                    ClbWpts(0).TargetSpeed = 0
                End If

            Else
                'cannot descend to end wpt in time or end wpt is a star wpt so find our TOD by stepping down the STAR wpts
                TODWaypoint = Nothing
                Exit Sub

ComplexCase:

                ' The trim keeps the waypoints from the last STAR up to just before the end
                ' waypoint. The jumps into this case only happen with no STAR, so the first
                ' RemoveRange drops the end waypoint and all after it, and the second removes
                ' nothing. For example, [A, B, C, E, APT] with the end at 3 becomes [A, B, C].
                If ClbWpts.Count > 2 Then
                    If IdxEndWpt > 1 Then
                        If IdxEndWpt > IdxlastStarWpt Then
                            ClbWpts.RemoveRange(IdxEndWpt, ClbWpts.Count - IdxEndWpt)
                            ClbWpts.RemoveRange(0, Math.Max(IdxlastStarWpt, 0))
                        End If
                    End If
                End If

                ' STAR and APPR waypoints are listed in route order, and the loop below pops them
                ' from the end as it walks backwards and meets each one.
                Dim lstarWpts = (From starAppr In ClbWpts
                            Where starAppr.OwnerType = FPWptOwnerType.STAR
                            Select starAppr).ToList

                Dim lAppWpts = (From starAppr In ClbWpts
                                    Where starAppr.OwnerType = FPWptOwnerType.APPR
                                    Select starAppr).ToList

                ' EndWpt is always the last entry, so the loop's first pair is (the waypoint
                ' before the end, EndWpt), and EndWpt's TargetAltitude is where the step-up
                ' starts.
                ClbWpts.Add(EndWpt)

                ' -1 when there is no TOC in Route, which keeps Idx < tocidx false. Otherwise it is
                ' the position the TOC would take in this list.
                Dim tocidx = -1
                If TOCWaypoint IsNot Nothing Then
                    Dim tocRouteIdx As Integer = Me.Route.IndexOf(TOCWaypoint)
                    If tocRouteIdx > -1 Then
                        tocidx = 0
                        ' tocidx ends up one past the last ClbWpts entry that sits before the TOC
                        ' in Route. For example, if the first three entries come before the TOC,
                        ' tocidx is 3, and the loop treats indexes below 3 as part of the climb.
                        For i As Integer = 0 To ClbWpts.Count - 1
                            If Me.Route.IndexOf(ClbWpts(i)) > -1 AndAlso Me.Route.IndexOf(ClbWpts(i)) < tocRouteIdx Then tocidx = i + 1
                        Next
                    End If
                End If


                ' lastStarAppralt is the lowest altitude the step-up may give. It is the APPR end
                ' waypoint's own target, or else destination elevation plus gMinApproachAGL
                ' rounded to the nearest 500 ft: 430 + 1500 = 1930 gives 2000. IIf evaluates both
                ' branches, so DestinationAirport.ElevationFt is read on every call that reaches
                ' here, and the result is typed as Object.
                Dim lastStarAppralt = IIf(EndWpt.TargetAltitude > 0 AndAlso EndWpt.OwnerType = FPWptOwnerType.APPR,
                                          EndWpt.TargetAltitude,
                                          Math.Round((DestinationAirport.ElevationFt + gMinApproachAGL) / 500, 0) * 500)

                ' The loop walks backwards over the legs (Idx, Idx + 1), starting with the leg
                ' into EndWpt. Idx is also lowered inside the loop when the TOD has to move back a
                ' leg, and that lowering carries over into the For counter.
                For Idx = ClbWpts.Count - 2 To 0 Step -1
                    ' Once the TOD is placed, earlier waypoints are reset to cruise altitude until
                    ' a SID waypoint or the climb part before the TOC is reached.
                    If HaveToCalculateDescent Then
                        If ClbWpts(Idx).OwnerType = FPWptOwnerType.SID OrElse Idx < tocidx Then
                            Exit For
                        Else
                            ClbWpts(Idx).TargetAltitude = CruiseAltitude
                        End If
                    End If

                    'We need to make sure we don't descend below a lower limit or above a height restriction.
                    Dim HeightstoRespect As Integer = 0
                    ' HeightstoRespect caps the altitude the step-up may reach. It comes from the
                    ' last remaining APPR waypoint's constraint, is CruiseAltitude when no APPR is
                    ' left, and stays 0, meaning no cap, for other constraint kinds.
                    If lAppWpts.Count > 0 Then
                        Select Case lAppWpts.Last.AltitudeConstraint
                            Case AltitudeConstraint.AtAltitude1,
                             AltitudeConstraint.BelowAltitude1,
                             AltitudeConstraint.ATC_AtAltitude,
                             AltitudeConstraint.ATC_BelowAltitude
                                Dim tHght = lAppWpts.Last.FirstAltitude
                                HeightstoRespect = tHght
                            Case AltitudeConstraint.BetweenAlt1AndAlt2,
                             AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                                If lAppWpts.Last.OwnerType = FPWptOwnerType.STAR OrElse lAppWpts.Last.OwnerType = FPWptOwnerType.SID Then
                                    Dim tHght = lAppWpts.Last.FirstAltitude
                                    HeightstoRespect = tHght
                                Else
                                    Dim tHght = lAppWpts.Last.SecondAltitude
                                    HeightstoRespect = tHght
                                End If
                            Case Else
                                'nothing to do
                        End Select
                    Else
                        HeightstoRespect = CruiseAltitude
                    End If

                    If lstarWpts.Count > 0 Then
                        ' On reaching the last STAR waypoint the floor is raised to the largest of
                        ' the cap, the current floor, that waypoint's FirstAltitude and the next
                        ' waypoint's target. Once a TOD exists the floor is also raised to its
                        ' target (CruiseAltitude).
                        If ClbWpts(Idx).Identifier = lstarWpts.Last.Identifier Then
                            lastStarAppralt = Math.Max(HeightstoRespect, Math.Max(lastStarAppralt, Math.Max(lstarWpts.Last.FirstAltitude.Value, ClbWpts(Idx + 1).TargetAltitude)))
                            lstarWpts.RemoveAt(lstarWpts.Count - 1)
                            If TODWaypoint IsNot Nothing Then
                                lastStarAppralt = Math.Max(TODWaypoint.TargetAltitude, lastStarAppralt)
                            End If
                        End If
                    End If

                    If lAppWpts.Count > 0 Then
                        ' On reaching the last APPR waypoint, an at-altitude constraint sets the
                        ' floor to its FirstAltitude, and the waypoint is popped so that the next
                        ' APPR back becomes the one checked.
                        If ClbWpts(Idx).Identifier = lAppWpts.Last.Identifier Then
                            If {AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(lAppWpts.Last.AltitudeConstraint) Then
                                If lAppWpts.Last.OwnerType = FPWptOwnerType.STAR Then
                                    lastStarAppralt = lAppWpts.Last.FirstAltitude
                                ElseIf lAppWpts.Last.OwnerType = FPWptOwnerType.SID Then
                                    lastStarAppralt = lAppWpts.Last.SecondAltitude
                                End If
                            ElseIf {AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude}.Contains(lAppWpts.Last.AltitudeConstraint) Then
                                lastStarAppralt = lAppWpts.Last.FirstAltitude
                            End If
                            lAppWpts.RemoveAt(lAppWpts.Count - 1)
                        End If
                    End If

                    'Shortcut.. If we can descend from Cruise Alt to end Alt before this wpt then do a TOD. 
                    'When we get to the wpts, the tgt alt of wpts will be the descent from the Cruise Alt not the wpt before.
                    Dim TargetSpeed = CInt(PlanGrndSpeed)
                    Dim tmpDescentRate = DescentRate
                    ' APPR legs use half the descent rate, for example 2000 ft/min becomes 1000,
                    ' which doubles the distance the step-up needs for the same altitude change.
                    If ClbWpts(Idx).OwnerType = FPWptOwnerType.APPR Then tmpDescentRate /= 2

                    ' This branch runs until the TOD is placed. After that, later iterations take
                    ' the Else branch, so the loop places the TOD at most once.
                    If HaveToCalculateDescent = False Then
                        'we have to set the target alts calculated from ClimbWaypoints
                        TargetSpeed = CInt(PlanGrndSpeed)

                        ' Speeds are only reduced near 10000 ft: a leg whose lower end is above
                        ' 10000 keeps the plan ground speed, and otherwise the speed is held to at
                        ' most 250 unless this waypoint is the one still above 10000.
                        If ClbWpts(Idx + 1).TargetAltitude <= 10000 Then ' If wpt(idx + 1) at or above 10000 don't adjust speed.
                            If ClbWpts(Idx).TargetAltitude > 10000 AndAlso PlanGrndSpeed > 250.0 Then ' this is the wpt above 10,000 so start reducing below 10,000
                                ' Minutes to descend to 10000, e.g. (14000 - 10000) / 2000 = 2. A
                                ' 1 minute leg gives ptDistTime 0.5, so the speed lies halfway
                                ' between this waypoint's speed and the actual ground speed. The
                                ' 0.1 min floor keeps a zero ETE from making the ratio 0. The
                                ' ratio is clamped to 1.
                                Dim TargetTime = CDbl(ClbWpts(Idx).TargetAltitude - 10000) / tmpDescentRate ' time to reach FL100
                                Dim ptDistTime = Math.Min(1.0, Math.Max(0.1, ClbWpts(Idx + 1).TrackETE.TotalMinutes) / TargetTime)
                                TargetSpeed = CInt(ptDistTime * ClbWpts(Idx).TargetSpeed + (1 - ptDistTime) * Actualgrndspd)
                            Else
                                ' At or below 10000 ft the speed is capped at 250 kt, so a plan
                                ' speed of 420 gives 250.
                                TargetSpeed = CInt(Math.Min(PlanGrndSpeed, 250.0))
                            End If
                        Else
                            TargetSpeed = CInt(PlanGrndSpeed)
                        End If

                        ' A speed already on the waypoint acts as a ceiling for the computed one.
                        If ClbWpts(Idx).TargetSpeed > 0 Then TargetSpeed = Math.Min(TargetSpeed, ClbWpts(Idx).TargetSpeed)

                        ' An AllAircraft speed constraint caps this waypoint's speed at
                        ' FirstSpeed. Otherwise a positive SecondSpeed is used as it stands and
                        ' the fallback below is skipped. A calculated speed that is still 0 gets
                        ' the plan ground speed.
                        If ClbWpts(Idx).SpeedConstraint = SpeedConstraint.AllAircraft Then
                            ClbWpts(Idx).TargetSpeed = Math.Min(TargetSpeed, ClbWpts(Idx).FirstSpeed.Value)
                        Else
                            If ClbWpts(Idx).SecondSpeed IsNot Nothing Then
                                If ClbWpts(Idx).SecondSpeed > 0 Then
                                    ClbWpts(Idx).TargetSpeed = ClbWpts(Idx).SecondSpeed
                                    GoTo SpeedCalculated1
                                End If
                            End If
                            If ClbWpts(Idx).TargetSpeedCalculated = True Then
                                If ClbWpts(Idx).TargetSpeed = 0 Then ClbWpts(Idx).TargetSpeed = CInt(PlanGrndSpeed)
                            End If
                        End If


SpeedCalculated1:
                        ' The next waypoint gets the same constraint handling, but its fallback
                        ' for a calculated zero speed is the TargetSpeed worked out above, not the
                        ' plan speed.
                        If ClbWpts(Idx + 1).SpeedConstraint = SpeedConstraint.AllAircraft Then
                            ClbWpts(Idx + 1).TargetSpeed = Math.Min(TargetSpeed, ClbWpts(Idx + 1).FirstSpeed.Value)
                        Else
                            If ClbWpts(Idx + 1).SecondSpeed IsNot Nothing Then
                                If ClbWpts(Idx + 1).SecondSpeed > 0 Then
                                    ClbWpts(Idx + 1).TargetSpeed = ClbWpts(Idx + 1).SecondSpeed
                                    GoTo SpeedCalculated2
                                End If
                            End If

                            If ClbWpts(Idx + 1).TargetSpeedCalculated = True Then
                                If ClbWpts(Idx + 1).TargetSpeed = 0 Then ClbWpts(Idx + 1).TargetSpeed = TargetSpeed
                            End If
                        End If

SpeedCalculated2:
                        ' These fallbacks make sure neither waypoint keeps a zero speed, which
                        ' would make the time division below meaningless.
                        If ClbWpts(Idx + 1).TargetSpeed = 0 Then ClbWpts(Idx + 1).TargetSpeed = TargetSpeed

                        If ClbWpts(Idx).TargetSpeed = 0 Then ClbWpts(Idx).TargetSpeed = CInt(PlanGrndSpeed)

                        ' The next waypoint may be at most 10 kt faster than this one, since the
                        ' descent slows down toward the end. A pair of 250 and 280 becomes 250 and
                        ' 250, while 250 and 255 is left as it is.
                        If ClbWpts(Idx + 1).TargetSpeed > ClbWpts(Idx).TargetSpeed + 10 Then ClbWpts(Idx + 1).TargetSpeed = ClbWpts(Idx).TargetSpeed

                        ' so now we have the TGtAlt and TGtSpeeds of the wpts.
                        ' we can calculate TrkDist and do a check on the flightlevels.
                        ClbWpts(Idx + 1).TrackDistance = ClbWpts(Idx + 1).Position(ClbWpts(Idx).Position)
                        ' Time on the leg in minutes, and the altitude this waypoint would need so
                        ' that descending at the rate reaches the next waypoint's target. For
                        ' example, 30 NM at 300 kt is 6 min, and 6 x 2000 above a next target of
                        ' 6000 gives 18000.
                        Dim totimetonext As Single = ClbWpts(Idx + 1).TrackDistance / TargetSpeed * 60.0F
                        Dim newaltatnext As Single = ClbWpts(Idx + 1).TargetAltitude + tmpDescentRate * totimetonext

                        ' The stepped-up altitude is held at or below HeightstoRespect and at or
                        ' above lastStarAppralt, with the floor applied last.
                        If HeightstoRespect > 0 Then
                            If newaltatnext > HeightstoRespect Then
                                newaltatnext = HeightstoRespect
                            End If
                        End If
                        If lastStarAppralt > 0 Then
                            If newaltatnext < lastStarAppralt Then
                                newaltatnext = lastStarAppralt
                            End If
                        End If

                        ' Only an altitude below cruise, or a waypoint with no target yet, is
                        ' written back, rounded to 100 ft and never above StartAlt: 18340 becomes
                        ' 18300. The speed is then recomputed for the new altitude pair.
                        If newaltatnext < CruiseAltitude OrElse
                           ClbWpts(Idx).TargetAltitude = 0 Then

                            ClbWpts(Idx).TargetAltitude = CInt(Math.Min(StartAlt, Math.Round(newaltatnext / 100, 0) * 100))
                            If Idx < ClbWpts.Count - 1 Then ClbWpts(Idx).TargetSpeed = SetTargetSpeed(ClbWpts(Idx), ClbWpts(Idx + 1))


                        End If

                        ' The TOD is placed once the step-up reaches StartAlt and every waypoint
                        ' in the list has a nonzero target altitude.
                        If newaltatnext >= StartAlt OrElse ClbWpts(Idx).TargetAltitude >= StartAlt Then
                            If ClbWpts.Find(Function(x) x.TargetAltitude = 0) Is Nothing Then
                                If Idx >= ClbWpts.Count - 1 Then
                                    Continue For
                                End If
                                Dim newdist = 0
                                ' Minutes needed to descend from StartAlt to the next waypoint's
                                ' target. For example, 35000 to 11000 at 2000 ft/min is 12 min.
                                totimetonext = CSng(((
                                    CDbl(StartAlt) - CDbl(ClbWpts(Idx + 1).TargetAltitude)) / CDbl(tmpDescentRate)))

                                ' The TOD speed is the plan speed, capped by an AllAircraft speed
                                ' constraint on this waypoint.
                                Dim DescentSpeed As Single = PlanGrndSpeed
                                If ClbWpts(Idx).SpeedConstraint = SpeedConstraint.AllAircraft Then
                                    DescentSpeed = Math.Min(ClbWpts(Idx).FirstSpeed.Value, PlanGrndSpeed)
                                End If

                                ' With no time needed the TOD sits on the next waypoint itself and
                                ' takes that waypoint's leg distance.
                                If totimetonext = 0 Then
                                    TODWaypoint = New FPWpt With {.Type = FPWaypointType.TOD,
                                                              .TargetSpeed = CInt(DescentSpeed),
                                                              .TargetSpeedCalculated = True,
                                                              .TrackDistance = ClbWpts(Idx + 1).TrackDistance,
                                                              .OwnerType = FPWptOwnerType.Temporary,
                                                              .Position = ClbWpts(Idx + 1).Position,
                                                              .Via = gDoneSearching,
                                                              .Track = ClbWpts(Idx + 1).Track,
                                                              .Name = TOD_Identifier,
                                                              .Identifier = TOD_Identifier,
                                                              .TargetAltitude = CruiseAltitude, ' need to model VFR etc ,
                                                              .TargetAltitudeCalculated = True}
                                Else
                                    ' Distance before the next waypoint where the descent must
                                    ' start, rounded by CInt to whole NM: 12 min at 300 kt gives
                                    ' 60 NM.
                                    newdist = CInt(totimetonext * TargetSpeed / 60)
                                    ' When the distance is longer than this leg, the TOD moves
                                    ' back one leg and the leg's length is added to TODDistance.
                                    ' With no earlier leg the TOD cannot be placed, so TODDistance
                                    ' is zeroed and the method ends without a TOD.
                                    If newdist > ClbWpts(Idx + 1).TrackDistance Then
                                        If Idx > 0 Then
                                            'insert a TOD between this and prev climbpt
                                            TODDistance += ClbWpts(Idx + 1).TrackDistance
                                            newdist -= ClbWpts(Idx + 1).TrackDistance
                                            Idx -= 1
                                        Else
                                            Trace.WriteLine("t.p.")
                                            TODDistance = 0
                                            Exit Sub
                                        End If
                                    End If

                                    ' A leg length that is infinite or Single.MaxValue is
                                    ' recomputed from the two positions before it is used for
                                    ' placement.
                                    If ClbWpts(Idx + 1).TrackDistance = Single.MaxValue OrElse Single.IsInfinity(ClbWpts(Idx + 1).TrackDistance) Then
                                        ClbWpts(Idx + 1).TrackDistance = ClbWpts(Idx).Position(ClbWpts(Idx + 1).Position)
                                    End If
                                    ' A second step back is allowed when the remaining distance
                                    ' still overruns the new leg. Further overrun is not handled
                                    ' here, so the TOD is then placed within this leg.
                                    If ClbWpts(Idx + 1).TrackDistance < newdist AndAlso
                                Idx > 0 Then
                                        'insert a TOD between this and prev climbpt
                                        newdist -= ClbWpts(Idx + 1).TrackDistance
                                        Idx -= 1
                                    End If
                                    ' All three cases give a point newdist NM before waypoint Idx
                                    ' + 1. Within 0.5 NM of the whole leg it snaps to waypoint
                                    ' Idx. Past half the leg it is measured forward from Idx, so a
                                    ' 40 NM leg with 25 NM gives 15 NM from Idx. Otherwise it is
                                    ' measured back from Idx + 1, so 10 NM gives 10 NM back.
                                    If newdist > 0 Then
                                        If newdist > ClbWpts(Idx + 1).TrackDistance - 0.5 Then
                                            CmpwptLatLon = ClbWpts(Idx).Position
                                        ElseIf newdist > ClbWpts(Idx + 1).TrackDistance / 2 Then
                                            CmpwptLatLon = Geo.GetLatLonOfRadialDistanceNM(ClbWpts(Idx).Position,
                                                                             Geo.GetTrueCourseDegrees(ClbWpts(Idx).Position, ClbWpts(Idx + 1).Position),
                                                                             ClbWpts(Idx + 1).TrackDistance - newdist)
                                        Else
                                            CmpwptLatLon = Geo.GetLatLonOfRadialDistanceNM(ClbWpts(Idx + 1).Position,
                                                                             Geo.GetTrueCourseDegrees(ClbWpts(Idx + 1).Position, ClbWpts(Idx).Position),
                                                                             newdist)
                                        End If
                                        ' A TOD with an earlier waypoint takes the lower of the
                                        ' actual ground speed and the descent speed, and copies
                                        ' the TargetSpeedCalculated flag of waypoint Idx - 1.
                                        If Idx > 0 Then
                                            TODWaypoint = New FPWpt With {.Type = FPWaypointType.TOD,
                                                                       .TargetSpeed = CInt(Math.Min(Actualgrndspd, DescentSpeed)),
                                                                  .TargetSpeedCalculated = ClbWpts(Idx - 1).TargetSpeedCalculated,
                                                                  .OwnerType = FPWptOwnerType.Temporary,
                                                                  .Position = CmpwptLatLon,
                                                                  .Via = gDoneSearching,
                                                                  .Track = ClbWpts(Idx + 1).Track,
                                                                  .Name = TOD_Identifier,
                                                                  .Identifier = TOD_Identifier,
                                                                  .TargetAltitude = CruiseAltitude, ' need to model VFR etc ,
                                                                  .TargetAltitudeCalculated = True}
                                        Else
                                            TODWaypoint = New FPWpt With {.Type = FPWaypointType.TOD,
                                                                      .TargetSpeed = CInt(DescentSpeed),
                                                              .TargetSpeedCalculated = True,
                                                              .OwnerType = FPWptOwnerType.Temporary,
                                                              .Position = CmpwptLatLon,
                                                              .Via = gDoneSearching,
                                                              .Track = ClbWpts(Idx + 1).Track,
                                                              .Name = TOD_Identifier,
                                                              .Identifier = TOD_Identifier,
                                                              .TargetAltitude = CruiseAltitude, ' need to model VFR etc ,
                                                              .TargetAltitudeCalculated = True}

                                        End If

                                    End If
                                End If


                                ' The leg is split at the TOD: the TOD keeps the part before it
                                ' and the next waypoint keeps newdist. A positive newdist with a
                                ' null TODWaypoint skips all of this but still adds to TODDistance
                                ' below.
                                If TODWaypoint IsNot Nothing Then
                                    TODWaypoint.TrackDistance = ClbWpts(Idx + 1).TrackDistance - newdist
                                    ClbWpts(Idx + 1).TrackDistance = newdist
                                    ' A waypoint left behind the moved TOD goes back to cruise
                                    ' altitude, unless it is a SID waypoint or lies in the climb
                                    ' part.
                                    If Idx > tocidx Then
                                        If ClbWpts(Idx).OwnerType <> FPWptOwnerType.SID Then ClbWpts(Idx).TargetAltitude = CruiseAltitude 'reset back to cruise alt if we are moving the TOD
                                    End If
                                    Dim ix As Integer = Me.Route.IndexOf(ClbWpts(Idx + 1))
                                    If ix > -1 Then
                                        InsertWaypoint(ix, TODWaypoint)
                                    End If
                                    ' The TOD goes into Route only when the next waypoint is in
                                    ' Route, but it always goes into ClbWpts. After this, Idx + 1
                                    ' is the TOD and Idx + 2 is the former next waypoint.
                                    ClbWpts.Insert(Idx + 1, TODWaypoint)

                                    '*********** reposition the wpt after the TOD down. ******************
                                    '******** check speed the TOD gets reached. ************
                                    Dim Timedifftoreachwpt As Double = CDbl(newdist) / ClbWpts(Idx + 2).TargetSpeed * 60 * tmpDescentRate
                                    If Idx < ClbWpts.Count - 2 Then
                                        If ClbWpts(Idx + 2).AltitudeConstraint <> AltitudeConstraint.NoConstraint Then

                                            Dim newAlt = CInt(Math.Round((ClbWpts(Idx + 1).TargetAltitude - Timedifftoreachwpt) / 100, 0) * 100)
                                            ' The next waypoint's target is then made to fit its
                                            ' constraint. Above keeps the highest of its target,
                                            ' newAlt and the limit. At uses the limit. Below keeps
                                            ' the lowest of these, but not under the limit or the
                                            ' following target.
                                            Select Case ClbWpts(Idx + 2).AltitudeConstraint
                                                Case AltitudeConstraint.AboveAltitude1,
                                                     AltitudeConstraint.ATC_AboveAltitude
                                                    ClbWpts(Idx + 2).TargetAltitude = Math.Max(ClbWpts(Idx + 2).TargetAltitude,
                                                                                               Math.Max(newAlt,
                                                                                                        ClbWpts(Idx + 2).FirstAltitude.Value))
                                                Case AltitudeConstraint.AtAltitude1,
                                                     AltitudeConstraint.ATC_AtAltitude
                                                    ClbWpts(Idx + 2).TargetAltitude = ClbWpts(Idx + 2).FirstAltitude

                                                Case AltitudeConstraint.BelowAltitude1,
                                                     AltitudeConstraint.ATC_BelowAltitude
                                                    ClbWpts(Idx + 2).TargetAltitude = Math.Min(ClbWpts(Idx + 2).TargetAltitude,
                                                                                               Math.Min(newAlt, ClbWpts(Idx + 2).FirstAltitude.Value))
                                                    If Idx < ClbWpts.Count - 3 Then
                                                        ClbWpts(Idx + 2).TargetAltitude = Math.Max(ClbWpts(Idx + 2).TargetAltitude,
                                                                                                   Math.Min(ClbWpts(Idx + 3).TargetAltitude,
                                                                                                            ClbWpts(Idx + 2).FirstAltitude.Value))
                                                    End If
                                                Case AltitudeConstraint.BetweenAlt1AndAlt2,
                                                     AltitudeConstraint.ATC_BetweenAlt1AndAlt2

                                                    ' For STAR and SID waypoints FirstAltitude is
                                                    ' treated as the upper limit of the band and
                                                    ' SecondAltitude as the lower one, and the other way
                                                    ' round for all others. Inside the band the lower of
                                                    ' newAlt and the stepped-up altitude is used.
                                                    If ClbWpts(Idx + 2).OwnerType = FPWptOwnerType.STAR OrElse ClbWpts(Idx + 2).OwnerType = FPWptOwnerType.SID Then
                                                        If newAlt > ClbWpts(Idx + 2).FirstAltitude Then
                                                            ClbWpts(Idx + 2).TargetAltitude = ClbWpts(Idx + 2).FirstAltitude
                                                        ElseIf newAlt < ClbWpts(Idx + 2).SecondAltitude AndAlso newaltatnext > ClbWpts(Idx + 2).SecondAltitude Then
                                                            ClbWpts(Idx + 2).TargetAltitude = ClbWpts(Idx + 2).SecondAltitude
                                                        ElseIf newAlt < newaltatnext Then
                                                            ClbWpts(Idx + 2).TargetAltitude = newAlt
                                                        Else
                                                            ClbWpts(Idx + 2).TargetAltitude = CInt(newaltatnext)
                                                        End If
                                                    Else
                                                        If newAlt > ClbWpts(Idx + 2).SecondAltitude Then
                                                            ClbWpts(Idx + 2).TargetAltitude = ClbWpts(Idx + 2).SecondAltitude
                                                        ElseIf newAlt < ClbWpts(Idx + 2).FirstAltitude AndAlso newaltatnext > ClbWpts(Idx + 2).FirstAltitude Then
                                                            ClbWpts(Idx + 2).TargetAltitude = ClbWpts(Idx + 2).FirstAltitude
                                                        ElseIf newAlt < newaltatnext Then
                                                            ClbWpts(Idx + 2).TargetAltitude = newAlt
                                                        Else
                                                            ClbWpts(Idx + 2).TargetAltitude = CInt(newaltatnext)
                                                        End If
                                                    End If
                                                Case Else

                                            End Select

                                            ' When the leg from the TOD crosses 10000 ft, the
                                            ' TOD's speed is recomputed for that pair.
                                            If ClbWpts(Idx + 1).TargetAltitude > 10000 AndAlso
                                   ClbWpts(Idx + 2).TargetAltitude < 10000 Then
                                                ClbWpts(Idx + 1).TargetSpeed = SetTargetSpeed(ClbWpts(Idx + 1), ClbWpts(Idx + 2))
                                            End If
                                        End If

                                    End If

                                    ' From here on the loop takes the Else branch, and the check
                                    ' at the top of the loop resets earlier waypoints to cruise.
                                    HaveToCalculateDescent = True
                                End If

                                ' For a SID waypoint with a below, at or between constraint, the
                                ' target is then kept at or under FirstAltitude.
                                TODDistance += newdist
                                If ClbWpts(Idx).OwnerType = FPWptOwnerType.SID Then
                                    If {AltitudeConstraint.BelowAltitude1,
                                        AltitudeConstraint.AtAltitude1,
                                        AltitudeConstraint.BetweenAlt1AndAlt2}.Contains(ClbWpts(Idx).AltitudeConstraint) Then
                                        ClbWpts(Idx).TargetAltitude = Math.Min(ClbWpts(Idx).FirstAltitude.Value,
                                                                           ClbWpts(Idx).TargetAltitude)
                                    End If
                                End If
                                ' Continue For skips the leg-distance add below, because the
                                ' distances for this step were already added.
                                Continue For
                            End If
                        End If
                        ' Each leg passed without placing the TOD adds its length to TODDistance.
                        If Idx < ClbWpts.Count - 1 Then
                            TODDistance += ClbWpts(Idx + 1).TrackDistance
                        End If
                    Else

                        ' After the TOD, a constrained waypoint is only adjusted when airway
                        ' restrictions are not ignored and its OwnerType is Original.
                        If ClbWpts(Idx).AltitudeConstraint <> AltitudeConstraint.NoConstraint Then
                            If Not gIgnoreAirwayAltitudeRestrictions Then
                                If ClbWpts(Idx).OwnerType = FPWptOwnerType.Original Then
                                    'test for congested airways being above one wpt and below another
                                    Select Case ClbWpts(Idx).AltitudeConstraint
                                        Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                                            If ClbWpts(Idx).OwnerType = FPWptOwnerType.STAR OrElse ClbWpts(Idx).OwnerType = FPWptOwnerType.SID Then
                                                If ClbWpts(Idx).TargetAltitude > ClbWpts(Idx).FirstAltitude Then
                                                    If Not gIgnoreBearingBasedAltitudes Then
                                                        ' A target outside the band is moved to the nearest
                                                        ' limit, through CalculateBearingBasedAltitude
                                                        ' unless bearing-based altitudes are ignored. Its
                                                        ' last argument is False when lowering to an upper
                                                        ' limit and True when raising to a lower limit.
                                                        ClbWpts(Idx).TargetAltitude = CalculateBearingBasedAltitude(ClbWpts(Idx).FirstAltitude, RouteBearing, Type = FlightPlanType.VFR, False)
                                                    Else
                                                        ClbWpts(Idx).TargetAltitude = ClbWpts(Idx).FirstAltitude
                                                    End If
                                                ElseIf ClbWpts(Idx).TargetAltitude < ClbWpts(Idx).SecondAltitude Then
                                                    If Not gIgnoreBearingBasedAltitudes Then
                                                        ClbWpts(Idx).TargetAltitude = CalculateBearingBasedAltitude(ClbWpts(Idx).SecondAltitude, RouteBearing, Type = FlightPlanType.VFR, True)
                                                    Else
                                                        ClbWpts(Idx).TargetAltitude = ClbWpts(Idx).SecondAltitude

                                                    End If
                                                End If
                                            Else
                                                If ClbWpts(Idx).TargetAltitude > ClbWpts(Idx).SecondAltitude Then
                                                    If Not gIgnoreBearingBasedAltitudes Then
                                                        ClbWpts(Idx).TargetAltitude = CalculateBearingBasedAltitude(ClbWpts(Idx).SecondAltitude, RouteBearing, Type = FlightPlanType.VFR, False)
                                                    Else
                                                        ClbWpts(Idx).TargetAltitude = ClbWpts(Idx).SecondAltitude
                                                    End If
                                                ElseIf ClbWpts(Idx).TargetAltitude < ClbWpts(Idx).FirstAltitude Then
                                                    If Not gIgnoreBearingBasedAltitudes Then
                                                        ClbWpts(Idx).TargetAltitude = CalculateBearingBasedAltitude(ClbWpts(Idx).FirstAltitude, RouteBearing, Type = FlightPlanType.VFR, True)
                                                    Else
                                                        ClbWpts(Idx).TargetAltitude = ClbWpts(Idx).FirstAltitude
                                                    End If
                                                End If
                                            End If
                                            ' The result is capped at cruise and marked as not
                                            ' calculated.
                                            If ClbWpts(Idx).TargetAltitude > CruiseAltitude Then ClbWpts(Idx).TargetAltitude = CruiseAltitude
                                            ClbWpts(Idx).TargetAltitudeCalculated = False
                                        Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                                            ' An above-constraint higher than cruise forces the
                                            ' waypoint to the limit, and otherwise the target is
                                            ' only capped at cruise. The below case mirrors this.
                                            If CruiseAltitude < ClbWpts(Idx).FirstAltitude Then
                                                ClbWpts(Idx).TargetAltitude = ClbWpts(Idx).FirstAltitude
                                            Else
                                                If ClbWpts(Idx).TargetAltitude > CruiseAltitude Then ClbWpts(Idx).TargetAltitude = CruiseAltitude
                                            End If
                                        Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude
                                            ClbWpts(Idx).TargetAltitude = ClbWpts(Idx).FirstAltitude
                                        Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude
                                            If CruiseAltitude > ClbWpts(Idx).FirstAltitude Then
                                                ClbWpts(Idx).TargetAltitude = ClbWpts(Idx).FirstAltitude
                                            Else
                                                If ClbWpts(Idx).TargetAltitude > CruiseAltitude Then ClbWpts(Idx).TargetAltitude = CruiseAltitude
                                            End If
                                        Case Else
                                            ' Both statements after the colon belong to the
                                            ' single-line If, so the flag is only set when the
                                            ' target is lowered.
                                            If ClbWpts(Idx).TargetAltitude > CruiseAltitude Then ClbWpts(Idx).TargetAltitude = CruiseAltitude : ClbWpts(Idx).TargetAltitudeCalculated = True

                                    End Select
                                End If
                            End If
                        Else

                            If Idx > 0 Then
                                ' AndAlso binds tighter than OrElse, so the target is set to
                                ' cruise when it is above cruise, when it is 0, or when it differs
                                ' from cruise at or after a TOC position that exists. Index 0 is
                                ' never changed here.
                                If ClbWpts(Idx).TargetAltitude > CruiseAltitude OrElse ClbWpts(Idx).TargetAltitude = 0 OrElse ClbWpts(Idx).TargetAltitude <> CruiseAltitude AndAlso Idx >= tocidx AndAlso tocidx > -1 Then ClbWpts(Idx).TargetAltitude = CruiseAltitude : ClbWpts(Idx).TargetAltitudeCalculated = True
                            End If
                        End If

                        ' The walk back stops at the first SID waypoint.
                        If ClbWpts(Idx).OwnerType = FPWptOwnerType.SID Then Exit For
                    End If

                Next
            End If

ContinueClb:

            ' After the loop, Route is made consistent. Every entry from the TOC to the TOD, other
            ' than the TOD itself and between-constrained waypoints, gets cruise altitude, and the
            ' plan speed when it has no speed constraint. This only happens when both are in Route
            ' and the TOC comes first.
            Dim ix1 As Integer = Me.Route.IndexOf(TODWaypoint)
            If TOCWaypoint IsNot Nothing Then
                Dim ix2 As Integer = Route.IndexOf(TOCWaypoint)
                If ix2 > -1 Then
                    If ix1 > -1 AndAlso ix2 < ix1 Then
                        For tidx = ix2 To ix1
                            If Not {AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(Route(tidx).AltitudeConstraint) Then
                                If Route(tidx).Identifier <> TOD_Identifier Then
                                    Route(tidx).TargetAltitude = CruiseAltitude
                                    If Route(tidx).SpeedConstraint = SpeedConstraint.NoConstraint Then
                                        Route(tidx).TargetSpeed = CInt(PlanGrndSpeed)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Else
                    If ix1 > -1 Then
                        ' With a TOC waypoint that is not in Route, the same reset runs from the
                        ' TOD back to index 1, so the first Route entry is left unchanged.
                        For tidx = ix1 To 1 Step -1
                            If Not {AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(Route(tidx).AltitudeConstraint) Then
                                If Route(tidx).Identifier <> TOD_Identifier Then
                                    Route(tidx).TargetAltitude = CruiseAltitude
                                    If Route(tidx).SpeedConstraint = SpeedConstraint.NoConstraint Then
                                        Route(tidx).TargetSpeed = CInt(PlanGrndSpeed)
                                    End If
                                End If
                            End If
                        Next
                    End If

                End If
            End If


        Catch ex As Exception
            Trace.WriteLine("CalculateDescent error: " & ex.ToString)
            TODWaypoint = Nothing
        End Try

    End Sub


End Class
