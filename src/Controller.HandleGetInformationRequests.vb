' Part of the controller that answers spoken information requests and builds heading-turn
' instructions for the pilot message and quick tip. HandleGetInformationRequests walks the
' recognised subjects and forwards each one to GetInformationResponse, which appends text to the
' shared message. SetAcftHeading uses the three fields below across calls to decide whether a turn
' instruction should be spoken again or suppressed. It returns -1 when it added text and 0 when it
' stayed silent.
Partial Public Class Controller
    ''' <summary>
    ''' Absolute degrees left to turn, as measured on the last check, so the next call can tell
    ''' whether the aircraft is closing on the heading or drifting away.
    ''' </summary>
    Private mRemainingDegHdgTurn As Integer
    ''' <summary>
    ''' Heading most recently announced, or zero before any announcement; later calls for the same
    ''' heading are throttled.
    ''' </summary>
    Private mInhibitHeadingMessagesFor As Integer
    ''' <summary>
    ''' Time of the last spoken turn, despite the name; repeats are held back until more than 15
    ''' seconds have passed since then.
    ''' </summary>
    Private mInhibitTurnMessagesUntil As Date

    Private Sub HandleGetInformationRequests(ByRef pMsg As String, _readBack As SpeechInteraction, ByRef pQuickTip As String)
        Dim lSpokenAirport As String = ""
        Dim lSubject As PhraseSubject
        ' The airport is captured before any ICAO subject is removed below, so ATIS, time,
        ' altimeter and weather answers still receive it.
        lSubject = _readBack.GetSubject(GlobalSpeech.ICAO)
        If lSubject IsNot Nothing Then
            lSpokenAirport = lSubject.Value
        Else
            lSpokenAirport = ""
        End If

        ' Existing readbacks are cleared before new responses are appended to pMsg.
        ClearReadbacks()

        ' When ATIS is asked for, the spoken airport only qualifies the ATIS request, so its ICAO
        ' subject is dropped to avoid a second, standalone airport answer.
        If _readBack.Subjects.Any(Function(s) s.Name = GlobalSpeech.ATIS) Then
            _readBack.Subjects.RemoveAll(Function(s) s.Name = GlobalSpeech.ICAO)
        End If

        For Each subject As PhraseSubject In _readBack.Subjects
            Select Case subject.Name
                Case "QUESTION"
                    ' HandledCalls stops a question from being answered more than once.
                    If HandledCalls.Contains(QUESTION) Then Continue For
                    HandledCalls.Add(QUESTION)
                    HandleGetInformationRequest(pMsg, _readBack, pQuickTip)
                Case TIME_REQUEST
                    GetInformationResponse(pMsg, ATC, TIME_REQUEST, lSpokenAirport, Nothing)
                Case CONDITIONS
                    GetInformationResponse(pMsg, ATC, CONDITIONS, "", Nothing)
                Case REQUEST_ALTIMETER
                    GetInformationResponse(pMsg, ATC, REQUEST_ALTIMETER, "", Nothing)
                Case ALTIMETER
                    GetInformationResponse(pMsg, ATC, ALTIMETER, lSpokenAirport, Nothing)
                Case ATIS
                    GetInformationResponse(pMsg, ATC, ATIS, lSpokenAirport, Nothing)
                Case WEATHER_REQUEST
                    GetInformationResponse(pMsg, ATC, WEATHER_REQUEST, lSpokenAirport, Nothing)
                Case GlobalSpeech.ICAO
                    GetInformationResponse(pMsg, ATC, GlobalSpeech.ICAO, "", Nothing)
                Case ALTITUDE
                    GetInformationResponse(pMsg, ATC, ALTITUDE, "", Nothing)
                Case VISIBILITY
                    GetInformationResponse(pMsg, ATC, VISIBILITY, "", Nothing)
                Case WIND
                    GetInformationResponse(pMsg, ATC, WIND, "", Nothing)
                ' Squawk handling ends the loop whether or not a response was produced, so
                ' subjects listed after it are ignored.
                Case SQUAWK, SQUAWK_REQUEST
                    If _readBack.Subjects.Any(Function(s) s.Name = GlobalSpeech.SQUAWK_CODE) Then
                        ' The code value itself is passed as the request argument, together with
                        ' all subjects; other subjects are skipped.
                        GetInformationResponse(pMsg, ATC, _readBack.GetSubjectValue(SQUAWK_CODE), "", _readBack.Subjects)
                        Exit For
                    End If

                    If _readBack.Subjects.Any(Function(s) s.Name = GlobalSpeech.SQUAWK) Then
                        GetInformationResponse(pMsg, ATC, SQUAWK, "", _readBack.Subjects)
                    End If
                    Exit For
                Case SQUAWK_CODE
                    GetInformationResponse(pMsg, ATC, subject.Value, "", Nothing)
                Case POSITION_REQUEST
                    GetInformationResponse(pMsg, ATC, POSITION_REQUEST, "", Nothing)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Returns -1 if a turn instruction was appended to pMsg and pQuickTip, else 0; callers append
    ''' further text after the trailing ", ".
    ''' </summary>
    Private Function SetAcftHeading(ByRef pMsg As String, ByRef pQuickTip As String,
                                    pPreamble As Boolean, Optional pForce As Boolean = False,
                                    Optional pExplanation As Boolean = False,
                                    Optional pDirection As TurnDirection = TurnDirection.ShortestTurn) As Integer

        Trace.WriteLine("SetAcftHeading Enter:" & Now.ToLongTimeString)

        gATC.AssignedHeading = RoundedHeading5Deg(gATC.NewAssignedHeading)

        ' An explicit turn direction is always spoken, bypassing every throttle below, and
        ' restarts the 15-second window.
        If pDirection <> TurnDirection.ShortestTurn Then
            mInhibitTurnMessagesUntil = Now

            If pPreamble Then pMsg &= " " & My.Resources.Pilot_ResponsePrefix

            pMsg &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, pDirection) & ", "

            If pQuickTip.Length = 0 Then
                pQuickTip = "Heading to "
            End If

            pQuickTip &= "TURN " & GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & ", "
            Return -1

        End If

        ' The same heading was already announced; re-announce only if the aircraft is not making
        ' progress. Example: last recorded 40° remaining, now 45° → the value grows, so it is
        ' updated and the turn repeated if the window allows; now 30° → recorded and 0 returned.
        If gATC.NewAssignedHeading > 0 AndAlso RoundedHeading5Deg(gATC.NewAssignedHeading) = mInhibitHeadingMessagesFor Then
            Dim vDiff = Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedHeading)

            If Math.Abs(vDiff) >= mRemainingDegHdgTurn Or pExplanation Then
                mRemainingDegHdgTurn = CInt(Math.Abs(vDiff))
                ' No repeat is spoken once the remaining turn is within the tolerance gHdgVar.
                If gAcft.SizeOfTurn(gATC.AssignedHeading) > gHdgVar Then
                    Dim vSpan As TimeSpan = Now.Subtract(mInhibitTurnMessagesUntil)
                    ' pForce overrides the 15-second quiet window.
                    If vSpan.TotalSeconds > 15 Or pForce Then
                        mInhibitTurnMessagesUntil = Now ' To inhibit additional turn instructions (ex. heading change followed by fix proximity)
                        If pPreamble Then pMsg &= " " & My.Resources.Pilot_ResponsePrefix

                        pMsg &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn) & ", "

                        If pQuickTip.Length = 0 Then
                            pQuickTip = "Turn now to heading "
                        Else
                            pQuickTip &= "TURN "
                        End If

                        pQuickTip &= GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & ", "
                        Return -1
                    End If
                End If

                ' Explanation mode states the heading as a plain fly-heading instruction when no
                ' turn was spoken above.
                If pExplanation Then
                    pMsg &= " FLY heading " & GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & ", "
                    If pQuickTip.Length = 0 Then
                        pQuickTip = "Fly heading "
                    Else
                        pQuickTip &= " FLY heading "
                    End If
                    pQuickTip &= GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & ", "
                    Return -1
                End If

            Else
                mRemainingDegHdgTurn = CInt(Math.Abs(vDiff))
                Return 0
            End If
        ElseIf pExplanation OrElse (gATC.NewAssignedHeading > 0 AndAlso RoundedHeading5Deg(gATC.NewAssignedHeading) <> mInhibitHeadingMessagesFor) Then
            ' A turn smaller than the tolerance is not announced unless this is the first heading.
            If mInhibitHeadingMessagesFor = 0 OrElse gAcft.SizeOfTurn(gATC.AssignedHeading) >= gHdgVar Then
                Dim vAmountOfTurn As Single = Geo.TurnToBearingDegrees(gAcft.MagHeading, gATC.AssignedHeading)
                If pExplanation OrElse Math.Abs(vAmountOfTurn) >= gHdgVar Then
                    mInhibitTurnMessagesUntil = Now
                    mInhibitHeadingMessagesFor = gATC.AssignedHeading
                    mRemainingDegHdgTurn = CInt(Math.Abs(vAmountOfTurn))

                    pMsg &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn) & ", "
                    If pQuickTip.Length = 0 Then
                        pQuickTip = "Turn now to heading "
                    Else
                        pQuickTip &= "TURN "
                    End If

                    pQuickTip &= GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & ", "
                    Return -1
                Else
                    mRemainingDegHdgTurn = CInt(Math.Abs(vAmountOfTurn))
                    Return 0
                End If
            Else
                Return 0
            End If
        Else
            Return 0
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Returns a new list on each call, which is empty if no entry matches the controller type.
    ''' </summary>
    Private Function FlightStatesByATCRole(pATCType As ATCControllerType) As List(Of FlightState)
        ' The flight states listed for this controller type.
        Return (From c In ControllerFlightStates Where c.CtlrType = pATCType Select c.FltState).ToList()
    End Function
End Class
