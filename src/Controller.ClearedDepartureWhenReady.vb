' Answers a departure call from the aircraft. It settles which runway applies (the spoken one or
' the assigned one), makes sure an ATC flight plan exists and registers long-handled triggers. It
' then branches on where the aircraft is: on the runway, near the takeoff position, elsewhere on
' its taxi route, or away from the runway. Each branch leads to a tower handoff, a sequence
' number, a hold-short, a crossing, a go-ahead or a ground taxi reply. Every reply is built
' through two ByRef strings: msg is always appended to, while ocResponse is sometimes appended to
' and sometimes replaced.
Imports P2A2021.SpeechInteractionType
Imports System.Math
Imports P2A2021.FlightState
Imports P2A2021.TaxiPathType
Imports P2A2021.VDGSType
Partial Public Class Controller

    ''' <summary>
    ''' Receives the SpeechInteraction whenever the reply leaves the aircraft waiting, either with a
    ''' departure sequence number above one or with a hold-short instruction.
    ''' </summary>
    Private pSI As SpeechInteraction

    Private Sub ATCClearedForDepartureWhenReady(ByRef msg As String, ByVal si As SpeechInteraction, ByRef ocResponse As String)
        Dim apt As Airport = Airport
        ' Without a current controller airport, the departure airport of the ATC flight plan is
        ' used instead.
        If apt Is Nothing Then apt = gATCFlightPlan.DepartureAirport
        ' AtATCTower returns True only after a handoff to a tower has been spoken, so the body
        ' runs when the controller already is a tower or when no tower could be assigned.
        If Not AtATCTower(apt, msg, ocResponse) Then
            Trace.WriteLine(NameOf(ATCClearedForDepartureWhenReady) & "() trigger")
            Dim sRwy As String = ""
            Dim rwy As Runway = Nothing
            Dim value As String = si.GetSubjectValue(NameOf(SIPhraseSubjectName.runway))
            If Not String.IsNullOrEmpty(value) AndAlso Not apt Is Nothing Then
                sRwy = SpokenRunwayToRunwayName(value, True)
                rwy = apt.GetRunway(sRwy)
            End If
            ' If no spoken runway resolved, the assigned runway is used, and the airport is first
            ' asked to set up the departure when nothing is assigned yet.
            If rwy Is Nothing Then
                If gATC.AssignedRunway Is Nothing Then
                    apt.SetUpForDeparture(gATCFlightPlan, "", False)
                End If
                rwy = gATC.AssignedRunway
            ElseIf gForcePilotRunwaySelect Then
                gATC.AssignedRunway = rwy
            End If
            ' Fills an empty assignment with the chosen runway, or overrides the assignment when
            ' pilot runway selection is forced; rwy may still be Nothing here.
            If gATC.AssignedRunway Is Nothing OrElse gForcePilotRunwaySelect Then
                gATC.AssignedRunway = rwy
            End If
            ' Without a flight plan, a VFR plan is made by cloning the GPS plan, or else an empty
            ' plan is created that departs from and returns to the current airport.
            If gATCFlightPlan Is Nothing Then
                If Not gGPSFlightPlan Is Nothing Then
                    gATCFlightPlan = gGPSFlightPlan.Clone(True)
                    gATCFlightPlan.Type = FlightPlanType.VFR
                Else
                    gATCFlightPlan = New FltPlan
                    gATCFlightPlan.Type = FlightPlanType.VFR
                    gATCFlightPlan.DepartureAirport = Airport
                    gATCFlightPlan.DestinationAirport = Airport
                End If
            End If
            ' When the spoken runway differs from the assignment, the assignment changes only
            ' under forced pilot selection and only if there is no SID or the SID belongs to the
            ' spoken runway; otherwise the pilot is asked to read back the assigned runway.
            If Not rwy Is Nothing AndAlso Not gATC.AssignedRunway Is Nothing Then
                If rwy.RwyName <> gATC.AssignedRunway.RwyName Then
                    If gForcePilotRunwaySelect AndAlso
                        (gATC.AssignedSID Is Nothing OrElse gATC.AssignedSID.RunwayName = rwy.Name) Then
                        gATC.AssignedRunway = rwy
                    Else
                        msg &= $", read back assigned RUNWAY {gATC.SpokenAssignedRunway}"
                    End If
                End If
            End If
            ' The restriction trigger is kept while the last altitude-constrained SID waypoint is
            ' at or after the next waypoint in the route. For example, with the constraint at
            ' index 5 and the next waypoint at index 3, 5 >= 3, so the trigger is added. If the
            ' next waypoint is not in the route, IndexOf gives -1, so the trigger is always added.
            If Not gIgnoreSIDAltitudeRestrictions AndAlso
                        Not gATC.AssignedSID Is Nothing AndAlso
                        gATC.AssignedSID.AtBelowOrBetweenAltitudeConstrainedWaypoints.Count > 0 AndAlso
                        gATCFlightPlan.Route.IndexOf(gATC.AssignedSID.AtBelowOrBetweenAltitudeConstrainedWaypoints.Last) >=
                                    gATCFlightPlan.Route.IndexOf(gATCFlt.NextWaypoint) Then
                gATCFlt.State.LongHandledTriggers.Add(NameOf(ATCClearedForwithInTheRestrictions))
            ElseIf gATCFlt.State.LongHandledTriggers.Count > 0 Then
                gATCFlt.State.LongHandledTriggers.RemoveAll(Function(t) t = NameOf(ATCClearedForwithInTheRestrictions))
            End If
            CheckAcftForATCClearedForDeparture()
            gATCFlt.State.LongHandledTriggers.Add(NameOf(ATCClearedForDepartureWhenReadBack))
            Dim Traffic As List(Of simAIAcft) = GetOnRunwayTraffic(gATC.AssignedRunway)
            ' Aircraft already on the assigned runway: the reply depends on whether a tower exists
            ' and whether other traffic is on the runway.
            If gAcft.OnRunway(gATC.AssignedRunway) Then
                If AtATCTower(apt, msg, ocResponse) Then Exit Sub
                ' With no tower at the airport, the handoff tries departure, then approach, then
                ' center, and a frequency change is spoken only when the new frequency differs
                ' from the current controller's.
                If apt.TowerControllers.Count = 0 Then
                    If Not gATC.AssignDepartureController(apt) Then
                        If Not gATC.AssignApproachController(apt) Then
                            gATC.AssignCenterController(apt)
                        End If
                    End If
                    If gATC.AssignedATCController.Freq <> ATC.Freq Then
                        msg &= $"; change your frequency to {gATC.AssignedATCController.Name} on {gATC.SpokenAssignedFreq} for departure instructions"
                        ocResponse &= $"; change frequency to {gATC.AssignedATCController.Name} on {gATC.SpokenAssignedFreq} for departure instructions"
                    End If
                ElseIf Traffic.Count = 0 Then
                    GoAheadForDepartureFromRunway(msg, si, ocResponse, False)
                Else
                    IdentifyNextAircraftToDepart(msg, si, ocResponse)
                End If
            Else
                Dim HasCallsign As Boolean = si.GetSubject(NameOf(SIPhraseSubjectName.callsign)) IsNot Nothing
                ' The aircraft counts as at the end of its taxi route when it is near the last
                ' taxi point, has no route or an empty one, or its route ends on something other
                ' than a taxiway path.
                If gAcft.NearLastTaxiPoint OrElse
                            gAcft.TaxiRoute Is Nothing OrElse
                            gAcft.TaxiRoute.Paths.Count = 0 OrElse
                            Not gAcft.TaxiRoute.Paths.Last.Type = TaxiPathType.Taxi Then
                    If gAcft.NearTakeoffPosition(gATC.AssignedRunway) Then
                        If AtATCTower(apt, msg, ocResponse) Then Exit Sub
                        ' A number above one means AI traffic is queued ahead of the aircraft, so
                        ' the reply is only its place in line. The flight state becomes
                        ' AtDepartureRunway and the interaction is kept in pSI.
                        Dim NbrOnRunway As Integer = GetDepartureSequenceNumber(GetNearRunwayTraffic(gATC.AssignedRunway))
                        If NbrOnRunway > 1 Then
                            msg &= $", number {NbrOnRunway} for departure"
                            ocResponse = $", number {NbrOnRunway} for departure"
                            gATCFlt.State.State = FlightState.AtDepartureRunway
                            pSI = si
                            Exit Sub
                        End If
                        ' Clear final and clear runway give the go-ahead. A free line-up position
                        ' leads to identifying the next aircraft to depart. Otherwise the aircraft
                        ' is told it is number one and to hold short.
                        If gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then
                            If gATCFlt.State.IsRunwayClear(gATC.AssignedRunway, False) Then
                                GoAheadForDepartureFromRunway(msg, si, ocResponse, False)
                            ElseIf gATCFlt.State.IsLineUpPositionClear(gATC.AssignedRunway) Then
                                IdentifyNextAircraftToDepart(msg, si, ocResponse)
                            Else
                                ATCIsNumberOneForDeparture(msg, si, ocResponse)
                            End If
                        Else
                            ResetToTaxiingToClearTakeoffAfterLineUpAndWait(msg, si, ocResponse)
                        End If
                    ElseIf gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then
                        If gATCFlt.State.IsRunwayClear(gATC.AssignedRunway, False) Then
                            ATCLinedUpAndWaitingForDeparture(msg, si, ocResponse)
                        Else
                            UpdateAITrafficOnRunway(gATC.AssignedRunway)
                            ' "Number one for takeoff" is spoken only when no AI aircraft is on or
                            ' over the runway, or all of them hold short of it; otherwise nothing
                            ' is added to the reply.
                            If gAITrafficOnOrOverRunway.Count = 0 OrElse gAITrafficOnOrOverRunway.All(Function(a) a.IsHoldingShort(gATC.AssignedRunway.Name)) Then
                                ATCIsNumberOneForTakeoff(msg, si, ocResponse)
                            End If
                        End If
                    Else
                        ResetToTaxiingToClearTakeoffAfterLineUpAndWait(msg, si, ocResponse)
                    End If
                ElseIf HasCallsign Then
                    If gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then
                        If gATCFlt.State.IsRunwayClear(gATC.AssignedRunway, False) Then
                            GoAheadForDepartureFromRunway(msg, si, ocResponse, False)
                        Else
                            ATCIsNumberOneForDeparture(msg, si, ocResponse)
                        End If
                    Else
                        ATCIsNumberOneForDeparture(msg, si, ocResponse)
                    End If
                ElseIf TaxiRouteCrossesRunway(rwy) AndAlso si.FullText.ToLower.Contains("cross") Then
                    If gATCFlt.State.IsRunwayClear(rwy, False) Then
                        ATCClearedToCrossRunway(rwy, msg, si, ocResponse)
                    Else
                        ATCHoldShortOfRunway(rwy, msg, si, ocResponse)
                    End If
                ElseIf Not gAcft.NearRunway(gATC.AssignedRunway, 0.1) Then
                    ATCRequestsExitTaxiClearance(msg, si, ocResponse)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the HOLD_SHORT handled-call entry and drops the next hold point if it belongs to this
    ''' runway, comparing names without the "RW" prefix, so "RW27L" becomes "27L". It then names the
    ''' route path that follows the runway path. For example, paths [Taxi A, Runway 27L, Taxi B]
    ''' give idx 1 and the reply "via taxiway B". The reply is only produced when a taxi route
    ''' exists.
    ''' </summary>
    Private Sub ATCClearedToCrossRunway(ByVal rwy As Runway,
                                        ByRef msg As String,
                                        ByVal si As SpeechInteraction,
                                        ByRef ocResponse As String)
        HandledCalls.Remove("HOLD_SHORT")
        If gAcft.ComingHoldPoints.Count > 0 AndAlso
                gAcft.ComingHoldPoints.First.RunwayName = rwy.Name.Replace("RW", "") Then
            gAcft.ComingHoldPoints.RemoveAt(0)
        End If
        Dim nextPath As String = ""
        If gAcft.TaxiRoute IsNot Nothing Then
            Dim idx As Integer = gAcft.TaxiRoute.Paths.FindIndex(Function(p) p.RwyName = rwy.RwyName)
            If idx > -1 AndAlso idx < gAcft.TaxiRoute.Paths.Count - 1 Then
                Dim path As TaxiPath = gAcft.TaxiRoute.Paths(idx + 1)
                If path.Type = TaxiPathType.Taxi Then
                    nextPath = "taxiway " & path.Name
                ElseIf path.Type = TaxiPathType.Runway Then
                    ' Runway path names are kept without the "RW" prefix, so the prefix is added
                    ' back for the airport lookup.
                    Dim nextRwy As Runway = rwy.Airport.GetRunway("RW" & path.RwyName)
                    If nextRwy IsNot Nothing Then
                        nextPath = "runway " & nextRwy.SpokenName
                    Else
                        nextPath = path.Name
                    End If
                Else
                    nextPath = path.Name
                End If
            End If
            msg &= ", cross runway " & rwy.SpokenName & " via " & nextPath
            ocResponse = "cross runway " & rwy.SpokenName & " via " & nextPath
        End If
    End Sub

    ''' <summary>
    ''' True when any path of the current taxi route lies on the same runway.
    ''' </summary>
    Private Function TaxiRouteCrossesRunway(ByVal rwy As Runway) As Boolean
        If gAcft.TaxiRoute IsNot Nothing AndAlso
                gAcft.TaxiRoute.Paths.Any(Function(p) p.RwyName = rwy.RwyName) Then
            Return True
        End If
        Return False
    End Function

    Private Function ATCRequestsExitTaxiClearance(ByRef msg As String,
                                                  ByVal si As SpeechInteraction,
                                                  ByRef ocResponse As String) As Boolean
        Dim r As Boolean
        ' When the current controller type cannot give ground instructions, the aircraft is handed
        ' to a ground controller and True is returned. Otherwise a new request interaction is
        ' built, with an empty altitude subject and the assigned runway as its runway subject, and
        ' passed to the ground clearance routine, which returns False.
        If Not {ATCControllerType.Ground, ATCControllerType.Gnd_Twr, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Clr_Gnd, ATCControllerType.Operations}.Contains(ATC.Type.Value) Then
            If gATC.AssignGroundController(Airport) Then
                msg &= ", contact ground on " & gATC.SpokenAssignedFreq & " for taxi"
                ocResponse = "contact ground on " & gATC.SpokenAssignedFreq & " for taxi"
                SayAircraftSignOfAndSetListeningPause(NameOf(SubjectAltitude), gATC.AssignedFreq)
                r = True
            End If
        Else
            Dim newsi As New SpeechInteraction With {.CallSign = si.CallSign}
            newsi.InteractionTypes.Add(SpeechInteractionType.Request)
            newsi.Subjects.Add(New PhraseSubject With {.Name = NameOf(SubjectAltitude), .Value = ""})
            newsi.Subjects.Add(New PhraseSubject With {.Name = NameOf(SIPhraseSubjectName.runway), .Value = gATC.SpokenAssignedRunway})
            ATCGroundControlClearsToMoveAcftTo(msg, newsi, ocResponse)
            r = False
        End If
        Return r
    End Function

    ''' <summary>
    ''' Returns True only when the current controller is not a tower and a tower controller was
    ''' assigned. It then appends the contact-tower phrase and starts a listening pause on the new
    ''' frequency. The HOLD_SHORT entry is cleared whenever the controller is not a tower, even if
    ''' the handoff fails.
    ''' </summary>
    Private Function AtATCTower(ByVal apt As Airport,
                                ByRef msg As String,
                                ByRef ocResponse As String) As Boolean
        Dim r As Boolean
        If Not ControllerIsTower() Then
            HandledCalls.Remove("HOLD_SHORT")
            If gATC.AssignTowerController(apt) Then
                msg &= ", contact tower on " & gATC.SpokenAssignedFreq
                ocResponse = "contact tower on " & gATC.SpokenAssignedFreq
                SayAircraftSignOfAndSetListeningPause(NameOf(SubjectAltitude), gATC.AssignedFreq)
                r = True
            Else
                r = False
            End If
        Else
            r = False
        End If
        Return r
    End Function

    ''' <summary>
    ''' Counts AI aircraft holding short of the assigned runway. With none the result is 1.
    ''' Otherwise it is the count plus one, plus one more if the line-up position is occupied. For
    ''' example, 2 holding short with the line-up position occupied gives 2 + 1 + 1 = 4, so the
    ''' reply is "number 4 for departure".
    ''' </summary>
    Private Function GetDepartureSequenceNumber(ByVal traffic As List(Of simAIAcft)) As Integer
        Dim r As Integer
        Dim n As Integer = (From a In traffic Where a.IsHoldingShort(gATC.AssignedRunway.Name) Select a).Count
        If n > 0 Then
            n += 1
            If Not gATCFlt.State.IsLineUpPositionClear(gATC.AssignedRunway) Then
                n += 1
            End If
            r = n
        Else
            r = 1
        End If
        Return r
    End Function

    ''' <summary>
    ''' Appends the hold-short phrase to msg but replaces ocResponse, and keeps the interaction in
    ''' pSI.
    ''' </summary>
    Private Sub ATCHoldShortOfRunway(ByVal rwy As Runway,
                                     ByRef msg As String,
                                     ByVal si As SpeechInteraction,
                                     ByRef ocResponse As String)
        msg &= ", hold short of runway " & rwy.SpokenName
        ocResponse = "hold short of runway " & rwy.SpokenName
        pSI = si
    End Sub

    ''' <summary>
    ''' Sets the flight state before the hold-short reply for the assigned runway is built.
    ''' </summary>
    Private Sub ATCIsNumberOneForDeparture(ByRef msg As String,
            ByVal si As SpeechInteraction,
            ByRef ocResponse As String)
        gATCFlt.State.State = FlightState.NumberOneForDeparture
        ATCHoldShortOfRunway(gATC.AssignedRunway, msg, si, ocResponse)
    End Sub

End Class
