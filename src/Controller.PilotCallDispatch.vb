Partial Public Class Controller

#Region "Dispatch of pilot calls"
    ' Subject keys of the pilot grammar (Data/PilotGrammar.grxml) the dispatch reads.
    Public Const SubjIFRClearance As String = "ifr_clearance"
    Public Const SubjVFRDeparture As String = "vfr_departure"
    Public Const SubjTaxi As String = "taxi"
    Public Const SubjTakeoff As String = "takeoff"
    Public Const SubjDescent As String = "descent"
    Public Const SubjApproach As String = "approach"
    Public Const SubjLanding As String = "landing_intention"
    Public Const SubjSayAgain As String = "say_again"
    Public Const SubjFlightFollowing As String = "flight_following"
    Public Const SubjCheckIn As String = "check_in"
    Public Const SubjFlightPlan As String = "flight_plan"
    Public Const SubjCleared As String = "cleared"
    Public Const SubjFrequency As String = "frequency"

    ''' <summary>
    ''' A request: clearance, taxi, takeoff, altitude or descent, approach, landing, flight
    ''' following, or a repeat of the last transmission. Other requests go through SortOutPhrases.
    ''' </summary>
    Private Sub cRequest(ByRef phrase As String, SI As SpeechInteraction, ByRef irid As String)
        If SI.GetSubject(SubjSayAgain) IsNot Nothing Then
            If gLastTransmissions.ContainsKey(gATCFlt.CallSign) Then
                SayPhrase(gATCFlt.CallSign, gLastTransmissions(gATCFlt.CallSign), gLastSuggestedPhrase, True)
                phrase = ""
            Else
                phrase &= " Say again."
            End If
            Return
        End If
        If SI.GetSubject(SubjIFRClearance) IsNot Nothing Then
            ClearReadbacks()
            AssignClearanceCode(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjVFRDeparture) IsNot Nothing Then
            ClearReadbacks()
            AtpHandler(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjTaxi) IsNot Nothing Then
            ClearReadbacks()
            ControllerIsCallingPilot(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjTakeoff) IsNot Nothing Then
            ClearReadbacks()
            ' The tower sequences the flight at its runway (Controller.ClearedDepartureWhenReady) and clears it through
            ' AtpHandler once runway and final are clear; TakeoffRequestIFRHandler (Controller.IFRTakeoffRequest)
            ' reads its words from the hidden string table, which this build does not have.
            ATCClearedForDepartureWhenReady(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjFlightFollowing) IsNot Nothing Then
            ProcessVFRFlightFollowingRequest(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjApproach) IsNot Nothing Then
            Instruct_Request_Approach(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjLanding) IsNot Nothing Then
            CALLSIGNLandingClearanceRequest(phrase, SI, irid)
        ElseIf SI.GetSubject(PhraseSubject.Altitude) IsNot Nothing Then
            DoSpokenCommandDescendSpokenAltitude(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjDescent) IsNot Nothing OrElse SI.GetSubject(PhraseSubject.FlightLevel) IsNot Nothing Then
            DoSpokenCommandDescendToFL(phrase, SI, irid)
        Else
            SortOutPhrases(phrase, SI, irid)
        End If
    End Sub

    ''' <summary>
    ''' A readback: clearance, takeoff clearance, landing clearance, altitude, heading, speed or
    ''' squawk; anything else goes through PopulateRadioReadback.
    ''' </summary>
    Private Sub cReadback(ByRef phrase As String, SI As SpeechInteraction, ByRef irid As String)
        Dim state As FlightState = gATCFlt.State.State
        If SI.GetSubject(SubjFlightPlan) IsNot Nothing OrElse
           (SI.GetSubject(PhraseSubject.PhraseSubjectKeyATCSQK) IsNot Nothing AndAlso
            {FlightState.FlightPlanFiled, FlightState.FlightPlanDelivered, FlightState.Initialized}.Contains(state)) Then
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.VFR Then
                ReadBackVFRDeparture(phrase, SI, irid)
            Else
                ReadBackIFRFlightPlan(phrase, SI, irid)
                ' A clearance read back with nothing to correct: the flight moves on to the next
                ' controller (IFRReadbackSuccess activates the plan).
                If RequestedIFRFlightplanDetails.Count = 0 AndAlso gATCFlightPlan IsNot Nothing AndAlso
                   {FlightPlanStatus.Delivered, FlightPlanStatus.ReadbackErrors}.Contains(gATCFlightPlan.Status) Then
                    gATCFlt.State.State = FlightState.FlightPlanReadbackCorrect
                    IFRReadbackSuccess(phrase, irid)
                End If
            End If
        ElseIf SI.GetSubject(SubjTakeoff) IsNot Nothing Then
            TakeoffIFRReadbackHandler(phrase, SI, irid)
        ElseIf SI.GetSubject(SubjLanding) IsNot Nothing OrElse state = FlightState.ClearedToLand Then
            CALLSIGNLandingClearanceReadback(phrase, SI)
        ElseIf SI.GetSubject(PhraseSubject.PhraseSubjectKeyATCSQK) IsNot Nothing Then
            ATCSquawkHandler(phrase, SI, False, irid)
        ElseIf SI.GetSubject(PhraseSubject.Altitude) IsNot Nothing AndAlso ControllerIsApproach() AndAlso SpokenAirportTaxiNames.ContainsKey("InitialAltitude") Then
            ' The crew reads back the altitude the approach controller gave at check-in.
            APP_CTL_CREW_CONFIRMATION(phrase, SI, irid)
        ElseIf SI.GetSubject(PhraseSubject.Altitude) IsNot Nothing OrElse SI.GetSubject(PhraseSubject.Heading) IsNot Nothing OrElse
               SI.GetSubject(PhraseSubject.Speed) IsNot Nothing OrElse SI.GetSubject(PhraseSubject.FlightLevel) IsNot Nothing Then
            If SI.GetSubject(PhraseSubject.Altitude) IsNot Nothing Then ProcessFirstReadBack(phrase, SI, False)
            If SI.GetSubject(PhraseSubject.FlightLevel) IsNot Nothing Then ProcessFlightLevel(phrase, SI, irid)
            If SI.GetSubject(PhraseSubject.Heading) IsNot Nothing Then ProcessHeadingReadBack(phrase, SI)
            If SI.GetSubject(PhraseSubject.Speed) IsNot Nothing Then ProcessSpeedRestriction(phrase, SI, False)
        Else
            PopulateRadioReadback(phrase, SI, irid)
        End If
        If Not String.IsNullOrEmpty(SI.CallSign) Then RemoveNeedsReadbackAll()
    End Sub

    ''' <summary>
    ''' A report: check-in with an altitude, landing intention, or other position reports.
    ''' </summary>
    Private Sub cReport(ByRef phrase As String, SI As SpeechInteraction, ByRef irid As String)
        If SI.GetSubject(SubjCheckIn) IsNot Nothing OrElse
           (SI.GetSubject(PhraseSubject.Altitude) IsNot Nothing AndAlso Not gAcft.OnGround) Then
            ' The tuned controller takes the check-in (Controller.ATCFacilityChange.vb): a center the en-route one,
            ' the departure airport's departure and radar controllers the departure one (it sets
            ' DepartureIFR, so not an arrival's approach controller); others as any call.
            If ATC.IsCenter Then
                ProcessCommunicationATCFacilityChange(phrase, SI, irid)
                CheckRadarContact(phrase, irid)
            ElseIf {ATCControllerType.Departure, ATCControllerType.App_Dep, ATCControllerType.Twr_Dep, ATCControllerType.RadarDirector, ATCControllerType.RadarControl, ATCControllerType.Approach}.Contains(ATC.Type.Value) AndAlso
                   Airport?.ICAO_Code = gATCFlightPlan?.DepartureAirport?.ICAO_Code Then
                ProcessCommunicationATCAirportFacilityChange(phrase, SI, irid)
                CheckRadarContact(phrase, irid)
            Else
                ProcessSpeechRecognized(phrase, SI, irid)
            End If
        ElseIf SI.GetSubject(SubjLanding) IsNot Nothing Then
            RespondToLandingIntention(phrase, SI)
        ElseIf SI.GetSubject(SubjTakeoff) IsNot Nothing Then
            AtpHandler(phrase, SI, irid)
        Else
            ProcessSpeechRecognized(phrase, SI, irid)
        End If
    End Sub

    ''' <summary>
    ''' A question for information: weather, altimeter, time, position, squawk.
    ''' </summary>
    Private Sub cInformation(ByRef phrase As String, SI As SpeechInteraction, ByRef irid As String)
        HandleGetInformationRequests(phrase, SI, irid)
    End Sub

    ''' <summary>
    ''' A request with an altitude while a controller change is pending: the new controller takes
    ''' the check-in.
    ''' </summary>
    Private Sub cControllerChanging(ByRef phrase As String, SI As SpeechInteraction, ByRef irid As String)
        ProcessSpeechRecognized(phrase, SI, irid)
    End Sub

    ''' <summary>
    ''' The scripted interactions of this controller type that the call matches: same controller
    ''' type, one of the call's interaction types and one of its subjects. Nothing when the list of
    ''' scripted interactions is empty.
    ''' </summary>
    Private Function GetControllerInteractions(CtlrType As ATCControllerType, Types As List(Of SpeechInteractionType), Subjects As List(Of PhraseSubject)) As List(Of ControllerInteractionSubject)
        If ControllerInteractionSubjects Is Nothing Then Return Nothing
        Dim names As List(Of String) = Subjects.Select(Function(s) s.Name.ToLower).ToList
        Return ControllerInteractionSubjects.Where(Function(c) c.CtlrType = CtlrType AndAlso
                                                       Types.Contains(c.InteractionType) AndAlso
                                                       names.Contains(c.Subject.ToLower)).ToList
    End Function

    ''' <summary>
    ''' Fills ControllerInteractionSubjects: which subject each controller type answers for which
    ''' interaction type. The subjects are the semantic keys of the pilot grammar.
    ''' </summary>
    Private Sub CreateControllerPhrases()
        Dim lst As New List(Of ControllerInteractionSubject)
        Dim add = Sub(types() As ATCControllerType, it As SpeechInteractionType, subjects() As String)
                      For Each t In types
                          For Each s In subjects
                              lst.Add(New ControllerInteractionSubject(t, it, s))
                          Next
                      Next
                  End Sub
        Dim ground() As ATCControllerType = {ATCControllerType.ClearanceDelivery, ATCControllerType.Remote_ClrDel, ATCControllerType.Clr_PreTaxi,
                                             ATCControllerType.Ground, ATCControllerType.Clr_Gnd, ATCControllerType.Clr_Gnd_Twr,
                                             ATCControllerType.Gnd_Twr, ATCControllerType.GateControl}
        Dim tower() As ATCControllerType = {ATCControllerType.Tower, ATCControllerType.Twr_Uni, ATCControllerType.Twr_Apr, ATCControllerType.Clr_Twr,
                                            ATCControllerType.Info_Twr, ATCControllerType.Twr_Dep, ATCControllerType.Twr_FSS,
                                            ATCControllerType.UNICOM, ATCControllerType.CTAF, ATCControllerType.MULTICOM}
        Dim radar() As ATCControllerType = {ATCControllerType.Departure, ATCControllerType.Approach, ATCControllerType.App_Dep,
                                            ATCControllerType.Center, ATCControllerType.All, ATCControllerType.RadarControl, ATCControllerType.RadarDirector,
                                            ATCControllerType.AirportRadarControl, ATCControllerType.TerminalControlArea,
                                            ATCControllerType.FSS, ATCControllerType.Information, ATCControllerType.Info_FIS}
        Dim all() As ATCControllerType = ground.Concat(tower).Concat(radar).ToArray

        add(all, SpeechInteractionType.Request, {SubjSayAgain})
        add(all, SpeechInteractionType.Report, {My.UIText.CALL_ATC_NAME_SPOKEN})
        add(ground.Concat(tower).ToArray, SpeechInteractionType.Request, {SubjIFRClearance, SubjVFRDeparture, SubjTaxi})
        add(ground.Concat(tower).ToArray, SpeechInteractionType.Readback, {SubjFlightPlan, PhraseSubject.PhraseSubjectKeyATCSQK, SubjTaxi, "RUNWAY"})
        add(tower, SpeechInteractionType.Request, {SubjTakeoff, SubjLanding})
        add(tower, SpeechInteractionType.Report, {SubjTakeoff, SubjLanding, "pattern", "RUNWAY"})
        add(tower, SpeechInteractionType.Readback, {SubjTakeoff, SubjLanding, SubjCleared})
        add(radar.Concat(tower).ToArray, SpeechInteractionType.Request, {PhraseSubject.Altitude, PhraseSubject.FlightLevel, SubjDescent,
                                                                          SubjApproach, SubjLanding, SubjFlightFollowing})
        add(radar.Concat(tower).ToArray, SpeechInteractionType.Report, {SubjCheckIn, PhraseSubject.Altitude, PhraseSubject.FlightLevel})
        add(radar.Concat(tower).ToArray, SpeechInteractionType.Readback, {PhraseSubject.Altitude, PhraseSubject.FlightLevel, PhraseSubject.Heading,
                                                                           PhraseSubject.Speed, PhraseSubject.PhraseSubjectKeyATCSQK, SubjFrequency,
                                                                           SubjApproach, SubjCleared, PhraseSubject.Altimeter})
        add(all, SpeechInteractionType.Information, {"weather", PhraseSubject.Altimeter, "time", "position", PhraseSubject.PhraseSubjectKeyATCSQK})
        add({ATCControllerType.ATIS, ATCControllerType.ASOS, ATCControllerType.AWOS}, SpeechInteractionType.Information, {"weather"})
        ControllerInteractionSubjects = lst
    End Sub
#End Region

#Region "Read-back bookkeeping"
    ''' <summary>
    ''' Forgets every pending read-back, issued value and frequency correction.
    ''' </summary>
    Public Sub ClearReadbacks()
        _PendingReadbacks.Clear()
        _SubjectsRead.Clear()
        _SubjectsConverted.Clear()
        lastAuthorizedFrequeqncies.Clear()
        lastUnauthorizedFrequeqncies.Clear()
        _LastReadBack = ""
    End Sub

    ''' <summary>The subject must be read back; Text is what ATC said for it.</summary>
    Private Sub AddNeedsReadBack(Subject As String, Text As String)
        _SubjectsRead(Subject) = Text
        _PendingReadbacks(Subject) = Text
        _LastReadBack = Text
    End Sub

    Public Sub AddToReadBackList(Subject As String, Value As String)
        AddNeedsReadBack(Subject, Value)
    End Sub

    Private Sub RemoveNeedsReadback(Subject As String)
        _SubjectsRead.Remove(Subject)
        _PendingReadbacks.Remove(Subject)
    End Sub

    Private Sub RemoveNeedsReadbackAll()
        If _SubjectsRead.Count = 0 Then _PendingReadbacks.Clear()
    End Sub

    ''' <summary>Keeps the value issued for a subject, to compare the read-back with.</summary>
    Private Sub AddSubjectConverted(Subject As String, Value As String)
        _SubjectsConverted(Subject) = Value
    End Sub

    Private Sub RemoveSubjectConverted(Subject As String)
        _SubjectsConverted.Remove(Subject)
    End Sub

    ''' <summary>A correction was issued for the key; the next call is its read-back.</summary>
    Public Sub AddAuthFrequency(Key As String, Value As String)
        lastAuthorizedFrequeqncies(Key) = Value
    End Sub

    Public Sub ReleaseAuthFrequency(Key As String)
        lastAuthorizedFrequeqncies.Remove(Key)
    End Sub

    ''' <summary>The pilot read back a wrong value for the key.</summary>
    Public Sub AddUnauthFrequency(Key As String, Value As String)
        lastUnauthorizedFrequeqncies(Key) = Value
    End Sub
#End Region

#Region "Speech out"
    ''' <summary>
    ''' Queues one ATC transmission for the call sign (with the pilot's suggested answer) and lets
    ''' the speech queue speak it.
    ''' </summary>
    Public Function Speak(CallSign As String, Phrase As String, SuggestedResponse As String) As Task
        If String.IsNullOrEmpty(Phrase) Then Return Task.CompletedTask
        If gLastTransmissions.ContainsKey(CallSign) Then
            gLastTransmissions(CallSign) = Phrase
        Else
            gLastTransmissions.Add(CallSign, Phrase)
        End If
        gSpeechExchangeQueue.Add(New SpeechExchange(CallSign, Phrase, If(SuggestedResponse, "")))
        ProcessNextInSpeechQueue()
        Return Task.CompletedTask
    End Function

    ''' <summary>Gives the synthesiser the voice, rate and volume of the tuned controller.</summary>
    Public Sub InitSpeechSynth()
        If Me.ATC Is Nothing Then Return
        SetATCVoice(Me.ATC)
        SetCurrentControllerVolume(Me.ATC)
    End Sub
#End Region

End Class
