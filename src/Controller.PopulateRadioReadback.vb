' Turns one recognised pilot transmission into the controller's reply by walking its subjects and
' sending each one, by trimmed name, to a responder that appends display text to sReadback and
' sets sSpokenReadback through the ByRef arguments. HandledCalls is the shared guard set: most
' cases check a key, call ClearReadbacks, add the key and only then run the responder, so a later
' subject mapping to the same key in this pass is skipped. A few cases remove their key straight
' afterwards, and nothing here clears the set, so keys that stay block repeats beyond this call.
' The request-frequency case can pick and assign a new controller and leave the whole method
' early.
Imports P2ASpeech
Imports P2A2021.Messaging

Partial Public Class Controller

    Private Sub PopulateRadioReadback(ByRef sReadback As String, aSI As SpeechInteraction, ByRef sSpokenReadback As String)

        ' With no subjects, both strings come back exactly as they were passed in.
        If aSI.Subjects.Count > 0 Then

            For Each aSubject In aSI.Subjects

                ' Only this dispatch trims the name; the Subjects.Any lookups further down compare
                ' names as they are.
                Select Case aSubject.Name.Trim
                    ' Both phrase types share the radar-contact key, so only the first of them in
                    ' one transmission gets a reply.
                    Case gsPhraseTypeNumberArea,
                         gsPhraseTypeAreaFacility
                        If HandledCalls.Contains(gsRadarCheckYourRadarContact) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarCheckYourRadarContact)
                        RespondRadarCheckYourRadarContact(sReadback, aSI, sSpokenReadback)
                        ' The key is removed right after the responder runs, so the guard only
                        ' holds while RespondRadarCheckYourRadarContact runs; a later subject of
                        ' the same kind passes the check again. The Boolean from Remove is
                        ' discarded.
                        Dim bIgnore As Boolean = HandledCalls.Remove(gsRadarCheckYourRadarContact)

                    Case gsPhraseTypeReportingLanding
                        If HandledCalls.Contains(gsPhraseTypeReportingLanding) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsPhraseTypeReportingLanding)
                        RespondReportingLanding(sReadback, aSI, sSpokenReadback)
                        Dim bIgnore As Boolean = HandledCalls.Remove(gsPhraseTypeReportingLanding)

                    Case gsPhraseTypeResume
                        If HandledCalls.Contains(gsPhraseTypeResume) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsPhraseTypeResume)
                        ResumeOwnNorm(sReadback, aSI, sSpokenReadback)
                        ' Same pattern as above, with Remove's result simply not captured.
                        HandledCalls.Remove(gsPhraseTypeResume)

                    Case gsPhraseTypeContact,
                         gsPhraseTypeContactFrequency,
                         gsPhraseTypeMonitor,
                         gsPhraseTypeMonitorFrequency,
                         gsPhraseTypeSwitchFrequency,
                         gsPhraseTypeChangeFrequency,
                         gsPhraseTypeFrequency
                        ' All seven frequency phrase types share one key, and it is never removed
                        ' here, so one frequency readback per transmission at most.
                        If HandledCalls.Contains(gsRadarReadbackFrequency) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarReadbackFrequency)
                        ReadbackFrequency(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeFlightFollowing
                        ' Nothing is added to HandledCalls in this case, so blocking a repeat
                        ' depends on the flight-following or initial-contact key having been set
                        ' elsewhere.
                        If HandledCalls.Contains(gsRadarFlightFollowing) OrElse HandledCalls.Contains(gsRadarInitialContact) Then Continue For
                        ClearReadbacks()
                        RespondFlightFollowing(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeSquawk
                        If HandledCalls.Contains(gsRadarReadbackSquawk) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarReadbackSquawk)
                        ReadbackSquawk(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeHeading
                        If HandledCalls.Contains(gsRadarReadbackHeading) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarReadbackHeading)
                        ReadbackHeading(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeSpeed
                        If HandledCalls.Contains(gsRadarReadbackSpeed) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarReadbackSpeed)
                        ReadbackSpeed(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeApproach
                        If HandledCalls.Contains(gsRadarReadbackApproach) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarReadbackApproach)
                        ReadbackApproach(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeDirectTo
                        If HandledCalls.Contains(gsRadarReadbackDirectTo) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarReadbackDirectTo)
                        ReadbackDirectTo(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeRequestFrequency
                        If HandledCalls.Contains(gsRadarRequestFrequency) Then Continue For
                        ' A frequency request that also names a runway is left to the runway-aware
                        ' cases instead.
                        If aSI.Subjects.Any(Function(aSbj) aSbj.Name = gsPhraseTypeRunway) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarRequestFrequency)

                        ' On the ground, a controller is looked for tier by tier: clearance
                        ' delivery, then ground, then tower, then the current radar controller. At
                        ' each tier the current ATC is reused if it already has that type;
                        ' otherwise an assignment at Airport is tried and, on success, read back
                        ' from gATC.AssignedATCController.
                        If gAcft.OnGround Then
                            Dim aAirport As Airport = gAcft.NearestLandAirport
                            ' m_Airport moves to the nearest land airport when the current ATC has
                            ' no airport, or when that airport differs from the nearest one and is
                            ' neither the departure nor the destination of the flight plan. With
                            ' no flight plan and an ATC airport set, it stays unchanged.
                            If ATC.Airport Is Nothing OrElse (aAirport.ICAO_Code <> ATC.Airport.ICAO_Code AndAlso gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirportICAOCode <> ATC.Airport.ICAO_Code AndAlso gATCFlightPlan.DestinationAirportICAOCode <> ATC.Airport.ICAO_Code) Then
                                m_Airport = aAirport
                            End If

                            Dim aController As ATCController = Nothing
                            If Not (ATC.Type = ATCControllerType.ClearanceDelivery) Then
                                If gATC.AssignClearanceDeliveryController(Airport) Then
                                    aController = gATC.AssignedATCController
                                End If
                            Else
                                aController = ATC
                            End If

                            If aController Is Nothing Then
                                If Not (ATC.Type = ATCControllerType.Ground) Then
                                    If gATC.AssignGroundController(Airport) Then
                                        aController = gATC.AssignedATCController
                                    End If
                                Else
                                    aController = ATC
                                End If
                            End If

                            If aController Is Nothing Then
                                If Not (ATC.Type = ATCControllerType.Tower) Then
                                    If gATC.AssignTowerController(Airport) Then
                                        aController = gATC.AssignedATCController
                                    End If
                                Else
                                    aController = ATC
                                End If
                            End If

                            If aController Is Nothing Then
                                ' This tier only reuses the current ATC when it is already a
                                ' radar-type controller; it never assigns a new one.
                                Dim aRadarTypes As ATCControllerType() = {ATCControllerType.App_Dep, ATCControllerType.Departure, ATCControllerType.Departure, ATCControllerType.Twr_Dep, ATCControllerType.Approach, ATCControllerType.Center, ATCControllerType.RadarControl, ATCControllerType.RadarDirector}
                                If aRadarTypes.Contains(ATC.Type.Value) Then
                                    aController = ATC
                                End If
                            End If

                            ' This overwrites whatever the Assign calls left behind, including
                            ' setting it to Nothing when every tier failed.
                            gATC.AssignedATCController = aController

                            If aController Is Nothing Then
                                ' SetATCCenter's result is ignored; success is judged by whether
                                ' AssignedATCController is set afterwards.
                                Dim bIgnore As Boolean = gATC.SetATCCenter()
                                If gATC.AssignedATCController IsNot Nothing AndAlso gATCFlightPlan IsNot Nothing Then
                                    ' The value gAcft gives for the controller's position selects
                                    ' the wording: under 25 uses the "near" texts, otherwise the
                                    ' "far" ones. Any plan type other than IFR falls through to
                                    ' the VFR wording. All four branches exit the whole Sub, so
                                    ' later subjects are not handled.
                                    If gAcft(gATC.AssignedATCController.Position) < 25 Then
                                        If gATCFlightPlan.Type = FlightPlanType.IFR Then
                                            sReadback = sReadback & gsTextContactNearIFR & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsTextSeparator & GetReadbackCallsign(False)
                                            sSpokenReadback = gsSpokenContactNear & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsSpokenEndIFR
                                            Exit Sub
                                        End If
                                        sReadback = sReadback & gsTextContactNearVFR & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsTextSeparator & GetReadbackCallsign(False)
                                        sSpokenReadback = gsSpokenContactNear & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsSpokenEndVFR
                                        Exit Sub
                                    End If
                                    If gATCFlightPlan.Type = FlightPlanType.IFR Then
                                        sReadback = sReadback & gsTextContactFarIFR & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsTextSeparator & GetReadbackCallsign(False)
                                        sSpokenReadback = gsSpokenContact & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsSpokenEndIFR
                                        Exit Sub
                                    End If
                                    sReadback = sReadback & gsTextContactFarVFR & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsTextSeparator & GetReadbackCallsign(False)
                                    sSpokenReadback = gsSpokenContact & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsSpokenEndVFR
                                    Exit Sub
                                End If
                            ElseIf gATC.AssignedATCController.Type <> ATC.Type OrElse (gATC.AssignedATCController.Type = ATCControllerType.Center AndAlso Not {ATCControllerType.Approach, ATCControllerType.Departure, ATCControllerType.App_Dep}.Contains(ATC.Type.Value)) Then
                                sReadback = sReadback & gsTextContactController & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsTextSeparator & GetReadbackCallsign(False)
                                sSpokenReadback = gsSpokenContact & gATC.AssignedATCController.TypeName & gsTextOnFrequency & gATC.AssignedATCController.SpokenFreq & gsSpokenEnd
                                ' Stores the new frequency as the frequency readback value before
                                ' leaving the Sub.
                                SetReadbackValue(gsPhraseTypeFrequency, CStr(gATC.AssignedFreq))
                                Exit Sub
                            End If
                        End If

                        ' Reached when airborne, or on the ground when no contact instruction was
                        ' issued. The subject's value chooses which position report to answer.
                        Select Case aSubject.Value
                            Case gsPhraseTypeFAF
                                ContactFAF(sReadback, aSI, sSpokenReadback)
                            Case gsPhraseTypeLocalizer
                                ReportEstablishedOnLocalizer(sReadback, aSI, sSpokenReadback)
                            Case gsPhraseTypeLanding
                                RespondLandingRequest(sReadback, aSI, sSpokenReadback)
                            Case gsPhraseTypeHoldShort
                                RespondHoldShort(sReadback, aSI, sSpokenReadback)
                            Case gsPhraseTypeFix
                                ' Example: a lone fix subject with an IFR plan answers as a final
                                ' approach fix contact, and with a VFR plan as established on the
                                ' localizer. With more subjects only a VFR plan gives the
                                ' localizer reply; IFR, other plan types or no plan give
                                ' ContactFAF.
                                If gATCFlightPlan IsNot Nothing AndAlso aSI.Subjects.Count = 1 Then
                                    If gATCFlightPlan.Type = FlightPlanType.IFR Then
                                        ContactFAF(sReadback, aSI, sSpokenReadback)
                                    Else
                                        ReportEstablishedOnLocalizer(sReadback, aSI, sSpokenReadback)
                                    End If
                                ElseIf gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.VFR Then
                                    ReportEstablishedOnLocalizer(sReadback, aSI, sSpokenReadback)
                                Else
                                    ContactFAF(sReadback, aSI, sSpokenReadback)
                                End If
                        End Select

                    Case gsPhraseTypeCancelIFR
                        If HandledCalls.Contains(gsPhraseTypeCancelIFR) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsPhraseTypeCancelIFR)
                        ' Only the full text is lowercased, so the match relies on
                        ' gsTextCancelKeyword being lowercase. On a match only the display reply
                        ' is appended and sSpokenReadback is left untouched.
                        If aSI.FullText.ToLower.Contains(gsTextCancelKeyword) Then
                            sReadback = sReadback & gsTextCancelReply
                        Else
                            RespondCancelIFR(sReadback, aSI, sSpokenReadback)
                        End If

                    Case gsPhraseTypeBelow,
                         gsPhraseTypeAltitude
                        ' Altitude instructions are answered only while airborne.
                        If HandledCalls.Contains(gsCommandDescendToAndMaintain) OrElse gAcft.OnGround Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandDescendToAndMaintain)
                        RespondAltitude(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeTaxi_To
                        ' The taxi, pushback and start-engine cases below answer only on the
                        ' ground.
                        If HandledCalls.Contains(gsCommandTaxi) OrElse Not gAcft.OnGround Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandTaxi)
                        SendTaxi(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypePushback
                        If HandledCalls.Contains(gsCommandPushback) OrElse Not gAcft.OnGround Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandPushback)
                        RespondPushback(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeStartEngines
                        If HandledCalls.Contains(gsCommandStartEngines) OrElse Not gAcft.OnGround Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandStartEngines)
                        RespondStartEngines(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypePushbackRequest
                        ' Shares the pushback key with the case above, so a transmission with both
                        ' phrase types gets a single pushback reply.
                        If HandledCalls.Contains(gsCommandPushback) OrElse Not gAcft.OnGround Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandPushback)
                        RespondPushback(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeReadyToTaxi
                        ' Blocked once taxi-to-runway has been handled, by this case or by the
                        ' Ready case further down.
                        If HandledCalls.Contains(gsCommandTaxiToRunway) OrElse Not gAcft.OnGround Then Continue For
                        If aSI.Subjects.Any(Function(aSbj) aSbj.Name = gsPhraseTypeRunway) Then
                            Dim sRunway As String = aSI.GetSubjectValue(gsPhraseTypeRunway)
                            ' A named runway that is empty skips the taxi. No runway, or any
                            ' named runway, goes on to taxi instructions.
                            If String.IsNullOrEmpty(sRunway) Then Continue For
                        End If
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandTaxiToRunway)
                        SendTaxiToRunway(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeTakeoff,
                         gsPhraseTypeReadyForDeparture
                        ' A hold-short subject in the same transmission hands the reply to the
                        ' hold-short case instead of clearing for takeoff.
                        If HandledCalls.Contains(gsCommandClearedForTakeoff) OrElse Not gAcft.OnGround OrElse aSI.GetSubject(gsPhraseTypeHoldShort) IsNot Nothing Then Continue For
                        If aSI.Subjects.Any(Function(aSbj) aSbj.Name = gsPhraseTypeRunway) Then
                            Dim sRunway As String = aSI.GetSubjectValue(gsPhraseTypeRunway)
                            ' A named runway must match the departure runway after trimming, or no
                            ' takeoff reply is given; an empty runway value still proceeds.
                            If Not String.IsNullOrEmpty(sRunway) AndAlso sRunway.Trim <> gATC.DepartureRunway.Name Then Continue For
                        End If
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandClearedForTakeoff)
                        RespondReadyForTakeoff(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeReady
                        ' Handles a bare "ready" naming a runway; transmissions that also carry
                        ' takeoff or ready-to-taxi subjects are left to those cases. This case
                        ' neither checks HandledCalls nor calls ClearReadbacks.
                        If aSI.GetSubject(gsPhraseTypeTakeoff) IsNot Nothing OrElse aSI.GetSubject(gsPhraseTypeReadyToTaxi) IsNot Nothing OrElse aSI.GetSubject(gsPhraseTypeRunway) Is Nothing Then Continue For
                        Dim aRunway As Runway = Airport.GetRunway(SpokenRunwayToRunwayName(aSI.GetSubject(gsPhraseTypeRunway).Value, True))
                        ' Assigned runway: near the takeoff position gives a takeoff clearance, a
                        ' value above 0.4 for the takeoff position gives taxi instructions, and
                        ' anything else adds nothing. A different or unknown runway always gets
                        ' taxi instructions.
                        If aRunway IsNot Nothing AndAlso aRunway.Name = gATC.AssignedRunway.Name Then
                            If gAcft.NearTakeoffPosition(gATC.AssignedRunway) Then
                                HandledCalls.Add(gsCommandClearedForTakeoff)
                                RespondReadyForTakeoff(sReadback, aSI, sSpokenReadback)
                            ElseIf gAcft(aRunway.TakeoffPosition) > 0.4 Then
                                HandledCalls.Add(gsCommandTaxiToRunway)
                                SendTaxiToRunway(sReadback, aSI, sSpokenReadback)
                            End If
                        Else
                            HandledCalls.Add(gsCommandTaxiToRunway)
                            SendTaxiToRunway(sReadback, aSI, sSpokenReadback)
                        End If

                    Case gsPhraseTypeWeather
                        ' Weather is answered only airborne and only when the transmission is not
                        ' itself a readback; the key is removed afterwards, as in the cases above.
                        If HandledCalls.Contains(gsRadarWeatherRequest) OrElse gAcft.OnGround OrElse aSI.InteractionTypes.Contains(SpeechInteractionType.Readback) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarWeatherRequest)
                        RespondWeatherRequest(sReadback, aSI, sSpokenReadback)
                        Dim bIgnore As Boolean = HandledCalls.Remove(gsRadarWeatherRequest)

                    Case gsPhraseTypeHoldShort
                        If HandledCalls.Contains(gsCommandHoldShort) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandHoldShort)
                        RespondHoldShort(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeHold
                        If HandledCalls.Contains(gsCommandHold) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandHold)
                        RespondHold(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeMissedApproach
                        If HandledCalls.Contains(gsCommandMissedApproach) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsCommandMissedApproach)
                        RespondMissedApproach(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeCleared
                        If HandledCalls.Contains(gsRadarClearedResponse) Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarClearedResponse)
                        ' A cleared subject can reply twice: once by clearance type (landing or
                        ' final approach fix) and again when a separate landing subject is
                        ' present. Adding gsRadarClearedToLand also blocks the landing-request
                        ' case.
                        Dim aClearanceType As PhraseSubject = aSI.GetSubject(gsPhraseTypeClearanceType)
                        Dim aLanding As PhraseSubject = aSI.GetSubject(gsPhraseTypeLanding)
                        If aClearanceType IsNot Nothing AndAlso Not String.IsNullOrEmpty(aClearanceType.Value) Then
                            Select Case aClearanceType.Value
                                Case gsPhraseTypeLanding
                                    RespondClearedToLand(sReadback, aSI, sSpokenReadback)
                                Case gsPhraseTypeFAF
                                    RespondClearedApproach(sReadback, aSI, sSpokenReadback)
                            End Select
                        End If
                        If aLanding IsNot Nothing Then
                            HandledCalls.Add(gsRadarClearedToLand)
                            RespondClearedToLand(sReadback, aSI, sSpokenReadback)
                        End If

                    Case gsPhraseTypeLanding
                        ' Any cleared subject in the transmission stops this case, whichever order
                        ' the subjects come in, so a cleared-to-land call is never answered as a
                        ' landing request.
                        If HandledCalls.Contains(gsRadarLandingRequest) OrElse HandledCalls.Contains(gsRadarClearedToLand) OrElse aSI.GetSubject(gsPhraseTypeCleared) IsNot Nothing Then Continue For
                        ClearReadbacks()
                        HandledCalls.Add(gsRadarLandingRequest)
                        RespondLandingRequest(sReadback, aSI, sSpokenReadback)

                    Case gsPhraseTypeWithYou,
                         gsPhraseTypeCheckingIn
                        ' The first check-in, when no "with you" readback value is stored and the
                        ' flag is unset, becomes the initial contact. It is airborne only, and
                        ' adds both the initial-contact and check-in keys so no check-in reply
                        ' follows in the same pass.
                        If Not mReadbackValues.ContainsKey(gsPhraseTypeWithYou) AndAlso Not InitialContactComplete Then
                            If HandledCalls.Contains(gsRadarInitialContact) OrElse gAcft.OnGround Then Continue For
                            HandledCalls.Add(gsRadarInitialContact)
                            HandledCalls.Add(gsRadarCheckIn)
                            ClearReadbacks()
                            ' Setting the flag sends later check-ins to the branch below.
                            InitialContactComplete = True
                            RespondInitialContact(sReadback, aSI, sSpokenReadback)
                        ElseIf Not HandledCalls.Contains(gsRadarLandingRequest) AndAlso Not HandledCalls.Contains(gsRadarCheckIn) AndAlso Not gAcft.OnGround Then
                            HandledCalls.Add(gsRadarCheckIn)
                            RespondCheckIn(sReadback, aSI, sSpokenReadback)
                        End If

                End Select

            Next

        End If

    End Sub


End Class
