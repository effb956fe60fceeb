' Members the controllers' code calls (see ATCFlt, Controller.PilotCallDispatch for the core).
Partial Public Class Controller

    Private Function AFSSControllers() As String
        Return ""
    End Function

    Private Const ALTIMETER As String = "ALTIMETER"

    Private Const ALTITUDE As String = "ALTITUDE"

    ''' <summary>
    ''' The crew reads back the approach controller's instruction: a wrong altitude is corrected; a right
    ''' one is confirmed with the approach clearance and the hand-off to the tower.
    ''' </summary>
    Private Sub APP_CTL_CREW_CONFIRMATION(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        Dim rule As String = ""
        ATCAltitudeSpokenReadbackCorrect(msg, si, True, rule)
        If rule = "Error" Then
            ocResponse = msg
            Return
        End If
        TempReadbackCorrect = ""
        RemoveNeedsReadback(PhraseSubject.Altitude)
        RemoveSubjectConverted(PhraseSubject.Altitude)
        msg &= " read-back correct,"
        Instruct_Approach_Clearance(msg, si, ocResponse)
        APP_CTL_INIT_FAREWELL(msg, si, ocResponse)
    End Sub

    ''' <summary>The approach controller hands the flight to the destination's tower and signs off.</summary>
    Private Sub APP_CTL_INIT_FAREWELL(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        Dim dest As Airport = If(gATCFlt.DestinationAirport, If(gATCFlightPlan Is Nothing, Me.Airport, gATCFlightPlan.DestinationAirport))
        If dest IsNot Nothing AndAlso gATC.AssignTowerController(dest) Then
            msg &= " Contact " & gATC.SpokenAssignedATCController & " on " & gATC.SpokenAssignedFreq & "."
            ocResponse &= If(String.IsNullOrEmpty(ocResponse), "", ", ") & "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
            AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
        End If
        msg &= GetATCSignoff()
    End Sub

    ''' <summary>
    ''' The altitude read back against the one ATC gave ("InitialAltitude"): a wrong one is recorded as a
    ''' read-back error with the altitude to read back (ValidationRule "Error"), a right one marks the
    ''' read-back correct.
    ''' </summary>
    Private Sub ATCAltitudeSpokenReadbackCorrect(ByRef NewReadback As String, ATCMessageReceived As SpeechInteraction, Spoken As Boolean, ByRef ValidationRule As String)
        If Not SpokenAirportTaxiNames.ContainsKey("InitialAltitude") Then Return
        Dim InitialAltitude As PhraseSubject = ATCMessageReceived.GetSubject(PhraseSubject.Altitude)
        If InitialAltitude Is Nothing OrElse String.IsNullOrEmpty(InitialAltitude.Value) Then Return
        If IFR_ReadbackErrors.ContainsKey("InitialAltitude") Then DeleteReadbackError("InitialAltitude")
        Dim InitialAltitude1 As Integer = CInt(Val(SpokenAirportTaxiNames("InitialAltitude")))
        If Math.Abs(SpokenAltitudeToInteger(InitialAltitude.Value) - InitialAltitude1) > 100 Then
            Dim ReadbackError As String = " Negative, maintain " & If(Spoken, GenerateAltitudePhonetic(InitialAltitude1, TransitionAltitude), CStr(InitialAltitude1)) & ". "
            AddReadbackError("InitialAltitude", ReadbackError)
            NewReadback &= ReadbackError
            ValidationRule = "Error"
        Else
            DeleteSpokenValue("InitialAltitude")
            TempReadbackCorrect = "InitialAltitude"
        End If
    End Sub

    Private Const ATCClearedForDepartureWhenReadBack As String = "ATCClearedForDepartureWhenReadBack"

    Private Const ATCClearedForwithInTheRestrictions As String = "ATCClearedForwithInTheRestrictions"

    Public Class ATCFlightStatus
        Public Const kHandoffTrigger As String = "kHandoffTrigger"
        Public Const kOffCourseTrigger As String = "kOffCourseTrigger"
        Public Const kVisualApproachrequested As String = "kVisualApproachrequested"
    End Class

    ''' <summary>Ground clears the flight to move to the runway the request names: the taxi instructions to it.</summary>
    Private Sub ATCGroundControlClearsToMoveAcftTo(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ControllerIsCallingPilot(msg, si, ocResponse)
    End Sub

    ''' <summary>Ready at the runway while the traffic about it holds short: the flight goes first, holding short until the runway is clear.</summary>
    Private Sub ATCIsNumberOneForTakeoff(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        msg &= If(msg.TrimEnd.EndsWith(","), "", ", ") & "number one"
        ATCIsNumberOneForDeparture(msg, si, ocResponse)
        ocResponse = "number one, " & ocResponse
    End Sub

    ''' <summary>Runway and final clear: the flight lines up and waits; the take-off clearance follows once it is in position.</summary>
    Private Sub ATCLinedUpAndWaitingForDeparture(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If Not msg.TrimEnd.EndsWith(",") Then msg &= ", "
        LineUpAndWait(msg, si, ocResponse, False)
    End Sub

    ''' <summary>
    ''' A call that only names a facility: this controller asks to stand by when it is the one called, or
    ''' says that the facility called is not available on its frequency.
    ''' </summary>
    Private Sub ATC_NOT_AVAIL(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        Dim called As String = si.GetSubjectValue(My.UIText.CALL_ATC_NAME_SPOKEN)
        If String.IsNullOrEmpty(called) OrElse (ATC.Name & " " & ATC.TypeName).ToLower.Contains(called.Trim.ToLower) Then
            msg &= " " & ATC.SpokenName & ", standby."
            ocResponse = "Standby"
        Else
            msg &= " " & called.Trim & " is not available on this frequency, this is " & ATC.SpokenName & " on " & ATC.SpokenFrequency & "."
            ocResponse = called.Trim & " not available"
        End If
    End Sub

    Private Const ATIS As String = "ATIS"

    Private Const AcftTune As String = "AcftTune"

    Public Class AcselsTriggers
        Public Const NumberOneForDeparture As String = "NumberOneForDeparture"
    End Class

    ''' <summary>Records a read-back error for the named item of a clearance (Controller.ExportAndFinalReadback).</summary>
    Private Sub AddReadbackError(Name As String, Value As String)
        IFR_ReadbackErrors(Name) = Value
    End Sub

    ''' <summary>Requests and handoffs of this flight, oldest first, as "time name=value".</summary>
    Public ReadOnly Property RequestLog As New List(Of String)

    Private Sub AddRequestToLog(Name As String, Value As String)
        Dim entry As String = Now.ToString("HH:mm:ss") & " " & Name & "=" & Value
        RequestLog.Add(entry)
        Trace.WriteLine("ATC request log: " & entry)
    End Sub

    ''' <summary>A flight still near its departure: the landing request stays with this controller.</summary>
    Private Sub AddShortFlightRemark(ByRef pLandingMsg As String, ByRef pLandingReadback As String)
        pLandingMsg &= " Short flight, remain this frequency."
        pLandingReadback &= " Remain this frequency."
    End Sub

    ''' <summary>Keeps what ATC said for the named item of a clearance, to check its read-back against.</summary>
    Private Sub AddSpokenValue(Name As String, Value As String)
        SpokenAirportTaxiNames(Name) = Value
    End Sub

    ''' <summary>The held part of the transmission, with what the caller adds, completes the reply.</summary>
    Private Sub AddTransmissionText(ByRef Text As String, Extra As String)
        Text &= " " & lastSimulatorShortString & If(String.IsNullOrEmpty(Extra), "", " " & Extra)
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub AdviseAtcFreq(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>The pilot's call sign at the end of an instruction.</summary>
    Private Function AircraftCallsign(Brief As Boolean, Apt As Airport, x As Boolean) As String
        Return ", " & GetReadbackCallsign(Brief)
    End Function

    Private Const AndSpace As String = " and "

    Private Const Approach As String = "Approach"

    ''' <summary>The pilot asks for an approach.</summary>
    Private Sub ApproachRequest(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        Instruct_Request_Approach(Readback, sCall, Chime)
    End Sub

    Private Sub Approach_LNAV(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        Instruct_Request_Approach(sMsgText, Ix, gETX)
    End Sub

    ''' <summary>An arrival's new fix: the approach to expect.</summary>
    Private Sub Arrival_IFR(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        SetUpArrivalStrings(SpeechStr, SubTitleStr)
    End Sub

    Private Sub Arrival_ILS(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        Arrival_IFR(SpeechStr, SubTitleStr)
    End Sub

    Private Sub Arrival_NDB(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        Arrival_IFR(SpeechStr, SubTitleStr)
    End Sub

    Private Sub Arrival_VFROverheadPatternApproach(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        SetUpVFRApproach(SpeechStr, SubTitleStr, gATC.AssignedRunway, False)
    End Sub

    Private Sub Arrival_VFRPattern(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        SetUpVFRApproach(SpeechStr, SubTitleStr, gATC.AssignedRunway, False)
    End Sub

    Private Sub Arrival_VOR(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        Arrival_IFR(SpeechStr, SubTitleStr)
    End Sub

    Private Sub Arrival_Visual(ByRef SpeechStr As String, ByRef SubTitleStr As String)
        SetUpVisualApproach(SpeechStr, SubTitleStr, gATC.AssignedRunway, False, False, True)
    End Sub

    Private Const AssignController As String = "contact "

    Private Const AssignControllerCPDLC As String = "CONTACT "

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub AssignFrequencyToObject(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Gives the flight a discrete IFR code unless it already has one.</summary>
    Private Sub AssignIFRSquawkCode(Optional Force As Boolean = False)
        If Force OrElse String.IsNullOrEmpty(gATCFlt.SquawkCode) OrElse gATCFlt.SquawkCode = gVFRSquawkCode.ToString("0000") Then
            gATCFlt.GenerateRandomSquawkCode()
        End If
    End Sub

    ''' <summary>Gives the flight a discrete code.</summary>
    Private Sub AssignSquawkCode(Force As Boolean)
        AssignIFRSquawkCode(Force)
    End Sub

    Private Const AtFacilityIsNotAvailable As String = " , service at this facility is not available."

    ''' <summary>The runway the take-off will be from, after "when ready for take off".</summary>
    Private Function AuthorizeTakeoffStr(Brief As Boolean) As String
        If Brief OrElse gATC.AssignedRunway Is Nothing Then Return ""
        Return "Runway " & gATC.SpokenAssignedRunway & "."
    End Function

    Private Const BlockFrequency As String = " on "

    Private Const BlockRunway As String = " runway "

    ''' <summary>A landing request naming an instrument approach: the clearance for the plan's approach.</summary>
    Private Sub CALLSIGNInstrumentLandingClearance4ATC(ByRef ATCSpeechOutput As String, rci As SpeechInteraction, ByRef TTSPhrase As String)
        If gATC.AssignedApproach Is Nothing AndAlso gATCFlightPlan IsNot Nothing Then gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
        If gATC.AssignedApproach IsNot Nothing Then gATC.AssignedRunway = gATC.AssignedApproach.Runway
        Instruct_Approach_Clearance(ATCSpeechOutput, rci, TTSPhrase)
    End Sub

    Private Const CFAltHoldAtFixDueToTraffic As String = "CFAltHoldAtFixDueToTraffic"

    Private Const CLEARED_FOR_APPROACH As String = "CLEARED_FOR_APPROACH"

    Private Const CLEARED_FOR_APPROACH_NEXT_REPORTING As String = "CLEARED_FOR_APPROACH_NEXT_REPORTING"

    Private Const CONDITIONS As String = "CONDITIONS"

    Private Const CONTINUE_PER_THE_APPROACH As String = " continue per the approach "

    ''' <summary>
    ''' The heading read back against the one ATC gave ("Heading"): a wrong one is recorded as a read-back
    ''' error with the heading to fly, a right one marks the read-back correct.
    ''' </summary>
    Private Sub CTAFHeadingSpokenReadbackCorrect(ByRef NewReadback As String, ATCMessageReceived As SpeechInteraction, Spoken As Boolean)
        Dim Heading As PhraseSubject = ATCMessageReceived.GetSubject(PhraseSubject.Heading)
        If Heading Is Nothing OrElse String.IsNullOrEmpty(Heading.Value) Then Return
        If IFR_ReadbackErrors.ContainsKey("Heading") Then DeleteReadbackError("Heading")
        Dim Heading1 As Integer = CInt(Val(SpokenAirportTaxiNames("Heading")))
        If Not HeadingMatches(SpokenHeadingToInteger(Heading.Value), Heading1, 0) Then
            Dim ReadbackError As String = " Negative, fly heading " & If(Spoken, GenerateHeadingPhonetic(Heading1), CStr(Heading1)) & ". "
            AddReadbackError("Heading", ReadbackError)
            NewReadback &= ReadbackError
        Else
            DeleteSpokenValue("Heading")
            TempReadbackCorrect = "Heading"
        End If
    End Sub

    Private Sub CTOWER_CTL_APPROACH_LANDING_INSTRUCTIONS(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        CALLSIGNLandingClearanceRequest(sMsgText, Ix, gETX)
    End Sub

    ''' <summary>The tower takes the call of a flight it now controls, as a check-in.</summary>
    Private Sub CTOWER_CTL_CTOWER_CONTROL(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        RespondInitialContact(sMsgText, Ix, gETX)
    End Sub

    ''' <summary>The tower hands the landed flight to ground for taxi in and signs off.</summary>
    Private Sub CTOWER_CTL_INIT_FAREWELL(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If gATC.AssignGroundController(Me.Airport) Then
            msg &= " Contact ground " & gATC.SpokenAssignedFreq & "."
            ocResponse = "Contact ground " & gATC.SpokenAssignedFreq
            AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
        End If
        If gAcft.OnGround Then gATCFlt.State.State = FlightState.TaxiIn
        msg &= GetATCSignoff()
    End Sub

    Private Sub CTOWER_CTL_READY_FOR_DEPARTURE(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        ATCClearedForDepartureWhenReady(sMsgText, Ix, gETX)
    End Sub

    Private Sub CTOWER_CTL_READY_FOR_IMMEDIATE_DEPARTURE(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        ATCClearedForDepartureWhenReady(sMsgText, Ix, gETX)
    End Sub

    ''' <summary>The pilot stands by: acknowledged.</summary>
    Private Sub CTOWER_CTL_TAKE_A_BREAK(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        sMsgText &= kRogerMsg
    End Sub

    Private Const CallSignIn As String = "CallSignIn"

    Private Const CallsignInstrumentApproach As String = "CallsignInstrumentApproach"

    Private Const CallsignLandingClearance As String = "CallsignLandingClearance"

    Private Const CallsignPilotDestination As String = "CallsignPilotDestination"

    Private Const CallsignRightBase As String = "CallsignRightBase"

    Private Const CallsignRunway As String = "CallsignRunway"

    Private Const Cancel As String = "Cancel"

    Private Sub ChangeCommFreq(ControllerName As String, Freq As String)
        gAssignFreqTime = Now
        AddRequestToLog("ChangeFreq", ControllerName & " " & Freq)
    End Sub

    Private Sub ChangedApproachTransitionInstruction(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        rOnReachedDepartureManualTermination(sMsg, sAtcSemMsg)
    End Sub

    ''' <summary>A flight that reports ready for departure is at its departure runway.</summary>
    Private Sub CheckAcftForATCClearedForDeparture()
        If {FlightState.Initialized, FlightState.FlightPlanFiled, FlightState.FlightPlanDelivered, FlightState.FlightPlanReadbackCorrect,
            FlightState.TaxiOut, FlightState.TaxiUnmonitored}.Contains(gATCFlt.State.State) Then gATCFlt.State.State = FlightState.AtDepartureRunway
    End Sub

    Private Function CheckAltimeterEntry(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        Return " altimeter " & gATCFlt.SpokenAltimeterSetting
    End Function

    Private Sub CheckAssignedHeading(ByRef AtcText As String, ByRef PilotText As String, Immediate As Boolean, SpeakHeading As Boolean, Silent As Boolean, Direction As TurnDirection)
        DoTurnToNewHeading(AtcText, PilotText, Immediate, SpeakHeading, Silent, Direction)
    End Sub

    ''' <summary>A flight going to its destination: direct to the airport, to advise with the field in sight.</summary>
    Private Sub CheckDirectToAirport(ByRef ATCText As String, ByRef ATCRadioText As String)
        gATCFlt.State.HandledTriggers.Add("DirectToAirport")
        Dim apt As Airport = If(gATCFlightPlan Is Nothing, Airport, gATCFlightPlan.DestinationAirport)
        If apt Is Nothing OrElse gAcft.GetDistanceToAirport(apt) < 10 Then Return
        gATCFlt.State.LongHandledTriggers.Add(NOTIFY_DIRECT_TO_AIRPORT)
        ATCText &= " proceed direct " & apt.SpokenName & ", advise if you have field in sight."
        ATCRadioText = "Proceed direct " & apt.SpokenName
    End Sub

    ''' <summary>True when the trigger text was already handled for this flight; marks it handled.</summary>
    Private Function CheckHandledTrigger(ByRef TriggerText As String, ByRef HandledText As String) As Boolean
        If String.IsNullOrEmpty(TriggerText) Then Return False
        If gATCFlt.State.LongHandledTriggers.Contains(TriggerText) Then Return True
        gATCFlt.State.LongHandledTriggers.Add(TriggerText)
        HandledText = ResourceStringsEng.HandledTriggerPrefix & TriggerText
        Return False
    End Function

    Private Function CheckInFlightLevel(Brief As Boolean, Apt As Airport, x As Boolean) As String
        Return If(Brief, " Check in with your level.", " On the next frequency check in with your level.")
    End Function

    Private Const CheckResults As String = "CheckResults"

    Private Function CheckServiceAvailability(Brief As Boolean) As String
        Return If(Brief, "", AtFacilityIsNotAvailable)
    End Function

    ''' <summary>Asks for the assigned squawk when the transponder shows another code.</summary>
    Private Sub CheckSquawk(ByRef AtcText As String, ByRef DisplayText As String)
        If String.IsNullOrEmpty(gATCFlt.SquawkCode) Then Return
        If gAcft IsNot Nothing AndAlso gAcft.SquawkCode.ToString("0000") = gATCFlt.SquawkCode Then Return
        AtcText &= " squawk " & gATCFlt.SpokenSquawkCode & "."
        DisplayText &= " SQUAWK " & gATCFlt.SquawkCode
        AddNeedsReadBack(PhraseSubject.PhraseSubjectKeyATCSQK, gATCFlt.SpokenSquawkCode)
        mSquawkAssigned = True
    End Sub

    ''' <summary>Vectors along the VFR plan: the heading to its next fix and, when asked, its altitude.</summary>
    Private Sub CheckVFRFlightPlanVectors(ByRef ATCText As String, ByRef ATCRadioText As String, WithAltitude As Boolean)
        If gATCFlt.NextWaypoint Is Nothing Then Return
        gATC.NewAssignedHeading = CInt(gAcft.GetBearingToFix(gATCFlt.NextWaypoint.Position))
        DoTurnToNewHeading(ATCText, ATCRadioText)
        If Not WithAltitude OrElse gATCFlt.NextWaypoint.TargetAltitude <= 0 Then Return
        gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
        CheckAssignedAltitude(ATCText, ATCRadioText, True)
    End Sub

    ''' <summary>A VFR arrival at the airport: its VFR arrival operations and runway are set up.</summary>
    Private Sub ClearForArrival(Apt As Airport, Remark As String, Position As GeoPoint)
        SetUpVFRArrival(Apt, Remark, Position)
    End Sub

    Private Function ClearedLandingMsg(Optional WithWind As Boolean = True, Optional Apt As Airport = Nothing, Optional SetState As Boolean = False) As String
        Return ClearedToLand(WithWind, Apt, SetState)
    End Function

    ''' <summary>The landing clearance for the assigned runway with the airport's wind.</summary>
    Private Function ClearedToLand(Optional WithWind As Boolean = True, Optional Apt As Airport = Nothing, Optional SetState As Boolean = True) As String
        Dim a As Airport = If(Apt, Me.Airport)
        Dim s As String = ""
        If WithWind AndAlso a IsNot Nothing Then s &= " " & gATCFlt.SpokenWinds(a) & ","
        s &= " runway " & gATC.SpokenAssignedRunway & ", cleared to land."
        If SetState Then gATCFlt.State.State = FlightState.ClearedToLand
        Return s
    End Function

    Private Const ClimbOut As String = "ClimbOut"

    Private Sub ClimbOutReport(ByRef Readback As String, sCall As SpeechInteraction)
        rOnReachedTowerRadius(Readback, "")
    End Sub

    Private Function ClosingPhrase(Optional Brief As Boolean = False) As String
        Return GetATCSignoff(Brief)
    End Function

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub ComTransmit(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Const CommandFinalApproachName As String = "CommandFinalApproachName"

    Public Class ConditionType
        Public Const RadarContact As String = "RadarContact"
    End Class

    ''' <summary>Flight following ends: radar service terminated, the VFR code.</summary>
    Private Sub ConfirmPosition(ByRef NewSpeech As String, ByRef NewHotWord As String)
        gATCFlt.SetVFRSquawkCode()
        NewSpeech &= " Radar service terminated, squawk " & gATCFlt.SpokenSquawkCode & "."
        NewHotWord = "Squawk " & gATCFlt.SpokenSquawkCode
    End Sub

    ''' <summary>
    ''' The pilot reports at the final approach fix: the tower clears the flight to land, the approach
    ''' controller hands it to the tower.
    ''' </summary>
    Private Sub ContactFAF(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If ControllerIsTower() Then
            msg &= ClearedToLand(True, Airport, True)
            ocResponse = "Cleared to land runway " & gATC.SpokenAssignedRunway
        Else
            APP_CTL_INIT_FAREWELL(msg, si, ocResponse)
        End If
    End Sub

    ''' <summary>Sends an aircraft still on the ground to the tower for its take-off clearance; "" once airborne.</summary>
    Private Function ContactTowerForTakeoffClearance(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        Dim a As Airport = If(Apt, Me.Airport)
        If a Is Nothing OrElse Not gAcft.OnGround OrElse Not gATC.AssignTowerController(a) Then Return ""
        Return " contact " & gATC.SpokenAssignedATCController & " on " & gATC.SpokenAssignedFreq & " when ready for departure."
    End Function

    ''' <summary>The assigned approach and runway as spoken ("ILS approach runway Three Zero Left").</summary>
    Private Function ApproachSpokenName() As String
        Dim s As String = If(gATC.AssignedApproach Is Nothing, "", gATC.AssignedApproach.TypeName & " ") & "approach"
        If gATC.AssignedRunway IsNot Nothing Then s &= " runway " & gATC.SpokenAssignedRunway
        Return s
    End Function

    Private Function ControlTypeToString(Optional Brief As Boolean = False) As String
        If gATC.AssignedATCController Is Nothing OrElse Not gATC.AssignedATCController.Type.HasValue Then Return ""
        Return [Enum].GetName(GetType(ATCControllerType), gATC.AssignedATCController.Type.Value)
    End Function

    Private ReadOnly Property ControllerCallsign As String
        Get
            If gATC.AssignedATCController IsNot Nothing Then Return gATC.AssignedATCController.SpokenName
            If Me.ATC IsNot Nothing Then Return Me.ATC.SpokenName
            Return ""
        End Get
    End Property

    Private Function ControllerIsApproach() As Boolean
        Return gATC.IsApproach()
    End Function

    Private ControllerRequestFreq As New Dictionary(Of String, String)

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub CorrectSubjectValue(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>The end of a VFR clearance: the flight stays VFR, departing the airport when one is given.</summary>
    Private Function CreateClearedVFRFlightSayKey(Brief As Boolean, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        Return ", maintain VFR" & If(Apt Is Nothing, "", " departing " & Apt.SpokenName) & "."
    End Function

    Private Function CurrentAirportName(Optional Brief As Boolean = False) As String
        Dim a As Airport = Me.Airport
        If a Is Nothing AndAlso gAcft IsNot Nothing Then a = gAcft.NearestLandAirport
        If a Is Nothing Then Return ""
        Return a.SpokenName
    End Function

    Private Function CurrentAltimeterSetting(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        Return " altimeter " & gATCFlt.SpokenAltimeterSetting
    End Function

    Private Function CurrentPrevious() As String
        Return "." & GetATCSignoff()
    End Function

    Private Const DCT_Wpt As String = "DCT_Wpt"

    Private Sub DeleteReadbackError(Name As String)
        IFR_ReadbackErrors.Remove(Name)
    End Sub

    Private Sub DeleteSpokenValue(Name As String)
        SpokenAirportTaxiNames.Remove(Name)
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub DispatchCallToDisplayGModel(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Ends the transmission with "wilco" in the pilot's answer; True when it was added.</summary>
    Private Function DoAcknowledgement(ByRef AtcText As String, ByRef PilotText As String) As Boolean
        If PilotText Is Nothing Then PilotText = ""
        If PilotText.ToLower.Contains("wilco") Then Return False
        PilotText = PilotText.TrimEnd & " Wilco."
        Return True
    End Function

    ''' <summary>A straight-in approach to the runway: cleared.</summary>
    Private Sub DoCleared4StraightInApproach(ByRef msg As String, ByRef cMsg As String, Rwy As Runway, Vectors As Boolean)
        If Rwy Is Nothing Then Return
        gATC.AssignedRunway = Rwy
        gATCFlt.State.State = If(Vectors, FlightState.ClearedForVectoredApproach, FlightState.ClearedForApproach)
        msg &= " cleared straight in approach runway " & Rwy.SpokenName & "."
        cMsg = "Cleared straight in approach runway " & Rwy.SpokenName
    End Sub

    ''' <summary>Hold as published at the next fix, with a time to expect further clearance.</summary>
    Private Sub DoHoldInstructions(ByRef msg As String, ByRef ocResponse As String)
        If gATCFlt.NextWaypoint Is Nothing Then Return
        msg &= ", hold at " & GeneratePhonetic(gATCFlt.NextWaypoint.Identifier) & " as published, maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude) &
               ", expect further clearance at " & Now.ToUniversalTime.AddMinutes(10).ToString("HHmm") & " zulu."
        ocResponse = "Hold at " & gATCFlt.NextWaypoint.Identifier & " as published"
    End Sub

    Private Sub DoNdbApproach(ByRef msg As String, ByRef cMsg As String, JustRunway As Boolean, Vectors As Boolean)
        SetUpNDBApproach(msg, cMsg, JustRunway, Vectors)
    End Sub

    ''' <summary>A vector 20 degrees off the present heading for spacing; the new heading.</summary>
    Private Function DoVectorForSpacingStepDown(ByRef msg As String, ByRef cMsg As String, Immediate As Boolean, SpeakHeading As Boolean, Silent As Boolean, Direction As TurnDirection) As Integer
        gATC.NewAssignedHeading = RoundedHeading5Deg((CInt(gAcft.MagHeading) + 20) Mod 360)
        DoTurnToNewHeading(msg, cMsg, Immediate, SpeakHeading, Silent, Direction)
        If Not Silent Then msg &= gATCForSequencing
        Return gATC.AssignedHeading
    End Function

    Private Sub DoVisualApproach(ByRef msg As String, ByRef cMsg As String, Rwy As Runway, Vectors As Boolean, StartApproachNow As Boolean, Spoken As Boolean)
        SetUpVisualApproach(msg, cMsg, Rwy, Vectors, StartApproachNow, Spoken)
    End Sub

    Private Sub DoVorApproach(ByRef msg As String, ByRef cMsg As String, JustRunway As Boolean, Vectors As Boolean)
        SetUpVORApproach(msg, cMsg, JustRunway, Vectors)
    End Sub

    Private Sub DoVorDmeApproach(ByRef msg As String, ByRef cMsg As String, Rwy As Runway, Vectors As Boolean)
        SetUpVORApproach(msg, cMsg, False, Vectors)
    End Sub

    Private Const DotSpace As String = ". "

    Public Class DynamicFlightTriggerType
        Public Const GoAroundAscendingToMinimumAltitude As String = "GoAroundAscendingToMinimumAltitude"
    End Class

    Public Class DynamicTriggerStr
        Public Const ClimbTOAltitude As String = "ClimbTOAltitude"
        Public Const ManItemTakeoffNorth As String = "ManItemTakeoffNorth"
    End Class

    ''' <summary>An arrival entering its destination's approach airspace: the hand-off to approach.</summary>
    Private Sub EnteringApproach(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        rOnReachedApproachRadius(sMsg, sAtcSemMsg)
    End Sub

    Private Const ExitCircuit As String = "ExitCircuit"

    Private Sub ExitCircuitReport(ByRef Readback As String, sCall As SpeechInteraction, Silent As Object)
        LocalCircuitExit(Readback, sCall, "")
    End Sub

    ''' <summary>The plan being flown goes to the simulator's flight-plan folder.</summary>
    Private Sub ExportFlightPlanInProgress()
        ExportFlightPlan()
    End Sub

    Private Function ExtractApproachType(si As SpeechInteraction) As String
        Return GetRequestedApproach(si)
    End Function

    Private Function ExtractRunwayName(si As SpeechInteraction) As String
        Return GetRequestedRunway(si)
    End Function

    Private Const FAWypoint As String = "FAWypoint"

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub FSDisplayName(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Const Final As String = "Final"

    ''' <summary>The pilot reports final: the landing clearance.</summary>
    Private Sub FinalReport(ByRef Readback As String, sCall As SpeechInteraction, Silent As Object)
        Readback &= ClearedToLand(True, Airport, True)
    End Sub

    ''' <summary>
    ''' Taxi paths from the apron to the destination: the airport's taxi route between the aircraft
    ''' position and the destination object, as a list of paths (empty when none is found).
    ''' </summary>
    Private Function FindTaxiRoute(ApronName As Object, ToObject As Object, ToType As Object, ToName As Object) As List(Of TaxiPath)
        Dim result As New List(Of TaxiPath)
        Try
            If gAcft IsNot Nothing AndAlso gAcft.TaxiRoute IsNot Nothing AndAlso gAcft.TaxiRoute.Paths IsNot Nothing Then
                result.AddRange(gAcft.TaxiRoute.Paths)
            End If
        Catch ex As Exception
            Trace.WriteLine("FindTaxiRoute: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Completes a takeoff clearance: the departure heading or the flight plan's first fix, the
    ''' expected frequency change, and the items the pilot has to read back.
    ''' </summary>
    Private Sub FinishTakeoffClearance(ByRef AtcText As String, si As SpeechInteraction, ByRef DisplayText As String, Optional Silent As Boolean = False)
        If gATC.AssignedHeading > 0 Then
            AtcText &= ", fly heading " & GenerateHeadingPhonetic(gATC.AssignedHeading)
            AddNeedsReadBack(PhraseSubject.Heading, CStr(gATC.AssignedHeading))
        End If
        If gATC.AssignedRunway IsNot Nothing Then AddNeedsReadBack("RUNWAY", gATC.AssignedRunway.SpokenName)
        gATCFlt.State.State = If(gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.VFR, FlightState.TakeoffVFR, FlightState.TakeoffIFR)
        If Not Silent Then AtcText &= "."
    End Sub

    Private Sub FlightOnCenter(ByRef ReplyWILCO As String, R As SpeechInteraction, ByRef CallSign As String)
        FlightOnPNI(ReplyWILCO, R, CallSign)
    End Sub

    Private Sub FlightOnGround(ByRef ReplyWILCO As String, R As SpeechInteraction, ByRef CallSign As String)
        FlightOnPNI(ReplyWILCO, R, CallSign)
    End Sub

    ''' <summary>
    ''' A call to this controller outside its own departure or ground work: the call kinds (ProcessVerbs)
    ''' and then the subjects of the call (PopulateRadioReadback) get their replies.
    ''' </summary>
    Private Sub FlightOnPNI(ByRef ReplyWILCO As String, R As SpeechInteraction, ByRef CallSign As String)
        ProcessVerbs(ReplyWILCO, R, CallSign)
        PopulateRadioReadback(ReplyWILCO, R, CallSign)
    End Sub

    Private Sub FlightOnTWR(ByRef ReplyWILCO As String, R As SpeechInteraction, ByRef CallSign As String)
        FlightOnPNI(ReplyWILCO, R, CallSign)
    End Sub

    Private Sub FlightOnUnicom(ByRef ReplyWILCO As String, R As SpeechInteraction)
        FlightOnPNI(ReplyWILCO, R, "")
    End Sub

    Public Class FlightStateConditions
        Public Const Departing As String = "Departing"
    End Class

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub FlightSwap(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Function FlightSwapValue(Name As String) As String
        Return GetATCValue(Name)
    End Function

    Private Const FlyRunwayHeading As String = " fly runway heading "

    Private Const FlyRunwayHeadingCPDLC As String = "FLY RUNWAY HEADING "

    Private Const Frequency As String = "Frequency"

    Private Function FrequencyHandoffInstructions(Brief As Boolean) As String
        Return GetATCSignoff(Brief)
    End Function

    Private Sub GCTL_CTL_LOADED_INSTRUCTIONS(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        ControllerIsCallingPilot(sMsgText, Ix, gETX)
    End Sub

    Private Sub GCTL_CTL_PARKING_ON_FINAL(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        ControllerIsCallingPilot(sMsgText, Ix, gETX)
    End Sub

    ''' <summary>The controller answers a call made to it: its name and "go ahead".</summary>
    Private Sub GCTL_CTL_SHUTDOWN_DELIVERY(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        msg &= " " & ATC.SpokenName & ", go ahead."
        ocResponse = "Go ahead"
    End Sub

    Private Sub GCTL_CTL_SHUTDOWN_DELIVERY_CARGO(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        GCTL_CTL_SHUTDOWN_DELIVERY(sMsgText, Ix, gETX)
    End Sub

    Private Sub GCTL_CTL_TAXI_INSTRUCTIONS(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        ControllerIsCallingPilot(sMsgText, Ix, gETX)
    End Sub

    Private Function GetATCValue(Name As String) As String
        If SpeechVariables.ContainsKey(Name) Then Return SpeechVariables(Name)
        Return ""
    End Function

    Private Function GetATISCode(Key As String) As String
        Return GetATCValue(Key)
    End Function

    ''' <summary>"descend at pilot's discretion, maintain ..." for the assigned altitude at the airport.</summary>
    Private Function GetAllowDescentText(Optional Immediate As Boolean = False, Optional Apt As Airport = Nothing, Optional WithAltimeter As Boolean = False) As String
        Dim s As String = If(Immediate, " descend and maintain ", " descend at pilot's discretion, maintain ") & gATC.SpokenAssignedAltitude(TransitionAltitude)
        If WithAltimeter AndAlso Apt IsNot Nothing Then s &= ". " & Apt.SpokenName & " altimeter " & gATCFlt.SpokenAltimeterSetting
        Return s & "."
    End Function

    Private Function GetAltimeterPhrase(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        Return ", altimeter " & gATCFlt.SpokenAltimeterSetting
    End Function

    Private Const GetArrivalCategorys As String = "GetArrivalCategorys"

    Private Function GetClosingPhrase(Optional Brief As Boolean = False) As String
        Return GetATCSignoff(Brief)
    End Function

    ''' <summary>The end of a hand-off: the sign-off.</summary>
    Private Function GetContactInstructions(Brief As Boolean) As String
        Return "." & GetATCSignoff(Brief)
    End Function

    ''' <summary>Whom to contact instead: the controller the flight is assigned to.</summary>
    Private Function GetControllerContactPhrase(Brief As Boolean) As String
        Return HandoffToPreviouslyAssignedController(Brief)
    End Function

    Private Function GetControllerIFRFreq(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        If gATC.AssignedATCController Is Nothing Then Return ""
        Return gATC.SpokenAssignedATCController & " on " & gATC.SpokenAssignedFreq
    End Function

    Private Const GetDepartureRunways As String = "GetDepartureRunways"

    ''' <summary>The runway the named item stands for (UpdateICAOCodes), or "".</summary>
    Private Function GetICAOCodes(Key As String) As String
        Return GetATCValue(Key)
    End Function

    Private Const GetIFRArrivalProcedures As String = "GetIFRArrivalProcedures"

    Private Const GetIFRDepartureProcedures As String = "GetIFRDepartureProcedures"

    Private Function GetLandingInstructions(Optional WithWind As Boolean = True, Optional Apt As Airport = Nothing, Optional SetState As Boolean = False) As String
        Return ClearedToLand(WithWind, Apt, SetState)
    End Function

    ''' <summary>The traffic pattern to enter for the assigned runway.</summary>
    Private Function GetPatternEntryInstructions(ByRef Rtn As String, ByRef SugRes As String) As String
        If gATC.AssignedRunway Is Nothing Then Return ""
        Dim s As String = " Enter " & gATC.AssignedRunway.CurrentPatternDirection & " for runway " & gATC.SpokenAssignedRunway & "."
        Rtn &= s
        SugRes = s.Trim
        Return s
    End Function

    Private Const GetRandomRunwayDirection As String = "GetRandomRunwayDirection"

    ''' <summary>The pilot's call sign for the end of a readback ("..., November one two three alpha bravo").</summary>
    Private Function GetReadbackCallsign(Optional Brief As Boolean = False) As String
        If Me.ATC IsNot Nothing Then Return Me.ATC.PreferredSpokenUserCallSign
        Return If(Brief, gATCFlt.SpokenShortCallSign, gATCFlt.SpokenCallSign)
    End Function

    ''' <summary>The approach type the pilot asked for (ILS, RNAV, VOR, NDB, visual...), or "".</summary>
    Private Function GetRequestedApproach(si As SpeechInteraction) As String
        If si Is Nothing Then Return ""
        Dim a As String = si.GetSubjectValue("approach")
        If String.IsNullOrEmpty(a) Then Return ""
        Return a.Replace(" ", "").ToUpper
    End Function

    ''' <summary>The runway name the pilot asked for ("27L"), or "".</summary>
    Private Function GetRequestedRunway(si As SpeechInteraction) As String
        If si Is Nothing Then Return ""
        Return SpokenRunwayToRunwayName(si.GetSubjectValue("RUNWAY"), True)
    End Function

    Private Function GetRunwayNumberFromSpeech(si As SpeechInteraction) As String
        Return GetRequestedRunway(si)
    End Function

    Private Const GetScratchPad As String = "GetScratchPad"

    Private Function GetSpokenATCFreq() As String
        Return ATC.SpokenFrequency
    End Function

    Private Const GetTrafficPattern As String = "GetTrafficPattern"

    Private Function GetTransitionLevelText(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        Return ", transition level " & GenerateAltitudePhonetic(TransitionFlightLevelAltitude, TransitionAltitude)
    End Function

    Private Const GetVFRFlightFollowing As String = "GetVFRFlightFollowing"

    Private Const GetVisaulFliteRules As String = "GetVisaulFliteRules"

    Private Function GetWeatherPhrase(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        If Apt Is Nothing Then Return ""
        Return " " & Apt.SpokenName & " weather, " & gATCFlt.SpokenWinds(Apt) & ", altimeter " & gATCFlt.SpokenAltimeterSetting & "."
    End Function

    ''' <summary>Nothing on the runway or its final: the take-off clearance.</summary>
    Private Sub GoAheadForDepartureFromRunway(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String, ClearOfTraffic As Boolean)
        AtpHandler(msg, si, ocResponse, ClearOfTraffic)
    End Sub

    ''' <summary>A question without a subject the controller knows: the current conditions.</summary>
    Private Sub HandleGetInformationRequest(ByRef pMsg As String, si As SpeechInteraction, ByRef pQuickTip As String)
        GetInformationResponse(pMsg, ATC, CONDITIONS, "", Nothing)
    End Sub

    ''' <summary>A check-in while the flight is still another controller's: it is sent back there.</summary>
    Private Sub HandleNoComController(ByRef strTmp As String, ByRef strATCHOT As String)
        If gATC.AssignedATCController Is Nothing Then
            strTmp &= " unable, no radar service on this frequency."
            Return
        End If
        strTmp &= HandoffToPreviouslyAssignedController()
        strATCHOT = "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
    End Sub

    Private Sub HandleTriggerTurnToHeading(ByRef AtcText As String, ByRef PilotText As String, Immediate As Boolean, SpeakHeading As Boolean, Silent As Boolean, Direction As TurnDirection)
        DoTurnToNewHeading(AtcText, PilotText, Immediate, SpeakHeading, Silent, Direction)
    End Sub

    Public Class HandledTrigger
        Public Const DirectDestinations As String = "DirectDestinations"
        Public Const DirectToSTAR As String = "DirectToSTAR"
        Public Const LandingRequestMade As String = "LandingRequestMade"
        Public Const LandingRequestTimer As String = "LandingRequestTimer"
    End Class

    Private HandoffFreq As Single

    Private Function HandoffToPreviouslyAssignedController(Optional Brief As Boolean = False) As String
        If gATC.AssignedATCController Is Nothing Then Return ""
        Return " contact " & gATC.SpokenAssignedATCController & " on " & gATC.SpokenAssignedFreq & "."
    End Function

    ''' <summary>The pilot reports at the holding point: the tower's sequencing at the runway.</summary>
    Private Sub HoldPointTakeOffClearance(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        ATCClearedForDepartureWhenReady(Readback, sCall, Chime)
    End Sub

    Private Const HoldingShort As String = "HoldingShort"

    Private Const IFR_ARRIVAL_CAN_CONTACT_TOWER As String = "IFR_ARRIVAL_CAN_CONTACT_TOWER"

    Private Const IFR_VFR As String = "IFR_VFR"

    Private Const INPUTVAR_ASSIGNEDALTITUDE As String = "INPUTVAR_ASSIGNEDALTITUDE"

    ''' <summary>Traffic is departing from the runway while the line-up position is free: the flight lines up behind it.</summary>
    Private Sub IdentifyNextAircraftToDepart(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        msg &= ", behind the departing traffic, "
        LineUpOnRunway(msg, si, ocResponse)
    End Sub

    Private Const Inbound As String = "Inbound"

    ''' <summary>The pilot calls inbound to land.</summary>
    Private Sub InboundPopup(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        CALLSIGNLandingClearanceRequest(Readback, sCall, Chime)
    End Sub

    ''' <summary>The approach clearance for the assigned approach and runway; the flight is cleared for the approach.</summary>
    Private Sub Instruct_Approach_Clearance(ByRef transmit As String, si As SpeechInteraction, ByRef displayInstructionText As String)
        If gATC.AssignedRunway Is Nothing Then Return
        transmit &= gATCApprClearedTo & ApproachSpokenName() & "."
        displayInstructionText = "CLEARED " & ApproachSpokenName().ToUpper
        gATCFlt.State.State = FlightState.ClearedForApproach
    End Sub

    ''' <summary>What the hand-off to ground is for.</summary>
    Private Function IntentionCommand(Brief As Boolean) As String
        Return If(Brief, "", "for taxi.")
    End Function

    Private Const Intentions As String = "Intentions"

    ''' <summary>Route points that are not navigation fixes (top of climb/descent, vector points).</summary>
    Private Function IsExcludedRouteWaypoint(Wpt As FPWpt) As Boolean
        If Wpt Is Nothing OrElse String.IsNullOrEmpty(Wpt.Identifier) Then Return True
        Return {"TOC", "TOD", "VECTORS", "MANSEQ"}.Contains(Wpt.Identifier.ToUpper) OrElse Wpt.ManualTermination
    End Function

    ''' <summary>SID waypoints that end in a vector (manual termination).</summary>
    Private Function IsSIDVectorWaypoint(Wpt As FPWpt) As Boolean
        Return Wpt IsNot Nothing AndAlso (Wpt.ManualTermination OrElse (Wpt.Identifier IsNot Nothing AndAlso Wpt.Identifier.ToUpper.Contains("VECTOR")))
    End Function

    Private Const JoinCircuit As String = "JoinCircuit"

    ''' <summary>The pilot joins the circuit: in the pattern, to report on final.</summary>
    Private Sub JoinCircuitReport(ByRef Readback As String, sCall As SpeechInteraction, Silent As Object, Chime As Object)
        gATCFlt.State.State = FlightState.LandingPattern
        Readback &= kRogerMsg & " Report final runway " & gATC.SpokenAssignedRunway & "."
    End Sub

    Private Const JoinWithSpaces As String = " "

    Private Const Land As String = "Land"

    ''' <summary>The arrival's STAR in the landing request: a turn toward it when asked, direct to its first fix or descending via it.</summary>
    Private Sub LandingMsg(ByRef pLandingMsg As String, ByRef pLandingReadback As String, DirectToSTAR As Boolean, Optional Turn As Boolean = False, Optional SpeakHeading As Boolean = True, Optional Direction As TurnDirection = TurnDirection.ShortestTurn)
        If Turn Then DoTurnToNewHeading(pLandingMsg, pLandingReadback, False, SpeakHeading, False, Direction)
        Dim star As STARPlan = gATC.AssignedSTAR
        If star Is Nothing Then Return
        If DirectToSTAR Then
            pLandingMsg &= " proceed direct " & GeneratePhonetic(star.ActiveWaypoints.First.Identifier) & ","
            pLandingReadback &= " proceed direct " & GeneratePhonetic(star.ActiveWaypoints.First.Identifier) & ","
        End If
        pLandingMsg &= " descend via the " & star.SpokenName & " arrival"
        pLandingReadback &= " descend via the " & star.SpokenName & " arrival"
    End Sub

    ''' <summary>After touchdown: the landing roll state and the instruction to vacate the runway.</summary>
    Private Sub LandingRoll(ByRef AtcText As String, si As SpeechInteraction, ByRef DisplayText As String)
        gATCFlt.State.State = FlightState.LandingRoll
        AtcText &= " exit the runway when able, remain this frequency."
        DisplayText = "EXIT RUNWAY WHEN ABLE"
    End Sub

    Private LastCommandedHeading As Integer

    Private LastNewAssignedHeading As Integer

    Private Sub LineUpAndWait(ByRef AtcText As String, si As SpeechInteraction, ByRef DisplayText As String, Optional NoDelay As Boolean = False)
        If NoDelay Then
            NoDelayLineUpAndWait(AtcText, si, DisplayText)
        Else
            ClearedToLineUpAndWait(AtcText, si, DisplayText)
        End If
    End Sub

    Private Sub LineUpOnRunway(ByRef AtcText As String, si As SpeechInteraction, ByRef DisplayText As String)
        NoDelayLineUpAndWait(AtcText, si, DisplayText)
    End Sub

    Private Sub LineUpTakeOffClearance(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        ATCClearedForDepartureWhenReady(Readback, sCall, Chime)
    End Sub

    Private Const LinedUp As String = "LinedUp"

    ''' <summary>The pilot reports lined up: at the take-off point, cleared once runway and final are clear.</summary>
    Private Sub LinedUpOnRunway(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        gATCFlt.State.State = FlightState.AtTakeoffPoint
        If gATCFlt.State.IsRunwayClear(gATC.AssignedRunway, True) AndAlso gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then
            Readback &= If(Readback.TrimEnd.EndsWith(","), "", ", ")
            ClearedForTakeoff(Readback, sCall, Chime)
        Else
            Readback &= ", hold position."
            Chime = "Hold position"
        End If
    End Sub

    ''' <summary>The pilot leaves the circuit: the frequency change is approved.</summary>
    Private Sub LocalCircuitExit(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        gATCFlt.State.State = FlightState.DepartureVFR
        Readback &= ", frequency change approved." & GetATCSignoff()
        Chime = "Frequency change approved"
    End Sub

    Private Const LocalCircuitsExit As String = "LocalCircuitsExit"

    Public Class LongHandledTriggerType
        Public Const DescendToDesiredAltitudeAfterLeavingMinControllerAssignedAltitude As String = "DescendToDesiredAltitudeAfterLeavingMinControllerAssignedAltitude"
    End Class

    Private Const MESSAGE_AIRCRAFT_ON_FINAL_WITH_APPR_MODE As String = "MESSAGE_AIRCRAFT_ON_FINAL_WITH_APPR_MODE"

    Private Const MESSAGE_CLIMB_ALT As String = "MESSAGE_CLIMB_ALT"

    Private Const MESSAGE_INTERCEPT_ARPT_FINAL As String = "MESSAGE_INTERCEPT_ARPT_FINAL"

    Private Const MESSAGE_ON_FINAL_1 As String = "MESSAGE_ON_FINAL_1"

    Private Const MESSAGE_RUNWAY As String = "MESSAGE_RUNWAY"

    Private Const MESSAGE_RUNWAY_COUNTER As String = "MESSAGE_RUNWAY_COUNTER"

    Private Const MESSAGE_VECTORS_TO_FINAL As String = "MESSAGE_VECTORS_TO_FINAL"

    ''' <summary>The destination's weather, called out to an arrival.</summary>
    Private Function MakeCallout(Brief As Boolean, Apt As Airport, x As Boolean) As String
        Return GetWeatherPhrase(Brief, Apt, x)
    End Function

    Private Const NEVER_SATISFIED_PHASE_OF_FLIGHT As String = "NEVER_SATISFIED_PHASE_OF_FLIGHT"

    Private Const NOTIFY_CLEARED_DIRECT_TO As String = "NOTIFY_CLEARED_DIRECT_TO"

    Private Const NOTIFY_CLEARED_DOWN_TO_ALTITUDE As String = "NOTIFY_CLEARED_DOWN_TO_ALTITUDE"

    Private Const NOTIFY_DIRECT_TO_AIRPORT As String = "NOTIFY_DIRECT_TO_AIRPORT"

    Private Const NOTIFY_ENTERED_MY_AIRSPACE As String = "NOTIFY_ENTERED_MY_AIRSPACE"

    Private Const NOTIFY_HANDOFF_TO_TOWER As String = "NOTIFY_HANDOFF_TO_TOWER"

    Private Const NOTIFY_REACHED_APPROACH_RADIUS As String = "NOTIFY_REACHED_APPROACH_RADIUS"

    Private Const NOTIFY_READY_TO_LAND As String = "NOTIFY_READY_TO_LAND"

    Private Function NameTower(Optional Brief As Boolean = False) As String
        If gATC.AssignedATCController Is Nothing Then Return ""
        Return gATC.AssignedATCController.SpokenName
    End Function

    Private Sub NoApproachAssignedInstruction(ByRef cAnswer As String, ByRef cTriggerStr As String)
        cAnswer &= gNoFinalApproachFound
        cTriggerStr = gNoFinalApproachFound.Trim
    End Sub

    Private Const NoAvailableControllersCPDLC As String = "NO CONTROLLER AVAILABLE, REMAIN THIS FREQUENCY"

    Private Const NoAvailableControllersSpeech As String = "no other controller is available, remain this frequency."

    Private Function NoTowerAdvisory() As String
        Return " No tower in operation, announce your intentions on the common traffic frequency."
    End Function

    ''' <summary>The controller volume setting changed: the tuned controller speaks at the new volume.</summary>
    Private Sub OnControllerVolumeChanged()
        If Me.ATC IsNot Nothing Then SetCurrentControllerVolume(Me.ATC)
    End Sub

    Private Const Overhead As String = "Overhead"

    Private Const POSITION_REQUEST As String = "POSITION_REQUEST"

    Private Const Passing As String = "Passing"

    Private Const PercentageSayAgain As String = ". "

    Private Const Position As String = "Position"

    ''' <summary>The pilot reports position: the reported altitude is noted and acknowledged.</summary>
    Private Sub PositionReport(ByRef Readback As String, sCall As SpeechInteraction)
        gATCFlt.LastReportedAltitude = gAcft.IndicatedAltitudeMSL
        Readback &= kRogerMsg
    End Sub

    ''' <summary>The flight is off the heading it was given: the heading again, on every other check.</summary>
    Private Function PrepareToDescend(ByRef Rtn As String, ByRef SugRes As String, Tracking As Boolean, Immediate As Boolean, Silent As Boolean, Direction As TurnDirection) As String
        If Not Tracking OrElse gATC.AssignedHeading = 0 Then Return ""
        gATC.NewAssignedHeading = gATC.AssignedHeading
        DoTurnToNewHeading(Rtn, SugRes, Immediate, True, Silent, Direction)
        Return Rtn
    End Function

    ''' <summary>Down to the approach's first altitude.</summary>
    Private Sub ProcessApproachTransitionDescent(ByRef rs As String, ByRef rst As String, Spoken As Boolean)
        rOnReachedVectoredApproachTODDistance(rs, rst)
    End Sub

    Private Function ProcessMETARCloudConditions(Optional Brief As Boolean = False, Optional Apt As Airport = Nothing, Optional x As Boolean = False) As String
        If Apt Is Nothing OrElse Apt.CurrentWeather Is Nothing Then Return ""
        Return ", " & SpokenSkyCondition(Apt.CurrentWeather.SkyCondition)
    End Function

    ''' <summary>Cross the arrival's next fix at its altitude.</summary>
    Private Sub ProcessSTARCrossingDescent(ByRef rs As String, ByRef rst As String, Spoken As Boolean)
        If gATCFlt.NextWaypoint Is Nothing OrElse gATCFlt.NextWaypoint.FirstAltitude <= 0 Then Return
        gATC.AssignedAltitude = CInt(gATCFlt.NextWaypoint.FirstAltitude)
        rs &= ", cross " & GeneratePhonetic(gATCFlt.NextWaypoint.Identifier) & " at " & gATC.SpokenAssignedAltitude(TransitionAltitude) & "."
        rst = "Cross " & gATCFlt.NextWaypoint.Identifier & " at " & gATC.SpokenAssignedAltitude(TransitionAltitude)
    End Sub

    ''' <summary>A descent request on an arrival: descend via it.</summary>
    Private Sub ProcessSTARDescentRequest(ByRef rs As String, ByRef rst As String)
        If gATC.AssignedSTAR Is Nothing Then Return
        gATCFlt.State.State = FlightState.STARDescent
        rs &= ", descend via the " & gATC.AssignedSTAR.SpokenName & " arrival."
        rst = "Descend via the " & gATC.AssignedSTAR.SpokenName & " arrival"
    End Sub

    ''' <summary>A flight-following flight still in the tower's airspace stays with the tower until clear of it.</summary>
    Private Sub ProcessTowerHandoff(ByRef response As String, ByRef displayText As String)
        response &= ", " & VFRStayOnTower(False)
        displayText &= " REMAIN THIS FREQUENCY"
    End Sub

    ''' <summary>The word is spoken in its plain form wherever the text has it in another case.</summary>
    Private Sub PronunciationCorrect(Word As Object, ByRef Text As String)
        Text = Text.Replace(" " & StrConv(CStr(Word), VbStrConv.ProperCase) & " ", " " & CStr(Word) & " ")
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub PublishGateInstruction(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub PublishInstruction(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Const QUESTION As String = "QUESTION"

    Private Const REQFIX_AIRCRAFT As String = " reqfix aircraft "

    ''' <summary>The weather at the destination: its wind and altimeter.</summary>
    Private Sub REQUESTCurrentConditionsAtArrivalAirport(ByRef ATCSpeechOutput As String, ByRef TTSPhrase As String)
        Dim dest As Airport = If(gATCFlightPlan Is Nothing, Airport, gATCFlightPlan.DestinationAirport)
        If dest Is Nothing Then Return
        ATCSpeechOutput &= GetWeatherPhrase(False, dest, False)
        TTSPhrase = dest.SpokenName & GetAltimeterPhrase(False, dest, False)
    End Sub

    Private Const REQUEST_ALTIMETER As String = "REQUEST_ALTIMETER"

    Private Const REQUEST_RWY_NUMBER As String = "REQUEST_RWY_NUMBER"

    ''' <summary>
    ''' A take-off call to a radar controller: at a towered field the flight is sent to the tower, elsewhere
    ''' it is released for departure.
    ''' </summary>
    Private Sub RadarAtpHandler(ByRef sRsp As String, si As SpeechInteraction, ByRef sReadOnBak As String)
        If Airport IsNot Nothing AndAlso Airport.TowerControllers.Count > 0 AndAlso gATC.AssignTowerController(Airport) Then
            sRsp &= " contact tower on " & gATC.SpokenAssignedFreq & "."
            sReadOnBak = "Contact tower on " & gATC.SpokenAssignedFreq
            Return
        End If
        gATCFlt.State.State = If(gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.IFR, FlightState.TakeoffIFR, FlightState.TakeoffVFR)
        sRsp &= " released for departure runway " & gATC.SpokenAssignedRunway & ", report airborne."
        sReadOnBak = "Released for departure runway " & gATC.SpokenAssignedRunway
    End Sub

    ''' <summary>The controller works the flight by radar: a center, departure, approach or radar controller.</summary>
    Private ReadOnly Property RadarContact As Boolean
        Get
            Return ATC IsNot Nothing AndAlso (ATC.IsCenter OrElse ATC.IsDeparture OrElse ATC.IsApproach OrElse ATC.IsRadarDirector)
        End Get
    End Property

    Private Sub ReadBackFlightAssignmentsVFR(ByRef Readback As String, interaction As SpeechInteraction, ByRef Callback As String)
        ReadBackVFRDeparture(Readback, interaction, Callback)
    End Sub

    ''' <summary>The pilot reads back an approach clearance: the altitude given is checked, else the read-back stands.</summary>
    Private Sub ReadbackApproach(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If SpokenAirportTaxiNames.ContainsKey("InitialAltitude") AndAlso ControllerIsApproach() Then
            APP_CTL_CREW_CONFIRMATION(msg, si, ocResponse)
        Else
            ResetCallSign(msg, "")
        End If
    End Sub

    ''' <summary>The pilot reads back a direct-to: the off-course checks wait while the flight turns.</summary>
    Private Sub ReadbackDirectTo(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        gATC.AssignedHeading = 0
        gATCFlt.State.StartDirectToWait(gDirectToPauseSeconds)
        ResetCallSign(msg, "")
    End Sub

    ''' <summary>
    ''' The pilot reads back a hand-off: a wrong frequency gets the assigned one again, a right one the
    ''' controller's sign-off.
    ''' </summary>
    Private Sub ReadbackFrequency(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If gATC.AssignedATCController Is Nothing OrElse ReferenceEquals(gATC.AssignedATCController, ATC) Then
            msg &= kRogerMsg
            Return
        End If
        ' The digits said ("one two four point zero") against the assigned frequency's (124.000).
        Dim said As String = CStr(SpokenSmallNumberToSingle(si.GetSubjectValue(gsPhraseTypeFrequency))).TrimEnd("0"c)
        If said <> gATC.AssignedFreq.ToString("0.000", Globalization.CultureInfo.InvariantCulture).Replace(".", "").TrimEnd("0"c) Then
            msg &= " Negative," & HandoffToPreviouslyAssignedController()
            ocResponse = "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
            AddNeedsReadBack(gsPhraseTypeFrequency, gATC.SpokenAssignedFreq)
            Return
        End If
        RemoveNeedsReadback(gsPhraseTypeFrequency)
        msg &= GetATCSignoff()
    End Sub

    ''' <summary>The pilot reads back a heading: checked against the assigned one.</summary>
    Private Sub ReadbackHeading(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        RemoveNeedsReadback(PhraseSubject.Heading)
        ProcessHeadingReadBack(msg, si)
    End Sub

    ''' <summary>The tone that marks a readback the controller expects.</summary>
    Private Sub ReadbackSound()
        If gPlaySpeechTone Then PlaySpeechRecognizedTone()
    End Sub

    ''' <summary>The pilot reads back a speed: checked against the active restriction.</summary>
    Private Sub ReadbackSpeed(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ProcessSpeedRestriction(msg, si, False)
    End Sub

    ''' <summary>The pilot reads back a squawk: checked against the assigned code.</summary>
    Private Sub ReadbackSquawk(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ATCSquawkHandler(msg, si, False, ocResponse)
    End Sub

    Private Const ReadyForDeparture As String = "ReadyForDeparture"

    ''' <summary>After a clearance the flight talks to the controller it is assigned to, once its radio is on that frequency.</summary>
    Private Sub RefreshControllerState()
        If gATC.AssignedATCController Is Nothing OrElse ReferenceEquals(ATC, gATC.AssignedATCController) Then Return
        If gRadioStack.ActiveComFrequency <> gATC.AssignedATCController.FreqFull Then Return
        ATC = gATC.AssignedATCController
        InitSpeechSynth()
    End Sub

    Private Sub RemoveATCValue(Name As String)
        SpeechVariables.Remove(Name)
    End Sub

    Public Class Report
        Public Const Altitude As String = "Altitude"
        Public Const Arrival As String = "Arrival"
    End Class

    Private Const ReportAtDescentPoint As String = "ReportAtDescentPoint"

    Private Sub ReportEstablishedOnLocalizer(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ContactFAF(msg, si, ocResponse)
    End Sub

    Private Sub ReportInitialDescentAtSameAlertAltitude(ByRef inResults As String, ByRef inPilotResults As String)
        ReportAlert2AlertAltitude(inResults, inPilotResults)
    End Sub

    ''' <summary>The pilot reports overhead the field: to join the circuit.</summary>
    Private Sub ReportOverhead(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String, Silent As Object)
        JoinCircuitReport(Readback, sCall, Silent, Chime)
    End Sub

    Public Class Request
        Public Const ReportAtAltitude As String = "ReportAtAltitude"
    End Class

    Private RequestAirport As Airport

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub RequestCPDLCMessage(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Asks the pilot for a missing item of the call (e.g. the SID): records the question.</summary>
    Private Sub RequestSubject(Name As Object, Question As Object)
        SpeechVariables("Request_" & CStr(Name)) = CStr(Question)
    End Sub

    ''' <summary>Every read-back is complete: the reply is the call sign with the given words, and the call sign stands confirmed.</summary>
    Private Sub ResetCallSign(ByRef Buffer As String, Text As String)
        mCallSignMustBeConfirmed = False
        Buffer = GetReadbackCallsign() & Text
    End Sub

    ''' <summary>
    ''' Traffic on final: the flight holds short and is taxiing again; the state machine calls it number
    ''' one once it is back at the runway.
    ''' </summary>
    Private Sub ResetToTaxiingToClearTakeoffAfterLineUpAndWait(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        gATCFlt.State.State = FlightState.TaxiOut
        gATCFlt.State.LongHandledTriggers.Add(AcselsTriggers.NumberOneForDeparture)
        ATCHoldShortOfRunway(gATC.AssignedRunway, msg, si, ocResponse)
        msg &= ", traffic on final"
    End Sub


    ''' <summary>The pilot asks for an altitude.</summary>
    Private Sub RespondAltitude(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        DoSpokenCommandDescendSpokenAltitude(msg, si, ocResponse)
    End Sub

    ''' <summary>The pilot cancels IFR: the flight goes on VFR with the VFR code.</summary>
    Private Sub RespondCancelIFR(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If gATCFlightPlan IsNot Nothing Then gATCFlightPlan.Type = FlightPlanType.VFR
        gATCFlt.SetVFRSquawkCode()
        gATCFlt.State.State = FlightState.EnRouteVFR
        msg &= " IFR" & gsTextCancelReply & " Squawk " & gATCFlt.SpokenSquawkCode & "."
        ocResponse = "Squawk " & gATCFlt.SpokenSquawkCode
    End Sub

    ''' <summary>A later check-in on the same frequency: the reported altitude is noted and acknowledged.</summary>
    Private Sub RespondCheckIn(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        gATCFlt.LastReportedAltitude = gAcft.IndicatedAltitudeMSL
        msg &= kRogerMsg
    End Sub

    Private Sub RespondClearedApproach(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ReadbackApproach(msg, si, ocResponse)
    End Sub

    ''' <summary>The pilot reads back the landing clearance: the flight is cleared to land and nothing more is said.</summary>
    Private Sub RespondClearedToLand(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If gATCFlt.State.State <> FlightState.ClearedTouchAndGo Then gATCFlt.State.State = FlightState.ClearedToLand
        ResetCallSign(msg, "")
    End Sub

    ''' <summary>The pilot asks for flight following.</summary>
    Private Sub RespondFlightFollowing(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ProcessVFRFlightFollowingRequest(msg, si, ocResponse)
    End Sub

    ''' <summary>The pilot asks to hold: the holding instructions.</summary>
    Private Sub RespondHold(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        DoHoldInstructions(msg, ocResponse)
    End Sub

    ''' <summary>The pilot reports holding short: the flight holds short of the assigned runway.</summary>
    Private Sub RespondHoldShort(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        If gATC.AssignedRunway Is Nothing Then Return
        ATCHoldShortOfRunway(gATC.AssignedRunway, msg, si, ocResponse)
    End Sub

    ''' <summary>
    ''' The first check-in on this frequency: the controller takes the flight and answers with its name and
    ''' the altimeter. The destination's approach controller tells an arrival the approach to expect and
    ''' the altitude to descend to, which the crew reads back (APP_CTL_CREW_CONFIRMATION).
    ''' </summary>
    Private Sub RespondInitialContact(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        mReadbackValues(gsPhraseTypeWithYou) = ATC.Name
        gATCFlt.LastReportedAltitude = gAcft.IndicatedAltitudeMSL
        gATC.AssignedATCController = ATC
        Dim dest As Airport = If(gATCFlt.DestinationAirport, gATCFlightPlan?.DestinationAirport)
        msg &= " " & ATC.SpokenName & GetAltimeterPhrase(False, dest, False)
        ocResponse = ATC.SpokenName & GetAltimeterPhrase(False, dest, False)
        If Not ControllerIsApproach() OrElse dest Is Nothing OrElse ATC.Airport Is Nothing OrElse ATC.Airport.ICAO_Code <> dest.ICAO_Code Then
            msg &= "."
            Return
        End If
        If gATC.AssignedRunway Is Nothing OrElse gATC.AssignedRunway.Airport Is Nothing OrElse gATC.AssignedRunway.Airport.ICAO_Code <> dest.ICAO_Code Then
            dest.SetUpForArrival(gATCFlightPlan, True, False)
        End If
        Dim alt As Integer = gATCFlt.FlightMinAltitude
        If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.ActiveWaypoints.Count > 0 Then alt = Math.Max(alt, CInt(gATC.AssignedApproach.ActiveWaypoints.First.FirstAltitude))
        alt = CInt(Math.Ceiling(alt / 1000.0) * 1000)
        If gATC.AssignedAltitude > 0 AndAlso alt >= gATC.AssignedAltitude Then alt = gATC.AssignedAltitude
        ' Both, as an assignment is made: a new altitude left from an earlier climb would be given
        ' again by the off-altitude check once cleared for the approach.
        gATC.AssignedAltitude = alt
        gATC.NewAssignedAltitude = alt
        gATCFlt.State.State = FlightState.APPRDescent
        msg &= "," & GetAllowDescentText(True, Nothing, False)
        ocResponse &= ", descend and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude)
            msg &= " Expect " & ApproachSpokenName() & "."
        ocResponse &= ", expect " & ApproachSpokenName()
        AddSubjectConverted(PhraseSubject.Altitude, CStr(alt))
        AddNeedsReadBack(PhraseSubject.Altitude, gATC.SpokenAssignedAltitude(TransitionAltitude))
        AddSpokenValue("InitialAltitude", CStr(alt))
    End Sub

    ''' <summary>The pilot asks to land.</summary>
    Private Sub RespondLandingRequest(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        CALLSIGNLandingClearanceRequest(msg, si, ocResponse)
    End Sub

    ''' <summary>The pilot reports a missed approach: climb to the minimum altitude, runway heading.</summary>
    Private Sub RespondMissedApproach(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        gATCFlt.State.State = FlightState.MissedApproach
        gATCFlt.State.LongHandledTriggers.Add("AbortedApproach")
        gATC.AssignedAltitude = gATCFlt.FlightMinAltitude
        msg &= ", go around," & FlyRunwayHeading & "climb and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude) & "."
        ocResponse = "Go around, fly runway heading, climb and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude)
    End Sub

    ''' <summary>The pilot asks to push back: approved.</summary>
    Private Sub RespondPushback(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        msg &= " push back approved."
        ocResponse = "Push back approved"
    End Sub

    ''' <summary>The pilot asks for radar contact: confirmed with the flight's position from the nearest airport.</summary>
    Private Sub RespondRadarCheckYourRadarContact(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        Dim apt As Airport = gAcft.NearestAirport
        msg &= " radar contact"
        If apt IsNot Nothing Then msg &= ", " & CInt(gAcft.GetDistanceToAirport(apt)) & " miles " & gAcft.getCompassBearingFromPosition(apt.Position) & " of " & apt.SpokenName
        msg &= "."
        ocResponse = "Radar contact"
    End Sub

    ''' <summary>The pilot reports ready for take-off: the tower's sequencing at the runway.</summary>
    Private Sub RespondReadyForTakeoff(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ATCClearedForDepartureWhenReady(msg, si, ocResponse)
    End Sub

    Private Sub RespondReportingLanding(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        CALLSIGNLandingClearanceRequest(msg, si, ocResponse)
    End Sub

    ''' <summary>The pilot asks to start: approved, with the altimeter.</summary>
    Private Sub RespondStartEngines(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        msg &= " start up approved" & GetAltimeterPhrase(False, Airport, False) & "."
        ocResponse = "Start up approved"
    End Sub

    Private Sub RespondWeatherRequest(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        GetInformationResponse(msg, ATC, WEATHER_REQUEST, "", Nothing)
    End Sub

    ''' <summary>The pilot resumes own navigation: the assigned heading ends.</summary>
    Private Sub ResumeOwnNorm(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        gATC.AssignedHeading = 0
        msg &= kRogerMsg
    End Sub

    Private Const RoMCPDLC As String = ""

    Private Function Router(Optional Brief As Boolean = False) As String
        Return GetATCSignoff(Brief)
    End Function

    Public Class SIPhraseSubjectName
        Public Const callsign As String = "callsign"
        Public Const runway As String = "RUNWAY"
    End Class

    Private Const SQUAWK As String = "SQUAWK"

    Private Const SQUAWK_CODE As String = "SQUAWK_CODE"

    Private Const SQUAWK_REQUEST As String = "SQUAWK_REQUEST"

    Private Const STARTag As String = "STARTag"

    ''' <summary>The pilot asks to repeat: the last transmission again.</summary>
    Private Sub SayAgain(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        If gLastTransmissions.ContainsKey(gATCFlt.CallSign) Then
            sMsgText = gLastTransmissions(gATCFlt.CallSign)
        Else
            sMsgText &= " Say again."
        End If
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SayAircraftSignOfAndSetListeningPause(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Const SayInSequence As String = ", "

    Private Sub SaySomethingMoreIdle(Name As Object)
        SpeechVariables.Remove(CStr(Name))
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub ScriptHook(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Function SelectSIDWaypoint(Wpt As FPWpt) As FPWpt
        Return Wpt
    End Function

    ''' <summary>The pilot asks to taxi: the taxi instructions.</summary>
    Private Sub SendTaxi(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ControllerIsCallingPilot(msg, si, ocResponse)
    End Sub

    Private Sub SendTaxiToRunway(ByRef msg As String, si As SpeechInteraction, ByRef ocResponse As String)
        ControllerIsCallingPilot(msg, si, ocResponse)
    End Sub

    ''' <summary>
    ''' The first words of the answer to a landing request: the destination's tower clears an IFR arrival
    ''' to land on its runway; another controller names the runway to expect there.
    ''' </summary>
    Private Sub SendToAtc(ByRef ATCSpeechOutput As String, ByRef TTSPhrase As String)
        Dim dest As Airport = If(gATCFlightPlan Is Nothing, Airport, gATCFlightPlan.DestinationAirport)
        If dest Is Nothing OrElse gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type <> FlightPlanType.IFR Then Return
        If gATC.AssignedRunway Is Nothing OrElse gATC.AssignedRunway.Airport Is Nothing OrElse gATC.AssignedRunway.Airport.ICAO_Code <> dest.ICAO_Code Then gATC.AssignedRunway = dest.GetArrivalRunway()
        If gATC.AssignedRunway Is Nothing Then Return
        If ControllerIsTower() AndAlso Airport IsNot Nothing AndAlso Airport.ICAO_Code = dest.ICAO_Code Then
            ATCSpeechOutput &= ClearedToLand(True, dest, True)
            TTSPhrase = "Cleared to land runway " & gATC.SpokenAssignedRunway
            gATCFlt.State.LongHandledTriggers.Add(FlightTrigger.ClearedToLand.ToString)
        Else
            ATCSpeechOutput &= " expect runway " & gATC.SpokenAssignedRunway & " at " & dest.SpokenName & "."
            TTSPhrase = "Expect runway " & gATC.SpokenAssignedRunway
        End If
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SetATCValue(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SetFlightSwapValue(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SetFlightVar(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SetFreqParameter(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SetProcessDataPair(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Sub SetReadbackValue(Name As String, Value As String)
        mReadbackValues(Name) = Value
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SetSpeechVariable(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SetSubject(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>The arrival changed: the approach to expect.</summary>
    Private Sub SetUpArrivalStrings(ByRef ReplyPhrase As String, ByRef Instructions As String)
        ReplyPhrase &= ", expect the " & ApproachSpokenName() & "."
        Instructions = "Expect the " & ApproachSpokenName()
    End Sub

    '''<summary>
    ''' The runway's approach of the given kind (as SetUpILSApproach does for an ILS) becomes the flight's
    ''' approach in its plan and, when asked, starts now: by vectors or along its fixes.
    ''' </summary>
    Private Sub SetUpRunwayApproach(ApprType As String, ByRef tRtn As String, ByRef SugRes As String, Rwy As Runway, Vectors As Boolean, StartApproachNow As Boolean)
        If Rwy Is Nothing OrElse Rwy.Airport Is Nothing Then Return
        Dim appr As ApproachPlan = Rwy.Airport.GetRecommendedApproachPlan(Rwy.Name, ApprType, gATCFlightPlan, gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan IsNot Nothing)
        If appr Is Nothing OrElse gATCFlightPlan Is Nothing Then
            tRtn &= "Unable to find an " & ApprType & " approach to runway " & Rwy.SpokenName & "."
            SugRes = "ATC_Runways"
            Return
        End If
        If appr.ActiveWaypoints Is Nothing OrElse appr.ActiveWaypoints.Count = 0 Then appr.Init()
        gATC.AssignedApproach = appr
        gATCFlightPlan.ActiveApproachPlan = appr
        gATCFlightPlan.BuildFPRoute()
        gATC.AssignedRunway = appr.Runway
        If Not StartApproachNow Then Return
        If Not Vectors Then
            SetUpNonVectoredApproach(tRtn, SugRes)
        ElseIf appr.SetUpVectoredApproach(gAcft.Position, If(gATCFlt.NextWaypoint Is Nothing, CInt(gAcft.MagHeading), gATCFlt.NextWaypoint.Track), gATCFlightPlan) Then
            gApproachIsVectored = True
            SetupVectorsApproach(tRtn, SugRes, False)
            gATCFlt.State.State = FlightState.IFRVectoredArrival
            gATCFlt.IsAwaitingVectorStart = False
        End If
    End Sub

    ''' <summary>A contact approach to the runway: cleared at once.</summary>
    Private Sub SetUpContactApproach(ByRef tRtn As String, ByRef SugRes As String, Rwy As Runway, Vectors As Boolean)
        If Rwy Is Nothing Then Return
        gATC.AssignedRunway = Rwy
        gATCFlt.State.State = FlightState.ClearedForApproach
        tRtn &= " cleared contact approach runway " & Rwy.SpokenName & "."
        SugRes = "Cleared contact approach runway " & Rwy.SpokenName
    End Sub

    Private Sub SetUpGPSApproach(ByRef tRtn As String, ByRef SugRes As String, Rwy As Runway, Vectors As Boolean, StartApproachNow As Boolean)
        SetUpRunwayApproach("GPS", tRtn, SugRes, Rwy, Vectors, StartApproachNow)
    End Sub

    ''' <summary>The runway's RNAV approach becomes the flight's approach and, when asked, starts now.</summary>
    Private Sub SetUpRNAVApproach(ByRef tRtn As String, ByRef SugRes As String, Rwy As Runway, Vectors As Boolean, StartApproachNow As Boolean)
        SetUpRunwayApproach("RNAV", tRtn, SugRes, Rwy, Vectors, StartApproachNow)
    End Sub

    ''' <summary>A VFR arrival to the runway: the traffic pattern to enter.</summary>
    Private Sub SetUpVFRApproach(ByRef tRtn As String, ByRef SugRes As String, Rwy As Runway, Vectors As Boolean)
        If Rwy Is Nothing Then Return
        gATC.AssignedRunway = Rwy
        gATCFlt.State.State = If(Vectors, FlightState.VFRVectoredArrival, FlightState.VFRArrival)
        tRtn &= " enter " & Rwy.CurrentPatternDirection & " for runway " & Rwy.SpokenName & "."
        SugRes = "Enter " & Rwy.CurrentPatternDirection & " for runway " & Rwy.SpokenName
    End Sub

    Private Sub SetUpVORApproach(ByRef sResp As String, ByRef sDirectToResp As String, bJustRunway As Boolean, bVector As Boolean)
        SetUpVOROrGPSApproach(sResp, sDirectToResp, bJustRunway, bVector)
    End Sub

    ''' <summary>A visual approach to the runway: the flight reports the field in sight.</summary>
    Private Sub SetUpVisualApproach(ByRef tRtn As String, ByRef SugRes As String, Rwy As Runway, Vectors As Boolean, StartApproachNow As Boolean, Spoken As Boolean)
        If Rwy Is Nothing Then Return
        gATC.AssignedRunway = Rwy
        gATC.AssignedApproachType = ApproachType.VisualStraightIn
        If StartApproachNow Then gATCFlt.State.State = FlightState.VectoredVisualApproach
        tRtn &= " expect visual approach runway " & Rwy.SpokenName & ", report the field in sight."
        SugRes = "Expect visual approach runway " & Rwy.SpokenName
    End Sub

    ''' <summary>The vectored approach just set up starts: the heading to its first fix.</summary>
    Private Sub SetupIntermediateDirection(ByRef sResp As String, ByRef sDirectToResp As String, Brief As Boolean)
        SetupVectorsApproach(sResp, sDirectToResp, Brief)
    End Sub

    Private Function SignOffPhrase(Optional Brief As Boolean = False) As String
        Return GetATCSignoff(Brief)
    End Function

    Public Enum SimVersion
        FSX
        Prepar3D_V4
        Prepar3D_V5
        MSFS2020
        XPlane_11
        XPlane_12
    End Enum

    Private Const Simtype As String = "Simtype"

    Private Sub SimtypeRequest(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        ControllerIsCallingPilot(Readback, sCall, Chime)
    End Sub

    ''' <summary>The arrival's descent clearance, spoken once.</summary>
    Private Function SpeakSTARClearance() As String
        If gATC.AssignedSTAR Is Nothing Then Return ""
        _STARDescentSpoken = True
        Dim s As String = GetReadbackCallsign() & ", descend via the " & gATC.AssignedSTAR.SpokenName & " arrival."
        Speak(gATCFlt.CallSign, s, "Descend via the " & gATC.AssignedSTAR.SpokenName & " arrival")
        Return s
    End Function

    Public Class SpeechInteractionItem
        Public Const Airport As String = "airport"
        Public Const IntendedLeg As String = "pattern"
        Public Const Intention As String = "landing_intention"
        Public Const Runway As String = "RUNWAY"
        Public Const landing As String = "landing"
    End Class

    Private Function SpokenCallsign(Optional Brief As Boolean = False) As String
        Return GetReadbackCallsign(Brief)
    End Function

    Private Function SpokenSignOff(Optional Brief As Boolean = False) As String
        Return GetATCSignoff(Brief)
    End Function

    Private Const Standard_Phrase_SAY_VFR_SERVICE_NOT_AVAILABLE As String = " VFR services are not available."

    ''' <summary>The pilot asks to start and push back: both approved.</summary>
    Private Sub StartPushRequest(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        RespondStartEngines(Readback, sCall, Chime)
        RespondPushback(Readback, sCall, Chime)
    End Sub

    Private Const StartUp As String = "StartUp"

    Private Const SubjectAltitude As String = "SubjectAltitude"

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub SubstituteSubject(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Const TIME_REQUEST As String = "TIME_REQUEST"

    Private Const TakeOff As String = "TakeOff"

    Private Const TakeOff2 As String = "TakeOff2"

    ''' <summary>The pilot asks for the take-off clearance.</summary>
    Private Sub TakeOffClearance(ByRef Readback As String, sCall As SpeechInteraction)
        AtpHandler(Readback, sCall, "")
    End Sub

    ''' <summary>The pilot reports airborne: the tower releases the flight as it leaves its airspace.</summary>
    Private Sub TakeOffReport(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        rOnReachedTowerRadius(Readback, Chime)
    End Sub

    Private Const Takeoff1 As String = "Takeoff1"

    Private Const Taxi As String = "Taxi"

    ''' <summary>The pilot asks to taxi: the taxi instructions.</summary>
    Private Sub TaxiRequest(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        ControllerIsCallingPilot(Readback, sCall, Chime)
    End Sub

    Private Sub Taxi_Instr_Rwy(ByRef sMsgText As String, Ix As SpeechInteraction, ByRef gETX As String)
        ControllerIsCallingPilot(sMsgText, Ix, gETX)
    End Sub

    Private Const ToAirport As String = "ToAirport"

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub Transfer(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>Records the handoff to the controller on the frequency; the pilot is expected there next.</summary>
    Private Sub TransferPilotTo(ControllerName As String, Freq As Single)
        gAssignFreqTime = Now
        AddRequestToLog("Transfer", ControllerName & " " & Freq.ToString("0.000"))
    End Sub

    Public Class Trigger
        Public Const IFRDepartureDelievry As String = "IFRDepartureDelievry"
    End Class

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub TriggerDynamicFlightTrigger(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>gUnitsOfMeasure values under the names some callers use.</summary>
    Public Enum UnitsOfMeasure
        English = InternationalUnitValue.US
        eEnglish = InternationalUnitValue.US
        Imperial = InternationalUnitValue.US
        Metric = InternationalUnitValue.Metric
    End Enum

    Private Function UntilPassingFinalApproachFixPhrase() As String
        Return " when passing the final approach fix."
    End Function

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub UpdateGlobalSpeechVariable(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    ''' <summary>The runway the named item now stands for.</summary>
    Private Sub UpdateICAOCodes(Key As String)
        If gATC.AssignedRunway IsNot Nothing Then UpdatePhrase(Key, gATC.AssignedRunway.SpokenName)
    End Sub

    ''' <summary>
    ''' Speech variables: the current value of each named item of the dialogue (assigned altitude,
    ''' frequency, runway, squawk...), read back by GetATCValue and the phrase builders.
    ''' </summary>
    Public ReadOnly Property SpeechVariables As New Dictionary(Of String, String)

    ''' <summary>Sets the current value of a speech variable, e.g. UpdatePhrase("Alt", 5000).</summary>
    Private Sub UpdatePhrase(Name As String, Value As Object)
        SpeechVariables(Name) = If(Value Is Nothing, "", Value.ToString)
    End Sub

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub UpdatePhraseSubject(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Const VFR As String = "VFR"

    Private Function VFRContactAtSuffix(Optional Brief As Boolean = False) As String
        Return If(Brief, "", ", remain VFR.")
    End Function

    Private Const VFRFromto As String = "VFRFromto"

    Private Function VFRShouldFlightFollow() As String
        Return " for flight following"
    End Function

    Private Function VFRStayOnTower(Optional Brief As Boolean = False) As String
        Return If(Brief, "", "remain this frequency until clear of the class delta airspace.")
    End Function

    Private Sub VFRTaxiRequest(ByRef Readback As String, sCall As SpeechInteraction, ByRef Chime As String)
        ControllerIsCallingPilot(Readback, sCall, Chime)
    End Sub

    Private Const VISIBILITY As String = "VISIBILITY"

    Private Const VORTACWptID As String = "VORTACWptID"

    ''' <summary>
    ''' The flight states in which a controller of this type answers flight triggers: the ground
    ''' states for delivery and ground, the runway and pattern states for towers, the airborne IFR
    ''' states for radar controllers; UNICOM/CTAF cover ground and pattern.
    ''' </summary>
    Private Function ValidTriggerStates(CtlrType As ATCControllerType?) As List(Of FlightState)
        Dim ground As FlightState() = {FlightState.FlightPlanFiled, FlightState.FlightPlanDelivered, FlightState.FlightPlanReadbackCorrect,
                                       FlightState.TaxiOut, FlightState.TaxiUnmonitored, FlightState.WaitingToCrossRunway,
                                       FlightState.AtDepartureRunway, FlightState.LandingRoll, FlightState.TouchAndGoLandingRoll, FlightState.TaxiIn}
        Dim tower As FlightState() = {FlightState.AtDepartureRunway, FlightState.NumberOneForDeparture, FlightState.WaitingForLineUpPositionClear,
                                      FlightState.ClearedToLineUpAndWait, FlightState.AtTakeoffPoint, FlightState.WaitingToCrossRunway,
                                      FlightState.ClearedForTakeoff, FlightState.TakeoffIFR, FlightState.TakeoffVFR, FlightState.DepartureVFR,
                                      FlightState.VFRArrival, FlightState.VFRFlightFollowArrival, FlightState.VFRVectoredArrival,
                                      FlightState.VectoredVisualApproach, FlightState.ClearedForApproach, FlightState.ClearedForVectoredApproach,
                                      FlightState.ClearedToLand, FlightState.ClearedTouchAndGo, FlightState.MissedApproach,
                                      FlightState.LandingPattern, FlightState.LandingRoll, FlightState.TouchAndGoLandingRoll}
        Dim radar As FlightState() = {FlightState.TakeoffIFR, FlightState.DepartureIFR, FlightState.DepartureVFRFlightFollowing,
                                      FlightState.EnRouteIFR, FlightState.EnRouteVFRFlightFollow, FlightState.IFRDescent, FlightState.STARDescent,
                                      FlightState.APPRDescent, FlightState.TODDescent, FlightState.IFRVectoredArrival, FlightState.STARArrival,
                                      FlightState.VFRFlightFollowArrival, FlightState.VectoredVisualApproach, FlightState.VFRVectoredArrival,
                                      FlightState.ClearedForApproach, FlightState.ClearedForVectoredApproach, FlightState.MissedApproach}
        If Not CtlrType.HasValue Then Return New List(Of FlightState)
        Select Case CtlrType.Value
            Case ATCControllerType.ClearanceDelivery, ATCControllerType.Remote_ClrDel, ATCControllerType.Clr_PreTaxi,
                 ATCControllerType.Ground, ATCControllerType.Clr_Gnd, ATCControllerType.GateControl
                Return ground.ToList
            Case ATCControllerType.Tower, ATCControllerType.Twr_Apr, ATCControllerType.Twr_Dep, ATCControllerType.Twr_FSS,
                 ATCControllerType.Info_Twr, ATCControllerType.Clr_Twr
                Return tower.ToList
            Case ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Gnd_Twr, ATCControllerType.UNICOM, ATCControllerType.CTAF,
                 ATCControllerType.MULTICOM, ATCControllerType.Twr_Uni
                Return ground.Union(tower).ToList
            Case Else
                Return radar.ToList
        End Select
    End Function

    ''' <summary>Keeps the current value of the named dialogue item in SpeechVariables.</summary>
    Private Sub ValidatePushFrequencies(Name As Object, Optional Value As Object = Nothing)
        SpeechVariables(CStr(Name)) = If(Value Is Nothing, "", CStr(Value))
    End Sub

    Private Const WEATHER_REQUEST As String = "WEATHER_REQUEST"

    Private Const WIND As String = "WIND"

    Private Const WTJP_BRIEFING As String = "WTJP_BRIEFING"

    Private Const WptMAWP As String = "WptMAWP"

    Private Const WptVectorAfterMAWP As String = "WptVectorAfterMAWP"

    Private Const WptVectorToFinal As String = "WptVectorToFinal"

    Private acftFile As New List(Of String)

    Private acftFolder As New List(Of String)

    Private blnSuppressVICALT As Boolean

    Private Const cTrace As String = "ProcessSpeechRecognized at "

    ''' <summary>The first en-route altitude: a flight still on a vector resumes its own navigation.</summary>
    Private Function checkenrouteflightinstructions(ByRef responseText As String, ByRef responseTextVoiceOut As String) As String
        gATCFlt.State.LongHandledTriggers.Add("enrouteifrstseq")
        If gATC.AssignedHeading = 0 OrElse gATCFlt.NextWaypoint Is Nothing Then Return ""
        gATC.AssignedHeading = 0
        Dim s As String = ", resume own navigation, direct " & GeneratePhonetic(gATCFlt.NextWaypoint.Identifier) & "."
        responseText &= s
        responseTextVoiceOut &= s
        Return s
    End Function

    Private cmdAirport As Airport

    Private Const fcontrollercleared As String = "fcontrollercleared"

    Private Const gATCApprClearedTo As String = " cleared "

    Private Const gATCDescendAndMaintain As String = " descend and maintain "

    Private Const gATCDescent As String = " arrival, descend via the arrival"

    Private Const gATCFlightCall As String = " cross "

    Private Const gATCForSequencing As String = " for sequencing."

    Private Const gATCMaintain As String = " maintain "

    Private Const gATCMayContinue As String = " roger, continue."

    Private Const gATCMessageNull As String = "roger"

    Private Const gATCNasTransitionRoute As String = " transition"

    Private Const gATCOn As String = " on "

    Private Const gATCPleaseHoldShort As String = " hold short "

    Private Const gATCRoute As String = " via "

    Private Const gATCRwy As String = " runway "

    Private Const gATCSaDacL As String = " say altitude."

    Private Const gATCUntil As String = " until established, maintain "

    Private Const gAcftSquawksModeC As String = "gAcftSquawksModeC"

    Public Class gArrRunwEx
        Public Const SpokenName As String = "SpokenName"
    End Class

    Public Const gChar As String = " "

    Private Const gFPTrimChar As String = "gFPTrimChar"

    Private Const gNoFinalApproachFound As String = " no published approach for this runway, expect vectors for a visual approach."

    Private Const gPreDefVectorFAF As String = "gPreDefVectorFAF"

    Private Const gPreDefVectorMAP As String = "gPreDefVectorMAP"

    Private Function gabv(p1 As Object) As String
        Return ""
    End Function

    Private Const gsCommandClearedForTakeoff As String = "gsCommandClearedForTakeoff"

    Private Const gsCommandDescendToAndMaintain As String = "gsCommandDescendToAndMaintain"

    Private Const gsCommandHold As String = "gsCommandHold"

    Private Const gsCommandHoldShort As String = "gsCommandHoldShort"

    Private Const gsCommandMissedApproach As String = "gsCommandMissedApproach"

    Private Const gsCommandPushback As String = "gsCommandPushback"

    Private Const gsCommandStartEngines As String = "gsCommandStartEngines"

    Private Const gsCommandTaxi As String = "gsCommandTaxi"

    Private Const gsCommandTaxiToRunway As String = "gsCommandTaxiToRunway"

    Private Const gsPhraseTypeAltitude As String = "gsPhraseTypeAltitude"

    Private Const gsPhraseTypeApproach As String = "gsPhraseTypeApproach"

    Private Const gsPhraseTypeAreaFacility As String = "gsPhraseTypeAreaFacility"

    Private Const gsPhraseTypeBelow As String = "gsPhraseTypeBelow"

    Private Const gsPhraseTypeCancelIFR As String = "gsPhraseTypeCancelIFR"

    Private Const gsPhraseTypeChangeFrequency As String = "gsPhraseTypeChangeFrequency"

    Private Const gsPhraseTypeCheckingIn As String = SubjCheckIn

    Private Const gsPhraseTypeClearanceType As String = "gsPhraseTypeClearanceType"

    Private Const gsPhraseTypeCleared As String = "gsPhraseTypeCleared"

    Private Const gsPhraseTypeContact As String = "gsPhraseTypeContact"

    Private Const gsPhraseTypeContactFrequency As String = "gsPhraseTypeContactFrequency"

    Private Const gsPhraseTypeDirectTo As String = "gsPhraseTypeDirectTo"

    Private Const gsPhraseTypeFAF As String = "gsPhraseTypeFAF"

    Private Const gsPhraseTypeFix As String = "gsPhraseTypeFix"

    Private Const gsPhraseTypeFlightFollowing As String = "gsPhraseTypeFlightFollowing"

    Private Const gsPhraseTypeFrequency As String = SubjFrequency

    Private Const gsPhraseTypeHeading As String = "gsPhraseTypeHeading"

    Private Const gsPhraseTypeHold As String = "gsPhraseTypeHold"

    Private Const gsPhraseTypeHoldShort As String = "gsPhraseTypeHoldShort"

    Private Const gsPhraseTypeLanding As String = "gsPhraseTypeLanding"

    Private Const gsPhraseTypeLocalizer As String = "gsPhraseTypeLocalizer"

    Private Const gsPhraseTypeMissedApproach As String = "gsPhraseTypeMissedApproach"

    Private Const gsPhraseTypeMonitor As String = "gsPhraseTypeMonitor"

    Private Const gsPhraseTypeMonitorFrequency As String = "gsPhraseTypeMonitorFrequency"

    Private Const gsPhraseTypeNumberArea As String = "gsPhraseTypeNumberArea"

    Private Const gsPhraseTypePushback As String = "gsPhraseTypePushback"

    Private Const gsPhraseTypePushbackRequest As String = "gsPhraseTypePushbackRequest"

    Private Const gsPhraseTypeReady As String = "gsPhraseTypeReady"

    Private Const gsPhraseTypeReadyForDeparture As String = "gsPhraseTypeReadyForDeparture"

    Private Const gsPhraseTypeReadyToTaxi As String = "gsPhraseTypeReadyToTaxi"

    Private Const gsPhraseTypeReportingLanding As String = "gsPhraseTypeReportingLanding"

    Private Const gsPhraseTypeRequestFrequency As String = "gsPhraseTypeRequestFrequency"

    Private Const gsPhraseTypeResume As String = "gsPhraseTypeResume"

    Private Const gsPhraseTypeRunway As String = "gsPhraseTypeRunway"

    Private Const gsPhraseTypeSpeed As String = "gsPhraseTypeSpeed"

    Private Const gsPhraseTypeSquawk As String = "gsPhraseTypeSquawk"

    Private Const gsPhraseTypeStartEngines As String = "gsPhraseTypeStartEngines"

    Private Const gsPhraseTypeSwitchFrequency As String = "gsPhraseTypeSwitchFrequency"

    Private Const gsPhraseTypeTakeoff As String = "gsPhraseTypeTakeoff"

    Private Const gsPhraseTypeTaxi_To As String = "gsPhraseTypeTaxi_To"

    Private Const gsPhraseTypeWeather As String = "gsPhraseTypeWeather"

    Private Const gsPhraseTypeWithYou As String = SubjCheckIn

    Private Const gsRadarCheckIn As String = "gsRadarCheckIn"

    Private Const gsRadarCheckYourRadarContact As String = "gsRadarCheckYourRadarContact"

    Private Const gsRadarClearedResponse As String = "gsRadarClearedResponse"

    Private Const gsRadarClearedToLand As String = "gsRadarClearedToLand"

    Private Const gsRadarFlightFollowing As String = "gsRadarFlightFollowing"

    Private Const gsRadarInitialContact As String = "gsRadarInitialContact"

    Private Const gsRadarLandingRequest As String = "gsRadarLandingRequest"

    Private Const gsRadarReadbackApproach As String = "gsRadarReadbackApproach"

    Private Const gsRadarReadbackDirectTo As String = "gsRadarReadbackDirectTo"

    Private Const gsRadarReadbackFrequency As String = "gsRadarReadbackFrequency"

    Private Const gsRadarReadbackHeading As String = "gsRadarReadbackHeading"

    Private Const gsRadarReadbackSpeed As String = "gsRadarReadbackSpeed"

    Private Const gsRadarReadbackSquawk As String = "gsRadarReadbackSquawk"

    Private Const gsRadarRequestFrequency As String = "gsRadarRequestFrequency"

    Private Const gsRadarWeatherRequest As String = "gsRadarWeatherRequest"

    Private Const gsSpokenContact As String = " contact "

    Private Const gsSpokenContactNear As String = " contact "

    Private Const gsSpokenEnd As String = ", good day."

    Private Const gsSpokenEndIFR As String = ", good day."

    Private Const gsSpokenEndVFR As String = ", good day."

    Private Const gsTextCancelKeyword As String = "cancel"

    Private Const gsTextCancelReply As String = " cancellation received."

    Private Const gsTextContactController As String = " contact "

    Private Const gsTextContactFarIFR As String = " contact "

    Private Const gsTextContactFarVFR As String = " contact "

    Private Const gsTextContactNearIFR As String = " contact "

    Private Const gsTextContactNearVFR As String = " contact "

    Private Const gsTextOnFrequency As String = " on "

    Private Const gsTextSeparator As String = ", "

    ''' <summary>The next pushed exchange follows the previous one without a pause.</summary>
    Private isFollowMe As Boolean

    Private Const kCancel As String = "kCancel"

    Private Const kChangeToMsg As String = " contact "

    Private Const kComma As String = ", "

    Private Const kControllerTowerHandoffTrigger As String = "kControllerTowerHandoffTrigger"

    Private Const kDrawString As String = "kDrawString"

    Private Const kExpectOn As String = " expect "

    Private Const kOffCoursePilotResponseToVector As String = " turn heading "

    Private Const kRogerFor As String = " roger, expect "

    Private Const kRogerMsg As String = " roger."

    Private Const kTower As String = "kTower"

    Private Const kkCallSign As String = " callsign"

    Private Const kkRogerFor As String = " roger, expect "

    Private mAllowDescentPending As Boolean

    Private mCallSignMustBeConfirmed As Boolean

    Public Class mGSST
        Public Const SST_CallingController As String = "SST_CallingController"
    End Class

    Private mLastAnnouncedFreq As Single

    Private mLastApproachRequestTime As Date

    Private mReadbackValues As New Dictionary(Of String, String)

    Private mSettingUpApproach As Boolean

    Private mSpeechHandled As Boolean

    Private mSquawkAssigned As Boolean

    Private m_LastAlarmId As Integer

    Private m_LastAlarmIdx As Integer

    Private m_LastVectorTime As Date

    Private Const msprClearedForTakeoff As String = "msprClearedForTakeoff"

    Private Const msprTakeoff As String = "msprTakeoff"

    Private Const msprTurnRight As String = "msprTurnRight"

    ''' <summary>Top of descent: clears the aircraft down to its descent altitude.</summary>
    Private Sub rONReachedTOD(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATCFlt.State.State = FlightState.TODDescent Then Return
        gATCFlt.State.State = FlightState.TODDescent
        Dim alt As Integer = Math.Max(gATCFlt.FlightMinAltitude, If(gATC.EnrouteDescentAltitude > 0, gATC.EnrouteDescentAltitude, gATCFlt.FlightMinAltitude))
        If alt <= 0 OrElse alt >= gATC.AssignedAltitude Then Return
        gATC.AssignedAltitude = alt
        CallSignStr &= "," & GetAllowDescentText(False, Nothing, False)
        PrntStr = "Descend and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude)
    End Sub

    Private Sub rOnArriveAtTakeoffPoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATCFlt.State.State <> FlightState.ClearedToLineUpAndWait Then gATCFlt.State.State = FlightState.AtTakeoffPoint
    End Sub

    ''' <summary>The aircraft has left the runway after landing: hand it to ground for taxi in.</summary>
    Private Sub rOnClearOfActiveRunway(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.State = FlightState.TaxiIn
        If gATC.AssignGroundController(Me.Airport) Then
            CallSignStr &= ", contact ground " & gATC.SpokenAssignedFreq & "."
            PrntStr = "Contact ground " & gATC.SpokenAssignedFreq
        End If
    End Sub

    ''' <summary>The pause after a direct-to is over: the off-course checks watch the flight again.</summary>
    Private Sub rOnDirectToWaitOver(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.StopDirectToWait()
    End Sub

    Private Sub rOnFinalClearForTakeoff(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATC.AssignedRunway Is Nothing OrElse Not gATCFlt.State.IsRunwayClear(gATC.AssignedRunway, True) Then Return
        CallSignStr &= ", "
        ClearedForTakeoff(CallSignStr, Nothing, PrntStr)
    End Sub

    Private Sub rOnLandingTouchdown(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.State = If(gATCFlt.State.State = FlightState.ClearedTouchAndGo, FlightState.TouchAndGoLandingRoll, FlightState.LandingRoll)
        If gATCFlt.State.State = FlightState.LandingRoll AndAlso Me.Airport IsNot Nothing Then
            CallSignStr &= ", welcome to " & Me.Airport.SpokenName & ", exit the runway when able."
        End If
    End Sub

    Private Sub rOnLineUpPositionClear(ByRef CallSignStr As String, ByRef PrntStr As String)
        CallSignStr &= ", "
        ClearedToLineUpAndWait(CallSignStr, Nothing, PrntStr)
    End Sub

    Private Sub rOnNumberOneForDeparture(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATC.AssignedRunway Is Nothing Then Return
        CallSignStr &= ", "
        NumberOneForDeparture(CallSignStr, Nothing, PrntStr)
    End Sub

    Private Sub rOnReached2MileFinal(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATCFlt.State.State = FlightState.ClearedToLand OrElse Not ControllerIsTower() Then Return
        CallSignStr &= "," & ClearedToLand(True, Me.Airport, True)
        PrntStr = "Runway " & gATC.SpokenAssignedRunway & ", cleared to land"
    End Sub

    ''' <summary>The point of the delayed descent: down to the assigned altitude now.</summary>
    Private Sub rOnReachedApproachDelayedDescent(ByRef CallSignStr As String, ByRef PrntStr As String)
        CallSignStr &= "," & GetAllowDescentText(True, Nothing, False)
        PrntStr = "Descend and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude)
    End Sub

    ''' <summary>Nearing the approach's initial fix: direct to it, expecting the approach.</summary>
    Private Sub rOnReachedApproachIAF(ByRef CallSignStr As String, ByRef PrntStr As String)
        Dim iaf As FPWpt = gATC.AssignedApproach.IAFWpt
        CallSignStr &= ", proceed direct " & GeneratePhonetic(iaf.Identifier) & ", expect the " & ApproachSpokenName() & "."
        PrntStr = "Proceed direct " & iaf.Identifier
    End Sub

    ''' <summary>At the approach's initial fix: the approach clearance, once.</summary>
    Private Sub rOnReachedApproachInitialFix(ByRef CallSignStr As String, ByRef PrntStr As String)
        If {FlightState.ClearedForApproach, FlightState.ClearedForVectoredApproach}.Contains(gATCFlt.State.State) Then Return
        CallSignStr &= ", cross " & GeneratePhonetic(gATC.AssignedApproach.InitialFixWpt.Identifier) & " at or above " & gATC.SpokenAssignedAltitude(TransitionAltitude) & ","
        Instruct_Approach_Clearance(CallSignStr, Nothing, PrntStr)
    End Sub

    Private Sub rOnReachedApproachRadius(ByRef CallSignStr As String, ByRef PrntStr As String)
        Dim dest As Airport = If(gATCFlt.DestinationAirport, If(gATCFlightPlan Is Nothing, Nothing, gATCFlightPlan.DestinationAirport))
        If dest Is Nothing Then Return
        If gATC.AssignApproachController(dest) Then
            CallSignStr &= ", contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq & "." & GetATCSignoff()
            PrntStr = "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
        End If
    End Sub

    ''' <summary>The approach's start fix is near: the approach clearance.</summary>
    Private Sub rOnReachedApproachStartWpt(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.LongHandledTriggers.Add("ApproachStartWpt")
        CallSignStr &= ","
        Instruct_Approach_Clearance(CallSignStr, Nothing, PrntStr)
    End Sub

    Private Sub rOnReachedApproachTransitionZone(ByRef Rtn As String, ByRef SugRes As String)
        rOnReachedLastSTARWaypoint(Rtn, SugRes)
    End Sub

    ''' <summary>The arrival's vector leg begins: the flight keeps its heading and expects vectors for the approach.</summary>
    Private Sub rOnReachedArrivalManualTermination(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATC.AssignedHeading = CInt(gAcft.MagHeading)
        CallSignStr &= ", fly heading " & GenerateHeadingPhonetic(gATC.AssignedHeading) & ", vectors for the " & ApproachSpokenName() & "."
        PrntStr = "Fly heading " & gATC.AssignedHeading & ", vectors for the " & ApproachSpokenName()
        AddNeedsReadBack(PhraseSubject.Heading, CStr(gATC.AssignedHeading))
    End Sub

    ''' <summary>
    ''' Time to set up the arrival: the destination's runway, arrival and approach are chosen (once
    ''' per flight) and the pilot is told what to expect.
    ''' </summary>
    Private Sub rOnReachedArrivalSetup(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATCFlt.State.LongHandledTriggers.Contains("ArrivalSetup") Then Return
        gATCFlt.State.LongHandledTriggers.Add("ArrivalSetup")
        SetUpIFRArrivalAsync(True, True)
        If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedRunway IsNot Nothing Then
            CallSignStr &= ", expect " & gATC.AssignedApproach.TypeName & " approach runway " & gATC.SpokenAssignedRunway & "."
            PrntStr = "Expect " & gATC.AssignedApproach.TypeName & " approach runway " & gATC.SpokenAssignedRunway
        End If
    End Sub

    Private Sub rOnReachedCenterRadius(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATC.SetATCCenter() AndAlso gATC.AssignedATCController IsNot Nothing Then
            CallSignStr &= ", contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq & "." & GetATCSignoff()
            PrntStr = "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
        End If
    End Sub

    ''' <summary>The departure's heading or vector leg ends: the flight proceeds direct to its next fix.</summary>
    Private Sub rOnReachedDepartureManualTermination(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.LongHandledTriggers.Add("DepartureMT")
        If gATCFlt.NextWaypoint Is Nothing Then gATCFlt.SetNearestActiveWaypoint()
        If gATCFlt.NextWaypoint Is Nothing Then Return
        gATC.AssignedHeading = 0
        CallSignStr &= ", proceed direct " & GeneratePhonetic(gATCFlt.NextWaypoint.Identifier) & "."
        PrntStr = "Proceed direct " & gATCFlt.NextWaypoint.Identifier
    End Sub

    Private Sub rOnReachedDepartureRadius(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.State = If(gATCFlt.VFRFlightFollowingActivated AndAlso gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.VFR,
                                 FlightState.EnRouteVFRFlightFollow, FlightState.EnRouteIFR)
        If gATC.AssignCenterController(Me.Airport) Then
            CallSignStr &= ", contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq & "." & GetATCSignoff()
            PrntStr = "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
        End If
    End Sub

    Private Sub rOnReachedFinalApproachZoneRadius(ByRef Rtn As String, ByRef SugRes As String)
        If gATC.AssignedSTAR IsNot Nothing AndAlso Not gATCFlt.State.LongHandledTriggers.Contains("FirstSTARWaypoint") Then rOnReachedFirstSTARWaypoint(Rtn, SugRes)
    End Sub

    ''' <summary>Close in on final without a landing clearance: the flight goes around.</summary>
    Private Sub rOnReachedFinalGoAroundDistance(ByRef CallSignStr As String, ByRef PrntStr As String)
        If {FlightState.ClearedToLand, FlightState.ClearedTouchAndGo}.Contains(gATCFlt.State.State) Then Return
        RespondMissedApproach(CallSignStr, Nothing, PrntStr)
    End Sub

    Private Sub rOnReachedFinalTowerRadius(ByRef CallSignStr As String, ByRef PrntStr As String)
        Dim dest As Airport = If(gATCFlt.DestinationAirport, If(gATCFlightPlan Is Nothing, Nothing, gATCFlightPlan.DestinationAirport))
        If dest Is Nothing OrElse ControllerIsTower() Then Return
        If gATC.AssignTowerController(dest) Then
            CallSignStr &= ", contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq & "." & GetATCSignoff()
            PrntStr = "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
        End If
    End Sub

    ''' <summary>Nearing the approach's first fix: the approach to expect and the descent to its altitude.</summary>
    Private Sub rOnReachedFirstApproachWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.LongHandledTriggers.Add("FirstApproachWaypoint")
        Dim alt As Integer = CInt(gATC.AssignedApproach.ActiveWaypoints.First.FirstAltitude)
        CallSignStr &= ", expect the " & ApproachSpokenName() & "."
        PrntStr = "Expect the " & ApproachSpokenName()
        If alt <= 0 OrElse alt >= gATC.AssignedAltitude Then Return
        gATC.AssignedAltitude = alt
        CallSignStr &= GetAllowDescentText(False, Nothing, False)
    End Sub

    ''' <summary>Nearing the arrival's first fix: the flight descends via the arrival.</summary>
    Private Sub rOnReachedFirstSTARWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.LongHandledTriggers.Add("FirstSTARWaypoint")
        gATCFlt.State.State = FlightState.STARArrival
        CallSignStr &= ", descend via the " & gATC.AssignedSTAR.SpokenName & " arrival."
        PrntStr = "Descend via the " & gATC.AssignedSTAR.SpokenName & " arrival"
    End Sub

    ''' <summary>On the vectored approach's first fix: a turn to the next leg of the approach.</summary>
    Private Sub rOnReachedFirstVectoredApproachWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.LongHandledTriggers.Add("ReachedFirstVectoredApprWpt")
        rOnReachedNextVectoredApproachWaypoint(CallSignStr, PrntStr)
    End Sub

    Private Sub rOnReachedFlightPlanSetupZone(ByRef Rtn As String, ByRef SugRes As String)
        rOnReachedArrivalSetup(Rtn, SugRes)
    End Sub

    ''' <summary>The approach's last fix: an arrival still with approach goes to the destination's tower.</summary>
    Private Sub rOnReachedLastApproachWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        rOnReachedFinalTowerRadius(CallSignStr, PrntStr)
    End Sub

    ''' <summary>The arrival's last fix: the approach to expect, once.</summary>
    Private Sub rOnReachedLastSTARWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATCFlt.State.LongHandledTriggers.Contains("LastSTARWaypoint") Then Return
        gATCFlt.State.LongHandledTriggers.Add("LastSTARWaypoint")
        CallSignStr &= ", expect the " & ApproachSpokenName() & "."
        PrntStr = "Expect the " & ApproachSpokenName()
    End Sub

    ''' <summary>Vectored onto final: the altitude until established and the approach clearance.</summary>
    Private Sub rOnReachedLastVectoredApproachWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.HandledTriggers.Add("ReachedLastVectoredApprWpt")
        CallSignStr &= "," & gATCUntil & gATC.SpokenAssignedAltitude(TransitionAltitude) & ","
        Instruct_Approach_Clearance(CallSignStr, Nothing, PrntStr)
        gATCFlt.State.State = FlightState.ClearedForVectoredApproach
    End Sub

    ''' <summary>A fix of the approach passed: down to the next fix's altitude.</summary>
    Private Sub rOnReachedNextApproachWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.HandledTriggers.Add("ReachedNextApprWpt")
        Dim alt As Integer = CInt(gATCFlt.NextWaypoint.FirstAltitude)
        If alt <= 0 OrElse alt >= gATC.AssignedAltitude Then Return
        gATC.AssignedAltitude = alt
        CallSignStr &= "," & GetAllowDescentText(True, Nothing, False)
        PrntStr = "Descend and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude)
    End Sub

    ''' <summary>A fix of the plan passed while on a vector: the flight resumes its own navigation to the next fix.</summary>
    Private Sub rOnReachedNextFltPlanWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATC.AssignedHeading = 0 OrElse gATCFlt.NextWaypoint Is Nothing Then Return
        gATC.AssignedHeading = 0
        CallSignStr &= ", resume own navigation, direct " & GeneratePhonetic(gATCFlt.NextWaypoint.Identifier) & "."
        PrntStr = "Resume own navigation, direct " & gATCFlt.NextWaypoint.Identifier
    End Sub

    ''' <summary>A fix of the arrival passed: the assigned altitude follows the arrival's next restriction.</summary>
    Private Sub rOnReachedNextSTARWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        Dim alt As Integer = CInt(gATCFlt.NextWaypoint.FirstAltitude)
        If alt > 0 AndAlso alt < gATC.AssignedAltitude Then gATC.AssignedAltitude = alt
    End Sub

    ''' <summary>A fix of the vectored approach reached: a turn onto the track of the next leg.</summary>
    Private Sub rOnReachedNextVectoredApproachWaypoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATCFlt.NextWaypoint Is Nothing OrElse gATCFlt.NextWaypoint.Track <= 0 Then Return
        gATC.NewAssignedHeading = gATCFlt.NextWaypoint.Track
        CallSignStr &= ","
        DoTurnToNewHeading(CallSignStr, PrntStr)
        AddNeedsReadBack(PhraseSubject.Heading, CStr(gATC.AssignedHeading))
    End Sub

    ''' <summary>The next step of the descent: down to the next altitude of the route, not below the minimum.</summary>
    Private Sub rOnReachedTODNextAltitude(ByRef CallSignStr As String, ByRef PrntStr As String)
        Dim nextAlt As Integer = gATC.AssignedAltitude
        If gATCFlt.NextWaypoint IsNot Nothing AndAlso gATCFlt.NextWaypoint.TargetAltitude > 0 Then nextAlt = gATCFlt.NextWaypoint.TargetAltitude
        nextAlt = Math.Max(nextAlt, gATCFlt.FlightMinAltitude)
        If nextAlt <= 0 OrElse nextAlt >= gATC.AssignedAltitude Then Return
        gATC.AssignedAltitude = nextAlt
        CallSignStr &= ", descend and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude) & "."
        PrntStr = "Descend and maintain " & gATC.SpokenAssignedAltitude(TransitionAltitude)
    End Sub

    ''' <summary>Departing aircraft leaves the tower's airspace: IFR goes to departure, VFR is released.</summary>
    Private Sub rOnReachedTowerRadius(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.IFR Then
            gATCFlt.State.State = FlightState.DepartureIFR
            If gATC.AssignDepartureController(Me.Airport) OrElse gATC.AssignCenterController(Me.Airport) Then
                CallSignStr &= ", contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq & "." & GetATCSignoff()
                PrntStr = "Contact " & gATC.SpokenAssignedATCController & " " & gATC.SpokenAssignedFreq
            End If
        Else
            gATCFlt.State.State = If(gATCFlt.VFRFlightFollowingActivated, FlightState.DepartureVFRFlightFollowing, FlightState.DepartureVFR)
            CallSignStr &= ", frequency change approved." & GetATCSignoff()
            PrntStr = "Frequency change approved"
        End If
    End Sub

    ''' <summary>Vectors for the approach begin: the heading to the approach's first fix.</summary>
    Private Sub rOnReachedVectorStartPoint(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATCFlt.State.LongHandledTriggers.Add("VectorStart")
        If gATC.AssignedApproach Is Nothing OrElse gATC.AssignedApproach.ActiveWaypoints.Count = 0 Then Return
        gATCFlt.State.State = FlightState.IFRVectoredArrival
        SetupVectorsApproach(CallSignStr, PrntStr, False)
        CallSignStr &= "."
        AddNeedsReadBack(PhraseSubject.Heading, CStr(gATC.AssignedHeading))
    End Sub

    ''' <summary>The descent point of a vectored approach: down to the approach's first altitude.</summary>
    Private Sub rOnReachedVectoredApproachTODDistance(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATC.AssignedApproach Is Nothing OrElse gATC.AssignedApproach.ActiveWaypoints.Count = 0 Then Return
        Dim alt As Integer = CInt(gATC.AssignedApproach.ActiveWaypoints.First.FirstAltitude)
        If alt <= 0 OrElse alt >= gATC.AssignedAltitude Then Return
        gATC.AssignedAltitude = alt
        rOnReachedApproachDelayedDescent(CallSignStr, PrntStr)
    End Sub

    Private Sub rOnReachedZoneAwayFromDestination(ByRef Rtn As String, ByRef SugRes As String)
        rOnReachedTODNextAltitude(Rtn, SugRes)
    End Sub

    ''' <summary>Back on course after a vector: the flight resumes its own navigation.</summary>
    Private Sub rOnReturnedToCourse(ByRef CallSignStr As String, ByRef PrntStr As String)
        gATC.AssignedHeading = 0
        CallSignStr &= ", on course, resume own navigation."
        PrntStr = "Resume own navigation"
    End Sub

    Private Sub rOnRunwayClearForTakeoff(ByRef CallSignStr As String, ByRef PrntStr As String)
        If gATC.AssignedRunway Is Nothing OrElse Not gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then Return
        CallSignStr &= ", "
        ClearedForTakeoff(CallSignStr, Nothing, PrntStr)
    End Sub

    Private Sub rReportActiveFreq(ControllerName As String, Freq As Single)
        UpdatePhrase(ControllerName & "Freq", Freq)
    End Sub

    ''' <summary>A call the controller makes up for the pilot is answered as a spoken one.</summary>
    Private Sub rResolveSpeechInteraction(ByRef Rtn As String, si As SpeechInteraction, ByRef SugRes As String)
        ProcessSpeechRecognized(Rtn, si, SugRes)
    End Sub

    Private Function sGetSignOff(Optional Brief As Boolean = False) As String
        Return GetATCSignoff(Brief)
    End Function

    Private Const sIGNORE As String = ""

    Private Const sprIFRDeparture As String = " ifrdeparture "

    Private Const sprTurnLeftRightHeadingOnTakeoff As String = "sprTurnLeftRightHeadingOnTakeoff"

    Private Const sprUseRunwayHeading As String = "sprUseRunwayHeading"

    Private Const sprVFRDeparture As String = " vfrdeparture "

    Private Const sprVFRRemainPattern As String = "sprVFRRemainPattern"

    Private udtClearanceDeliveryAirport As Airport

    Private udtClearanceResponse As New Dictionary(Of String, String)

    Private udtReadbackResponse As String = ""

    Private udtTakeoffResponse As New Dictionary(Of String, String)

    ''' <summary>
    ''' The first frequency spoken in the sentence (or in the last ATC transmission when the sentence
    ''' is empty), as spoken words ("one two one point niner"), or "" when there is none.
    ''' </summary>
    Public Function FirstFrequencyInSentence(Sentence As String) As String
        If String.IsNullOrEmpty(Sentence) AndAlso gLastTransmissions.ContainsKey(gATCFlt.CallSign) Then Sentence = gLastTransmissions(gATCFlt.CallSign)
        If String.IsNullOrEmpty(Sentence) Then Return ""
        Dim words() As String = Sentence.Replace(",", " ").Replace(".", " . ").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        For i As Integer = 0 To words.Length - 1
            If words(i).ToLower = "point" OrElse words(i).ToLower = "decimal" Then
                Dim st As Integer = Math.Max(0, i - 3)
                Dim en As Integer = Math.Min(words.Length - 1, i + 3)
                Dim sb As New List(Of String)
                For j As Integer = st To en
                    If j = i OrElse SpokenNumberToInteger(words(j)) > 0 OrElse words(j).ToLower = "zero" Then sb.Add(words(j))
                Next
                Return String.Join(" ", sb)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Turns the aircraft to gATC.NewAssignedHeading: appends "turn left/right heading ..." to the
    ''' ATC text and the pilot's readback, and makes the new heading the assigned one.
    ''' </summary>
    Public Sub DoTurnToNewHeading(ByRef AtcText As String, ByRef PilotText As String, Optional Immediate As Boolean = False,
                                  Optional SpeakHeading As Boolean = True, Optional Silent As Boolean = False,
                                  Optional Direction As TurnDirection = TurnDirection.ShortestTurn)
        Dim hdg As Integer = gATC.NewAssignedHeading
        If hdg <= 0 OrElse gAcft Is Nothing Then Return
        Dim dirWord As String
        Select Case Direction
            Case TurnDirection.TurnLeft : dirWord = "left"
            Case TurnDirection.TurnRight : dirWord = "right"
            Case Else
                Dim delta As Integer = ((hdg - CInt(gAcft.MagHeading)) Mod 360 + 540) Mod 360 - 180
                dirWord = If(delta < 0, "left", "right")
        End Select
        gATC.AssignedHeading = hdg
        If Silent Then Return
        Dim phrase As String = If(Immediate, " immediately", "") & " turn " & dirWord & If(SpeakHeading, " heading " & GenerateHeadingPhonetic(hdg), "")
        AtcText &= phrase & "."
        PilotText &= phrase & "."
    End Sub

    ''' <summary>Asks the pilot to report reaching the assigned altitude.</summary>
    Public Sub ReportAlert2AlertAltitude(ByRef AtcText As String, ByRef PilotText As String, Optional Spoken As Boolean = True)
        Dim alt As String = gATC.SpokenAssignedAltitude(TransitionAltitude)
        If String.IsNullOrEmpty(alt) Then Return
        AtcText &= " Report reaching " & alt & "."
        PilotText &= " Will report reaching " & alt & "."
    End Sub

    ''' <summary>The controller's sign-off: "good day" (or "so long" when the aircraft is on the ground).</summary>
    Public Function GetATCSignoff(Optional AtEnd As Boolean = False) As String
        Return If(gAcft IsNot Nothing AndAlso gAcft.OnGround, " So long.", " Good day.")
    End Function

    ''' <summary>What the pilot is expected to do next in the present flight state, for the end of a transmission.</summary>
    Public Function SayStateMessage(Optional ForRadio As Boolean = False) As String
        Select Case gATCFlt.State.State
            Case FlightState.VFRArrival, FlightState.VFRFlightFollowArrival, FlightState.VFRVectoredArrival, FlightState.LandingPattern
                Return If(ForRadio, "Report entering the pattern.", " Report entering the pattern.")
            Case FlightState.ClearedForApproach, FlightState.ClearedForVectoredApproach, FlightState.VectoredVisualApproach
                Return If(ForRadio, "Report established.", " Report established on final.")
            Case FlightState.ClearedToLand
                Return " Cleared to land."
            Case Else
                Return ""
        End Select
    End Function

    Private Sub SetSpeechParameter(Name As Object, Value As Object)
        SetSpeechVariable(Name, Value)
    End Sub

    Private Class Parameters
        Public Const CallInSight As String = "CallInSight"
    End Class

End Class
