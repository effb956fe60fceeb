' Handles tower and ground radio exchanges: runway crossing requests, holding-short reports,
' call-sign calls and check-ins. Each handler appends the controller's reply to SC and sets a
' "State ..." prompt in ResponseText, both passed by reference. TwrCrossRunway remembers the
' runway name in ATCValues when the aircraft is near it, and TwrHoldingShort later compares the
' report against that entry and removes it on a match. The call-sign handlers answer directly when
' the current controller acts as ground or tower; otherwise they hand off to ground or tower and
' store the assigned frequency.
Partial Public Class Controller
    ''' <summary>
    ''' Values carried between exchanges. TwrHoldingShort tests the runway key here directly, while
    ''' writes, reads and removals go through SetATCValue, GetATCValue and RemoveATCValue.
    ''' </summary>
    Private ATCValues As Dictionary(Of String, String)

    ''' <summary>
    ''' Chooses between a crossing clearance and hold short, based on traffic on or over the runway
    ''' and traffic on final.
    ''' </summary>
    Private Sub TwrCrossRunway(ByRef SC As String, _
                               ByVal si As SpeechInteraction, _
                               ByRef ResponseText As String)

        Trace.WriteLine("> TwrCrossRunway: " & Now.ToLongTimeString)

        Dim RwyName As PhraseSubject = si.GetSubject(NameOf(Runway))
        ' Without a runway name, it asks which runway and leaves all flight state untouched.
        If RwyName Is Nothing OrElse String.IsNullOrEmpty(RwyName.Value) Then
            SC = SC & ", cross what runway?"
            ResponseText = "State cross what runway"
            Exit Sub
        End If
        ' Falls back to the nearest land airport when no airport is set.
        Dim Arprt = If(Airport Is Nothing, gAcft.NearestLandAirport, Airport)
        ' Matches Runway.Name exactly against the spoken value; FirstOrDefault gives Nothing when
        ' nothing matches.
        Dim rwy = (From r In Arprt.Runways Where r.Name = RwyName.Value Select r).
            FirstOrDefault
        If rwy Is Nothing Then
            SC = SC & ", there is no such runway"
            ResponseText = "State cross what runway"
            Exit Sub
        End If

        ' Set before the proximity test, so the spoken name is stored even when no clearance
        ' follows.
        gATC.CrossRunwayName = rwy.SpokenName
        ' Only within 0.1 of the runway (in NearRunway's units) is any reply given; farther away,
        ' SC gets nothing added.
        If gAcft.NearRunway(rwy, 0.1) Then
            ' Remembered so that a later holding-short report can be checked against it.
            SetATCValue(NameOf(Runway), RwyName.Value)
            UpdateAITrafficOnRunway(rwy)
            ' Holds short if any aircraft on or over the runway is not itself crossing. An empty
            ' list, or one where every aircraft is crossing, moves on to the arrival check.
            If gAITrafficOnOrOverRunway.Count <> 0 AndAlso
                Not gAITrafficOnOrOverRunway.All(Function(ac) ac.IsCrossingRunway) Then
                ' Storing the runway and the prior state before entering WaitingToCrossRunway
                ' leaves both available while waiting.
                gATCFlt.State.RunwayToCross = rwy
                PrevFltState = gATCFlt.State.State
                gATCFlt.State.State = FlightState.WaitingToCrossRunway
                SC = SC & ", Hold short of the " & gATC.CrossRunwayName
                ResponseText = "State hold short of the " & gATC.CrossRunwayName
            Else
                UpdateAITrafficOnFinal(rwy)
                ' Only the first aircraft on final is checked. For example, a distance of 3 clears
                ' the crossing, while 1.5 gives hold short.
                If gAITrafficOnFinal.Count = 0 OrElse
                    gAITrafficOnFinal.First.DistanceTo(rwy.Position) > 2 Then

                    SC = SC & ", cross the " & gATC.CrossRunwayName
                    ResponseText = "State cross the " & gATC.CrossRunwayName
                    ' Nothing marks the clearance as a pending crossing.
                    gATCFlt.State.RunwayToCross = Nothing
                Else
                    gATCFlt.State.RunwayToCross = rwy
                    PrevFltState = gATCFlt.State.State
                    gATCFlt.State.State = FlightState.WaitingToCrossRunway
                    SC = SC & ", Hold short of the " & gATC.CrossRunwayName
                    ResponseText = "State hold short of the " & gATC.CrossRunwayName
                End If
            End If
        End If
        ' Runs whether or not a clearance was given. It compares by reference with the next hold
        ' point's runway.
        If gAcft.NextHoldPoint IsNot Nothing AndAlso
            rwy Is gAcft.NextHoldPoint.Runway Then

            gAcft.RemoveNextHoldPoint()
        End If

    End Sub

    ''' <summary>
    ''' Acts only when TwrCrossRunway has left a runway in ATCValues; otherwise the report gets no
    ''' reply.
    ''' </summary>
    Private Sub TwrHoldingShort(ByRef SC As String, _
                                ByVal si As SpeechInteraction, _
                                ByRef ResponseText As String)

        Trace.WriteLine("> TwrHoldingShort: " & Now.ToLongTimeString)

        Dim RwyName As PhraseSubject = si.GetSubject(NameOf(Runway))
        If RwyName Is Nothing OrElse String.IsNullOrEmpty(RwyName.Value) Then
            Exit Sub
        End If

        Dim Arprt = If(Airport Is Nothing, gAcft.NearestLandAirport, Airport)

        If ATCValues.ContainsKey(NameOf(Runway)) Then
            Dim SpokenRwyName = GetATCValue(NameOf(Runway))
            If Not String.IsNullOrEmpty(SpokenRwyName) Then
                ' Both names are normalised with SpokenRunwayToRunwayName. On a mismatch, the
                ' pilot is told to hold short of the remembered runway, and the entry is kept.
                If SpokenRunwayToRunwayName(SpokenRwyName, False) <> SpokenRunwayToRunwayName(RwyName.Value, False) Then
                    SC = SC & ", hold short runway " & SpokenRwyName
                    ResponseText = "State hold short of runway " & SpokenRwyName
                    Exit Sub
                Else
                    ' A match consumes the entry, so a repeated report adds nothing.
                    RemoveATCValue(NameOf(Runway))
                End If
                ' Only tower-type controllers continue to the handoff.
                If {ATCControllerType.Tower, ATCControllerType.Info_Twr,
                    ATCControllerType.Twr_FSS, ATCControllerType.Twr_Uni}.
                        Contains(ATC.Type.Value) Then
                    ' Sends the pilot to departure when there is no next hold point, the airport
                    ' has no ground controllers, the aircraft is within 0.03 of the last hold
                    ' point, or it is near the end of the assigned runway.
                    If gAcft.NextHoldPoint Is Nothing OrElse
                         Arprt.GroundControllers.Count = 0 OrElse
                         gAcft.DistanceToLastHoldPoint < 0.03 OrElse
                         gAcft.NearRunwayEnd(gATC.AssignedRunway) Then

                        SC = SC & ", if ready check in with departure controller"
                        ' Appends to ResponseText rather than replacing it, unlike the other
                        ' replies.
                        ResponseText = ResponseText & "State if ready check in with departure controller"
                        Exit Sub
                    End If
                    ' Takes the first ground controller listed for the airport.
                    Dim grnd = Arprt.GroundControllers(0)
                    If grnd IsNot Nothing Then

                        gATC.AssignedATCController = grnd
                        SC = SC & ", Contact ground on " & gATC.SpokenAssignedFreq &
                            " when ready"
                        ResponseText = "State contact ground on " & gATC.SpokenAssignedFreq &
                            " when ready"
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub TwrCallSign(ByRef SC As String, _
                            ByVal si As SpeechInteraction, _
                            ByRef ResponseText As String)

        Dim NowTime = Now
        Trace.WriteLine("> TwrCallSign: " & NowTime.ToLongTimeString)

        ' Answers directly for ground or tower, or for info and FSS stations when their global
        ' acts-as-tower flags are set.
        If ATC.IsGround OrElse
            ATC.IsTower OrElse
            (gInfoActsAsTower AndAlso ATC.IsInfo) OrElse
            (gFSSActsAsTower AndAlso ATC.IsFSS) Then

            Dim CallSign As PhraseSubject = si.GetSubject(NameOf(CallSign))
            Dim IFR As PhraseSubject = si.GetSubject(NameOf(IFR_VFR))
            ' A recognised call sign gets "go ahead"; without one, the pilot is asked to repeat
            ' it.
            If CallSign IsNot Nothing Then
                SC = SC & " go ahead"
            Else
                SC = SC & " say again call sign"
            End If
            If IFR IsNot Nothing Then
                If Not String.IsNullOrEmpty(IFR.Value) Then
                    SC = SC & " " & IFR.Value
                End If
            End If
            ' Strips as many leading characters as the call sign has. This assumes SC begins with
            ' the call sign: "ABC123 go ahead" minus 6 characters gives "State  go ahead". SC must
            ' be at least that long.
            ResponseText = "State " & SC.Remove(0, si.CallSign.Length)
            Exit Sub
        End If
        'if here then error 
        If Airport IsNot Nothing Then
            ' Tries ground first, then tower, and saves the assigned frequency under the Frequency
            ' key.
            If gATC.AssignGroundController(Airport) Then

                SC = SC & ", contact ground on " & gATC.SpokenAssignedFreq & " for further instructions" &
                    VFRContactAtSuffix(False)
                ResponseText = "State contact ground on " & gATC.SpokenAssignedFreq
                SetATCValue(NameOf(Frequency), CStr(gATC.AssignedFreq))
            ElseIf gATC.AssignTowerController(Airport) Then

                SC = SC & ", contact tower on " & gATC.SpokenAssignedFreq & " for further instructions" &
                    VFRContactAtSuffix(False)
                ResponseText = "State contact tower on " & gATC.SpokenAssignedFreq
                SetATCValue(NameOf(Frequency), CStr(gATC.AssignedFreq))
            Else
                SC = SC & ", say again?"
            End If
        Else
            SC = SC & ", say again?"
        End If

    End Sub

    ''' <summary>
    ''' Mirrors TwrCallSign but always acknowledges with "roger", and its handoffs say "to check
    ''' in".
    ''' </summary>
    Private Sub TwrCallSignIn(ByRef SC As String, _
                              ByVal si As SpeechInteraction, _
                              ByRef ResponseText As String)

        Dim NowTime = Now
        Trace.WriteLine("> TwrCallSignIn: " & NowTime.ToLongTimeString)

        If ATC.IsGround OrElse
           ATC.IsTower OrElse
           (gInfoActsAsTower AndAlso ATC.IsInfo) OrElse
           (gFSSActsAsTower AndAlso ATC.IsFSS) Then

            Dim IFR As PhraseSubject = si.GetSubject(NameOf(IFR_VFR))
            SC = SC & " roger"
            If IFR IsNot Nothing Then
                If Not String.IsNullOrEmpty(IFR.Value) Then
                    SC = SC & " " & IFR.Value
                End If
            End If
            ' Same call-sign-length trim as in TwrCallSign, with the same requirement on SC.
            ResponseText = "State " & SC.Remove(0, si.CallSign.Length)
            Exit Sub
        End If
        'if here then error 
        If Airport IsNot Nothing Then
            If gATC.AssignGroundController(Airport) Then

                SC = SC & ", contact ground on " & gATC.SpokenAssignedFreq & " to check in" &
                    VFRContactAtSuffix(False)
                ResponseText = "State contact ground on " & gATC.SpokenAssignedFreq
                SetATCValue(NameOf(Frequency), CStr(gATC.AssignedFreq))
            ElseIf gATC.AssignTowerController(Airport) Then

                SC = SC & ", contact tower on " & gATC.SpokenAssignedFreq & " to check in" &
                    VFRContactAtSuffix(False)
                ResponseText = "State contact tower on " & gATC.SpokenAssignedFreq
                SetATCValue(NameOf(Frequency), CStr(gATC.AssignedFreq))
            Else
                SC = SC & ", say again?"
            End If
        Else
            SC = SC & ", say again?"
        End If

    End Sub

    ''' <summary>
    ''' Drops the call-sign, check-in, runway-crossing, holding-short and ready-for-departure
    ''' entries from the flight state's long-handled triggers. The crossing entry is keyed by a
    ''' literal phrase; the others use NameOf.
    ''' </summary>
    Private Sub RemoveGroundTowerSpeechTriggers()

        gATCFlt.State.LongHandledTriggers.Remove(NameOf(CallSign))
        gATCFlt.State.LongHandledTriggers.Remove(NameOf(CallSignIn))
        Const LocStr019 As String = "Crossing Runway"
        Dim x = gATCFlt.State.LongHandledTriggers.Remove(LocStr019)
        gATCFlt.State.LongHandledTriggers.Remove(NameOf(HoldingShort))
        Dim B4 = gATCFlt.State.LongHandledTriggers.Remove(NameOf(ReadyForDeparture))

    End Sub
End Class
