' Handles a pilot's landing clearance request and builds the controller's reply in ATCSpeechOutput
' and the suggested pilot phrase in TTSPhrase. For a plan of type 0 still in the Initialized
' state, it first works out the flight state from the next waypoint and assigns the STAR, approach
' and runway. It then picks the relevant airport and takes one path: instrument landing clearance,
' current arrival conditions, a STAR descent clearance, or VFR runway advice. Shared state lives
' in the globals gATCFlt, gATCFlightPlan, gATC and gSpeechExchangeQueue, which later requests read
' again.
Imports System.Data.Entity

Partial Public Class Controller



    ''' <summary>
    ''' requests the altitude and weather for Landing clearance
    ''' </summary>
    Private Sub CALLSIGNLandingClearanceRequest(ByRef ATCSpeechOutput As String, rci As SpeechInteraction, ByRef TTSPhrase As String)
        Dim msg As String = "CALLSIGN_LANDING_CLEARANCE_REQUEST"
        Trace.WriteLine(msg & Now.ToLongTimeString)

        ' Copies the global alert setting on every landing request, so a change to the global
        ' takes effect here.
        AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled
        Dim apName As String
        apName = ""
        ' apName stays empty unless the pilot named an instrument approach; it later decides
        ' between the instrument clearance and the missed approach rebuild.
        Dim psApname = rci.GetSubject(NameOf(CallsignInstrumentApproach))
        If psApname IsNot Nothing Then
            If Not String.IsNullOrEmpty(psApname.Value) Then apName = psApname.Value
        End If

        ' Runs before any branch, so it happens even on the paths below that exit early.
        SendToAtc(ATCSpeechOutput, TTSPhrase)

#Region "check the arrival runway"
        'verify first that the arrival runway has not
        'changed due to the current wind
        'needs the verification before the flight state updates
        'because the arrival airport might have changed
        If gATCFlt.State.State = FlightState.Initialized _
AndAlso gATCFlightPlan IsNot Nothing _
AndAlso gATCFlightPlan.Type = 0 Then
            ' The nearest active waypoint must be set before the lookups below, which all test
            ' gATCFlt.NextWaypoint.
            gATCFlt.SetNearestActiveWaypoint()
            Dim NextWaypoint As Integer = gATCFlightPlan.Route.IndexOf(gATCFlt.NextWaypoint)
            ' The order of checks matters: a waypoint found in the active route wins over the
            ' STAR, and the STAR wins over the approach. If none match, the state falls back to
            ' EnRouteIFR.
            If gATCFlightPlan.ActiveRouteWpts IsNot Nothing _
            AndAlso gATCFlightPlan.ActiveRouteWpts.Contains(gATCFlt.NextWaypoint) Then
                gATCFlt.State.State = FlightState.EnRouteIFR
            ElseIf gATCFlightPlan.ActiveSTARPlan IsNot Nothing _
    AndAlso gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.Contains(gATCFlt.NextWaypoint) Then
                gATCFlt.State.State = FlightState.STARArrival
            ElseIf gATCFlightPlan.ActiveApproachPlan IsNot Nothing _
    AndAlso gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.Contains(gATCFlt.NextWaypoint) Then
                gATCFlt.State.State = FlightState.IFRDescent
            Else
                gATCFlt.State.State = FlightState.EnRouteIFR
            End If

            ' The assigned STAR and approach may be Nothing. The runway comes from the approach if
            ' there is one, otherwise from the IFR arrival runway, then the general arrival
            ' runway.
            gATC.AssignedSTAR = gATCFlightPlan.ActiveSTARPlan
            gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
            If gATC.AssignedApproach IsNot Nothing Then
                gATC.AssignedRunway = gATC.AssignedApproach.Runway
            Else
                gATC.AssignedRunway = gATCFlightPlan.DestinationAirport.GetIFRArrivalRunway()
                If gATC.AssignedRunway Is Nothing Then
                    gATC.AssignedRunway = gATCFlightPlan.DestinationAirport.GetArrivalRunway()
                End If
            End If

        End If
#End Region

        Dim newAlt As Integer = gNextAssignedAltitude

        Dim ap As Airport = Nothing
        ' Center and Departure controllers use the flight plan destination. Without a plan, they
        ' use the spoken destination, converted from spoken ICAO letters. With neither, they ask
        ' the pilot to repeat and stop.
        If {ATCControllerType.Center, ATCControllerType.Departure}.Contains(ATC.Type.Value) Then
            'check the suggested response for the destination airport
            If gATCFlightPlan IsNot Nothing Then
                ap = gATCFlightPlan.DestinationAirport
            Else
                If rci IsNot Nothing Then
                    Dim psTemp = rci.GetSubject(NameOf(CallsignPilotDestination))
                    If psTemp IsNot Nothing Then
                        If Not String.IsNullOrEmpty(psTemp.Value) Then
                            ap = FlightData.GetAirport(modGlobalSpeech.SpokenICAOCodeToLetters(psTemp.Value), True, True)
                        End If
                    End If
                End If
            End If

            If ap Is Nothing Then
                'maybe got the destination without an airport?
                ATCSpeechOutput &= "say again destination airport. "
                Exit Sub
            End If
        Else
            'the controller's airport
            ap = Airport

            ' Other controllers default to their own airport, unless the flight plan names a
            ' different destination.
            If gATCFlightPlan IsNot Nothing _
            AndAlso Not gATCFlightPlan.DestinationAirport.Equals(Airport) Then
                'current airport is not destination airport
                ap = gATCFlightPlan.DestinationAirport
            End If
        End If

        'check valid options
        Dim bValidLanding As Boolean = False
        ' A landing counts as valid if the pilot asked for landing clearance or the flight is in a
        ' missed approach; otherwise it follows gApproachIsVectored. The flag only decides,
        ' further down, whether the altitude may be lowered.
        If rci.GetSubject(NameOf(CallsignLandingClearance)) IsNot Nothing _
        OrElse gATCFlt.State.State = FlightState.MissedApproach Then
            bValidLanding = True
        Else
            bValidLanding = gApproachIsVectored
        End If

        If gATCFlightPlan IsNot Nothing Then
            If gATCFlightPlan.Type = 0 Then

                ' A named approach goes to the instrument clearance, unless the flight is already
                ' ClearedForApproach.
                If Not String.IsNullOrEmpty(apName) Then
                    'is an instrument approach clearance
                    If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                        CALLSIGNInstrumentLandingClearance4ATC(ATCSpeechOutput, rci, TTSPhrase)
                        Exit Sub
                    End If

                End If

                ' On a missed approach with no named approach, a synthetic request is built from
                ' gATC.AssignedApproach: right base, approach name, numeric approach type and
                ' runway. It is then handed to the instrument clearance.
                If String.IsNullOrEmpty(apName) _
                AndAlso gATCFlt.State.State = FlightState.MissedApproach Then

                    ' Clearing the handled triggers also removes ClearedToLand, which the check
                    ' below reads on later requests.
                    gATCFlt.State.LongHandledTriggers.Clear()
                    ' rci is passed ByVal, so replacing it here does not change the caller's
                    ' interaction.
                    rci = New SpeechInteraction
                    rci.CallSign = ATC.PreferredSpokenUserCallSign
                    rci.InteractionTypes.Add(SpeechInteractionType.Request)
                    rci.Subjects.Add(New PhraseSubject With {.Name = NameOf(CallsignRightBase)})
                    rci.Subjects.Add(New PhraseSubject With {.Name = NameOf(CallsignInstrumentApproach),
                                                            .Value = gATC.AssignedApproach.TypeName})
                    rci.Subjects.Add(New PhraseSubject With {.Name = "approach_type_number",
                                                            .Value = CStr(CInt(gATC.AssignedApproach.Type))})
                    rci.Subjects.Add(New PhraseSubject With {.Name = NameOf(CallsignRunway),
                                                            .Value = gATC.AssignedApproach.Runway.SpokenName})
                    CALLSIGNInstrumentLandingClearance4ATC(ATCSpeechOutput, rci, TTSPhrase)
                    Exit Sub
                End If

            End If
        End If

        ' Before landing clearance has been handled, and outside STARDescent, a
        ' ReachedArrivalSetup value below 90 gets the arrival airport conditions instead of a
        ' clearance.
        If Not gATCFlt.State.LongHandledTriggers.Contains(FlightTrigger.ClearedToLand.ToString) Then
            If gATCFlt.State.State <> FlightState.STARDescent Then
                If gATCFlt.State.Item(FlightTrigger.ReachedArrivalSetup) < 90 Then

                    'get conditions at arrival airport
                    REQUESTCurrentConditionsAtArrivalAirport(ATCSpeechOutput, TTSPhrase)

                    Exit Sub
                End If
            End If

        End If

        If gATCFlt.State.State = FlightState.STARDescent Then
            'don't respond if there are more exchanges
            If gSpeechExchangeQueue.Count > 0 Then

                ' Find returns the first queued exchange marked isStay. Its speech and suggested
                ' response are used, and it is removed so it is not repeated.
                Dim exch As SpeechExchange = gSpeechExchangeQueue.Find(Function(x As SpeechExchange) As Boolean
                                                                           Return x.isStay
                                                                       End Function)

                If exch IsNot Nothing Then
                    'first show the stay warning
                    ATCSpeechOutput &= exch.ATCSpeech
                    'suggest the cont response
                    TTSPhrase = exch.SuggestedResponse
                    'remove this exchange
                    Dim bRemoved As Boolean = gSpeechExchangeQueue.Remove(exch)
                    Exit Sub
                End If

            End If


            ' The STAR descent is issued only when the assigned altitude is more than 100 below
            ' the aircraft. Example: at 12000 MSL, an assignment of 11000 is below 11900 and
            ' triggers it, while 11950 does not.
            If gATC.AssignedAltitude < (gAcft.ActualAltitudeMSL - 100) Then
                'haven't cleared for STAR
                ATCSpeechOutput &= "Descent via the " & gATC.AssignedSTAR.SpokenName & " standard terminal arrival. "
                TTSPhrase = "Descend via the " & gATC.AssignedSTAR.SpokenName & " standard terminal arrival. "

                If gATC.AssignedApproach IsNot Nothing Then
                    If Not bValidLanding Then

                        Dim newTargetAltitude As Integer = gATC.AssignedApproach.ActiveWaypoints.First.TargetAltitude
                        ' The altitude is only ever lowered. Example: assigned 6000 with a first
                        ' approach waypoint at 4000 becomes 4000, while a waypoint at 7000 leaves
                        ' 6000 in place.
                        If newTargetAltitude < gATC.AssignedAltitude Then
                            'set new altitude
                            gATC.AssignedAltitude = newTargetAltitude

                            ATCSpeechOutput &= "Maintain " & SpokenAssignedAltitude
                            TTSPhrase &= "Maintain " & SpokenAssignedAltitude
                        End If
                    End If

                    'add the approach to the speech
                    ATCSpeechOutput &= "Cleared for " & gATC.AssignedApproach.SpokenName & " approach Runway " & gATC.AssignedApproach.Runway.SpokenName
                    TTSPhrase &= "Cleared for " & gATC.AssignedApproach.SpokenName & " approach Runway " & gATC.AssignedApproach.Runway.SpokenName
                    ' The transition name is appended only when the approach has a transition.
                    If gATC.AssignedApproach.ApproachTransition IsNot Nothing Then
                        ATCSpeechOutput &= " " & gATC.AssignedApproach.ApproachTransitionName & " transition"
                        TTSPhrase &= " " & gATC.AssignedApproach.ApproachTransitionName & " transition"
                    End If

                    ATCSpeechOutput &= " to " & gATCFlightPlan.DestinationAirport.SpokenName
                End If

            End If
        End If

        ' Flights with no plan, or with a VFR plan, get runway advice and switch to VFR flight
        ' following for arrival.
        If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then
            '-------------------------
            'handle VFR flights

            Dim rwy As Runway = Nothing
            If gATC IsNot Nothing Then
                If gATC.AssignedRunway IsNot Nothing Then
                    ' An assigned runway at another airport is replaced by ap's active arrival
                    ' runway before it is used.
                    If Not gATC.AssignedRunway.Airport.Equals(ap) Then
                        gATC.AssignedRunway = ap.ActiveArrivalRunway
                    End If
                    rwy = gATC.AssignedRunway
                End If
            End If

            ' If there is still no runway, ap's arrival runway is used. If that is also Nothing,
            ' no runway is spoken, but the state change below still happens.
            If rwy Is Nothing Then rwy = ap.GetArrivalRunway()
            If rwy IsNot Nothing Then
                ATCSpeechOutput &= " Plan to land on runway " & rwy.SpokenName
            End If

            gATCFlt.State.State = FlightState.VFRFlightFollowArrival
            Exit Sub
        End If
    End Sub

    Private Sub CALLSIGNLandingClearanceReadback(ByRef ATCSpeechOutput As String, rci As SpeechInteraction)

    End Sub

End Class
