' Turns a pilot's request for approach or landing clearance into controller replies by appending
' spoken text to msg and a second text to cMsg, and by updating the shared flight state, flight
' plan and runway or approach assignments. Flights already in a landing state only record their
' intention and, once a runway is assigned, are cleared to land. Every other flight goes down one
' path. It may first get hold instructions. The destination is then checked and a missing flight
' plan is built. Next the runway is resolved from the speech or from arrival setup. Last, the
' flight is routed by state: VFR straight-in, IFR sequencing on final, vectors for spacing, or a
' handler chosen by the spoken approach name.
Option Strict Off
Option Explicit On

Imports System.Speech.Synthesis
Imports System.Threading

Partial Public Class Controller
    ''' <summary>
    ''' Set to the flight plan's destination airport when a different airport's tower exists and the
    ''' assigned controller shares this controller's frequency; nothing else in this file reads it.
    ''' </summary>
    Private m_aspActive As Airport
    ''' <summary>
    ''' Process clearance for approach and landing.
    ''' </summary>
    ''' <param name="msg">Computer voice to be spoken.</param>
    Private Sub DoCleared4Approach(ByRef msg As String, speech As SpeechInteraction, ByRef cMsg As String)
        ' Runway name taken from the speech at the runway step and later handed to SetUpForArrival
        ' during arrival setup.
        Dim instr As String
        ' Passed to every approach handler in the final dispatch; becomes True when the speech
        ' names an intended leg or an IFR plan yields a vector start waypoint.
        Dim ff As Boolean = False
        ' With no airport, both output strings come back unchanged.
        If Airport Is Nothing Then Return
        ' A pilot request that carries an intention is not handled here, so the method returns
        ' with nothing appended.
        If speech.InteractionTypes.Contains(SpeechInteractionType.Request) AndAlso speech.Subjects.Any(Function(s) s.Subject = SpeechInteractionItem.Intention) Then
            Exit Sub
        End If
        ' Aircraft already cleared to land, cleared for touch-and-go or in the pattern only get
        ' their spoken intention recorded and a landing clearance.
        If {FlightState.ClearedToLand, FlightState.ClearedTouchAndGo, FlightState.LandingPattern}.Contains(gATCFlt.State.State) Then
            Dim intentSub As PhraseSubject = speech.GetSubject(SpeechInteractionItem.Intention)
            If intentSub IsNot Nothing AndAlso Not String.IsNullOrEmpty(intentSub.Value) Then
                LandingIntention = intentSub.Value
                Dim rwySub As PhraseSubject = speech.GetSubject(SpeechInteractionItem.Runway)
                ' A spoken runway replaces the assignment only when none exists or
                ' gForcePilotRunwaySelect is set; a name that GetRunway cannot match leaves the
                ' current assignment in place.
                If rwySub IsNot Nothing AndAlso Not String.IsNullOrEmpty(rwySub.Value) Then
                    'verify there is no assigned runway
                    If gATC.AssignedRunway Is Nothing OrElse gForcePilotRunwaySelect Then
                        Dim arwy As Runway = Airport.GetRunway(SpokenRunwayToRunwayName(rwySub.Value, False))
                        If arwy IsNot Nothing Then
                            gATC.AssignedRunway = arwy
                        End If
                    End If
                End If
                If gATC.AssignedRunway IsNot Nothing Then
                    ' Both branches produce the same output, so any non-empty intention ends in
                    ' ClearedToLand with winds and the assigned runway spoken.
                    Select Case LandingIntention
                        Case SpeechInteractionItem.landing.ToString
                            msg &= $"{gATCFlt.SpokenWinds(Airport)}{gChar}{gATC.SpokenAssignedRunway}"
                            cMsg = $"Cleared to land {gATC.SpokenAssignedRunway}."
                            gATCFlt.State.State = FlightState.ClearedToLand
                        Case Else
                            msg &= $"{gATCFlt.SpokenWinds(Airport)}{gChar}{gATC.SpokenAssignedRunway}"
                            cMsg = $"Cleared to land {gATC.SpokenAssignedRunway}."
                            gATCFlt.State.State = FlightState.ClearedToLand
                    End Select
                End If
            End If
        Else
            ' A tower handling an IFR takeoff from its own airport to a different destination
            ' appends hold instructions, and processing then goes on below.
            If gATCFlt.State.State = FlightState.TakeoffIFR AndAlso (ATC.Type = ATCControllerType.Tower) AndAlso gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirportICAOCode = Airport.ICAO_Code AndAlso
   gATCFlightPlan.DepartureAirportICAOCode <> gATCFlightPlan.DestinationAirportICAOCode Then
                DoHoldInstructions(msg, cMsg)
            End If
            ' Any exception is written to Trace and swallowed, so msg and cMsg return with
            ' whatever had been appended before the failure.
            Try
                Trace.WriteLine("DoCleared4Approach start at airport @ " & Now.ToLongTimeString())
                If gATCFlightPlan IsNot Nothing Then
                    If gATCFlightPlan.DestinationAirport IsNot Nothing Then
                        ' When the destination differs from this airport, the request continues
                        ' only if the destination has tower controllers; with none, the method
                        ' returns without a reply.
                        If gATCFlightPlan.DestinationAirport.ICAO_Code = Airport.ICAO_Code Then
                            'ok; continue
                        Else
                            If gATCFlightPlan.DestinationAirport.TowerControllers.Count > 0 Then
                                If gATC.AssignedATCController IsNot Nothing Then
                                    'handle assignments by approach control or center of departure at a nontowered airport
                                    If gATC.AssignedATCController.Freq = ATC.Freq Then
                                        m_aspActive = gATCFlightPlan.DestinationAirport
                                        'continue
                                    End If
                                End If
                            Else
                                'abort; dest airport is not yet tuned/negotiated with
                                Exit Sub
                            End If
                        End If
                    End If
                End If
                ' The Airport subject's value is used as an approach or flight-rule word, such as
                ' "VFR" or "ILS", both for choosing the plan type and for the approach dispatch
                ' below.
                Dim newDest As PhraseSubject = speech.GetSubject(SpeechInteractionItem.Airport)
                If newDest IsNot Nothing AndAlso Not String.IsNullOrEmpty(newDest.Value) Then
                    If gATCFlightPlan Is Nothing Then
                        ' With no plan, a VFR plan to this airport is created. The spoken word
                        ' then sets its type: "VFR", "VFR-ON-TOP" or "Visual" keep it VFR, and any
                        ' other word, for example "ILS", makes it IFR.
                        gATCFlightPlan = New FltPlan With {.DestinationAirport = Airport, .Type = FlightPlanType.VFR}
                        gATCFlt.DestinationAirport = Airport
                        If New String() {"VFR", "VFR-ON-TOP", "Visual"}.Contains(newDest.Value) Then
                            gATCFlightPlan.Type = FlightPlanType.VFR
                        Else
                            gATCFlightPlan.Type = FlightPlanType.IFR
                        End If
                    End If
                End If
                Dim asgndRwy As Runway = Nothing
                instr = ExtractRunwayName(speech)
                If instr IsNot Nothing AndAlso instr <> "" Then
                    ' A spoken runway is used directly only when no approach is assigned or the
                    ' pilot is forced to choose; otherwise the runway of the assigned approach is
                    ' used.
                    If gATC.AssignedApproach Is Nothing OrElse gForcePilotRunwaySelect Then
                        asgndRwy = Airport.GetRunway(instr)
                    Else
                        If gATC.AssignedApproach Is Nothing Then
                            Airport.SetUpForArrival(gATCFlightPlan, True, False, "", True, "")
                        End If
                        asgndRwy = gATC.AssignedApproach.Runway
                    End If
                    gATC.AssignedRunway = asgndRwy
                Else
                    ' AndAlso binds tighter than OrElse, so arrival setup runs when no runway is
                    ' assigned, or when the controller has an airport and the assigned runway
                    ' belongs to another airport.
                    If gATC.AssignedRunway Is Nothing OrElse ATC.Airport IsNot Nothing AndAlso gATC.AssignedRunway.Airport.ICAO_Code <> ATC.Airport.ICAO_Code Then
                        ' Here instr is empty. After SetUpForArrival has chosen a runway and
                        ' approach, the result is read back from gATC.AssignedRunway.
                        Dim ok As Boolean = Airport.SetUpForArrival(gATCFlightPlan, True, False, instr, True, ExtractApproachType(speech))
                        asgndRwy = gATC.AssignedRunway
                    Else
                        asgndRwy = gATC.AssignedRunway
                    End If
                End If
                Dim req As PhraseSubject = speech.GetSubject(SpeechInteractionItem.Intention)
                ' VFR en-route, departure and arrival states, or a freshly initialized flight with
                ' no plan or a VFR plan, take the VFR straight-in path.
                If {FlightState.EnRouteVFR, FlightState.EnRouteVFRFlightFollow, FlightState.DepartureVFR, FlightState.DepartureVFRFlightFollowing, FlightState.VFRArrival, FlightState.VFRFlightFollowArrival}.Contains(gATCFlt.State.State) OrElse
       (gATCFlt.State.State = FlightState.Initialized AndAlso (gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR)) Then
                    If gATCFlightPlan Is Nothing Then
                        gATCFlightPlan = New FltPlan With {.DestinationAirport = Airport, .Type = FlightPlanType.VFR}
                    End If
                    ' The type is forced to VFR even when an existing plan was IFR.
                    gATCFlightPlan.Type = FlightPlanType.VFR
                    'ignore IFR IAFs and such but ensure VFR is set up here
                    If req IsNot Nothing AndAlso Not String.IsNullOrEmpty(req.Value) Then 'see what this requests; if not something recognized, set it up for a VFR arrival
                        'set it up for a VFR arrival by default 
                        If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then 'set up for VFR arrival
                            If Airport IsNot Nothing Then
                                ' VFR arrival operations are set up once per airport, guarded by
                                ' the setup-complete flag.
                                If Not Airport.AirportVFRArrivalOperationsSetupComplete Then
                                    Airport.SetUpVFRArrivalOperations(gAcft.Position, ExtractRunwayName(speech))
                                End If
                            End If
                        End If
                        ' When no runway was resolved, the airport's VFR arrival runway is used
                        ' instead; ff is passed as False on this path.
                        If asgndRwy Is Nothing Then
                            DoCleared4StraightInApproach(msg, cMsg, Airport.VFRArrivalRunway, False)
                        Else
                            DoCleared4StraightInApproach(msg, cMsg, asgndRwy, False) 'straight in approach on vector
                        End If
                        Exit Sub
                    End If
                End If
                ' Gives the acknowledgement a default text when no earlier step produced one.
                If String.IsNullOrEmpty(cMsg) Then cMsg = "Cleared for approach."

                'just a generic OK to do something
                Dim resp As Boolean = DoAcknowledgement(msg, cMsg)
                ' The callsign is appended to both strings unless msg already holds the wilco
                ' phrase followed by gChar, or contains "stand by" in any letter case.
                If Not msg.Contains($"{ATC.PhraseWilco}.{gChar}") AndAlso Not msg.ToLower.Contains("stand by") Then
                    msg &= AircraftCallsign(False, Airport, False)
                    cMsg &= AircraftCallsign(False, Airport, False)
                End If
                If gATCFlightPlan.Type = FlightPlanType.IFR Then
                    If {FlightState.ClearedForApproach}.Contains(gATCFlt.State.State) Then
                        If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.Type <> ApproachType.None Then
                            'monitor for final; give traffic info if >1 approach clearance given
                            If gATCFlt.State.State = FlightState.ClearedForApproach Then
                                ' The CLEARED_FOR_APPROACH trigger stops repeat requests from
                                ' adding sequencing text for the same clearance.
                                If Not gATCFlt.State.LongHandledTriggers.Contains(CLEARED_FOR_APPROACH) Then
                                    gATCFlt.State.LongHandledTriggers.Add(CLEARED_FOR_APPROACH) 'only do this once per approach clearance

                                    ' Only instrument approach types get traffic sequencing. Other
                                    ' assigned types skip it, but the method still returns at the
                                    ' exit below.
                                    If {ApproachType.GLS, ApproachType.GPS, ApproachType.IGS, ApproachType.ILS, _
                   ApproachType.LDA, ApproachType.LocalizerOnly, ApproachType.Localizer_Backcourse, _
                   ApproachType.NDB, ApproachType.NDB_DME, ApproachType.RNAV, ApproachType.SDF, ApproachType.TACAN, _
                   ApproachType.VOR, ApproachType.VORTAC, ApproachType.VOR_DME}.Contains(gATC.AssignedApproach.Type) Then
                                        If gATCFlightPlan IsNot Nothing Then
                                            If cMsg Is Nothing OrElse cMsg = "" Then
                                                cMsg = "Cleared for approach."
                                            End If
                                            Dim approachRunway As Runway = gATC.AssignedApproach.Runway

                                            ' Refreshes gAITrafficOnFinal for the approach runway
                                            ' before it is counted.
                                            UpdateAITrafficOnFinal(approachRunway)

                                            Dim expectApproach As Integer
                                            ' Worked case: with three aircraft on final and two of
                                            ' them closer than 7.5, the count becomes 2 + 1 = 3.
                                            ' With none closer than 7.5, it stays 3, the full
                                            ' count on final.
                                            expectApproach = gAITrafficOnFinal.Count
                                            If expectApproach > 0 Then
                                                Dim behindAcft As List(Of simAIAcft) = gAITrafficOnFinal.Where(Function(a) a.Distance < 7.5).ToList
                                                If behindAcft.Count > 0 Then
                                                    expectApproach = behindAcft.Count + 1 ' includes the pilot aircraft
                                                End If
                                            End If
                                            If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                                                msg &= $"{gATC.Phrase_EnteringTheFinalApproachCourseForThe} {gATC.AssignedApproach.TypeName} {gATC.Phrase_ApproachTo} {gATC.Phrase_Runway} {asgndRwy.SpokenName}"
                                                cMsg &= $"Entering the final approach course for the {gATC.AssignedApproach.TypeName} approach to runway {asgndRwy.SpokenName} and reporting {gATC.Phrase_AtApproachNextReporting}."
                                                gATCFlt.State.LongHandledTriggers.Add(CLEARED_FOR_APPROACH_NEXT_REPORTING)
                                                gATCFlt.State.State = FlightState.ClearedForApproach
                                                If expectApproach > 0 Then
                                                    msg &= $"{ATC.Phrase_Expect} {expectApproach} {ATC.Phrase_SequenceToLand}"
                                                    cMsg &= $"{ATC.Phrase_Expect} {expectApproach} {ATC.Phrase_SequenceToLand}"
                                                End If
                                            Else 'mention approach so we can follow up with instructions when established on the approach
                                                ' A nonzero count is spoken as the landing sequence
                                                ' after the named approach; a zero count only tells
                                                ' the pilot which approach to expect.
                                                If expectApproach > 0 Then
                                                    msg &= $"{ATC.Phrase_Expect} {expectApproach} {gATC.Phrase_SequenceToLand} after{gChar}{gATC.AssignedApproach.SpokenName} approach on runway {gATC.SpokenAssignedRunway}"
                                                    cMsg &= $"{ATC.Phrase_Expect} {expectApproach} {gATC.Phrase_SequenceToLand} after{gChar}{gATC.AssignedApproach.SpokenName} approach on runway {gATC.SpokenAssignedRunway}"
                                                Else
                                                    msg &= $"{ATC.Phrase_Expect}{gChar}{gATC.AssignedApproach.ApproachTypeName} approach on runway {gATC.SpokenAssignedRunway}"
                                                    cMsg &= $"{ATC.Phrase_Expect}{gChar}{gATC.AssignedApproach.ApproachTypeName} approach to runway {gATC.SpokenAssignedRunway}"
                                                End If
                                                ' The next-reporting instruction is added only once,
                                                ' guarded by CLEARED_FOR_APPROACH_NEXT_REPORTING.
                                                If Not gATCFlt.State.LongHandledTriggers.Contains(CLEARED_FOR_APPROACH_NEXT_REPORTING) Then
                                                    msg &= $", reporting {gATC.Phrase_AtApproachNextReporting}"
                                                    cMsg &= $" and report{gChar}{gATC.Phrase_AtApproachNextReporting}"
                                                    gATCFlt.State.LongHandledTriggers.Add(CLEARED_FOR_APPROACH_NEXT_REPORTING)
                                                End If
                                            End If
                                            ' Records that this IFR arrival may now be handed to
                                            ' the tower.
                                            gATCFlt.State.LongHandledTriggers.Add(IFR_ARRIVAL_CAN_CONTACT_TOWER)
                                        End If
                                    End If
                                End If
                            End If
                            ' An IFR flight in ClearedForApproach always stops here, so it never
                            ' reaches the vectoring, traffic-alert or dispatch steps.
                            Exit Sub
                        End If
                    End If
                End If
                ' A flight on a vectored visual approach gets a spacing vector with step-down,
                ' turning the shortest way, and nothing else.
                If gATCFlt.State.State = FlightState.VectoredVisualApproach Then
                    Dim div As Integer = DoVectorForSpacingStepDown(msg, cMsg, False, True, True, TurnDirection.ShortestTurn)
                    Exit Sub
                End If
                AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled


                ' The dispatch below runs only when the speech named an approach or flight-rule
                ' word and the flight is not already cleared for approach.
                If newDest IsNot Nothing AndAlso Not String.IsNullOrEmpty(newDest.Value) Then 'make sure the instruction is in response to this clearance request by pilot
                    If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                        If speech.GetSubject(SpeechInteractionItem.IntendedLeg) IsNot Nothing Then
                            ff = True
                        Else
                            If gATCFlightPlan.Type = FlightPlanType.IFR Then 'see if the flight plan contains something 
                                ' For IFR plans, ff reflects whether SetVectorStartPoint found a
                                ' starting waypoint for vectors.
                                gATCFlightPlan.SetVectorStartPoint(False)
                                ff = gATCFlightPlan.VectorStartWpt IsNot Nothing
                            End If
                        End If
                        If Airport IsNot Nothing Then
                            ' Arrival operations are set up once for the plan's type, VFR or IFR,
                            ' using the airport's matching setup-complete flag.
                            If (gATCFlightPlan.Type = FlightPlanType.VFR AndAlso Not Airport.AirportVFRArrivalOperationsSetupComplete) OrElse
                                (gATCFlightPlan.Type = FlightPlanType.IFR AndAlso Not Airport.AirportIFRArrivalOperationsSetupComplete) Then
                                Dim abort As Boolean = Airport.SetUpForArrival(gATCFlightPlan, True, False, instr, True, ExtractApproachType(speech))
                                ' When the global assignment flags are on, the STAR and approach
                                ' that SetUpForArrival assigned are copied into the plan before it
                                ' is validated.
                                If gATCFlightPlan.Type = FlightPlanType.IFR AndAlso gATCAssignsSTARs Then
                                    Trace.WriteLine("Supply a STAR since the aircraft is IFR.")
                                    gATCFlightPlan.ActiveSTARPlan = gATC.AssignedSTAR
                                End If
                                If gATCFlightPlan.Type = FlightPlanType.IFR AndAlso gATCAssignsApproaches Then
                                    Trace.WriteLine("Supply a STAR since the aircraft is IFR.")
                                    gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach
                                End If
                                gATCFlightPlan.Validate(False, 0, False)
                            End If
                        End If
                        'given assigned runway, likely any that exist have been set up for the runway intended
                        Select Case newDest.Value
                            Case "ILS"
                                SetUpILSApproach(msg, cMsg, asgndRwy, ff, True)
                            Case "VOR"
                                DoVorApproach(msg, cMsg, ff, True)
                            Case "NDB"
                                DoNdbApproach(msg, cMsg, ff, True)
                            Case "Visual"
                                DoVisualApproach(msg, cMsg, asgndRwy, ff, True, True)
                            Case "IFR", "VFR-ON-TOP"
                                DoCleared4StraightInApproach(msg, cMsg, asgndRwy, ff)
                            Case "VOR/DME"
                                DoVorDmeApproach(msg, cMsg, asgndRwy, ff)
                        End Select
                    End If
                End If
                If gATCFlightPlan IsNot Nothing Then
                    ' Copied on every path that reaches this point, even when no approach was
                    ' assigned.
                    gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach 'may be more than 1 approach to be sequenced 
                End If
            Catch ex As Exception
                ' Logged with the full exception text, and the method returns normally.
                Trace.WriteLine("DoCleared4Approach failed @ " & Now.ToString & " " & ex.ToString)
            End Try
        End If
        'returns cMsg and msg strings as is
    End Sub

End Class
