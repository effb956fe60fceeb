' Turns a recognized pilot transmission into handling by the current ATC controller and builds the
' spoken reply in ReplyWILCO. It first adds a frequency notice or a short flight-following or
' call-sign-confirmation reply, then picks a handler (FlightOnTWR, FlightOnGround, FlightOnPNI,
' FlightOnCenter, FlightOnUnicom) from ATC.Type and the flight state in gATCFlt. Several branches
' then advance a TakeoffIFR flight whose IFRDepartureDelievry trigger is recorded, so the state
' moves on even if the pilot left before the departure clearance. Finally " WILCO." is appended
' when the reply is empty or is a valid call sign.
Partial Public Class Controller
    Private Sub ProcessSpeechRecognized(ByRef ReplyWILCO As String, ByVal R As SpeechInteraction, ByRef CallSign As String)
        Trace.WriteLine(cTrace & Now.ToLongTimeString)

        ' A transmission with a "POS" subject is left alone here; the method returns before
        ' mSpeechHandled is set and before any reply text is added.
        If Not (R.GetSubject("POS") Is Nothing) Then
            Exit Sub
        End If

        ' Set before any branch, so every later path, including the early exits below, counts the
        ' speech as handled.
        mSpeechHandled = True

        '----------------------------------------------------------------
        'If the pilot is on another frequency than the last announced one,
        'tell him the current ATC frequency
        If mLastAnnouncedFreq <> ATC.Freq AndAlso
           Not {FlightState.ClearedToLand, FlightState.ClearedTouchAndGo, FlightState.LandingPattern}.Contains(gATCFlt.State.State) Then

            ReplyWILCO &= ", " & ATC.SpokenName & " is on " & GetSpokenATCFreq() & " now, initial contact. "
            mLastAnnouncedFreq = ATC.Freq

        ElseIf mLastAnnouncedFreq = ATC.Freq AndAlso
               {FlightState.EnRouteVFRFlightFollow, FlightState.DepartureVFRFlightFollowing, FlightState.VFRFlightFollowArrival}.Contains(gATCFlt.State.State) Then

            ' An invalid call sign ends the method with ReplyWILCO as it is, with no "SCHEDULED,"
            ' and no WILCO.
            If Not gATCFlt.CallSignIsValid(ReplyWILCO) Then
                Exit Sub
            End If
            ' In flight-following states on an already announced frequency, the reply is only
            ' "SCHEDULED," and the method exits, so no handler runs and no WILCO is added.
            ReplyWILCO &= "SCHEDULED,"
            Exit Sub
        End If

        ' While a call-sign confirmation is pending, a "PCTYES" subject clears the flag and ends
        ' the method. Any other answer leaves the flag set and falls through to normal dispatch.
        If mCallSignMustBeConfirmed Then
            If Not (R.GetSubject("PCTYES") Is Nothing) Then
                mCallSignMustBeConfirmed = False
                ReplyWILCO &= "SCHEDULED,"
                Exit Sub
            End If
        End If

        Select Case ATC.Type

            Case ATCControllerType.Tower
                If gATCFlightPlan IsNot Nothing Then
                    ' With a flight plan, the listed takeoff and departure states go to the tower
                    ' handler.
                    If {FlightState.TakeoffIFR, FlightState.TakeoffVFR, FlightState.DepartureIFR, FlightState.DepartureVFR, FlightState.DepartureVFRFlightFollowing}.Contains(gATCFlt.State.State) Then
                        FlightOnTWR(ReplyWILCO, R, CallSign)

                        ' Checked after the handler, so FlightOnTWR sees TakeoffIFR first.
                        ' Removing the trigger keeps the promotion from being applied again.
                        If gATCFlt.State.State = FlightState.TakeoffIFR Then        'In case user wants to take off before departure clearance
                            If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                                gATCFlt.State.State = FlightState.DepartureIFR
                                gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                            End If
                        End If
                    ElseIf gATCFlt.State.State = FlightState.Initialized Then
                        'It is the airport of the runway we want to take off from that defines this flight as a departure
                        If (gATCFlightPlan.DepartureAirport IsNot Nothing) AndAlso (gATCFlightPlan.DestinationAirport IsNot Nothing) Then
                            ' With a known Airport, a match on the departure ICAO code makes this
                            ' a departure. Without one, the flight counts as a departure when
                            ' gAcft gives the departure position a smaller value than the
                            ' destination position. Every other case, including a missing airport
                            ' in the plan, goes to FlightOnPNI.
                            If (Airport IsNot Nothing AndAlso Airport.ICAO_Code = gATCFlightPlan.DepartureAirport.ICAO_Code) OrElse
                                        (Airport Is Nothing AndAlso gAcft(gATCFlightPlan.DepartureAirport.Position) < gAcft(gATCFlightPlan.DestinationAirport.Position)) Then
                                FlightOnTWR(ReplyWILCO, R, CallSign)
                                If gATCFlt.State.State = FlightState.TakeoffIFR Then        'In case user wants to take off before departure clearance
                                    If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                                        gATCFlt.State.State = FlightState.DepartureIFR
                                        gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                                    End If
                                End If
                            Else
                                FlightOnPNI(ReplyWILCO, R, CallSign)
                            End If
                        Else
                            FlightOnPNI(ReplyWILCO, R, CallSign)
                        End If
                    Else
                        FlightOnPNI(ReplyWILCO, R, CallSign)
                    End If
                Else
                    ' With no flight plan, Tower traffic always goes to FlightOnPNI.
                    FlightOnPNI(ReplyWILCO, R, CallSign)
                End If

            Case ATCControllerType.Ground
                ' This state list is the same one used for Ramp. States outside it go to
                ' FlightOnPNI here, but to FlightOnTWR under Ramp.
                If {FlightState.AtDepartureRunway, FlightState.EnRouteVFR, FlightState.Initialized, FlightState.LandingPattern, FlightState.TaxiIn, FlightState.TaxiOut, FlightState.ClearedForApproach, FlightState.NumberOneForDeparture, FlightState.ClearedToLineUpAndWait, FlightState.WaitingToCrossRunway}.Contains(gATCFlt.State.State) Then
                    FlightOnGround(ReplyWILCO, R, CallSign)
                Else
                    FlightOnPNI(ReplyWILCO, R, CallSign)
                End If

            Case ATCControllerType.ClearanceDelivery
                ' DepartureVFRFlightFollowing is not in this list, unlike in the Tower case, so
                ' under Clearance Delivery that state goes to FlightOnPNI.
                If {FlightState.TakeoffIFR, FlightState.TakeoffVFR, FlightState.DepartureVFR, FlightState.DepartureIFR}.Contains(gATCFlt.State.State) Then
                    FlightOnTWR(ReplyWILCO, R, CallSign)

                    If gATCFlt.State.State = FlightState.TakeoffIFR Then        'In case user wants to take off before departure clearance
                        If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                            gATCFlt.State.State = FlightState.DepartureIFR
                            gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                        End If
                    End If
                Else
                    FlightOnPNI(ReplyWILCO, R, CallSign)
                End If

            Case ATCControllerType.Ramp
                If {FlightState.AtDepartureRunway, FlightState.EnRouteVFR, FlightState.Initialized, FlightState.LandingPattern, FlightState.TaxiIn, FlightState.TaxiOut, FlightState.ClearedForApproach, FlightState.NumberOneForDeparture, FlightState.ClearedToLineUpAndWait, FlightState.WaitingToCrossRunway}.Contains(gATCFlt.State.State) Then
                    FlightOnGround(ReplyWILCO, R, CallSign)
                Else
                    ' Unlike the other cases, the promotion here runs before the handler, so
                    ' FlightOnTWR already sees DepartureIFR. Both paths call FlightOnTWR exactly
                    ' once.
                    If gATCFlt.State.State = FlightState.TakeoffIFR Then        'In case user wants to take off before departure clearance
                        If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                            gATCFlt.State.State = FlightState.DepartureIFR
                            gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                            FlightOnTWR(ReplyWILCO, R, CallSign)
                            Exit Select
                        End If
                    End If
                    FlightOnTWR(ReplyWILCO, R, CallSign)
                End If

            Case ATCControllerType.Departure
                ' Departure calls the tower handler for every flight state, with no state filter.
                FlightOnTWR(ReplyWILCO, R, CallSign)

                If gATCFlt.State.State = FlightState.TakeoffIFR Then        'In case user wants to take off before departure clearance
                    If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                        gATCFlt.State.State = FlightState.DepartureIFR
                        gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                    End If
                End If

            ' Prime and Approach use the same flight-plan and departure-airport tests as Tower.
            Case ATCControllerType.Prime, ATCControllerType.Approach
                If gATCFlightPlan IsNot Nothing Then
                    If {FlightState.TakeoffIFR, FlightState.TakeoffVFR, FlightState.DepartureIFR, FlightState.DepartureVFR, FlightState.DepartureVFRFlightFollowing}.Contains(gATCFlt.State.State) Then
                        FlightOnTWR(ReplyWILCO, R, CallSign)

                        If gATCFlt.State.State = FlightState.TakeoffIFR Then        'In case user wants to take off before departure clearance
                            If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                                gATCFlt.State.State = FlightState.DepartureIFR
                                gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                            End If
                        End If
                    ElseIf gATCFlt.State.State = FlightState.Initialized Then
                        'It is the airport of the runway we want to take off from that defines this flight as a departure
                        If (gATCFlightPlan.DepartureAirport IsNot Nothing) AndAlso (gATCFlightPlan.DestinationAirport IsNot Nothing) Then
                            If (Airport IsNot Nothing AndAlso Airport.ICAO_Code = gATCFlightPlan.DepartureAirport.ICAO_Code) OrElse
                                        (Airport Is Nothing AndAlso gAcft(gATCFlightPlan.DepartureAirport.Position) < gAcft(gATCFlightPlan.DestinationAirport.Position)) Then
                                FlightOnTWR(ReplyWILCO, R, CallSign)
                                If gATCFlt.State.State = FlightState.TakeoffIFR Then        'In case user wants to take off before departure clearance
                                    If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                                        gATCFlt.State.State = FlightState.DepartureIFR
                                        gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                                    End If
                                End If
                            Else
                                FlightOnPNI(ReplyWILCO, R, CallSign)
                            End If
                        Else
                            FlightOnPNI(ReplyWILCO, R, CallSign)
                        End If
                    Else
                        FlightOnPNI(ReplyWILCO, R, CallSign)
                    End If
                Else
                    FlightOnPNI(ReplyWILCO, R, CallSign)
                End If

            Case ATCControllerType.Center
                ' For Center, the promotion skips the departure states: a TakeoffIFR flight with
                ' the trigger moves straight to EnRouteIFR.
                FlightOnCenter(ReplyWILCO, R, CallSign)

                If gATCFlt.State.State = FlightState.TakeoffIFR Then
                    If gATCFlt.State.LongHandledTriggers.Contains(Trigger.IFRDepartureDelievry) Then
                        gATCFlt.State.State = FlightState.EnRouteIFR
                        gATCFlt.State.LongHandledTriggers.Remove(Trigger.IFRDepartureDelievry)
                    End If
                End If

            Case ATCControllerType.ASDE, ATCControllerType.Apron, ATCControllerType.Taxi, ATCControllerType.GateControl,
                 ATCControllerType.Marshaller, ATCControllerType.Heliport, ATCControllerType.Surface
                ' These surface-type controllers always use the ground handler, whatever the
                ' flight state.
                FlightOnGround(ReplyWILCO, R, CallSign)

            Case ATCControllerType.Unicom, ATCControllerType.CTAF, ATCControllerType.Multicom
                ' FlightOnUnicom gets no CallSign argument.
                FlightOnUnicom(ReplyWILCO, R)

            Case ATCControllerType.Multicom, ATCControllerType.Information
                ' Information traffic is handled only while gInfoActsAsTower is set. Otherwise no
                ' handler runs, but the WILCO step below still applies.
                If gInfoActsAsTower Then
                    FlightOnGround(ReplyWILCO, R, CallSign)
                End If

            Case ATCControllerType.FSS
                ' FSS behaves the same way under gFSSActsAsTower.
                If gFSSActsAsTower Then
                    FlightOnGround(ReplyWILCO, R, CallSign)
                End If

        End Select

        ' The WILCO is added when the handlers left the reply empty, or when the trimmed reply
        ' passes CallSignIsValid. For example, "" becomes " WILCO.". Any other text is left
        ' without it.
        If String.IsNullOrEmpty(ReplyWILCO) OrElse gATCFlt.CallSignIsValid(ReplyWILCO.Trim()) Then
            ReplyWILCO &= " WILCO."
        End If
    End Sub

End Class
