' Builds a spoken IFR clearance for a speech interaction. The spoken reply is appended to telerx
' and a parallel message goes to telemsg; both are passed by reference so the caller receives
' them. Early checks come first: no usable flight plan, a radar-type controller while on the
' ground, a different airport, or a plan at odds with the GPS plan. Each sets a refusal or
' redirection and returns before runway, altitude and squawk are touched. After that the method
' settles the runway and SID, the altitudes, the departure frequency, the flight state and the
' squawk, writing each into the shared global ATC and flight objects and into speech variables.
Partial Public Class Controller

#Region "VoiceX Code"
    ''' <summary>
    ''' Nothing happens when ATC is Nothing. telerx is only ever appended to, so any text the caller
    ''' passed in stays as a prefix. telemsg is overwritten by the refusal branches and by the SID
    ''' or as-filed step, then appended to by the altitude, contact and squawk steps.
    ''' </summary>
    Private Sub AssignClearanceCode(ByRef telerx As String, sphInteractn As SpeechInteraction, ByRef telemsg As String)
        Trace.WriteLine("Clearance code called at " & Now.ToLongTimeString)
        If ATC IsNot Nothing Then
            ' The calling controller becomes the assigned one only when none is assigned yet; the
            ' Assign calls further down may replace it.
            If gATC.AssignedATCController Is Nothing Then
                gATC.AssignedATCController = ATC
            End If
            Dim apt As Airport = ATC.Apt
            ' A radar-type controller has no delivery airport of its own for an aircraft on the
            ' ground. In that case, or when the controller has no airport, apt is taken from the
            ' plan's departure airport, or else the nearest land airport, and is remembered as the
            ' clearance delivery airport.
            If apt Is Nothing _
                OrElse (gAcft.OnGround AndAlso {ATCControllerType.Center, ATCControllerType.RadarControl, ATCControllerType.RadarDirector, ATCControllerType.Approach, ATCControllerType.Departure}.Contains(ATC.Type.Value)) Then

                If gATCFlightPlan Is Nothing Then
                    telerx &= "No flight plan found"
                    telemsg = "Sorry but there's no flight plan in the system. Clearance is not possible. Send it to VATSIM."
                    Return
                Else
                    If gATCFlightPlan.DepartureAirport IsNot Nothing Then
                        apt = gATCFlightPlan.DepartureAirport
                    Else
                        apt = gAcft.NearestLandAirport
                    End If
                    udtClearanceDeliveryAirport = apt
                End If
            End If

            Dim deliveryAtc As ATCController

            If gAcft.OnGround Then

                ' On the ground, a radar-type controller hands the pilot to the first local
                ' controller found at Airport, trying clearance delivery, then ground, then tower.
                ' deliveryAtc is read from gATC.AssignedATCController after the call that returned
                ' True.
                If {ATCControllerType.Center, ATCControllerType.RadarControl, ATCControllerType.RadarDirector, ATCControllerType.Approach, ATCControllerType.Departure}.Contains(ATC.Type.Value) Then
                    deliveryAtc = Nothing

                    If gATC.AssignClearanceDeliveryController(Airport) Then
                        deliveryAtc = gATC.AssignedATCController
                    Else
                        If gATC.AssignGroundController(Airport) Then
                            deliveryAtc = gATC.AssignedATCController
                        Else
                            If gATC.AssignTowerController(Airport) Then
                                deliveryAtc = gATC.AssignedATCController
                            End If
                        End If
                    End If

                    ' The redirection puts the assigned frequency in the Frequency speech variable
                    ' and returns without issuing a clearance.
                    If deliveryAtc IsNot Nothing Then
                        telerx &= "Inconsistent speech. On the ground. Controller unable to issue clearance, contact " & gATC.SpokenAssignedATCController & " on the " & gATC.SpokenAssignedFreq & " frequency."
                        SetSpeechVariable("Frequency", CStr(gATC.AssignedFreq))
                        telemsg = "Inconsistent speech. On the ground. " & gATC.AssignedATCController.TypeName & " on the " & gATC.SpokenAssignedFreq
                        Return
                    Else

                        'No delivery/ground/tower controller found
                        Dim subject As String
                        subject = sphInteractn.GetSubjectValue("AirportCallSign")
                        ' With no local controller found, a spoken airport call sign that differs
                        ' from the current ATIS name is refused. An empty call sign or an empty
                        ' ATIS name lets the clearance go ahead.
                        If Not String.IsNullOrEmpty(subject) AndAlso Not String.IsNullOrEmpty(ATISInfoName) AndAlso subject <> ATISInfoName Then

                            'Let's see if it's same airport
                            telerx &= "Inconsistent speech. On the ground. Unknown airport. Recognizing airport " & ATISInfoName & ". "
                            telemsg = "Sorry but this flight is telling me you need to listen to another airport."
                            Return

                        End If

                    End If

                End If
            End If

            ' From here the clearance replaces VFR flight following and starts from empty
            ' clearance, takeoff and readback responses, even when the plan check just below then
            ' refuses.
            gATCFlt.VFRFlightFollowingActivated = False

            udtClearanceResponse.Clear()
            udtTakeoffResponse.Clear()
            udtReadbackResponse = ""

            SetSpeechVariable("Value", "0")
            ' A plan whose status is 0, or a call sign that the flight object rejects, is treated
            ' the same as having no flight plan.
            If gATCFlightPlan Is Nothing _
                OrElse Not gATCFlt.CallSignIsValid(sphInteractn.CallSign) _
                OrElse gATCFlightPlan.Status = 0 Then
                telerx &= "No flight plan found"
                telemsg = "Sorry but there's no flight plan in the system. Clearance is not possible. Send it to VATSIM."
                Return
            Else

                Dim icao As String = gATCFlightPlan.DepartureAirportICAOCode
                ' Codes shorter than four characters get a K prefix so they compare with
                ' four-letter ICAO codes; for example, SFO becomes KSFO.
                If icao.Length < 4 Then
                    icao = "K" & icao
                End If

                ' This only applies on the ground, more than 5 from the planned departure airport
                ' (a plan without one skips it), and when the nearest airport is a different one.
                ' This branch also skips the GPS clone check below.
                If gATCFlightPlan IsNot Nothing _
                    AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing _
                    AndAlso gAcft.Position(gATCFlightPlan.DepartureAirport.Position) > 5 _
                    AndAlso gAcft.OnGround _
                    AndAlso icao <> gAcft.NearestLandAirport.ICAO_Code Then

                    ' The controller's airport must be the planned departure airport; with no
                    ' airport resolved, the check passes.
                    If apt Is Nothing OrElse apt.ICAO_Code = icao Then
                        'OK
                    Else
                        telerx &= "Inconsistent speech. On the ground. Wrong departure airport."
                        telemsg = "Sorry but this flight plan says I should listen to the departure airport ATC frequency."
                        Return
                    End If

                ElseIf gATCFlightPlan.CloneID = gGPSFlightPlan.CloneID Then
                    ' Same clone as the GPS plan: a plan that is Activated or has readback errors
                    ' is filed through FileFltPlan, and any other status passes unchanged.
                    If gATCFlightPlan.Status = FlightPlanStatus.Activated OrElse gATCFlightPlan.Status = FlightPlanStatus.ReadbackErrors Then
                        gATCFlightPlan.FileFltPlan()
                    End If
                Else
                    ' A different clone from the GPS plan is refused.
                    telerx &= "Flight plan is older than the one currently programmed into the GPS."
                    telemsg = "Sorry but there's no flight plan in the system. Clearance is not possible. Send it to VATSIM."
                    Return
                End If

            End If

            If gAcft.OnGround Then
                If gATC.AssignedRunway Is Nothing Then

                    ' On the ground with no runway assigned yet, the departure setup for this plan
                    ' runs on apt before the runway precedence below.
                    apt.SetUpForDeparture(gATCFlightPlan, "", False)

                End If
            End If

            ' This gives the airport an active runway before the name comparison below. A plan
            ' without a departure airport skips this and the precedence below, and keeps the
            ' runway set up above.
            If gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport.ActiveDepartureRunway Is Nothing Then
                gATCFlightPlan.DepartureAirport.ActiveDepartureRunway = gATC.AssignedRunway
            End If

            ' Runway precedence, also when no runway is assigned yet (as when airborne): unless a
            ' forced selection is on, the departure airport's active runway wins. With a forced
            ' selection, the ATC plan's SID runway wins, then the GPS plan's SID runway, then the
            ' GPS departure airport's active runway.
            If gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso (gATC.AssignedRunway Is Nothing OrElse gATCFlightPlan.DepartureAirport.ActiveDepartureRunway.Name <> gATC.AssignedRunway.Name) Then

                If (Not gForcePilotRunwaySelect) AndAlso (Not gForceDepRwy) Then

                    'Default. The default runway assignment at the departing airport always overrides any other
                    gATC.AssignedRunway = gATCFlightPlan.DepartureAirport.ActiveDepartureRunway

                Else

                    'Most recent switch wins

                    If gATCFlightPlan.ActiveSIDPlan IsNot Nothing Then
                        gATC.AssignedRunway = gATCFlightPlan.DepartureAirport.GetRunway(gATCFlightPlan.ActiveSIDPlan.RunwayName)
                    Else
                        If gGPSFlightPlan.ActiveSIDPlan IsNot Nothing Then
                            gATC.AssignedRunway = gGPSFlightPlan.DepartureAirport.GetRunway(gGPSFlightPlan.ActiveSIDPlan.RunwayName)
                        Else
                            gATC.AssignedRunway = gGPSFlightPlan.DepartureAirport.ActiveDepartureRunway
                        End If
                    End If

                End If

            End If

            ' The clearance limit is the destination airport, spoken in phonetic form and stored
            ' as its ICAO code for the speech engine.
            telerx &= "Cleared to " & gATCFlightPlan.DestinationAirport.SpokenICAOCode
            SetSpeechVariable("Destination", gATCFlightPlan.DestinationAirport.ICAO_Code)

            If gAcft.OnGround Then

                ' On the ground the SID choice can override the runway chosen above. With ATC
                ' assigning SIDs, an active SID in the plan wins. Otherwise, if the airport has
                ' SIDs, the departure setup runs when no SID is assigned, and the assigned SID
                ' becomes the plan's active SID, possibly Nothing. The runway then follows the
                ' SID's runway name.
                If gATCAssignSIDs Then

                    Trace.WriteLine("ATCAssignSIDs is True, using activated SID flightplan value if populated")

                    If gATCFlightPlan.ActiveSIDPlan Is Nothing Then

                        If apt.SIDs.Count > 0 Then

                            If gATC.AssignedSID Is Nothing Then
                                apt.SetUpForDeparture(gATCFlightPlan, "", False)
                            End If

                            gATCFlightPlan.ActiveSIDPlan = gATC.AssignedSID
                            If gATC.AssignedSID IsNot Nothing Then
                                gATC.AssignedRunway = apt.GetRunway(gATC.AssignedSID.RunwayName)
                            End If

                        End If

                    Else

                        gATC.AssignedSID = gATCFlightPlan.ActiveSIDPlan
                        gATC.AssignedRunway = apt.GetRunway(gATC.AssignedSID.RunwayName)

                    End If

                Else

                    ' Without ATC-assigned SIDs, only a SID already active in the plan is used.
                    ' Otherwise the SID is cleared and the airport's active departure runway is
                    ' taken.
                    If gATCFlightPlan.ActiveSIDPlan IsNot Nothing Then

                        gATC.AssignedSID = gATCFlightPlan.ActiveSIDPlan
                        gATC.AssignedRunway = apt.GetRunway(gATC.AssignedSID.RunwayName)

                    Else

                        gATC.AssignedSID = Nothing
                        gATC.AssignedRunway = apt.ActiveDepartureRunway

                    End If

                End If

                If gATC.AssignedSID IsNot Nothing Then

                    Dim enrouteTransition As String = ""
                    If gATC.AssignedSID.AltitudeConstrainedWaypoints.Count = 0 OrElse gIgnoreSIDAltitudeRestrictions Then
                        telerx &= ", via the " & gATC.AssignedSID.SpokenName & ", as filed,"
                    Else
                        telerx &= ", via the " & gATC.AssignedSID.SpokenName & ", as filed,"
                    End If
                    SetSpeechVariable("SID", gATC.AssignedSID.SpokenName)

                    ' An enroute transition is read out only when it is named and does not start
                    ' with ALL.
                    Dim transitionName As String = gATC.AssignedSID.EnrouteTransitionName
                    If Not String.IsNullOrEmpty(transitionName) Then
                        If Not transitionName.StartsWith("ALL") Then
                            enrouteTransition = transitionName
                            telerx &= ", followed by the " & enrouteTransition & ","
                            SetSpeechVariable("Transition", enrouteTransition)
                        End If
                    End If

                    telerx &= ". "
                Else
                    telerx &= ", as filed."
                End If

                ' telemsg copies the reply at this point, so the runway added next appears only in
                ' telerx.
                telemsg = "Inconsistent speech. On the ground. " & telerx

                If gATC.AssignedRunway IsNot Nothing Then
                    telerx &= " Runway " & gATC.AssignedRunway.SpokenName & "."
                End If

            Else
                telerx &= ", as filed."
                telemsg = "Inconsistent speech. On the ground. " & telerx
            End If

            ' Routes of two points or fewer skip this block and keep whatever altitude is already
            ' assigned.
            If gATCFlightPlan.Route.Count > 2 Then
                gATC.AssignedAltitude = gATCFlightPlan.FirstClimbAltitude
                ' Well below the first climb altitude, that altitude is the clearance. It is
                ' capped at cruise, replaced by a bearing-based altitude from half the cruise when
                ' not positive, and raised to the departure elevation plus the minimum enroute AGL
                ' rounded to thousands. For example, elevation 1200 with a 1500 minimum gives
                ' 2700, which becomes 3000.
                If gAcft.IndicatedAltitudeMSL < gATC.AssignedAltitude - 2000 Then
                    If gATC.AssignedAltitude < gATCFlightPlan.CruiseAltitude Then
                        gNextAssignedAltitude = gATC.AssignedAltitude
                    Else
                        ' At or above cruise there is no next step, and BelowCruiseInitialRequest
                        ' is added to the long-handled triggers.
                        gNextAssignedAltitude = 0
                        gATCFlt.State.LongHandledTriggers.Add("BelowCruiseInitialRequest")
                    End If
                    If gATC.AssignedAltitude > gATCFlightPlan.CruiseAltitude Then
                        gATC.AssignedAltitude = gATCFlightPlan.CruiseAltitude
                    End If
                    If gATC.AssignedAltitude <= 0 Then
                        gATC.AssignedAltitude = CalculateBearingBasedAltitude(gATCFlightPlan.CruiseAltitude / 2, gATCFlightPlan.RouteBearing, False, True)
                    End If
                    If gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso gATC.AssignedAltitude < gATCFlightPlan.DepartureAirport.Elevation + gMinEnrouteAGL Then
                        gATC.AssignedAltitude = Math.Round(CDbl(gATCFlightPlan.DepartureAirport.Elevation + gMinEnrouteAGL) / 1000, 0) * 1000
                    End If
                Else
                    ' Within 2000 feet of the first climb altitude or above it, the clearance is
                    ' one step climb from the present altitude. A zero increment is computed
                    ' first, and the result is capped at cruise and rounded to thousands. For
                    ' example, 12300 feet with a 4000 step and 35000 cruise gives 16300, assigned
                    ' as 16000.
                    If gATCFlightPlan.StepClimbIncrement = 0 Then
                        gATCFlightPlan.CalcStepClimb()
                    End If
                    gNextAssignedAltitude = gAcft.IndicatedAltitudeMSL + gATCFlightPlan.StepClimbIncrement  'target next interim step climb waypoint
                    gNextAssignedAltitude = Math.Min(gNextAssignedAltitude, gATCFlightPlan.CruiseAltitude)

                    gATC.AssignedAltitude = Math.Round(gNextAssignedAltitude / 1000, 0) * 1000
                End If

            End If

            ' Only a positive altitude is read out. The next assigned altitude is set again here,
            ' replacing the step value from above: it equals the clearance altitude when that is
            ' below cruise and is 0 otherwise.
            If gATC.AssignedAltitude > 0 Then

                If gATC.AssignedAltitude < gATCFlightPlan.CruiseAltitude Then
                    gNextAssignedAltitude = gATC.AssignedAltitude
                Else
                    gNextAssignedAltitude = 0
                End If

                SetSpeechVariable("Altitude", CStr(gATC.AssignedAltitude))

                ' At cruise the reply is a plain climb; below it the climb is initial and an
                ' expected cruise altitude follows.
                If gATC.AssignedAltitude = gATCFlightPlan.CruiseAltitude Then
                    telerx &= " Climb and maintain " & SpokenAssignedAltitude & "."
                    telemsg &= " Climb and maintain " & SpokenAssignedAltitude & "."
                Else
                    ' The cruise figure is the filed cruise altitude in thousands, truncated. For
                    ' example, a cruise of 7000 speaks "seven".
                    Dim msgAssignedAltitude As String = GenerateNumberPhonetic(Fix(CSng(gATCFlightPlan.CruiseAltitude / 1000)))
                    If gATC.AssignedSID IsNot Nothing Then
                        telerx &= " Climb and maintain initially " & SpokenAssignedAltitude & "."
                        telemsg &= " Climb and maintain initially " & SpokenAssignedAltitude & "."
                    Else
                        telerx &= " Climb and maintain initially " & SpokenAssignedAltitude & "."
                        telemsg &= " Climb and maintain initially " & SpokenAssignedAltitude & "."
                    End If
                    If gAcft.OnGround Then
                        telerx &= " Expect cruise altitude of " & msgAssignedAltitude & " thousand feet."
                        telemsg &= " Expect cruise altitude of " & msgAssignedAltitude & " thousand feet."
                    Else
                        telerx &= ". Expect cruise altitude of " & msgAssignedAltitude & " thousand feet."
                        telemsg &= ". Expect cruise altitude of " & msgAssignedAltitude & " thousand feet."
                    End If
                End If

            End If

            If gAcft.OnGround Then
                If gATC IsNot Nothing AndAlso apt IsNot Nothing Then
                    ' On the ground, the reply adds a contact instruction for apt's departure
                    ' controller when one exists, setting gInfoFreq and the Frequency speech
                    ' variable; the flight state then becomes FlightPlanDelivered.
                    Dim deparCtlr As ATCController = gATC.GetController(ATCControllerType.Departure, apt)
                    If deparCtlr IsNot Nothing Then
                        gInfoFreq = True
                        telerx &= " Contact " & deparCtlr.TypeName & " on the " & GenerateFrequecyPhonetic(deparCtlr.Freq) & "."
                        telemsg &= " Contact " & deparCtlr.TypeName & " on the " & GenerateFrequecyPhonetic(deparCtlr.Freq) & "."
                        SetSpeechVariable("Frequency", CStr(deparCtlr.Frequency))
                    End If
                End If
                gATCFlt.State.State = FlightState.FlightPlanDelivered
            Else
                ' Airborne, the nearest active waypoint is set and the flight state follows the
                ' calling controller's type. Local and departure types give DepartureIFR; center,
                ' approach and radar types give EnRouteIFR. Any other type leaves the state as it
                ' was.
                gATCFlt.SetNearestActiveWaypoint()

                Select Case ATC.Type

                    Case ATCControllerType.Departure,
                         ATCControllerType.Departure,
                         ATCControllerType.Tower,
                         ATCControllerType.Ground,
                         ATCControllerType.ClearanceDelivery,
                         ATCControllerType.UNICOM,
                         ATCControllerType.CTAF,
                         ATCControllerType.FlightFollowing,
                         ATCControllerType.Pattern,
                         ATCControllerType.Ramp

                        gATCFlt.State.State = FlightState.DepartureIFR

                    Case ATCControllerType.Center,
                         ATCControllerType.Approach,
                         ATCControllerType.RadarControl,
                         ATCControllerType.RadarDirector

                        gATCFlt.State.State = FlightState.EnRouteIFR
                End Select
            End If

            ' A new random squawk is generated when none exists, when the code equals the VFR
            ' code, or when the ATC-assigns-squawk option is off; otherwise the existing code is
            ' reused.
            If String.IsNullOrEmpty(gATCFlt.SquawkCode) _
                OrElse CDbl(gATCFlt.SquawkCode) = gVFRSquawkCode _
                OrElse Not gATCAssignsSquawkCodes Then
                gATCFlt.GenerateRandomSquawkCode()
            End If
            ' An airborne aircraft whose transponder differs from the assigned code gets a single
            ' SquawkCodeChg condition flag; on the ground no flag is raised.
            If gAcft.SquawkCode <> CDbl(gATCFlt.SquawkCode) Then
                If Not gAcft.OnGround Then
                    If Not gATCFlt.State.ConditionFlags.Contains("SquawkCodeChg") Then
                        gATCFlt.State.ConditionFlags.Add("SquawkCodeChg")
                    End If
                End If
            End If
            telerx &= " Squawk " & gATCFlt.SpokenSquawkCode & "."
            ' The squawk given, the first radar controller's check-in declares radar contact (CheckRadarContact).
            If Not gATCFlt.State.ConditionFlags.Contains(ConditionType.RadarContact) Then gATCFlt.State.ConditionFlags.Add(ConditionType.RadarContact)
            telemsg &= " Squawk " & gATCFlt.SpokenSquawkCode & "."

            SetSpeechVariable("Squawk", gATCFlt.SquawkCode)
            ' The plan is marked Delivered only after every reply part is built; the export runs
            ' only when its option is set.
            gATCFlightPlan.Status = FlightPlanStatus.Delivered
            If gExportClearedFltPln Then
                ExportFlightPlan()
            End If
        End If
    End Sub
#End Region

End Class
