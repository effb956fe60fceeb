' Checks a pilot's read-back against the controller's current assignments and builds the reply.
' The ReadBack methods all take the pilot's spoken subjects from a SpeechInteraction. They append
' confirmations or corrections to Readback, which is passed ByRef, and may set Callback, so the
' caller gets both strings after the call. Where a value is wrong, several paths call
' RequestSubject and SubstituteSubject so the pilot is asked again and the assigned value replaces
' the spoken one. The IFR flight plan check collects its corrections in the shared
' RequestedIFRFlightplanDetails dictionary.
Partial Public Class Controller
    ''' <summary>
    ''' Maps a subject key to the correction phrase for it, such as "squawk " plus the code plus ".
    ''' ". A second mismatch on the same key overwrites the first. Only ReadBackIFRFlightPlan uses
    ''' it, and it clears the dictionary on entry so corrections from an earlier read-back are not
    ''' repeated.
    ''' </summary>
    Private RequestedIFRFlightplanDetails As New Dictionary(Of String, String)

    Private Sub ReadBackATISGPS(ByRef Readback As String, ByVal interaction As SpeechInteraction, ByRef Callback As String)
        Trace.WriteLine("Read Back ATIS GPS " & Now.ToLongTimeString)
        ' Nothing is appended unless codes exist for the runway-direction subject and the pilot
        ' actually spoke a value for it.
        If Not String.IsNullOrEmpty(GetICAOCodes(GetRandomRunwayDirection)) Then
            Dim IcaoCodesubject = interaction.GetSubject(GetRandomRunwayDirection)
            If Not IcaoCodesubject Is Nothing AndAlso Not String.IsNullOrEmpty(IcaoCodesubject.Value) Then
                UpdateICAOCodes(GetRandomRunwayDirection)
                ' A match with the ATIS code confirms the spoken runway. Otherwise the reply gives
                ' the assigned runway's current pattern direction from the global ATC instead.
                If IcaoCodesubject.Value() = GetATISCode(GetRandomRunwayDirection) Then
                    Readback &= "runway " & IcaoCodesubject.Value() & "."
                    Callback = "Yes, departure runway runway " & IcaoCodesubject.Value() & "."
                Else
                    Readback &= ", runway direction changed , runway " & modGlobalSpeech.gATC.AssignedRunway.CurrentPatternDirection & "."
                    Callback = "The departure runway will be runway " & modGlobalSpeech.gATC.AssignedRunway.CurrentPatternDirection & "."
                End If
            End If
        End If
    End Sub

    Private Sub ReadBackMulticom(ByRef Readback As String, ByVal interaction As SpeechInteraction, ByRef Callback As String)
        ' Only these uncontrolled-style controller types move the flight into DepartureVFR.
        ' Readback and Callback are left untouched in every case.
        If New ATCControllerType() {ATCControllerType.UNICOM,
                                    ATCControllerType.MULTICOM,
                                    ATCControllerType.CTAF, ATCControllerType.Info_FIS}.Contains(ATC.Type.Value) Then
            gATCFlt.State.State = FlightState.DepartureVFR
        End If
    End Sub

    Private Sub ReadBackVFRDeparture(ByRef Readback As String, ByVal interaction As SpeechInteraction, ByRef Callback As String)
        Trace.WriteLine("Read Back VFR departure " & Now.ToLongTimeString)
        If Airport Is Nothing Then
            Trace.WriteLine("gATC.Airport Is Nothing " & Now.ToLongTimeString)
            Exit Sub
        Else
            ' Switches the airport to VFR operations if needed, using the first arrival runway
            ' name. FirstOrDefault passes Nothing when the simulator lists no runways.
            If Not Airport.AirportOperationsType = FlightPlanType.VFR Then
                Airport.SetUpVFRDepartureOperations(gSim.getArrivalRunwayNames(Airport.ICAO_Code).FirstOrDefault, False)
            End If
        End If

        Dim RwySubject = interaction.GetSubject(GetDepartureRunways)
        If Not RwySubject Is Nothing AndAlso Not String.IsNullOrEmpty(RwySubject.Value()) Then
            Dim Rwy = Airport.GetRunway(SpokenRunwayToRunwayName(RwySubject.Value(), False))
            ' A recognised runway other than the VFR departure runway is corrected, asked for
            ' again and substituted, and the method exits before the runway is assigned. An
            ' unrecognised runway (Rwy is Nothing) falls through as if accepted.
            If Not Rwy Is Nothing AndAlso Not Rwy Is Airport.VFRDepartureRunway Then
                Readback &= ", only runway " & Airport.VFRDepartureRunway.SpokenName & " is active."
                RequestSubject(GetDepartureRunways, Readback)
                SubstituteSubject(GetDepartureRunways, Airport.VFRDepartureRunway.SpokenName)
                Exit Sub
            End If
        End If

        ' The VFR departure runway becomes the assigned runway only after the spoken runway passed
        ' the check above, so the later steps compare against it.
        gATC.AssignedRunway = Airport.VFRDepartureRunway
        Dim RunwaySubject = interaction.GetSubject(GetRandomRunwayDirection)
        If Not RunwaySubject Is Nothing AndAlso Not String.IsNullOrEmpty(RunwaySubject.Value) Then
            ' A spoken pattern direction that differs from the assigned runway's is corrected and
            ' re-requested, and Callback gets the right direction.
            If RunwaySubject.Value = gATC.AssignedRunway.CurrentPatternDirection Then
                Readback &= "runway " & RunwaySubject.Value() & "."
            Else
                Readback &= ", runway direction changed , runway " & gATC.AssignedRunway.CurrentPatternDirection & "."
                RequestSubject(GetRandomRunwayDirection, Readback)
                SubstituteSubject(GetRandomRunwayDirection, gATC.AssignedRunway.CurrentPatternDirection)
                Callback = " runway " & gATC.AssignedRunway.CurrentPatternDirection & "."
            End If
        End If

        Dim TpSubject = interaction.GetSubject(GetTrafficPattern)
        If Not TpSubject Is Nothing AndAlso Not String.IsNullOrEmpty(TpSubject.Value()) Then
            ' Any value other than "left", compared without case, is repeated as spoken; for
            ' example "Right" gives "runway Right hand traffic, ". Callback is overwritten here,
            ' replacing the direction callback set above.
            If TpSubject.Value().ToLower <> "left" Then
                Readback &= "runway " & TpSubject.Value() & " hand traffic, "
                Callback = "" & TpSubject.Value() & " hand traffic. "
            Else
                Readback &= "Left hand traffic, "
                Callback = " Left hand traffic. "
            End If
        End If

        Dim FIS = interaction.GetSubject(GetVFRFlightFollowing)
        If Not FIS Is Nothing AndAlso Not String.IsNullOrEmpty(FIS.Value()) Then
            Readback &= " flight following " & FIS.Value()
            ' Callback is extended only when an earlier step set it, so flight following is never
            ' the whole callback.
            If Not String.IsNullOrEmpty(Callback) Then Callback &= " flight following " & FIS.Value() & " as requested."
        End If

        ' Appended whenever flight following is not activated, whether or not the pilot mentioned
        ' it.
        If Not gATCFlt.VFRFlightFollowingActivated Then
            Readback &= "try Discovery Frequency 133.00 for Flight Following "
            If Not String.IsNullOrEmpty(Callback) Then Callback &= " VFR flight following not activated."
        End If
    End Sub

    Private Sub ReadBackIFRFlightPlan(ByRef Readback As String, ByVal interaction As SpeechInteraction, ByRef Callback As String)
        Trace.WriteLine("Read Back IFR flight plan " & Now.ToLongTimeString)
        RequestedIFRFlightplanDetails.Clear()
        If Not gATCFlightPlan Is Nothing Then
            Dim SidSubject = interaction.GetSubject(GetIFRDepartureProcedures)
            Dim StarSubject = interaction.GetSubject(GetIFRArrivalProcedures)

            ' Only a missing SID is requested again; a SID that was spoken is not compared with
            ' the active one.
            If SidSubject Is Nothing OrElse String.IsNullOrEmpty(SidSubject.Value()) Then
                RequestSubject(GetIFRDepartureProcedures, "Can you provide the correct SID please. " & gATCFlightPlan.ActiveSIDName & ".")
            End If

            If Not StarSubject Is Nothing Then
                If Not String.IsNullOrEmpty(StarSubject.Value()) Then
                    ' The STAR value is upper-cased before comparing it with the enroute
                    ' transition name. A STAR that was not read back at all is not requested.
                    If Not StarSubject.Value().ToUpper = gATCFlightPlan.ActiveSTARPlan.EnrouteTransitionName Then
                        RequestSubject(GetIFRArrivalProcedures, "Incorrect Arrival Transition, will be " & gATCFlightPlan.ActiveSTARPlan.EnrouteTransitionName & ".")
                    End If
                End If
            End If

            ' The squawk the clearance gave (AssignClearanceCode), and its altitude and departure
            ' frequency when they are read back, must be read back as given (the words compared
            ' without case, "feet" or niner); a wrong one is corrected.
            Dim Words = Function(s As String) String.Join(" ", s.ToLower.Replace("feet", "").Replace("niner", "nine").Split({" "c, "-"c, ","c, "."c}, StringSplitOptions.RemoveEmptyEntries))
            ' An empty frequency value makes the third item's expected text empty, so the
            ' departure frequency is not checked.
            Dim DepFreq As String = GetATCValue("Frequency")
            ' Each tuple holds the subject key, the correction prefix and the expected spoken
            ' text. Altitude is skipped when no altitude above zero is assigned.
            For Each Item In {(PhraseSubject.PhraseSubjectKeyATCSQK, "squawk ", gATCFlt.SpokenSquawkCode),
                              (PhraseSubject.Altitude, "climb and maintain ", If(gATC.AssignedAltitude > 0, SpokenAssignedAltitude, "")),
                              (SubjFrequency, "departure frequency ", If(DepFreq = "", "", GenerateFrequecyPhonetic(CSng(Val(DepFreq)))))}
                Dim Spoken As String = interaction.GetSubjectValue(Item.Item1)
                ' An item counts as wrong only if the pilot spoke it and an expected value exists.
                ' For example, "Niner thousand feet." and "nine thousand" both reduce to "nine
                ' thousand" and so match.
                If Spoken IsNot Nothing AndAlso Item.Item3 <> "" AndAlso Words(Spoken) <> Words(Item.Item3) Then
                    RequestedIFRFlightplanDetails(Item.Item1) = Item.Item2 & Item.Item3 & ". "
                End If
            Next

            ' With any correction, Callback is reset so it holds only the correction phrases.
            ' Readback gets ", negative please " followed by the same phrases in dictionary
            ' enumeration order.
            If RequestedIFRFlightplanDetails.Count > 0 Then
                Readback &= ", negative please "
                Callback = ""
                For Each o In RequestedIFRFlightplanDetails
                    Readback &= o.Value
                    Callback &= o.Value
                Next
            End If

        End If
    End Sub

    Private Sub ReadBackFlightAssignments(ByRef Readback As String, ByVal interaction As SpeechInteraction, ByRef Callback As String)
        'ASSIGNED RUNWAY PROCEDURES and direction
        Trace.WriteLine("Read Back Flight Assignmnets " & Now.ToLongTimeString)

        ' Without an assigned approach, the VFR assignment check runs only when the category,
        ' flight-rules and runway subjects are all present. Their values may still be empty.
        If gATC.AssignedApproach Is Nothing Then
            If Not interaction.GetSubject(GetArrivalCategorys) Is Nothing AndAlso
     Not interaction.GetSubject(GetVisaulFliteRules) Is Nothing AndAlso
     Not interaction.GetSubject(GetDepartureRunways) Is Nothing Then
                ReadBackFlightAssignmentsVFR(Readback, interaction, Callback)
            Else
                Readback &= "negative assigned VFR Traffic pattern "
            End If
        Else
            Dim AppCategorySubject = interaction.GetSubject(GetArrivalCategorys)
            If Not AppCategorySubject Is Nothing AndAlso Not String.IsNullOrEmpty(AppCategorySubject.Value()) Then

                ' The category subject's value is converted first to Integer and then to
                ' ApproachType, so it must be numeric text.
                Dim AppCat = CType(CType(AppCategorySubject.Value(), Integer), ApproachType)
                Dim Runway = interaction.GetSubject(GetDepartureRunways)
                If Not Runway Is Nothing AndAlso Not String.IsNullOrEmpty(Runway.Value()) Then
                    If Runway.Value().ToLower.EndsWith("on") And interaction.GetSubjectValue(GetScratchPad) IsNot Nothing Then
                        If interaction.FullText.ToLower.Contains("midfield") = True Then
                            Dim SpokenRwy = Runway.Value().ToLower.Replace("on", "")
                        End If
                    End If

                    ' When both the approach type and the runway name match the assignment,
                    ' nothing is appended. Any difference appends the assigned approach and runway
                    ' as a correction.
                    If AppCat = gATC.AssignedApproachType AndAlso gATC.AssignedApproach.RwyName = SpokenRunwayToRunwayName(Runway.Value(), False) Then
                        Exit Sub
                    Else
                        Readback &= ", negative assigned VFR Traffic pattern , expect lower approach at runway " & gATC.AssignedApproach.SpokenName & " runway " & gATC.AssignedApproach.Runway.SpokenName
                    End If
                End If

            Else
#Disable Warning IDE0054 ' Use compound assignment
                ' When no approach category was spoken, the assigned approach and its runway are
                ' appended as a correction.
                Readback = Readback & "expect lower approach" & gATC.AssignedApproach.SpokenName() & " runway " & gATC.AssignedApproach.Runway().SpokenName()
#Enable Warning IDE0054 ' Use compound assignment
            End If
        End If
    End Sub

End Class
