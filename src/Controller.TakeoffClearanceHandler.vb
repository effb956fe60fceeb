' Handles a takeoff-clearance request for whichever controller the pilot is talking to, and builds
' both the spoken reply and the pilot's expected read-back. A tower controller picks a departure
' intention from the recognised phrase or from the flight plan, then sets the flight state, the
' transponder code, traffic alerts and the climb or turn instructions. Ground-type controllers
' send the pilot to tower when the aircraft is at the departure runway. Radar-type controllers
' delegate to RadarAtpHandler. The reply and read-back strings are passed ByRef and appended to,
' so text the caller put in first is kept unless a branch overwrites it.
Imports GMap.NET
Imports P2A2021.FlightPlan

Partial Public Class Controller


    ''' <summary>
    ''' Both sRsp and sReadOnBak are modified in place; ClearOfTraffic adds "Clear of conflicting
    ''' traffic" to the reply and to the read-back. SpeechClass may be Nothing, in which case the
    ''' intention comes only from the flight plan and no turn phrase is produced.
    ''' </summary>
    Private Sub AtpHandler(ByRef sRsp As String, SpeechClass As SpeechInteraction, ByRef sReadOnBak As String, Optional ClearOfTraffic As Boolean = False)

        ' Any exception is written to Trace and swallowed, so the caller receives whatever sRsp
        ' and sReadOnBak held at the point of failure.
        Try

            If ControllerIsTower() Then

                'Clear for TakeOff

                Dim ActivationResult As Boolean = gATC.AssignTowerController(Airport)

                ' This interim state is overwritten by each recognised departure case below; only
                ' Case Else leaves it as ClearedForTakeoff.
                gATCFlt.State.State = FlightState.ClearedForTakeoff

                Dim TakeoffClearance As PhraseSubject = Nothing

                If SpeechClass IsNot Nothing Then
                    Dim TakeoffSubject As PhraseSubject = SpeechClass.GetSubject(msprTakeoff)

                    TakeoffClearance = SpeechClass.GetSubject(msprClearedForTakeoff)

                    Dim r As Runway = Airport.GetNearestRunway(gAcft.Position)

                    If TakeoffClearance IsNot Nothing Then

                        'User wants takeoff clearance
                        If Not String.IsNullOrEmpty(TakeoffClearance.Value) Then
                            ' TakeoffIntention is not local, so an empty spoken value leaves the
                            ' intention from an earlier call in place.
                            TakeoffIntention = TakeoffClearance.Value
                        End If
                    End If

                End If

                ' Without an explicit clearance phrase, the intention is derived from the flight
                ' plan. Only a Delivered, Activated or Filed plan of type IFR yields an IFR
                ' departure; every other case, including no plan at all, yields VFR.
                If TakeoffClearance Is Nothing Then
                    'we don't have an explicit takeoff clearance
                    If gATCFlightPlan IsNot Nothing Then
                        If {FlightPlanStatus.Delivered, FlightPlanStatus.Activated, FlightPlanStatus.Filed}.Contains(gATCFlightPlan.Status) Then
                            'we have a flight plan that is IFR or VFR depending on its type

                            If gATCFlightPlan.Type = FlightPlanType.IFR Then
                                TakeoffIntention = sprIFRDeparture
                            Else
                                TakeoffIntention = sprVFRDeparture
                            End If
                        Else
                            TakeoffIntention = sprVFRDeparture 'cleared for VFR takeoff
                        End If
                    Else
                        TakeoffIntention = sprVFRDeparture 'cleared for VFR takeoff
                    End If
                End If

                ' The reply is assembled as winds, then cloud conditions, then the optional
                ' traffic remark, then the assigned runway.
                sRsp = sRsp & (gATCFlt.SpokenWinds(Airport) & ProcessMETARCloudConditions(False, Airport, False) & "." & IIf(ClearOfTraffic, " Clear of conflicting traffic. ", "") & " Runway " & gATC.SpokenAssignedRunway)

                ' If the read-back already reports being out of conflict, the clearance is
                ' appended to it; otherwise the read-back is replaced outright.
                If sReadOnBak.Contains("out of conflict.") = True Then
                    sReadOnBak = sReadOnBak & (" Cleared for takeoff." & IIf(ClearOfTraffic, " Clear of conflicting traffic. ", "") & ", Runway " & gATC.SpokenAssignedRunway)
                Else
                    sReadOnBak = "Cleared for takeoff." & IIf(ClearOfTraffic, " Clear of conflicting traffic. ", "") & " Runway " & gATC.SpokenAssignedRunway
                End If

                If Not gATCFlt.State.IsTakeoffLegClear(gATC.AssignedRunway) Then
                    sRsp = sRsp & " Traffic in the pattern. "
                End If

                ' The intention decides the departure type, the flight state, the squawk and the
                ' climb or turn wording. Any value other than the three handled cases makes the
                ' request ignored.
                Select Case TakeoffIntention
                    Case sprVFRDeparture ' Takeoff
                        gATCFlt.DepartureType = DepartureType.VFRDeparture

                        gATCFlt.State.State = FlightState.TakeoffVFR

                        ' With a tower present and flight following active, an existing discrete
                        ' code (not the VFR code) is kept when ATC assigns codes, and the GoTo
                        ' skips regeneration. Any other code is replaced with a random one.
                        If Airport.TowerControllers.Count > 0 AndAlso Airport.TowerControllers(0) IsNot Nothing AndAlso gATCFlt.VFRFlightFollowingActivated Then
                            If Not String.IsNullOrEmpty(gATCFlt.SquawkCode) Then
                                If gATCFlt.SquawkCode <> gVFRSquawkCode AndAlso gATCAssignsSquawkCodes Then
                                    GoTo zNo_Changed_Squawk
                                End If

                            End If
                            gATCFlt.GenerateRandomSquawkCode()
zNo_Changed_Squawk:
                        ElseIf gATCFlt.VFRFlightFollowingActivated Then

                            ' Flight following without a tower regenerates the code only if it is
                            ' still the VFR code or ATC does not assign codes. Without flight
                            ' following, the VFR code is set.
                            If gATCFlt.SquawkCode = gVFRSquawkCode OrElse Not gATCAssignsSquawkCodes Then
                                gATCFlt.GenerateRandomSquawkCode()
                            End If

                        Else

                            gATCFlt.SetVFRSquawkCode()

                        End If

                        ' A squawk instruction is issued only when the aircraft's transponder
                        ' differs from the assigned code or is not squawking Mode C.
                        If gAcft.SquawkCode <> gATCFlt.SquawkCode OrElse Not gAcftSquawksModeC Then
                            sRsp = sRsp & " Squawk " & gATCFlt.SpokenSquawkCode
                            sReadOnBak = sReadOnBak & " Squawk " & gATCFlt.SpokenSquawkCode & ". "
                        End If

                        ' Only a discrete code turns on airborne traffic alerts and marks the
                        ' flight as controller-cleared. The Contains check keeps the flag from
                        ' being added twice.
                        If gATCFlt.SquawkCode <> gVFRSquawkCode Then

                            AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled

                            If Not gATCFlt.State.ConditionFlags.Contains(fcontrollercleared) Then
                                gATCFlt.State.ConditionFlags.Add(fcontrollercleared)
                            End If
                        End If

                        'next we do the altitude in the TPA and any turns after takeoff

                        If SpeechClass IsNot Nothing AndAlso SpeechClass.GetSubject(sprUseRunwayHeading) IsNot Nothing Then

                            ' The turn phrase needs the runway-heading subject, a non-empty
                            ' requested heading and an assigned runway. If any inner check fails,
                            ' control falls through to the flight-plan climb below. Without the
                            ' runway-heading subject at all, the Else exits the Select and no
                            ' climb instruction is given.
                            Dim turnDirectionSubject As PhraseSubject = SpeechClass.GetSubject(sprTurnLeftRightHeadingOnTakeoff)

                            If turnDirectionSubject IsNot Nothing Then

                                If Not String.IsNullOrEmpty(turnDirectionSubject.Value) Then

                                    If gATC.AssignedRunway IsNot Nothing Then

                                        Dim initialRunwayHeading As Integer = gATC.AssignedRunway.Heading

                                        Dim turnDirection As String = GetTurnDirection(initialRunwayHeading, turnDirectionSubject.Value)

                                        If turnDirection = msprTurnRight Then
                                            sRsp = sRsp & " Fly runway heading for turn to the right."
                                        Else
                                            ' The spoken heading string is converted implicitly
                                            ' for the subtraction. For example, runway 090 and a
                                            ' requested 180 differ by 90, under 110, so an
                                            ' immediate turn is given; a requested 270 differs by
                                            ' 180, so the pilot flies runway heading to pattern
                                            ' altitude first.
                                            If Math.Abs(initialRunwayHeading - turnDirectionSubject.Value) < 110 Then
                                                sRsp = sRsp & turnDirection & " turn after takeoff."
                                            Else
                                                sRsp = sRsp & " Fly runway heading for TPA then " & turnDirection & " turn."
                                                sReadOnBak = sReadOnBak & " Fly runway heading for TPA then " & turnDirection & " turn."
                                            End If

                                        End If

                                        Exit Select
                                    End If
                                End If
                            End If
                        Else
                            Exit Select
                        End If

                        If gATCFlightPlan IsNot Nothing Then
                            If gATCFlightPlan.Route.Count > 1 Then
                                ' Route(1) is the first waypoint after the departure entry, so the
                                ' turn is toward that leg's track.
                                Dim turn As String = GetTurnDirection(CInt(gATC.AssignedRunway.Heading), gATCFlightPlan.Route(1).Track)
                                ' Half the pattern altitude, rounded to the nearest 100 ft. For
                                ' example, 1,200 ft gives 1200/200 = 6, so 600 ft. Math.Round
                                ' rounds midpoints to even: 1,300 ft gives 6.5, which becomes 6,
                                ' so 600 ft.
                                Dim climbAlt As Double = Math.Round(gATC.AssignedRunway.PatternAltitudeFt / 200, 0) * 100

                                sRsp = sRsp & "  Climb and maintain " & GenerateAltitudePhonetic(climbAlt, TransitionAltitude) & ", " & turn & " turn as soon as possible."
                                sReadOnBak = sReadOnBak & "  Climb and maintain " & GenerateAltitudePhonetic(climbAlt, TransitionAltitude)
                                Exit Select
                            End If
                        End If

                        ' This fallback applies when there is no flight plan or the route has
                        ' fewer than two entries. It climbs the pilot in the runway's current
                        ' pattern direction up to the converted pattern altitude.
                        sRsp = sRsp & "  Climb and maintain " & gATC.AssignedRunway.CurrentPatternDirection & " traffic pattern until " & GenerateAltitudePhonetic(gATC.AssignedRunway.ConvertedPatternAltitude, TransitionFlightLevelAltitude) & "."
                        sReadOnBak = sReadOnBak & "  Climb and maintain " & gATC.AssignedRunway.CurrentPatternDirection & " traffic pattern until " & GenerateAltitudePhonetic(gATC.AssignedRunway.ConvertedPatternAltitude, TransitionFlightLevelAltitude) & "."

                    Case sprIFRDeparture 'IFR Departure
                        gATCFlt.DepartureType = DepartureType.IFRDeparture

                        gATCFlt.State.State = FlightState.TakeoffIFR

                        ' An IFR departure always ends up with a discrete code. A new one is drawn
                        ' only if the current code is the VFR code or ATC does not assign codes.
                        If gATCFlt.SquawkCode = gVFRSquawkCode OrElse Not gATCAssignsSquawkCodes Then
                            gATCFlt.GenerateRandomSquawkCode()
                        End If

                        If gAcft.SquawkCode <> gATCFlt.SquawkCode OrElse Not gAcftSquawksModeC Then
                            sRsp = sRsp & " Squawk " & gATCFlt.SpokenSquawkCode
                            sReadOnBak = sReadOnBak & " Squawk " & gATCFlt.SpokenSquawkCode & ". "
                        End If

                        If Not gATCFlt.State.ConditionFlags.Contains(fcontrollercleared) Then
                            gATCFlt.State.ConditionFlags.Add(fcontrollercleared)
                        End If

                        ' With an assigned SID, the heading instructions below are issued only
                        ' when a runway transition exists and its first leg has type 18. A null
                        ' type counts as not 18. Exiting here also skips enabling traffic alerts
                        ' at the end of this case.
                        If gATC.AssignedSID IsNot Nothing Then
                            If gATC.AssignedSID.RunwayTransitionSID Is Nothing Then
                                Exit Select
                            End If
                            If Not (gATC.AssignedSID.RunwayTransitionSID.TERP_Legs.First.Type = 18).GetValueOrDefault() Then
                                Exit Select
                            End If
                        End If

                        Dim departureHeading As Integer = 0
                        Dim turnSide As String = ""
                        ' This reads Route(1) directly, so the remaining steps rely on a flight
                        ' plan with at least two route entries.
                        Dim firstFix As FPWpt = gATCFlightPlan.Route(1)

                        If gATCFlightPlan.Route.Count > 2 Then
                            ' A first fix whose Position value from the departure airport is under
                            ' 3 is passed over in favour of the next route entry. With two or
                            ' fewer entries, departureHeading stays 0 and turnSide stays empty.
                            If gATCFlightPlan.DepartureAirport.Position(firstFix.Position) < 3 Then
                                firstFix = gATCFlightPlan.Route(2)
                            End If

                            turnSide = GetTurnDirection(CInt(gATC.AssignedRunway.Heading), firstFix.Track)
                            departureHeading = firstFix.Track

                            If turnSide.Trim.ToLower = "left" Then
                                ' The heading is offset 30 degrees toward the turn side. For
                                ' example, track 010 turning left gives (10+330) mod 360 = 340;
                                ' track 350 turning right gives (350+30) mod 360 = 20.
                                departureHeading = (departureHeading + 330) Mod 360
                            Else
                                departureHeading = (departureHeading + 30) Mod 360
                            End If
                        End If

                        departureHeading = RoundedHeading5Deg(departureHeading)

                        sRsp = sRsp & "  Climb and maintain " & GenerateAltitudePhonetic(gATC.AssignedRunway.PatternAltitudeFt, TransitionAltitude)
                        sReadOnBak = sReadOnBak & "  Climb and maintain " & GenerateAltitudePhonetic(gATC.AssignedRunway.PatternAltitudeFt, TransitionAltitude)

                        ' A turn of more than 45 degrees from runway heading to the first fix's
                        ' track gets an explicit heading; smaller turns are told to fly runway
                        ' heading.
                        If Math.Abs(Geo.GetTurnToCourseDegrees(gATC.AssignedRunway.Heading, firstFix.Track)) > 45 Then
                            sRsp = sRsp & ", " & turnSide & " turn heading " & GenerateHeadingPhonetic(departureHeading) & " turn as soon as possible."
                            sReadOnBak = sReadOnBak & " then " & turnSide & " heading " & GenerateHeadingPhonetic(departureHeading)
                        Else
                            sRsp = sRsp & ", fly runway heading."
                            sReadOnBak = sReadOnBak & ", fly runway heading."
                        End If

                        AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled

                    Case sprVFRRemainPattern ' Remain in pattern
                        gATCFlt.DepartureType = DepartureType.VFRRemainInPattern


                        ' Left pattern is the default and is switched to right only when the
                        ' runway's current pattern direction reads RIGHT.
                        gATC.VFRDepartureType = VFRDepartureType.RemainInPattern_Left
                        gATCFlt.State.State = FlightState.LandingPattern

                        If gATC.AssignedRunway.CurrentPatternDirection.ToUpper = "RIGHT" Then
                            gATC.VFRDepartureType = VFRDepartureType.RemainInPattern_Right
                        End If

                        If gATC.SpokenAssignedRunway.ToUpper.Contains("NORTH") Then
                            ' A spoken runway containing NORTH is replaced by the first runway
                            ' whose heading is above 315 or below 45. FirstOrDefault yields
                            ' Nothing if the airport has none.
                            gATC.AssignedRunway = Airport.Runways.Where(Function(r) r.Heading > 315 OrElse r.Heading < 45).Select(Function(r) r).FirstOrDefault
                        End If

                        AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled

                        sRsp = sRsp & "  Cleared to land, Runway " & gATC.AssignedRunway.CurrentPatternDirection & " traffic pattern runway " & gATC.SpokenAssignedRunway & "."
                        sReadOnBak = sReadOnBak & "  Cleared to land, Runway " & gATC.AssignedRunway.CurrentPatternDirection & " traffic pattern runway " & gATC.SpokenAssignedRunway & ". "

                        'Flight Following Activation

                        If Airport.TowerControllers.Count > 0 AndAlso Airport.TowerControllers(0) IsNot Nothing AndAlso gATCFlt.VFRFlightFollowingActivated Then
                            ' The squawk selection repeats the VFR case's rules, with a separate
                            ' label so the GoTo targets stay distinct.
                            If Not String.IsNullOrEmpty(gATCFlt.SquawkCode) Then
                                If gATCFlt.SquawkCode <> gVFRSquawkCode AndAlso gATCAssignsSquawkCodes Then
                                    GoTo zNo_Changed_Squawk2
                                End If
                            End If
                            gATCFlt.GenerateRandomSquawkCode()
zNo_Changed_Squawk2:
                        ElseIf gATCFlt.VFRFlightFollowingActivated Then

                            If gATCFlt.SquawkCode = gVFRSquawkCode OrElse Not gATCAssignsSquawkCodes Then
                                gATCFlt.GenerateRandomSquawkCode()
                            End If

                        Else

                            gATCFlt.SetVFRSquawkCode()

                        End If

                        If gAcft.SquawkCode <> gATCFlt.SquawkCode OrElse Not gAcftSquawksModeC Then
                            sRsp = sRsp & " Squawk " & gATCFlt.SpokenSquawkCode
                            sReadOnBak = sReadOnBak & " Squawk " & gATCFlt.SpokenSquawkCode & ". "
                        End If


                    Case Else 'Do Nothing

                        ' Returning here skips RefreshControllerState, and the reply becomes the
                        ' ignore marker.
                        sRsp = sIGNORE
                        Exit Sub

                End Select

            ElseIf {ATCControllerType.Ground, ATCControllerType.Operations, ATCControllerType.Clr_Gnd}.Contains(ATC.Type.Value) AndAlso Not gControllerChanging Then

                ' Ground, operations and clearance-ground controllers act only while no controller
                ' change is in progress, and only when the aircraft is within 0.1 of, or over, the
                ' active departure runway.
                If Airport.ActiveDepartureRunway IsNot Nothing Then

                    If Airport.ActiveDepartureRunway.PositionNearRunway(gAcft.Position, 0.1) OrElse Airport.ActiveDepartureRunway.PositionOverRunway(gAcft.Position) Then

                        'assign the tower controller

                        If gATC.AssignTowerController(Airport) Then

                            sRsp = sRsp & "Contact Tower on " & gATC.SpokenAssignedFreq
                            sReadOnBak = "Contact Tower on " & gATC.SpokenAssignedFreq & ". "

                            ' Tunes COM radio "1" to the newly assigned tower frequency, so the
                            ' handoff completes without pilot input.
                            ComTransmit("1", CStr(gATC.AssignedFreq))

                            Exit Sub

                        End If

                        ' The read-back is cleared because nothing here needs repeating, and the
                        ' method returns without refreshing controller state.
                        sRsp = sRsp & "There are currently no available tower controllers in your geographic area. Listen up for one, or report inbound. Taxi clear."
                        sReadOnBak = ""

                        Exit Sub

                    End If

                End If

                ' Only Activated or Delivered plans count here, unlike the tower branch, which
                ' also accepts Filed. This message path continues on to RefreshControllerState,
                ' while the "unable" path returns early.
                If Airport.ActiveDepartureRunway Is Nothing OrElse gATCFlightPlan Is Nothing OrElse Not {FlightPlanStatus.Activated, FlightPlanStatus.Delivered}.Contains(gATCFlightPlan.Status) Then
                    sRsp = sRsp & "No departure runway selected. Please turn onto the ramp and clear the movement area."
                    sReadOnBak = "No departure runway selected."
                Else
                    sRsp = sRsp & "Unable to issue the current command at this time"
                    sReadOnBak = "Unable to issue the current command at this time"
                    Exit Sub
                End If

            ElseIf {ATCControllerType.Center, ATCControllerType.Departure, ATCControllerType.Approach, ATCControllerType.RadarDirector, ATCControllerType.RadarControl}.Contains(ATC.Type.Value) AndAlso SpeechClass IsNot Nothing Then

                ' Radar-type controllers need recognised speech and hand the whole request to
                ' RadarAtpHandler. Without speech, they fall to the "unable" reply below.
                RadarAtpHandler(sRsp, SpeechClass, sReadOnBak)

            Else

                ' Any other controller type declines and appends the phrase for contacting the
                ' appropriate controller.
                sRsp = sRsp & ". " & ATC.Name & ", unable. " & GetControllerContactPhrase(False)

            End If

            ' Reached only by paths that did not exit early, so the ignore, tower-handoff,
            ' no-tower and "unable" ground cases skip this refresh.
            RefreshControllerState()

        Catch ex As Exception
            ' The timestamp and full exception text go to Trace only; nothing is rethrown to the
            ' caller.
            Trace.WriteLine("Error in Atp Handler - Time: " + Now.ToString)
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
End Class
