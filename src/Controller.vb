' RespondToPilot takes one recognised pilot transmission and decides how the controller answers.
' It first settles which controller is answering. That is the active COM controller when none is
' bound yet, or the assigned controller once the radio is tuned to it. With no controller or no
' simulator connection, it plays an apology and returns. It then screens the call with a
' ground-location check, controller-type shortcuts, callsign validation and subject recognition,
' falling back to "say again" replies. Calls that pass are routed by interaction type to cRequest,
' cReadback, cReport or cInformation, shaped by _PendingReadbacks and the global controller-change
' flags.
Imports GMap.NET
Imports System.Threading.Thread
Imports System.Speech
Imports System.Speech.Synthesis
Imports System.IO

Partial Public Class Controller

    ''' <summary>
    ''' Subjects still waiting for a read-back; a call without an interaction type counts as a
    ''' read-back while it holds entries.
    ''' </summary>
    Private _PendingReadbacks As New Dictionary(Of String, String)

    ''' <summary>
    ''' Most rejections play a canned phrase and return. The full dispatch path ends in Speak, while
    ''' the unfinished controller-change path replays the last transmission through SayPhrase
    ''' instead.
    ''' </summary>
    Public Sub RespondToPilot(SI As SpeechInteraction)
        ' With no controller bound, the active COM controller is adopted and the synthesizer is
        ' initialised for it. Without either, the call is dropped.
        If Me.ATC Is Nothing Then
            If gRadioStack.ActiveComController IsNot Nothing Then
                Me.ATC = gRadioStack.ActiveComController
                InitSpeechSynth()
            Else
                ' Both the alert sound and the "not connected" apology are skipped when the alert
                ' file is missing, so the call then ends silently.
                If File.Exists(gSoundDirectory & "\phrases\noresponses\" & gAlertMsgFileName) Then
                    PlaySystemSound(gSoundDirectory & "\phrases\noresponses\" & gAlertMsgFileName, 1D)
                    PlayATCPhrase("I'm sorry, but JFLTower is not connected.", True, False, "", Nothing)
                End If
                Exit Sub
            End If
        ElseIf gATC.AssignedATCController IsNot Nothing Then
            If gRadioStack.ActiveComController IsNot Nothing Then
                If Me.ATC.FreqFull <> gATC.AssignedATCController.FreqFull Then
                    If gRadioStack.ActiveComFrequency = gATC.AssignedATCController.FreqFull Then
                        Me.ATC = gATC.AssignedATCController
                        InitSpeechSynth()
                    End If
                End If
            End If
        End If
        ' Unlike the controller check, the simulator apology is spoken even when the alert file is
        ' missing; only the alert sound depends on it.
        If gSim Is Nothing Then
            If File.Exists(gSoundDirectory & "\phrases\noresponses\" & gAlertMsgFileName) Then
                PlaySystemSound(gSoundDirectory & "\phrases\noresponses\" & gAlertMsgFileName, 1D)
            End If
            PlayATCPhrase("I'm sorry, but I am not connected to the flight simulator.", True, False, "", Nothing)
            Exit Sub
        Else

            ' A Nothing interaction produces no reply at all.
            If SI IsNot Nothing Then
                Dim phrase, irid As String
                If Me.ATC.Type = ATCControllerType.Unicom Then
                Else
                    ' A transmission that is only the callsign is not answered; anything more is
                    ' published to the listener first. For example, FullText "N123AB." with
                    ' CallSign "N123AB" becomes "N123AB" after the period is removed, matches, and
                    ' is skipped.
                    If String.IsNullOrEmpty(SI.CallSign) OrElse SI.FullText.Replace(".", "").Trim <> SI.CallSign.Trim Then
                        gATCListener.PublishPhrase(SI.FullText, "", True)
                        ' phrase starts as the addressee prefix, using the controller's spoken
                        ' user callsign when none was heard. irid starts as "-", which the final
                        ' checks strip before testing it.
                        phrase = IIf(SI.CallSign Is Nothing, Me.ATC.PreferredSpokenUserCallSign, SI.CallSign) & ", "
                        irid = "-"

                        ' Calls with neither subjects nor interaction types get no answer.
                        If SI.Subjects.Count <> 0 OrElse SI.InteractionTypes.Count <> 0 Then

                            '==========================Check Location of Aircraft===============================
                            '---------------Check for the proper airport---------------
                            Dim ap As Airport
                            ' On the ground, a non-center controller rejects the call as too close
                            ' when its airport differs from the nearest airport and is neither the
                            ' departure nor the destination of the filed plan. A call naming a
                            ' service, or the lack of a flight plan, prevents the rejection.
                            If gAcft.OnGround Then
                                ap = gAcft.NearestLandAirport
                                If Me.ATC.Airport IsNot Nothing Then
                                    If ap.ICAO_Code <> Me.ATC.Airport.ICAO_Code Then
                                        If Not Me.ATC.Name.ToLower.Contains("center") Then
                                            If SI.GetSubject("service") Is Nothing Then
                                                If gATCFlightPlan IsNot Nothing Then
                                                    If Me.ATC.Airport.ICAO_Code <> gATCFlightPlan.DepartureAirportICAOCode Then
                                                        If Me.ATC.Airport.ICAO_Code <> gATCFlightPlan.DestinationAirportICAOCode Then
                                                            phrase = "It looks like you are at the airport or a nearby runway. You're really too close to my facility. Try contacting the facility with tower in the name closest to you. You are flying above " & Me.ATC.SpokenName & " on " & Me.ATC.SpokenFrequency & "."
                                                            PlayATCPhrase(phrase, True, True, "You are too close to this facility.", Nothing)
                                                            Exit Sub
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            '==========================End Check Location of Aircraft===============================

                            If {ATCControllerType.CTAF}.Contains(Me.ATC.Type.Value) Then
                            ElseIf {ATCControllerType.UNICOM, ATCControllerType.MULTICOM}.Contains(Me.ATC.Type.Value) AndAlso SI.FullText.ToLower.Contains("you're no factor") Then

                            Else
                                ' For UNICOM or MULTICOM, and for info or FSS stations not acting
                                ' as tower, a maxAlt value of 4 ends the call. When a no_comm
                                ' value is also present, the flight state is first set to
                                ' DepartureVFR.
                                If {ATCControllerType.UNICOM, ATCControllerType.MULTICOM}.Contains(Me.ATC.Type.Value) OrElse (Not gInfoActsAsTower AndAlso Me.ATC.IsInfo) OrElse (Not gFSSActsAsTower AndAlso Me.ATC.IsFSS) Then
                                    Dim alt As String = SI.GetSubjectValue("maxAlt")
                                    If alt IsNot Nothing Then
                                        If alt = 4 Then
                                            Dim ianother = SI.GetSubjectValue("no_comm")
                                            If String.IsNullOrEmpty(ianother) Then
                                                Exit Sub
                                            End If
                                            gATCFlt.State.State = FlightState.DepartureVFR
                                            Exit Sub
                                        End If
                                    End If
                                End If

                                ' A call with no recognised interaction type is treated as a
                                ' readback when _PendingReadbacks holds entries.
                                ' Otherwise a valid callsign gets one of the fixed replies and an
                                ' empty callsign gets the "no one here" reply. A non-empty but
                                ' invalid callsign falls through with no type and is dropped by
                                ' the later check that needs both lists to be non-empty.
                                If SI.InteractionTypes.Count = 0 Then
                                    ' Pending readbacks turn an untyped call into a Readback, so
                                    ' it passes the later checks and reaches cReadback.
                                    If _PendingReadbacks.Count > 0 Then
                                        SI.InteractionTypes.Add(SpeechInteractionType.Readback)
                                    ElseIf Not String.IsNullOrEmpty(SI.CallSign) Then
                                        ' With a valid callsign but no type, a no_comm or service
                                        ' subject ends the call silently and flight_level gets the
                                        ' altimeter reply. Anything else gets "Say again".
                                        If gATCFlt.CallSignIsValid(SI.CallSign) Then
                                            If SI.GetSubject("no_comm") IsNot Nothing Then
                                                Exit Sub
                                            ElseIf SI.GetSubject("flight_level") IsNot Nothing Then
                                                PlayATCPhrase(phrase & " This is " & Me.ATC.SpokenName &
                                                ". Current altimeter is ", True, True, "Say again.", Nothing)
                                                Exit Sub
                                            ElseIf SI.GetSubject("service") IsNot Nothing Then
                                                Exit Sub
                                            Else
                                                PlayATCPhrase(phrase & " Say again.", True, True, "I didn't get that.", Nothing)
                                                Exit Sub
                                            End If
                                        End If
                                    Else
                                        ' This reply addresses the caller as Center whatever the
                                        ' controller type is.
                                        PlayATCPhrase("Center, this is " & Me.ATC.SpokenName &
                                                        ". I didn't get that. Say again.", True, True, "There is no one here", Nothing)
                                        Exit Sub
                                    End If
                                End If

                                ' Calls with only non-Information types must carry a callsign that
                                ' is valid once upper-cased. Calls containing Information skip
                                ' this check, which lets them arrive without a callsign.
                                If Not SI.InteractionTypes.Contains(SpeechInteractionType.Information) AndAlso SI.InteractionTypes.Any(Function(x) x <> SpeechInteractionType.Information) Then
                                    If String.IsNullOrEmpty(SI.CallSign) OrElse Not gATCFlt.CallSignIsValid(SI.CallSign.ToUpper) Then
                                        If SI.GetSubject("service") IsNot Nothing Then
                                            Exit Sub
                                        Else
                                            PlayATCPhrase("Center, this is " & Me.ATC.SpokenName &
                                                ". I didn't get that. Say again.", True, True, "There is no one here", Nothing)
                                            Exit Sub
                                        End If
                                    Else
                                        ' A valid callsign with no recognised subjects gets "Say
                                        ' again?" unless the text mentions "no comms", in which
                                        ' case it continues.
                                        If SI.Subjects.Count = 0 Then ' Did we recognize any subjects?
                                            If Not SI.FullText.ToLower.Contains("no comms") Then
                                                PlayATCPhrase(phrase & " Say again?", True, True, "Say again.", Nothing)
                                                Exit Sub
                                            End If
                                        End If
                                    End If

                                End If

                                ' Both lists must be non-empty to reach matching and dispatch, so
                                ' typed calls without subjects end here silently.
                                If SI.InteractionTypes.Count > 0 AndAlso SI.Subjects.Count > 0 Then
                                    ' We don't always recognize the landing requested option.
                                    If SI.GetSubject("landing_requested") Is Nothing Then
                                        If SI.Subjects.Count < 5 AndAlso SI.Subjects.Any(Function(x) x.Name = "landing_requested") AndAlso SI.Subjects.Any(Function(x) x.Name = "landing_requested") Then
                                            If SI.Subjects.Any(Function(x) x.Name = "aircraft_type") Then
                                                SI.Subjects.Where(Function(x) x.Name = "landing_requested").Select(Function(x) x).FirstOrDefault.Name = "maxAlt"
                                            End If
                                        ElseIf SI.Subjects.Count < 4 AndAlso SI.Subjects.Any(Function(x) x.Name = "maxAlt") AndAlso SI.FullText.ToLower.Contains("maximum altitude") Then
                                            ' Recovers a spoken altitude. "at maximum altitude" is
                                            ' removed, the text is split on commas and spaces, and
                                            ' the words after "descend" are rejoined as the first
                                            ' subject's value under the name maxAlt. For example,
                                            ' "n1, descend five thousand at maximum altitude"
                                            ' leaves "five" and "thousand", joined as "five,
                                            ' thousand" and stored as "five thousand". Without
                                            ' "descend", IndexOf gives -1 and Skip(0) keeps every
                                            ' word.
                                            Dim words As List(Of String) = SI.FullText.ToLower.Replace("at maximum altitude", "").Split(", ".ToCharArray, StringSplitOptions.RemoveEmptyEntries).ToList
                                            Dim aft As IEnumerable(Of String) = words.Skip(words.IndexOf("descend") + 1)
                                            Dim alt As Integer = SpokenAltitudeToInteger(String.Join(", ", aft).Replace(".", "").Replace(",", ""))
                                            SI.Subjects(0).Name = "maxAlt"
                                            SI.Subjects(0).Value = String.Join(", ", aft).Replace(".", "").Replace(",", "")
                                        End If

                                        ' An empty or Nothing match is answered as a radio check
                                        ' when flight_level and maxAlt are both present, or when
                                        ' the text contains "radio check". AndAlso binds tighter
                                        ' than OrElse here.
                                        Dim m As List(Of ControllerInteractionSubject) = GetControllerInteractions(Me.ATC.Type.Value, SI.InteractionTypes, SI.Subjects)
                                        If m Is Nothing OrElse m.Count = 0 Then
                                            If SI.GetSubject("flight_level") IsNot Nothing AndAlso SI.GetSubject("maxAlt") IsNot Nothing OrElse SI.FullText.ToLower.Contains("radio check") Then
                                                phrase = phrase & " This is " & Me.ATC.SpokenName & " on " & Me.ATC.SpokenFrequency & ". Reading you loud and clear."
                                                PlayATCPhrase(phrase, True, True, "Loud and clear.", Nothing)
                                                Trace.WriteLine("Radio check handled: " & SI.FullText & " at " & DateTime.Now.ToString)
                                                Exit Sub
                                            End If
                                        End If
                                        ' Other unmatched calls get "unable to process". Calls
                                        ' carrying service or no_comm skip that reply and go on to
                                        ' dispatch with no match.
                                        If m Is Nothing OrElse m.Count = 0 Then
                                            If SI.GetSubject("service") Is Nothing Then
                                                If SI.GetSubject("no_comm") Is Nothing Then
                                                    phrase = phrase & " This is " & Me.ATC.SpokenName & " on " & Me.ATC.SpokenFrequency & ". Unable to process your request. Say again."
                                                    PlayATCPhrase(phrase, True, True, "Request not understood.", Nothing)
                                                    Trace.WriteLine("No response found for: " & SI.FullText & " at " & DateTime.Now.ToString)
                                                    Exit Sub
                                                End If
                                            End If
                                        End If

                                        ' HandledCalls is cleared before every dispatch, so each
                                        ' call starts with an empty set.
                                        HandledCalls.Clear()
                                        If Me.ATC IsNot Nothing Then
                                            ' Callsign-less Information calls go straight to
                                            ' cInformation.
                                            If String.IsNullOrEmpty(SI.CallSign) AndAlso SI.InteractionTypes.Contains(SpeechInteractionType.Information) Then
                                                cInformation(phrase, SI, irid)
                                            ElseIf SI.InteractionTypes.Count > 0 Then
                                                ' Information wins whenever it is present. Otherwise
                                                ' the list is sorted and its last, highest-valued
                                                ' type is chosen, so the enum's declaration order
                                                ' decides between, for example, Request and Report.
                                                Dim t As SpeechInteractionType = SpeechInteractionType.Information
                                                If Not SI.InteractionTypes.Contains(SpeechInteractionType.Information) Then
                                                    SI.InteractionTypes.Sort()
                                                    t = SI.InteractionTypes.Last
                                                End If

                                                ' While a controller change is unfinished, a
                                                ' non-readback call without flight_plan or altitude
                                                ' replays the flight's last stored transmission
                                                ' through SayPhrase, and falls through when none is
                                                ' stored. A Request carrying altitude ends the
                                                ' change and is handed to cControllerChanging
                                                ' instead.
                                                If gControllerChanging Then
                                                    If Not gControllerChanged AndAlso t <> SpeechInteractionType.Readback Then
                                                        ' Check if new information was gathered
                                                        If SI.GetSubject("flight_plan") Is Nothing AndAlso SI.GetSubject("altitude") Is Nothing Then
                                                            If gLastTransmissions.ContainsKey(gATCFlt.CallSign) Then
                                                                SayPhrase(gATCFlt.CallSign, gLastTransmissions(gATCFlt.CallSign), gLastSuggestedPhrase, True)
                                                                Exit Sub
                                                            End If
                                                        Else
                                                            If t = SpeechInteractionType.Request Then
                                                                If SI.GetSubject("altitude") IsNot Nothing Then
                                                                    gControllerChanging = False
                                                                    cControllerChanging(phrase, SI, irid)
                                                                    Exit Sub
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                ' A vector subject on a call that includes Report
                                                ' goes to cReport even when another type ranks
                                                ' higher.
                                                If SI.GetSubject("vector") IsNot Nothing AndAlso SI.InteractionTypes.Contains(SpeechInteractionType.Report) Then
                                                    cReport(phrase, SI, irid)
                                                Else
                                                    Select Case t
                                                        Case SpeechInteractionType.Request
                                                            cRequest(phrase, SI, irid)
                                                        Case SpeechInteractionType.Readback
                                                            cReadback(phrase, SI, irid)
                                                        Case SpeechInteractionType.Report
                                                            cReport(phrase, SI, irid)
                                                        Case SpeechInteractionType.Information
                                                            cInformation(phrase, SI, irid)
                                                    End Select
                                                End If
                                            End If

                                            ' A completed change clears both flags after dispatch,
                                            ' so the next call is handled outside the change
                                            ' logic.
                                            If gControllerChanged Then
                                                gControllerChanged = False
                                                gControllerChanging = False
                                            End If

                                            ' irid with its dashes removed and ends trimmed is
                                            ' tested as a callsign. If it is non-empty, invalid
                                            ' and contains no valid callsign, the listener
                                            ' controller's preferred user callsign is appended. An
                                            ' irid still at "-" strips to empty and stays
                                            ' unchanged.
                                            If Not gATCFlt.CallSignIsValid(irid.Replace("-", "").Trim) Then
                                                If Not String.IsNullOrEmpty(irid.Replace("-", "").Trim) Then
                                                    If Not gATCFlt.PhraseContainsValidCallSign(irid) Then
                                                        irid &= ", " & gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                                                    End If
                                                End If
                                            End If
                                            ' A non-empty phrase that is not itself a callsign
                                            ' gets the flight's spoken callsign prepended when it
                                            ' contains none. It is then spoken with the flight
                                            ' callsign and irid, and this is the only place Speak
                                            ' is reached.
                                            If Not gATCFlt.CallSignIsValid(phrase) Then
                                                If Not String.IsNullOrEmpty(phrase) Then
                                                    If Not gATCFlt.PhraseContainsValidCallSign(phrase) Then
                                                        phrase = gATCFlt.SpokenCallSign & phrase
                                                    End If
                                                    Dim r = Speak(gATCFlt.CallSign, phrase, irid)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If
        End If
    End Sub

End Class
