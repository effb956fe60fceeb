' Routes each subject of a spoken pilot interaction to the controller reply handler that fits it,
' appending text to sMsgText and sometimes setting gETX. HandledCalls works as a guard set: a
' branch checks for a marker, adds it, and then calls its handler, so a reply is not produced
' twice. Several branches also add markers that belong to other branches, which suppresses those
' branches for later subjects. The aircraft's OnGround flag and InitialContactComplete gate
' further branches. InitialContactComplete is reset to False after the loop, so a value set here
' does not carry into the next call.
Partial Public Class Controller

    ''' <summary>
    ''' Keyed by call-text strings and only read in this method. An empty dictionary is required for
    ''' the log-on reply. The presence of the CALL_GROUND_CONTROL_CONTACT_VIEWS_1 key chooses
    ''' between the delivery reply and the tower-control reply.
    ''' </summary>
    Private FlightCallData As New Dictionary(Of String, String)

#Region "Private Methods"
    ''' <summary>
    ''' sMsgText and gETX are ByRef, so text appended and codes set here reach the caller. Ix
    ''' supplies the subjects, the verbs and subject lookups.
    ''' </summary>
    Private Sub ProcessVerbs(ByRef sMsgText As String, ByVal Ix As SpeechInteraction, ByRef gETX As String)
        ' Subjects are handled in list order, and the order matters. For example, a CALL_LOG_ON
        ' subject that comes first adds the CALL_GROUND_CONTROL_SHUTDOWN marker, so a later
        ' CONTACT_VIEWS_3 subject is skipped.
        For Each Sub0 In Ix.Subjects
            ' Only the subject name is trimmed. Sub0.Value is compared as it stands.
            Select Case Sub0.Name.Trim
                Case My.UIText.CALL_RUNWAYS, My.UIText.APP_CALL_FOR_LANDING
                    ' One CALL_FOR_TAKEOFF marker guards both runway and landing subjects, so only
                    ' the first of them is processed while the marker remains.
                    If HandledCalls.Contains(My.UIText.CALL_FOR_TAKEOFF) Then Continue For
                    HandledCalls.Add(My.UIText.CALL_FOR_TAKEOFF)
                    ' A non-departure value under a tower controller appends a notice and sets
                    ' gETX. It still falls into the inner Select below, where a shutdown or taxi
                    ' value can run its own handler.
                    If Sub0.Value <> My.UIText.DEPARTURE Then
                        If Me.ATC.Type = ATCControllerType.Tower Then
                            sMsgText &= " " & Me.ATC.SpokenName & ", for now, I can only handle departures."
                            gETX = "rgDepartures"
                        End If
                    End If

                    Select Case Sub0.Value
                        ' An empty value is treated like a plain departure call.
                        Case My.UIText.DEPARTURE, My.UIText.READY_FOR_DEPARTURE, ""
                            If HandledCalls.Contains(My.UIText.CALL_READY_FOR_DEPARTURE) OrElse gAcft.OnGround = True Then Continue For
                            HandledCalls.Add(My.UIText.CALL_READY_FOR_DEPARTURE)
                            ClearReadbacks()
                            Call CTOWER_CTL_READY_FOR_DEPARTURE(sMsgText, Ix, gETX)
                        Case My.UIText.READY_FOR_IMMEDIATE_DEPARTURE
                            If HandledCalls.Contains(My.UIText.CALL_READY_FOR_IMMEDIATE_DEPARTURE) OrElse gAcft.OnGround = True Then Continue For
                            HandledCalls.Add(My.UIText.CALL_READY_FOR_IMMEDIATE_DEPARTURE)
                            ClearReadbacks()
                            Call CTOWER_CTL_READY_FOR_IMMEDIATE_DEPARTURE(sMsgText, Ix, gETX)
                        Case My.UIText.SHUTDOWN_CARGO
                            ' Both shutdown variants are also refused once InitialContactComplete
                            ' is True.
                            If HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN_CARGO) OrElse InitialContactComplete = True OrElse gAcft.OnGround = True Then Continue For
                            HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN_CARGO)
                            ClearReadbacks()
                            ' Set before the handler runs, so later subjects in the same loop see
                            ' initial contact as done.
                            InitialContactComplete = True
                            Call GCTL_CTL_SHUTDOWN_DELIVERY_CARGO(sMsgText, Ix, gETX)
                        Case My.UIText.SHUTDOWN
                            If HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN) OrElse InitialContactComplete = True OrElse gAcft.OnGround = True Then Continue For
                            HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN)
                            ClearReadbacks()
                            InitialContactComplete = True
                            Call GCTL_CTL_SHUTDOWN_DELIVERY(sMsgText, Ix, gETX)
                        Case My.UIText.CALL_GROUND_CONTROL_REQUEST_TAXI_START_PARKING
                            ' Taxi-from-parking is the only inner case that requires OnGround to
                            ' be True.
                            If HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_REQUEST_TAXI_START_PARKING) OrElse gAcft.OnGround = False Then Continue For
                            HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_REQUEST_TAXI_START_PARKING)
                            ClearReadbacks()
                            Call GCTL_CTL_TAXI_INSTRUCTIONS(sMsgText, Ix, gETX)
                        Case My.UIText.BUSY_REPEAT
                            ' No ground check applies here. The marker stops a second repeat
                            ' request within the same set of handled calls.
                            If HandledCalls.Contains(My.UIText.CALL_BUSY_REPEAT) Then Continue For
                            ClearReadbacks()
                            HandledCalls.Add(My.UIText.CALL_BUSY_REPEAT)
                            Call SayAgain(sMsgText, Ix, gETX)
                        Case My.UIText.TAKE_A_SHORT_BREAK
                            If HandledCalls.Contains(My.UIText.CALL_TAKE_A_SHORT_BREAK) OrElse gAcft.OnGround = True Then Continue For
                            HandledCalls.Add(My.UIText.CALL_TAKE_A_SHORT_BREAK)
                            ClearReadbacks()
                            Call CTOWER_CTL_TAKE_A_BREAK(sMsgText, Ix, gETX)
                    End Select
                ' LNAV approach and runway-view taxi have no marker guard, so every matching
                ' subject calls its handler.
                Case My.UIText.CALL_READY_FOR_APPROACH_LNAV
                    Call Approach_LNAV(sMsgText, Ix, gETX)
                Case My.UIText.CALL_GROUND_CONTROL_REQUEST_TAXI_START_RUNWAY_VIEWS
                    Call Taxi_Instr_Rwy(sMsgText, Ix, gETX)
                Case My.UIText.CALL_CTOWER_REQUEST_BACKTRACK_TONLAND
                    ' Shares the CALL_READY_FOR_DEPARTURE marker with the departure branches, so
                    ' whichever runs first blocks the other.
                    If HandledCalls.Contains(My.UIText.CALL_READY_FOR_DEPARTURE) OrElse gAcft.OnGround = True Then Continue For
                    HandledCalls.Add(My.UIText.CALL_READY_FOR_DEPARTURE)
                    ClearReadbacks()
                    Call CTOWER_CTL_APPROACH_LANDING_INSTRUCTIONS(sMsgText, Ix, gETX)
                Case My.UIText.CALL_LOG_ON
                    ' Log-on gives the delivery reply only while FlightCallData is empty. Marking both
                    ' shutdown and tower control makes later contact subjects skip.
                    If FlightCallData.Count = 0 AndAlso
                        InitialContactComplete = False AndAlso
                        HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN) = False Then
                        HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN)
                        HandledCalls.Add(My.UIText.CALL_CTOWER_CONTROL)
                        ClearReadbacks()
                        InitialContactComplete = True
                        Call GCTL_CTL_SHUTDOWN_DELIVERY(sMsgText, Ix, gETX)
                    End If
                Case My.UIText.CALL_GROUND_CONTROL_CONTACT_VIEWS_3
                    ' Marks tower control as handled as well, so a later contact subject in this
                    ' pass skips the tower reply.
                    If HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN) OrElse gAcft.OnGround = True Then Continue For
                    HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN)
                    HandledCalls.Add(My.UIText.CALL_CTOWER_CONTROL)
                    ClearReadbacks()
                    InitialContactComplete = True
                    Call GCTL_CTL_SHUTDOWN_DELIVERY(sMsgText, Ix, gETX)
                Case My.UIText.CALL_GROUND_CONTROL_CONTACT_VIEWS_1, My.UIText.CALL_GROUND_CONTROL_CONTACT_VIEWS_2
                    ' Example: FlightCallData is empty, InitialContactComplete is False and the
                    ' aircraft is airborne. A VIEWS_1 subject then gives the delivery reply and
                    ' adds the shutdown and tower markers. A following VIEWS_2 subject finds
                    ' InitialContactComplete True, falls through to the tower check and skips
                    ' because the tower marker is present.
                    If FlightCallData.ContainsKey(My.UIText.CALL_GROUND_CONTROL_CONTACT_VIEWS_1) = False AndAlso
                        InitialContactComplete = False Then
                        ' Continue For here also bypasses the tower-control path for this subject.
                        If HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN) OrElse gAcft.OnGround = True Then Continue For
                        HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN)
                        HandledCalls.Add(My.UIText.CALL_CTOWER_CONTROL)
                        ClearReadbacks()
                        InitialContactComplete = True
                        Call GCTL_CTL_SHUTDOWN_DELIVERY(sMsgText, Ix, gETX)
                        Continue For
                    End If
                    If HandledCalls.Contains(My.UIText.CALL_CTOWER_CONTROL) OrElse gAcft.OnGround = True Then Continue For
                    HandledCalls.Add(My.UIText.CALL_CTOWER_CONTROL)
                    Call CTOWER_CTL_CTOWER_CONTROL(sMsgText, Ix, gETX)
                Case My.UIText.CALL_CONTACT_APP_CREW_CONFIRM
                    Call APP_CTL_CREW_CONFIRMATION(sMsgText, Ix, gETX)
                Case My.UIText.CALL_ATC_NAME_SPOKEN
                    ' The parking brake is matched by a substring of any subject name. Exit For
                    ' abandons all remaining subjects, but the reset after the loop still runs.
                    If Ix.Subjects.Any(Function(s) s.Name.Contains(My.UIText.PARKING_BRAKE)) Then
                        If HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_PARKING_REVIEW) OrElse gAcft.OnGround = True Then Continue For
                        HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_PARKING_REVIEW)
                        ClearReadbacks()
                        Call GCTL_CTL_PARKING_ON_FINAL(sMsgText, Ix, gETX)
                        Exit For
                    End If
                    ' Verbs may be Nothing, so it is tested before the lookup. An update verb is
                    ' answered like a ready-for-departure call.
                    If Ix.Verbs IsNot Nothing AndAlso Ix.Verbs.Contains(My.UIText.CALL_UPDATE) Then
                        If HandledCalls.Contains(My.UIText.CALL_READY_FOR_DEPARTURE) OrElse gAcft.OnGround = True Then Continue For
                        HandledCalls.Add(My.UIText.CALL_READY_FOR_DEPARTURE)
                        ClearReadbacks()
                        Call CTOWER_CTL_READY_FOR_DEPARTURE(sMsgText, Ix, gETX)
                        Continue For
                    End If

                    ' The delivery reply is given only when none of the shutdown, takeoff or break
                    ' markers is set, no PARKING_BRAKE_RELEASED subject exists and the aircraft is
                    ' airborne.
                    If Not HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN) Then
                        If Not HandledCalls.Contains(My.UIText.CALL_FOR_TAKEOFF) Then
                            If Not HandledCalls.Contains(My.UIText.CALL_TAKE_A_SHORT_BREAK) Then
                                If Ix.GetSubject(My.UIText.PARKING_BRAKE_RELEASED) Is Nothing Then
                                    If gAcft.OnGround = False Then
                                        HandledCalls.Add(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN)
                                        ClearReadbacks()
                                        InitialContactComplete = True
                                        Call GCTL_CTL_SHUTDOWN_DELIVERY(sMsgText, Ix, gETX)
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The standby reply is the last fallback. It is skipped whenever a takeoff or
                    ' break call was handled, or when a released-brake or runway subject is
                    ' present.
                    If HandledCalls.Contains(My.UIText.CALL_ATC_NAME_SPOKEN_STANDBY) OrElse
                        HandledCalls.Contains(My.UIText.CALL_FOR_TAKEOFF) OrElse
                        HandledCalls.Contains(My.UIText.CALL_TAKE_A_SHORT_BREAK) OrElse
                        Ix.GetSubject(My.UIText.PARKING_BRAKE_RELEASED) IsNot Nothing OrElse
                        Ix.GetSubject(My.UIText.CALL_RUNWAYS) IsNot Nothing Then Continue For

                    ' The marker is added before ATC_NOT_AVAIL and removed right after it, so it
                    ' is set only during the handler call. A later ATC-name subject in the same
                    ' loop can produce the standby reply again.
                    HandledCalls.Add(My.UIText.CALL_ATC_NAME_SPOKEN_STANDBY)
                    ClearReadbacks()
                    Call ATC_NOT_AVAIL(sMsgText, Ix, gETX)
                    Dim xxx As Boolean = HandledCalls.Remove(My.UIText.CALL_ATC_NAME_SPOKEN_STANDBY)
                Case My.UIText.CALL_CONTACT_GROUND_INIT
                    ' Guarded only by its own marker, with no ground or contact-state check.
                    If HandledCalls.Contains(My.UIText.CALL_CONTACT_GROUND_INIT) Then Continue For
                    HandledCalls.Add(My.UIText.CALL_CONTACT_GROUND_INIT)
                    ClearReadbacks()
                    Call CTOWER_CTL_INIT_FAREWELL(sMsgText, Ix, gETX)
                Case My.UIText.CALL_CONTACT_APP
                    ' The guard marker is CALL_CONTACT_APP_INIT, not the subject name itself.
                    If HandledCalls.Contains(My.UIText.CALL_CONTACT_APP_INIT) Then Continue For
                    HandledCalls.Add(My.UIText.CALL_CONTACT_APP_INIT)
                    ClearReadbacks()
                    Call APP_CTL_INIT_FAREWELL(sMsgText, Ix, gETX)
                Case My.UIText.CALL_GROUND_CONTROL_LOADED_AND_REQUEST_TAXI_START
                    ' No marker is added here, so each matching subject repeats the
                    ' loaded-instructions reply unless a takeoff, break or shutdown call was
                    ' already handled.
                    If Not HandledCalls.Contains(My.UIText.CALL_FOR_TAKEOFF) AndAlso
                        Not HandledCalls.Contains(My.UIText.CALL_TAKE_A_SHORT_BREAK) AndAlso
                        Not HandledCalls.Contains(My.UIText.CALL_GROUND_CONTROL_SHUTDOWN) Then
                        ClearReadbacks()
                        Call GCTL_CTL_LOADED_INSTRUCTIONS(sMsgText, Ix, gETX)
                    End If
            End Select
        Next

        ' Runs after normal completion and after Exit For alike.
        InitialContactComplete = False
    End Sub

#End Region

End Class
