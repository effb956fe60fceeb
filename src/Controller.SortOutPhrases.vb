' Routes a recognized call to the handler routines that build the controller's readback. A call
' carrying both a ToAirport and a VFRFromto subject is dispatched once on the ToAirport value. Any
' other call has each of its subjects dispatched in turn. HandledCalls is shared across calls and
' records which request kinds have been served, so each kind is handled at most once while that
' list keeps its entries. Readback and Chime are passed by reference through to the handlers,
' which add to them.
Partial Public Class Controller
    Private Sub SortOutPhrases(ByRef Readback As String, ByVal sCall As SpeechInteraction, ByRef Chime As String)

        ' A call with no subjects leaves Readback and Chime untouched.
        If sCall.Subjects.Count > 0 Then ' If it has any subs, we shoud be able to deal with it

            Dim AirportSub As PhraseSubject = sCall.GetSubject(ToAirport)

            ' Both subjects must be present to take this branch. Otherwise every subject goes
            ' through the loop below.
            If AirportSub IsNot Nothing AndAlso sCall.GetSubject(VFRFromto) IsNot Nothing Then ' This requires a VFR handling

                ' Must check against already flagged calls and avoid reiteration

                If HandledCalls.Contains("ToAirport") Then Return

                ' The key is recorded before dispatch. A later call with both subjects returns at
                ' once, even when the value below matched no case.
                HandledCalls.Add("ToAirport")

                ' The trimmed value is compared with the request constants. A value matching none
                ' of them does nothing beyond recording the key.
                Select Case AirportSub.Value.Trim

                    Case VFR
                        ' A Simtype subject turns a VFR value into a SimtypeRequest instead of a
                        ' TaxiRequest.
                        If sCall.GetSubject(Simtype) IsNot Nothing Then
                            SimtypeRequest(Readback, sCall, Chime)
                        Else
                            TaxiRequest(Readback, sCall, Chime)
                        End If
                    Case Taxi ' Taxi request
                        VFRTaxiRequest(Readback, sCall, Chime)
                    Case TakeOff ' Request for takeoff
                        TakeOffClearance(Readback, sCall)
                    Case StartUp ' StartPushRequest
                        StartPushRequest(Readback, sCall, Chime)
                    Case ""
                        ' An empty value falls back on the flight plan type. It is skipped when an
                        ' Approach or Inbound subject is present or no flight plan exists.
                        If sCall.GetSubject(Approach) Is Nothing AndAlso sCall.GetSubject(Inbound) Is Nothing AndAlso gATCFlightPlan IsNot Nothing Then

                            Select Case gATCFlightPlan.Type
                                Case FlightPlanType.IFR
                                    TaxiRequest(Readback, sCall, Chime)
                                Case FlightPlanType.VFR
                                    VFRTaxiRequest(Readback, sCall, Chime)
                                Case Else
                                    ' A flight plan type other than IFR or VFR only appends this
                                    ' fixed text.
                                    Readback &= "Contact Tower on ........ for takeoff;"
                            End Select

                        End If

                End Select

            Else ' No subject has been handled yet, work through the subjects to find out what has been requested
                ' Subjects are handled in list order, so one call can trigger several handlers,
                ' each appending to the same Readback.
                For Each ASub As PhraseSubject In sCall.Subjects
                    ' Only the name is trimmed. Values are compared as they stand, so a value with
                    ' extra spaces will not match VFR, Cancel or Land.
                    Select Case ASub.Name.Trim
                        Case ToAirport
                            If ASub.Value = VFR Then
                                ' This path records the StartUp constant, not the "ToAirport" key
                                ' used by the branch above, so the two do not block each other.
                                If HandledCalls.Contains(StartUp) Then Continue For
                                HandledCalls.Add(StartUp)
                                StartPushRequest(Readback, sCall, Chime)
                            End If

                        Case Intentions
                        Case Overhead
                            If HandledCalls.Contains("Overhead") Then Continue For
                            HandledCalls.Add("Overhead")
                            ReportOverhead(Readback, sCall, Chime, False) ' False
                        Case Passing

                            ' Passing uses the key "LinedUp", while the LinedUp case uses
                            ' "LineUp". The two are tracked separately.
                            If HandledCalls.Contains("LinedUp") Then Continue For
                            ' When airborne, no key is added, so a later Passing call can still be
                            ' handled after the aircraft is on the ground.
                            If gAcft.OnGround Then
                                HandledCalls.Add("LinedUp")
                                LinedUpOnRunway(Readback, sCall, Chime)
                            End If

                        Case LinedUp
                            ' Proceed to holding point and wait for tkoff clearance

                            If HandledCalls.Contains("LineUp") Then Continue For
                            If gAcft.OnGround Then
                                ' A call that also carries a StartUp subject is left for another
                                ' path and does not record the key.
                                If sCall.GetSubject(StartUp) Is Nothing Then
                                    HandledCalls.Add("LineUp")
                                    LineUpTakeOffClearance(Readback, sCall, Chime)
                                End If
                            End If

                        Case "AtHoldpoint"
                            If HandledCalls.Contains("HoldPoint") Then Continue For
                            If gAcft.OnGround Then
                                HandledCalls.Add("HoldPoint")
                                HoldPointTakeOffClearance(Readback, sCall, Chime)
                            End If

                        Case Takeoff1
                            If HandledCalls.Contains("Takeoff") Then Continue For
                            HandledCalls.Add("Takeoff")
                            TakeOffClearance(Readback, sCall)
                        Case TakeOff2
                            If HandledCalls.Contains("Takeoff2") Then Continue For
                            HandledCalls.Add("Takeoff2")
                            TakeOffReport(Readback, sCall, Chime)
                        Case ClimbOut
                            If HandledCalls.Contains("ClimbOut") Then Continue For
                            ' The climb-out, circuit exit and final reports run only when the
                            ' aircraft is airborne.
                            If Not gAcft.OnGround Then
                                HandledCalls.Add("ClimbOut")
                                ClimbOutReport(Readback, sCall)
                            End If
                        Case JoinCircuit
                            If HandledCalls.Contains("JoinCircuit") Then Continue For
                            HandledCalls.Add("JoinCircuit")
                            JoinCircuitReport(Readback, sCall, False, Chime)
                        Case LocalCircuitsExit
                            If HandledCalls.Contains("LocalExit") Then Continue For
                            If Not gAcft.OnGround Then
                                HandledCalls.Add("LocalExit")
                                LocalCircuitExit(Readback, sCall, Chime)
                            End If
                        Case ExitCircuit
                            If HandledCalls.Contains("ExitCircuit") Then Continue For
                            If Not gAcft.OnGround Then
                                HandledCalls.Add("ExitCircuit")
                                ExitCircuitReport(Readback, sCall, False)
                            End If
                        Case Final
                            If HandledCalls.Contains("Final") Then Continue For
                            If Not gAcft.OnGround Then
                                HandledCalls.Add("Final")
                                FinalReport(Readback, sCall, False)
                            End If
                        Case Approach
                            ' A Cancel value is skipped before the duplicate check, so it never
                            ' uses up the "Approach" key.
                            If ASub.Value = Cancel Then Continue For
                            If HandledCalls.Contains("Approach") Then Continue For
                            If Not gAcft.OnGround Then
                                HandledCalls.Add("Approach")
                                ApproachRequest(Readback, sCall, Chime)
                            End If
                        Case Inbound
                            ' Only an Inbound subject whose value is Land leads to the popup
                            ' handling.
                            If ASub.Value <> Land Then Continue For
                            If HandledCalls.Contains("Popup") Then Continue For
                            ' ClearReadbacks runs before the key is recorded and before
                            ' InboundPopup builds its reply. The Position case follows the same
                            ' order.
                            ClearReadbacks()
                            HandledCalls.Add("Popup")
                            InboundPopup(Readback, sCall, Chime)

                        Case Position
                            If HandledCalls.Contains("Position") Then Continue For
                            ClearReadbacks()
                            HandledCalls.Add("Position")
                            PositionReport(Readback, sCall)
                    End Select
                Next

            End If

        End If

    End Sub

End Class
