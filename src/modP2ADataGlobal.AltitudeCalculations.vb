' Helpers for altitude and approach handling. They pick one controller from several nearby ones,
' snap an altitude to odd or even thousands by direction of flight, and convert altitudes to
' flight levels and display units. They also size descent steps and top-of-descent distance,
' phrase a vector to a waypoint, and build a vectored arrival route from a copy of an approach
' plan. The functions do not call each other; they read shared globals (gATC, gAcft, unit and
' vector settings), which must already be set.
Partial Public Module modP2ADataGlobal

    ''' <summary>
    ''' Used when more than ATCController is in proximity. Resolves multi controllers
    ''' by assuming the one assigned to the airport will be first. Otherwise, the one
    ''' closest or else the most suitable one is the one assigned.
    ''' </summary>
    Public Function ResolveMultiControllerType(ATC_Cntrls As List(Of ATCController)) As ATCController

        ' A single entry is returned without consulting gATC; an empty list falls through to
        ' Nothing.
        If ATC_Cntrls.Count = 1 Then
            Return ATC_Cntrls.Item(0)
        ElseIf ATC_Cntrls.Count > 0 Then

            Dim ctl As ATCController = Nothing

            If gATC IsNot Nothing Then
                If gATC.AssignedATCController IsNot Nothing Then
                    ' Matching is by reference, so the currently assigned controller wins whenever
                    ' it is in the list.
                    ctl = ATC_Cntrls.Where(Function(pr) pr Is gATC.AssignedATCController).Select(Function(pr) pr).FirstOrDefault

                    If ctl Is Nothing Then

                        ' Otherwise only controllers tied to an airport are considered.
                        Dim atc_list As List(Of ATCController) = ATC_Cntrls.FindAll(Function(pr) pr.Airport IsNot Nothing)

                        If atc_list.Count > 1 Then

                            If gATC.AssignedATCController.Airport IsNot Nothing Then
                                ctl = atc_list.Where(Function(pr) gATC.AssignedATCController.Airport Is pr.Airport).Select(Function(pr) pr).FirstOrDefault
                            Else
                                ' Reached only when the assigned controller has no airport, so
                                ' this keeps controllers whose radio has no associated airport and
                                ' takes the lowest radial angle.
                                ctl = atc_list.OrderBy(Function(pr) pr.RadioID.RadialAngle).Where(Function(pr) pr.RadioID.AssociatedAirport Is gATC.AssignedATCController.Airport).Select(Function(pr) pr).FirstOrDefault
                            End If

                        ElseIf atc_list.Count = 1 Then
                            ' With exactly one airport controller it is taken; with none, ctl
                            ' stays Nothing for the fallback below.
                            ctl = atc_list.First
                        End If
                    End If
                End If
            End If


            If ctl Is Nothing Then

                If gAcft IsNot Nothing Then
                    ' Last resort: among controllers for the nearest airport, the one with the
                    ' smallest absolute heading from the aircraft. Nothing is returned when none
                    ' match. A controller without an airport (a centre) sorts as heading 0.
                    ctl = ATC_Cntrls.OrderBy(Function(pr) Math.Abs(If(pr.RadioID.AssociatedAirport?.HeadingFrom(gAcft.Position), 0))).Where(Function(pr) pr.RadioID.AssociatedAirport Is gAcft.NearestAirport).Select(Function(pr) pr).FirstOrDefault
                End If
            End If

            Return ctl
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Used to determine the height or altitude of an aircraft which follows bearing based flying.
    ''' </summary>
    Public Function CalculateBearingBasedAltitude(ByVal BaseAltitude As Integer, ByVal Bearing As Integer, ByVal isVFR As Boolean, AltHigher As Boolean) As Integer

        ' At or below the minimum enroute height the input is returned unchanged, without the VFR
        ' 500 ft offset.
        If BaseAltitude <= gMinEnrouteAGL Then Return BaseAltitude

        Dim remainder As Integer = 0
        Dim intAlt As Integer
        ' Splits into thousands and remainder, e.g. 12600 gives intAlt 12, remainder 600.
        intAlt = Math.DivRem(BaseAltitude, 1000, remainder)

        If Not isVFR Then
            ' IFR rounds up above 500 ft, or on any remainder when a higher level is wanted; VFR
            ' always truncates. Example: IFR 12600 becomes 13.
            If remainder > 500 OrElse (remainder > 0 AndAlso AltHigher) Then
                intAlt = intAlt + 1
            End If
        End If

        ' Caps VFR at 19 thousand, so the VFR result never exceeds 19500.
        If isVFR AndAlso intAlt > 19 Then intAlt = 19

        If Not gIgnoreBearingBasedAltitudes Then
            ' Below 41 thousand, bearings 1 to 180 need odd thousands and all others, including 0,
            ' need even thousands; a wrong parity moves one step in the AltHigher direction.
            ' Example: IFR 13 on bearing 270, not higher, becomes 12000.
            If intAlt < 41 Then
                If Bearing > 0 AndAlso Bearing <= 180 Then
                    If intAlt Mod 2 = 0 Then
                        If AltHigher Then
                            If Not isVFR OrElse intAlt < 19 Then
                                intAlt = intAlt + 1
                            Else
                                intAlt = intAlt - 1
                            End If

                        Else
                            intAlt = intAlt - 1
                        End If
                    End If
                ElseIf intAlt Mod 2 > 0 Then
                    If AltHigher Then
                        intAlt = intAlt + 1
                    Else
                        intAlt = intAlt - 1
                    End If
                End If
            ElseIf Bearing > 0 AndAlso Bearing <= 180 Then
                ' Eastbound at 41 or above the levels are 41, 45, 49 and so on, always rounding
                ' up: 43 gives remainder 2, so it becomes 45.
                If (intAlt - 41) Mod 4 <> 0 Then
                    Dim r As Integer = (intAlt - 41) Mod 4
                    intAlt = intAlt + (4 - r)
                End If
            Else
                ' Westbound at 41 or above the levels are 43, 47, 51 and so on: 44 gives remainder
                ' 1, so it becomes 47.
                If intAlt < 43 Then
                    intAlt = 43
                ElseIf (intAlt - 43) Mod 4 <> 0 Then
                    Dim r As Integer = (intAlt - 43) Mod 4
                    intAlt = intAlt + (4 - r)
                End If
            End If
        End If

        intAlt = intAlt * 1000
        ' VFR altitudes sit 500 ft above the thousand, e.g. VFR 12600 on bearing 90, not higher,
        ' gives 11500.
        If isVFR Then intAlt = intAlt + 500

        Return intAlt

    End Function

    ''' <summary>
    ''' Metres give hundreds of metres (3000 becomes 30). For feet with an 18000 transition
    ''' altitude, the value is rounded to the nearest thousand and then multiplied by 10 (35400
    ''' becomes 350). Otherwise it is rounded to the nearest 500 and then multiplied by 5 (6700
    ''' becomes 65). Math.Round rounds midpoints to even.
    ''' </summary>
    Public Function ConvertToFlightLevel(ByVal Alt As Integer, ByVal TransAltitude As Integer, ByVal AltInMeters As Boolean) As Integer

        If AltInMeters Then
            Return Math.Round((Alt / 100.0), 0)
        Else
            If TransAltitude = 18000 Then
                Return Math.Round((Alt / 1000.0), 0) * 10
            Else
                Return Math.Round((Alt / 500.0), 0) * 5
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the higher of the assigned altitude and the waypoint target, so the assignment is
    ''' never lowered; gATC must not be Nothing.
    ''' </summary>
    Public Function CalcNextAltitudeAssignment(NextWaypoint As FPWpt) As Integer

        If gATC.AssignedAltitude < NextWaypoint.TargetAltitude Then
            Return NextWaypoint.TargetAltitude
        Else
            Return gATC.AssignedAltitude
        End If

    End Function

    ''' <summary>
    ''' Metric gives metres (10000 ft becomes 3048); otherwise the value is rounded to the nearest
    ''' 100 ft (12345 becomes 12300).
    ''' </summary>
    Public Function GetConvertedAltitude(ByVal AltInFeet As Integer) As Integer
        If gUnitsOfMeasure = InternationalUnitValue.Metric Then
            Return CType(Math.Round(AltInFeet / 3.28084, 0), Integer)
        Else
            Return CType(Math.Round(AltInFeet / 100.0, 0) * 100.0, Integer)
        End If
    End Function

    Public Function GetDescentIncrement(altDrop As Integer)
        Dim incrmt As Integer = 0

        Select Case True
            ' Larger drops are split into more steps: 8000 gives 4000, and 15000 gives 5000. Drops
            ' up to 5000 and above 20000 use the quarter rule, e.g. 30000 gives 7.5, which rounds
            ' to 8, so 8000.
            Case altDrop > 5000 AndAlso altDrop <= 10000 : incrmt = Math.Round(altDrop / 2000) * 1000
            Case altDrop > 10000 AndAlso altDrop <= 20000 : incrmt = Math.Round(altDrop / 3000) * 1000
            Case Else : incrmt = Math.Round(altDrop / 4000) * 1000
        End Select

        ' Small drops still step at least 2000, e.g. 3000 rounds to a 1000 step and is raised to
        ' 2000.
        If incrmt <= 1000 Then incrmt = 2000

        Return incrmt

    End Function

    Public Function CalculateTODDistance(StartAlt As Integer, ToAltitude As Integer, DescentRate As Integer, GndSpd As Integer) As Single

        Dim dist As Single
        ' The drop divided by the rate gives minutes; multiplying by ground speed and dividing by
        ' 60 gives distance. Example: 10000 ft at 2000 fpm is 5 minutes, and at 300 kt that is
        ' 25.0.
        dist = Math.Round((StartAlt - ToAltitude) / DescentRate * GndSpd / 60.0, 1)
        Return dist
    End Function

    Public Sub SpokenVectorToTargetWaypoint(StartWpt As FPWpt, TargetWaypoint As FPWpt, MagVar As Single, ByRef Rtn As String, ByRef SugRes As String)
        ' If either waypoint is Nothing, both ByRef strings are left unchanged.
        If StartWpt Is Nothing OrElse TargetWaypoint Is Nothing Then
        Else
            Dim tdir As TurnDirection
            ' The turn side comes from the sign of the course change between the two waypoint
            ' tracks.
            If Geo.GetTurnToCourseDegrees(StartWpt.Track, TargetWaypoint.Track) < 0 Then
                tdir = TurnDirection.TurnLeft
            Else
                tdir = TurnDirection.TurnRight
            End If

            Dim hdg As Integer
            hdg = RoundedHeading5Deg(StartWpt.Position.BearingToMag(TargetWaypoint.Position, TargetWaypoint.MagVar))
            ' Appends rather than replaces, so a caller can build up a clearance over several
            ' calls.
            Rtn = Rtn & SpokenTurnToFix(StartWpt.Track, hdg, tdir) & "direct " & GeneratePhonetic(TargetWaypoint.Identifier)
            SugRes = SugRes & "Turn heading " & GenerateHeadingPhonetic(hdg) & " direct " & GeneratePhonetic(TargetWaypoint.Identifier)
        End If

    End Sub

    Private Function InsertSIDPatternVectorIntoArrivalPlan(ArrivalAppchPlan As ApproachPlan, StartPosition As GeoPoint, legDist As Integer) As ApproachPlan

        ' Works on a clone so the caller's plan is not altered.
        Dim new_appr_plan As ApproachPlan = ArrivalAppchPlan.Clone

        If new_appr_plan.ApproachTransition IsNot Nothing Then
            new_appr_plan.SetActiveApproachRoute(CType(Nothing, APPRTransition)) 'Reset the approach plan
        End If

        ' Keeps only waypoints reached via the enroute marker, then drops the marker itself, the
        ' top and bottom of descent and the arrival airport.
        Dim removed = new_appr_plan.ActiveWaypoints.RemoveAll(Function(fx) fx.Via <> gGPSEnroute)
        removed = new_appr_plan.ActiveWaypoints.RemoveAll(Function(fx) fx.Identifier = gGPSEnroute)
        removed = new_appr_plan.ActiveWaypoints.RemoveAll(Function(pr) pr.Identifier = gTODIdent)
        removed = new_appr_plan.ActiveWaypoints.RemoveAll(Function(pr) pr.Identifier = gBODIdent)
        removed = new_appr_plan.ActiveWaypoints.RemoveAll(Function(pr) pr.Identifier = If(new_appr_plan.ArrivalAirport Is Nothing, "", new_appr_plan.ArrivalAirport.Identifier))

        ' At least two waypoints are needed, because the inbound course is read from the second
        ' one.
        If new_appr_plan.ActiveWaypoints Is Nothing OrElse new_appr_plan.ActiveWaypoints.Count < 2 Then Return Nothing

        ' A zero second track is taken to mean tracks were never set, so each is recomputed from
        ' its predecessor.
        If new_appr_plan.ActiveWaypoints(1).Track = 0 Then
            For Cntr As Integer = 1 To new_appr_plan.ActiveWaypoints.Count - 1
                new_appr_plan.ActiveWaypoints(Cntr).Track = Geo.GetMagneticCourseDegrees(new_appr_plan.ActiveWaypoints(Cntr - 1).Position, new_appr_plan.ActiveWaypoints(Cntr).Position, ArrivalAppchPlan.Airport.MagVar.Value)
            Next
        End If

        Dim Inbound_Course, Outbound_Course As Integer
        Inbound_Course = new_appr_plan.ActiveWaypoints(1).Track
        ' The outbound course is the reciprocal of the inbound course, e.g. inbound 270 gives
        ' outbound 90.
        Outbound_Course = (Inbound_Course + 180) Mod 360

        Dim altConstraint As Integer = new_appr_plan.ActiveWaypoints(0).TargetAltitude

        Dim rwy_wpt As New FPWpt With {.Identifier = "!RWY", .Via = gVector}
        With rwy_wpt
            .Name = .Identifier
            .AltitudeConstraint = new_appr_plan.ActiveWaypoints(0).AltitudeConstraint
            .FirstAltitude = new_appr_plan.ActiveWaypoints(0).FirstAltitude
            .TargetAltitudeCalculated = False
            .MagVar = ArrivalAppchPlan.Airport.MagVar.Value
        End With

        ' Places !RWY gVectorExtFinalDist out along the outbound course from the first fix; adding
        ' magnetic variation turns the magnetic course into the true bearing the geometry call
        ' uses.
        rwy_wpt.Position = Geo.GetLatLonOfRadialDistanceNM(new_appr_plan.ActiveWaypoints(0).Position, ((Outbound_Course + ArrivalAppchPlan.Airport.MagVar) + 360) Mod 360.0F, gVectorExtFinalDist)
        ' The altitude is the higher of the fix constraint and the highest terrain along the final
        ' plus the IFR pattern height.
        rwy_wpt.TargetAltitude = Math.Max(altConstraint, Geo.GetMaxElevationAlongPath(rwy_wpt.Position, Inbound_Course, gVectorExtFinalDist, 0.5) + gIFRPatternAGL)

        ' Inserting at 0 makes the former first fix index 1, so !RWY leads into it.
        new_appr_plan.InsertWptIntoActiveApproachRoute(0, rwy_wpt)

        Dim init_Wpt As FPWpt = Nothing
        Dim aux_Wpt As FPWpt = Nothing
        Dim turnTo As Single

        turnTo = Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(StartPosition, rwy_wpt.Position, ArrivalAppchPlan.Airport.MagVar), Inbound_Course)
        ' When the aircraft's course to !RWY is 40 degrees or more off the inbound course, an
        ' extra VEC1 point is offset 30 degrees from the outbound course, on the side set by the
        ' turn sign.
        If Math.Abs(turnTo) >= 40 Then
            init_Wpt = New FPWpt With {.Identifier = "VEC1",
                .Via = gVector}
            With init_Wpt
                .Name = .Identifier
                .TargetAltitudeCalculated = False
                .TargetAltitude = rwy_wpt.TargetAltitude
                .AltitudeConstraint = rwy_wpt.AltitudeConstraint
                .FirstAltitude = rwy_wpt.FirstAltitude
                .MagVar = ArrivalAppchPlan.Airport.MagVar.Value
            End With

            Dim angl As Integer = 30
            If turnTo > 0 Then angl = -30
            Dim deg As Integer = (Outbound_Course + angl + 360) Mod 360
            init_Wpt.Position = Geo.GetLatLonOfRadialDistanceNM(rwy_wpt.Position, ((deg + ArrivalAppchPlan.Airport.MagVar) + 360) Mod 360.0F, gVectorLegDistance)
            rwy_wpt.Track = Geo.GetMagneticCourseDegrees(init_Wpt.Position, rwy_wpt.Position, ArrivalAppchPlan.Airport.MagVar)

            turnTo = Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(StartPosition, init_Wpt.Position, ArrivalAppchPlan.Airport.MagVar), rwy_wpt.Track)
            ' If joining VEC1 still needs more than 60 degrees of turn, VEC2 is added 1000 ft
            ' higher, a further 60 degrees round from the reciprocal of the VEC1 to !RWY track.
            If Math.Abs(turnTo) > 60 Then
                aux_Wpt = New FPWpt With {.Identifier = "VEC2",
                    .Via = gVector}
                With aux_Wpt
                    .Name = .Identifier
                    .TargetAltitudeCalculated = False
                    .TargetAltitude = init_Wpt.TargetAltitude + 1000
                    .AltitudeConstraint = AltitudeConstraint.AtAltitude1
                    .FirstAltitude = .TargetAltitude
                    .MagVar = ArrivalAppchPlan.Airport.MagVar.Value
                End With

                Outbound_Course = (rwy_wpt.Track + 180) Mod 360
                deg = (Outbound_Course + (2 * angl) + 360) Mod 360
                aux_Wpt.Position = Geo.GetLatLonOfRadialDistanceNM(init_Wpt.Position, ((deg + ArrivalAppchPlan.Airport.MagVar) + 360) Mod 360.0F, gVectorLegDistance)
                aux_Wpt.Track = Geo.GetMagneticCourseDegrees(StartPosition, aux_Wpt.Position, ArrivalAppchPlan.Airport.MagVar)
            End If

            ' Both points are inserted at 0, so the final order is VEC2, VEC1, !RWY and then the
            ' remaining fixes.
            new_appr_plan.InsertWptIntoActiveApproachRoute(0, init_Wpt)

            If aux_Wpt Is Nothing Then
                ' The VEC1 track is measured from whichever point precedes it: the start position,
                ' or VEC2.
                init_Wpt.Track = Geo.GetMagneticCourseDegrees(StartPosition, init_Wpt.Position, ArrivalAppchPlan.Airport.MagVar)
            Else
                init_Wpt.Track = Geo.GetMagneticCourseDegrees(aux_Wpt.Position, init_Wpt.Position, ArrivalAppchPlan.Airport.MagVar)
                new_appr_plan.InsertWptIntoActiveApproachRoute(0, aux_Wpt)
            End If
        End If

        Return new_appr_plan

    End Function

End Module
