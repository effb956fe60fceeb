' Plans the flight plan's descent by placing a top-of-descent waypoint and back-filling altitudes,
' speeds and leg times, then measures the distance left after that point. CalcDescent picks the
' point where descent ends and walks the route backward from it. At each waypoint it raises the
' target altitude by what the descent rate covers on the following leg, then clamps it through
' CalcFixedPointAltitude. Once a computed altitude reaches cruise, it builds a TOD waypoint on
' that leg, stores it in TODWaypoint and hands it to InsertWaypoint. CalcTODDistance looks that
' waypoint up in Route, so it returns 0 until CalcDescent has set one.
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class FltPlan

    ' Planning methods
    Private Sub CalcFixedPointAltitude(ByVal fix As FPWpt)
        ' altitude calculation
        Select Case fix.AltitudeConstraint
            ' Clamps the computed TargetAltitude into the waypoint's constraint. An at-altitude
            ' constraint overrides it outright, while the above and below cases only lift or lower
            ' it. These three cases read FirstAltitude.Value, so they need a first altitude.
            ' Example: a computed 5500 under an at-or-above 6000 constraint becomes 6000.
            Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude
                fix.TargetAltitude = Math.Max(fix.TargetAltitude, fix.FirstAltitude.Value)

            Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude
                fix.TargetAltitude = fix.FirstAltitude.Value

            Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude
                fix.TargetAltitude = Math.Min(fix.TargetAltitude, fix.FirstAltitude.Value)

            ' The order of the two limits depends on the owner. For SID and STAR waypoints
            ' FirstAltitude is the ceiling and SecondAltitude the floor; for all others it is the
            ' reverse. If a limit has no value, the nullable comparison is not True and that side
            ' stays unclamped.
            Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                If fix.OwnerType = FPWptOwnerType.STAR OrElse fix.OwnerType = FPWptOwnerType.SID Then
                    If fix.TargetAltitude > fix.FirstAltitude Then
                        fix.TargetAltitude = fix.FirstAltitude.Value
                    ElseIf fix.TargetAltitude < fix.SecondAltitude Then
                        fix.TargetAltitude = fix.SecondAltitude.Value
                    End If
                Else
                    If fix.TargetAltitude > fix.SecondAltitude Then
                        fix.TargetAltitude = fix.SecondAltitude.Value
                    ElseIf fix.TargetAltitude < fix.FirstAltitude Then
                        fix.TargetAltitude = fix.FirstAltitude.Value
                    End If
                End If

            Case Else
                ' no constraint
        End Select
    End Sub
    Public Sub CalcDescent()
        ' allocate TOC/TOD point
        Dim modifiedRoute As New List(Of FPWpt)
        ' All indexes below come from this list, filled from Route before any insertion, so a
        ' waypoint inserted later does not shift them.
        modifiedRoute.AddRange(Me.Route)

        Dim lastWPT As FPWpt
        ' Without an approach plan, descent ends at the route's last waypoint.
        If Me.ActiveApproachPlan Is Nothing Then
            lastWPT = modifiedRoute.Last
            Dim lastTargetAlt As Integer = lastWPT.TargetAltitude + modP2ADataGlobal.gIFRPatternAGL
        Else
            ' With an approach plan, its own descent is computed first. Descent then ends at the
            ' plan's first at-or-above constrained waypoint, or at the route's last waypoint when
            ' there is none.
            CalcRNAVApproachDescent()
            lastWPT = Me.ActiveApproachPlan.AtOrAboveAltitudeConstrainedWaypoints.FirstOrDefault
            If lastWPT Is Nothing Then
                lastWPT = modifiedRoute.Last
                Dim lastTargetAlt As Integer = lastWPT.TargetAltitude + modP2ADataGlobal.gIFRPatternAGL
            Else
                Dim lastTargetAlt As Integer = lastWPT.TargetAltitude
            End If
        End If

        ' If the chosen approach waypoint is not in Route, this is -1, lower than firstIndex, so
        ' neither branch runs and no TOD is placed.
        Dim lastIndex As Integer = modifiedRoute.IndexOf(lastWPT)
        Dim firstIndex As Integer = 1 ' departure airport waypoint only, SID will have lowest point in between the first and last waypoints
        If TOCWaypoint IsNot Nothing Then
            ' Descent may not start before the leg leading to the TOC, so firstIndex is one before
            ' it and never below 1. A TOC missing from the list gives -2, which becomes 1.
            firstIndex = Math.Max(1, modifiedRoute.IndexOf(TOCWaypoint) - 1)
        End If

        Dim currentRate As Integer = Me.DescentRate
        ' Here descent ends at firstIndex itself, so the TOD goes on the leg from lastIndex - 1
        ' into the end waypoint.
        If lastIndex = firstIndex Then
            ' Minutes to descend from cruise to the end altitude at DescentRate, and the distance
            ' covered at PlanGrndSpeed per hour. Example: cruise 10000, end 4000 and rate 500 give
            ' 12 minutes; at 120 that is 24.
            Dim descentTime As Double = CDbl(Me.CruiseAltitude - modifiedRoute(lastIndex).TargetAltitude) / currentRate
            Dim descentDistance As Double = Me.PlanGrndSpeed * descentTime / 60
            Dim tod As GeoPoint = modifiedRoute(lastIndex).Position
            Dim nextWptIndex = lastIndex - 1
            ' The TOD lies on the leg only if the descent is at least 0.5 shorter than it;
            ' otherwise distance and time become 0 and the TOD sits on the end waypoint. Position
            ' is measured from the nearer end. On a 30 leg, a 24 descent is placed 6 along the
            ' course from the leg's start, and a 10 descent is placed 10 back from its end.
            If descentDistance < modifiedRoute(lastIndex).TrackDistance - 0.5 Then
                If descentDistance > modifiedRoute(lastIndex).TrackDistance / 2 Then
                    tod = Geo.GetLatLonOfRadialDistanceNM(modifiedRoute(nextWptIndex).Position, _
                                                      Geo.GetTrueCourseDegrees(modifiedRoute(nextWptIndex).Position, modifiedRoute(nextWptIndex + 1).Position), _
                                                      CSng(modifiedRoute(nextWptIndex + 1).TrackDistance - descentDistance))
                Else
                    tod = Geo.GetLatLonOfRadialDistanceNM(modifiedRoute(nextWptIndex + 1).Position, _
                                                      Geo.GetTrueCourseDegrees(modifiedRoute(nextWptIndex + 1).Position, modifiedRoute(nextWptIndex).Position), _
                                                      CSng(descentDistance))
                End If
            Else
                descentDistance = 0
                descentTime = 0
            End If

            ' The TOD takes the part of the leg before it (leg minus descent, leg time minus
            ' descent time). The end waypoint's inbound leg is cut to the descent itself, so
            ' together they still equal the original leg: 30 becomes 6 + 24.
            Me.TODWaypoint = New FPWpt With {.Type = FPWaypointType.TOD, _
                                             .TargetSpeed = Me.PlanGrndSpeed, _
                                             .TargetSpeedCalculated = True, _
                                             .Position = tod, _
                                             .TrackDistance = CSng(modifiedRoute(nextWptIndex + 1).TrackDistance - descentDistance), _
                                             .TrackETE = modifiedRoute(nextWptIndex + 1).TrackETE.Subtract(TimeSpan.FromMinutes(descentTime)), _
                                             .OwnerType = FPWptOwnerType.Temporary, _
                                             .Via = P2A2021RTI.My_Strings.DCT, _
                                             .Track = modifiedRoute(nextWptIndex + 1).Track, _
                                             .Name = P2A2021RTI.My_Strings.TOD, _
                                             .Identifier = P2A2021RTI.My_Strings.TOD, _
                                             .TargetAltitude = Me.CruiseAltitude, _
                                             .TargetAltitudeCalculated = True}
            modifiedRoute(nextWptIndex + 1).TrackDistance = CSng(descentDistance)
            modifiedRoute(nextWptIndex + 1).TrackETE = TimeSpan.FromMinutes(descentTime)
            InsertWaypoint(nextWptIndex + 1, Me.TODWaypoint)

        ElseIf lastIndex > firstIndex Then
            ' find lowest altitude inside descent path - allocate descent rate
            Dim lowestAltIndex As Integer = modifiedRoute.FindIndex(firstIndex, Function(w As FPWpt) (w.FirstAltitude * w.SecondAltitude) <> 0)
            ' Finds the first waypoint from firstIndex whose two altitudes multiply to non-zero.
            ' Waypoints before it get PlanGrndSpeed; if there is none (-1), every visited waypoint
            ' does.
            Dim index As Integer

            ' Walks backward from the waypoint before the end point. Each pass derives a
            ' waypoint's altitude from the one after it, so this order is required.
            For index = lastIndex - 1 To firstIndex + 1 Step -1

                ' Set Speed for all inbound waypoints (prior to TOD)
                If lowestAltIndex = -1 OrElse index < lowestAltIndex Then modifiedRoute(index).TargetSpeed = PlanGrndSpeed

                ' Approach waypoints fly at most 250 and descend at half of DescentRate.
                If modifiedRoute(index).OwnerType = FPWptOwnerType.APPR Then
                    modifiedRoute(index).TargetSpeed = Math.Min(PlanGrndSpeed, 250)
                    currentRate = DescentRate / 2
                Else : currentRate = DescentRate
                End If

                ' The leg into index + 1 is recomputed from the two positions, and its time in
                ' minutes from that waypoint's TargetSpeed.
                modifiedRoute(index + 1).TrackDistance = modifiedRoute(index).Position(modifiedRoute(index + 1).Position)
                modifiedRoute(index + 1).TrackETE = TimeSpan.FromMinutes(modifiedRoute(index + 1).TrackDistance / modifiedRoute(index + 1).TargetSpeed * 60)
                Dim fixDescentTime As Double = modifiedRoute(index + 1).TrackETE.TotalMinutes
                Dim fixDescentDist As Double = currentRate * fixDescentTime
                ' The altitude climbs back by what the rate covers in that time, rounded to the
                ' nearest 100. Example: next waypoint at 3000 and a leg of 10 at 120 take 5
                ' minutes; at 500 per minute that adds 2500, giving 5500.
                modifiedRoute(index).TargetAltitude = CInt(Math.Round((modifiedRoute(index + 1).TargetAltitude + fixDescentDist) / 100, 0) * 100)

                'newly added fix .. Check altitude constraint ..
                If modifiedRoute(index).AltitudeConstraint Then
                    ' Any non-zero constraint value converts to True, so the computed altitude is
                    ' clamped before the cruise check.
                    CalcFixedPointAltitude(modifiedRoute(index))
                End If

                ' crossed top of descent point
                If modifiedRoute(index).TargetAltitude >= Me.CruiseAltitude Then
                    ' The waypoint has reached cruise, so the TOD lies on the leg into index + 1.
                    ' Placement works as in the single-leg case, but uses the waypoint's
                    ' FirstSpeed when its speed constraint applies to all aircraft.
                    Dim descentTime As Double = CDbl(Me.CruiseAltitude - modifiedRoute(index + 1).TargetAltitude) / currentRate
                    Dim aSpeed As Object = IIf(modifiedRoute(index).SpeedConstraint = SpeedConstraint.AllAircraft, modifiedRoute(index).FirstSpeed, Me.PlanGrndSpeed)
                    Dim descentDistance As Object = aSpeed * descentTime / 60
                    Dim tod As GeoPoint = modifiedRoute(index).Position
                    If descentDistance < modifiedRoute(index + 1).TrackDistance - 0.5 Then
                        If descentDistance > modifiedRoute(index + 1).TrackDistance / 2 Then
                            tod = Geo.GetLatLonOfRadialDistanceNM(modifiedRoute(index).Position, _
                                                              Geo.GetTrueCourseDegrees(modifiedRoute(index).Position, modifiedRoute(index + 1).Position), _
                                                              CSng(modifiedRoute(index + 1).TrackDistance - descentDistance))
                        Else
                            tod = Geo.GetLatLonOfRadialDistanceNM(modifiedRoute(index + 1).Position, _
                                                              Geo.GetTrueCourseDegrees(modifiedRoute(index + 1).Position, modifiedRoute(index).Position), _
                                                              CSng(descentDistance))
                        End If
                    Else
                        descentDistance = 0
                        descentTime = 0
                    End If

                    ' This waypoint lies before the TOD, so it is held at cruise.
                    modifiedRoute(index).TargetAltitude = CruiseAltitude
                    Me.TODWaypoint = New FPWpt With {.Type = FPWaypointType.TOD, _
                                                     .TargetSpeed = aSpeed, _
                                                     .TargetSpeedCalculated = True, _
                                                     .Position = tod, _
                                                     .TrackDistance = CSng(modifiedRoute(index + 1).TrackDistance - descentDistance), _
                                                     .TrackETE = modifiedRoute(index + 1).TrackETE.Subtract(TimeSpan.FromMinutes(descentTime)), _
                                                     .OwnerType = FPWptOwnerType.Temporary, _
                                                     .Via = P2A2021RTI.My_Strings.DCT, _
                                                     .Track = modifiedRoute(index + 1).Track, _
                                                     .Name = P2A2021RTI.My_Strings.TOD, _
                                                     .Identifier = P2A2021RTI.My_Strings.TOD, _
                                                     .TargetAltitude = CruiseAltitude, _
                                                     .TargetAltitudeCalculated = True}
                    modifiedRoute(index + 1).TrackDistance = descentDistance
                    modifiedRoute(index + 1).TrackETE = TimeSpan.FromMinutes(descentTime)
                    ' After the insertion, the loop stops with index still on the cruise waypoint.
                    InsertWaypoint(index + 1, TODWaypoint) 'change Route structure , add TODWaypoints
                    Exit For 'end loop
                End If
            Next
            ' Sets every waypoint from there back to firstIndex + 1 to cruise. If the loop ended
            ' without reaching cruise, index is firstIndex, the range runs upward against Step -1,
            ' and nothing changes.
            For ndx = index To firstIndex + 1 Step -1
                modifiedRoute(ndx).TargetAltitude = Me.CruiseAltitude
            Next
        End If
    End Sub


    ''' <summary>
    ''' Sums the inbound leg distances of the Route waypoints after TODWaypoint, leaving out legs of
    ''' waypoints flagged TODBelow. It returns 0 when there is no TOD or the TOD is not in Route.
    ''' </summary>
    Public Function CalcTODDistance() As Single
        If Me.TODWaypoint Is Nothing Then
            Return 0
        Else
            Dim iTODIndex As Integer = Me.Route.IndexOf(Me.TODWaypoint)
            Dim iStartIndex As Integer = Me.Route.Count - 1
            If iTODIndex > -1 AndAlso iStartIndex > -1 AndAlso iStartIndex >= iTODIndex Then
                ' Select Case True with only Case Else always runs its body.
                Select Case True
                    Case Else

                        ' Takes the waypoints after the TOD through the last one. Example: with 10
                        ' waypoints and the TOD at 6 this gives indices 7 to 9; a TOD at the end
                        ' gives an empty range and a sum of 0.
                        Dim CountrYange As List(Of FPWpt) = Me.Route.GetRange(iTODIndex + 1, (iStartIndex - iTODIndex))
                        Dim DistanceOfRange As Single = (From Wpt In CountrYange
                                                        Select Wpt.TrackDistance).Sum
                        Dim newList As List(Of FPWpt) = (From Wpt In CountrYange
                                                            Where Wpt.TODBelow
                                                            Select Wpt).ToList

                        If newList.Count > 0 Then
                            DistanceOfRange -= (From Wpt In newList
                                                Select Wpt.TrackDistance).Sum
                        End If
                        Return DistanceOfRange
                End Select
            Else : Return 0
            End If
        End If
    End Function

End Class
