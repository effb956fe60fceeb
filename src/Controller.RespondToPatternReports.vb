' These handlers answer pilot reports and requests made around the airport traffic pattern, for
' runway, final, crosswind, pattern entry, landing intention and straight-in calls. Each one
' appends the controller's reply text to the answer string passed by reference, and most also
' build instr2Send, an instruction string, in the same call. They share and change global state:
' the assigned runway in gATC, the flight state and its LongHandledTriggers set in gATCFlt, the
' Airport and LandingIntention. The "RTF" and "SILCA" trigger entries make the final-report and
' straight-in replies happen once while those entries stay in the set. Runway names are compared
' after SpokenRunwayToRunwayName normalization where the code calls it.
Partial Public Class Controller

    ''' <summary>
    ''' Leaves sa untouched when there is no RUNWAY subject or its value is empty; otherwise it
    ''' appends a correction only on a mismatch or when no runway is assigned.
    ''' </summary>
    Private Sub RespondToReportingRunway(ByRef sa As String, ByVal si As SpeechInteraction)
        '"reporting runway" is needed to say to tower about 60 secs after cleared for takeoff
        'see if current runway is the assigned runway (controller responsibility)
        Trace.WriteLine("Handling Reporting Runway" & DateAndTime.Now.ToLongTimeString)
        Dim subj As PhraseSubject
        subj = si.GetSubject("RUNWAY")
        If subj IsNot Nothing Then
            If Not String.IsNullOrEmpty(subj.Value) Then
                ' OrElse skips both conversions when nothing is assigned, so a runway heard with
                ' no assignment always produces the correction text.
                If gATC.AssignedRunway Is Nothing OrElse SpokenRunwayToRunwayName(gATC.SpokenAssignedRunway, False) <> SpokenRunwayToRunwayName(subj.Value, False) Then
                    sa = sa & " starting takeoff from Runway " & gATC.SpokenAssignedRunway
                End If
            End If
        End If
    End Sub

    Private Sub RespondToReportingFinal(ByRef sa As String, ByVal si As SpeechInteraction, ByRef instr2Send As String)
        'case "reporting final runway one seven left":
        'This is the case of the pilot informing an arrival controller that they are on final so that appropriate responses can be given
        'see if current runway is the assigned runway (controller responsibility)
        Trace.WriteLine("Handling Reporting Final" & DateAndTime.Now.ToLongTimeString)
        Dim subj As PhraseSubject

        ' Final reports are accepted only in the two takeoff states and LandingPattern; any other
        ' state gets a complaint and returns with instr2Send unchanged.
        If Not {FlightState.TakeoffIFR, FlightState.TakeoffVFR, FlightState.LandingPattern}.Contains(gATCFlt.State.State) Then
            sa = sa & " I was not expecting a final report in this phase of flight"
            Return
        End If
        ' The trigger is added before any subject is checked, so even a report with no runway or
        ' squawk is marked as handled, and every later final report in this flight state appends
        ' nothing.
        If Not gATCFlt.State.LongHandledTriggers.Contains("RTF") Then 'this is not ideal and only cures a chaotic halting, but time is an issue...
            gATCFlt.State.LongHandledTriggers.Add("RTF")
            subj = si.GetSubject("RUNWAY")
            If subj IsNot Nothing Then
                If Not String.IsNullOrEmpty(subj.Value) Then
                    If SpokenRunwayToRunwayName(gATC.SpokenAssignedRunway, False) <> SpokenRunwayToRunwayName(subj.Value, False) Then
                        sa = sa & " Intending runway " & gATC.SpokenAssignedRunway
                        instr2Send = " Intending runway " & gATC.SpokenAssignedRunway
                    End If
                End If
            End If
            ' The comparison ignores case, and a missing or empty NUMBER subject means no squawk
            ' remark.
            subj = si.GetSubject("NUMBER") 'get the squawk code that's now invalid
            If subj IsNot Nothing Then
                If Not String.IsNullOrEmpty(subj.Value) Then
                    If subj.Value.ToUpper <> gATCFlt.SpokenSquawkCode.ToUpper Then
                        sa = sa & " Squawk Code changed to " & gATCFlt.SpokenSquawkCode & " and not reported to ATC"
                        ' The squawk note is joined after any runway correction, giving for
                        ' example " Intending runway X and Squawk Code Y".
                        If instr2Send.Length = 0 Then
                            instr2Send = " Squawk Code " & gATCFlt.SpokenSquawkCode
                        Else
                            instr2Send = instr2Send & " and Squawk Code " & gATCFlt.SpokenSquawkCode
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub RespondToRequestEnterCurrentUpwindDownwindCrosswindTraffic(ByRef saIn As String, si As SpeechInteraction, ByRef instr2Send As String)
        Trace.WriteLine("Handling Current Upwind, Downwind or Crosswind Traffic" & DateAndTime.Now.ToLongTimeString)
        If ATC Is Nothing Then
            saIn = saIn & " This capability is not available while not in communication with an ATC Facility, see Aircraft > Set ATC frequencies or Connect to network"
            Return
        End If
        ' AndAlso binds tighter than OrElse, so this rejects when there is no airport, or when the
        ' facility is neither tower nor approach and is not an info or FSS facility whose
        ' acts-as-tower flag is set.
        If Airport Is Nothing OrElse Not ATC.IsTower() AndAlso Not ATC.IsApproach() AndAlso (Not gInfoActsAsTower OrElse Not ATC.IsInfo()) AndAlso (Not gFSSActsAsTower OrElse Not ATC.IsFSS()) Then
            saIn = saIn & "I was expecting to report to " & ATC.FullName & "... CHECK THE WIRING"
            Return
        End If
        If Airport IsNot Nothing Then
            ' VFR arrival setup runs once per airport, guarded by its completion flag; only then
            ' is the assigned runway replaced by the VFR arrival runway, so later requests keep
            ' whatever runway is assigned.
            If Not Airport.AirportVFRArrivalOperationsSetupComplete Then
                Airport.SetUpVFRArrivalOperations(gAcft.Position, "")
                gATC.AssignedRunway = Airport.VFRArrivalRunway
            End If
        End If
        Dim subj As PhraseSubject
        subj = si.GetSubject("RUNWAY")
        If subj IsNot Nothing Then
            If gATC.AssignedRunway IsNot Nothing Then
                If Not String.IsNullOrEmpty(subj.Value) Then
                    ' On a mismatch the pilot is told the assigned runway and the recognized
                    ' RUNWAY subject is rewritten to its spoken name.
                    If gATC.AssignedRunway.RwyName <> SpokenRunwayToRunwayName(subj.Value, False) Then
                        saIn = saIn & " use runway " & gATC.SpokenAssignedRunway
                        CorrectSubjectValue("RUNWAY", gATC.AssignedRunway.SpokenName)
                    End If
                End If
            End If
        End If
        ' Traffic alerts and the LandingPattern state are set before the runway check below, so
        ' they take effect even when that check returns early.
        AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled
        gATCFlt.State.State = FlightState.LandingPattern
        ' An empty or missing intention keeps the previously stored LandingIntention.
        Dim intention As String = si.GetSubjectValue("LANDINGINTENTION")
        If Not String.IsNullOrEmpty(intention) Then
            LandingIntention = intention
        End If
        If gATC.AssignedRunway Is Nothing Then
            saIn = saIn & " I do not know which runway I am landing on"
            Return
        End If
        Dim distanceSubj As PhraseSubject
        distanceSubj = si.GetSubject("DISTANCE")
        If distanceSubj IsNot Nothing Then
            ' A spoken distance above 4 gives the altimeter and leg entry reply, for example "six"
            ' becomes 6. A distance of 4 or less, or no DISTANCE subject, falls through to the
            ' winds reply below.
            If SpokenNumberToInteger(distanceSubj.Value) > 4 Then
                saIn = saIn & " altimeter " & gATCFlt.SpokenAltimeterSetting & ", enter " & gATC.AssignedRunway.CurrentPatternDirection & " leg"
                instr2Send = "altimeter " & gATCFlt.SpokenAltimeterSetting & ", entering " & gATC.AssignedRunway.CurrentPatternDirection & " leg"
                ' The runway is added only when the pilot did not name one.
                If subj Is Nothing Then
                    saIn = saIn & " runway " & gATC.SpokenAssignedRunway
                End If
                saIn = saIn & " continues "
                Return
            End If
        End If
        ' This is the default reply: winds, the pattern direction and the assigned runway.
        saIn = saIn & gATCFlt.SpokenWinds(Airport) & " and " & gATC.AssignedRunway.CurrentPatternDirection & " for runway " & gATC.SpokenAssignedRunway
        instr2Send = "Will enter " & gATC.AssignedRunway.CurrentPatternDirection & " for runway " & gATC.SpokenAssignedRunway
    End Sub

    Private Sub RespondToLandingIntention(ByRef saIn As String, ByVal si As SpeechInteraction)
        Trace.WriteLine("Handling Landing Intention" & DateAndTime.Now.ToLongTimeString)
        Dim subj As PhraseSubject
        Dim rwySubj As PhraseSubject
        ' Uncontrolled or information-type facilities get no reply at all from this handler.
        If Not {ATCControllerType.UNICOM, ATCControllerType.CTAF, ATCControllerType.MULTICOM, ATCControllerType.Info_FIS}.Contains(ATC.Type.Value) Then
            subj = si.GetSubject("LANDINGINTENTION")
            If subj IsNot Nothing Then
                If Not String.IsNullOrEmpty(subj.Value) Then
                    If Not String.IsNullOrEmpty(LandingIntention) Then
                        If LandingIntention <> subj.Value Then
                            If {"FULL STOP", "TOUCH AND GO"}.Contains(LandingIntention) Then
                                saIn = saIn & " I intend " & LandingIntention
                            End If
                        End If
                    End If
                End If
            End If
            rwySubj = si.GetSubject("RUNWAY")
            If rwySubj IsNot Nothing AndAlso Not String.IsNullOrEmpty(rwySubj.Value) AndAlso gATC.AssignedRunway IsNot Nothing Then
                ' These are raw spoken strings compared directly, with no SpokenRunwayToRunwayName
                ' normalization.
                If gATC.AssignedRunway.SpokenName <> rwySubj.Value Then
                    ' The wording depends on CallSignIsValid applied to the answer text built so
                    ' far.
                    If gATCFlt.CallSignIsValid(saIn) Then
                        saIn = saIn & " I am intending runway " & gATC.AssignedRunway.SpokenName
                    Else
                        saIn = saIn & " intending runway " & gATC.AssignedRunway.SpokenName
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub RespondToReportingCrosswind(ByRef sa As String, si As SpeechInteraction, ByRef instr2Send As String)
        'case "reporting crosswind"
        'see if current runway is the assigned runway (controller responsibility)
        Trace.WriteLine("Handling Reporting Crosswind" & DateAndTime.Now.ToLongTimeString)
        If ATC Is Nothing Then
            sa = sa & " This capability is not available while not in communication with an ATC Facility, see Aircraft > Set ATC frequencies or Connect to network"
            Return
        End If
        ' AndAlso binds tighter than OrElse. This rejects a facility that is not a tower and is
        ' not an info or FSS facility with its acts-as-tower flag set. It also rejects any
        ' facility when a runway is assigned and the value gAcft returns for that runway's
        ' position is above 30.
        If Not ATC.IsTower() AndAlso (Not gInfoActsAsTower OrElse Not ATC.IsInfo()) AndAlso (Not gFSSActsAsTower OrElse Not ATC.IsFSS()) OrElse gATC.AssignedRunway IsNot Nothing AndAlso gAcft(gATC.AssignedRunway.Position) > 30 Then
            sa = sa & "I was expecting to report to " & ATC.FullName & "... CHECK THE WIRING"
            Return
        End If
        ' The heard runway is adopted only when nothing is assigned and Airport resolves the name,
        ' which is normalized with True here; an unresolved name leaves the assignment empty.
        If gATC.AssignedRunway Is Nothing Then
            Dim subj As PhraseSubject
            subj = si.GetSubject("RUNWAY")
            If subj IsNot Nothing Then
                If Not String.IsNullOrEmpty(subj.Value) Then
                    Dim heardRunway As Runway
                    heardRunway = Airport.GetRunway(SpokenRunwayToRunwayName(subj.Value, True))
                    If heardRunway IsNot Nothing Then
                        gATC.AssignedRunway = heardRunway
                    End If
                End If
            End If
        End If
        ' When ControllerIsTower is false nothing more is appended, even though the check above
        ' accepted the facility.
        If ControllerIsTower() Then
            If gATC.AssignedRunway Is Nothing Then
                sa = sa & " I do not know which runway I am landing on"
                ' With no runway known, instr2Send ends in "runway " with no runway name after it.
                instr2Send = "Roger, report downwind runway "
                Return
            End If
            sa = sa & " report downwind runway " & gATC.AssignedRunway.SpokenName
            instr2Send = "Roger, report downwind runway " & gATC.AssignedRunway.SpokenName
        End If
    End Sub

    Private Sub RespondToStraightInLanding(ByRef saIn As String, si As SpeechInteraction, ByRef instr2Send As String)
        Trace.WriteLine("Handling Straight in Landing for Landing" & DateAndTime.Now.ToLongTimeString)
        If ATC Is Nothing Then
            saIn = saIn & " This capability is not available while not in communication with an ATC Facility, see Aircraft > Set ATC frequencies or Connect to network"
            Return
        End If
        ' Tower, approach and center are accepted, and info or FSS only with their flags set. An
        ' assigned runway also limits acceptance to gAcft values up to the larger of 30 and twice
        ' gTowerRadius; for example, a radius of 20 gives a limit of 40.
        If Not ATC.IsTower() AndAlso Not ATC.IsApproach() AndAlso Not ATC.IsCenter() AndAlso (Not gInfoActsAsTower OrElse Not ATC.IsInfo()) AndAlso (Not gFSSActsAsTower OrElse Not ATC.IsFSS()) OrElse gATC.AssignedRunway IsNot Nothing AndAlso gAcft(gATC.AssignedRunway.Position) > Math.Max(30, 2 * gTowerRadius) Then
            Trace.WriteLine("Straight in landing request not accepted")
            saIn = saIn & "I was expecting to report to " & ATC.FullName & "... CHECK THE WIRING"
            Return
        End If
        If Not ControllerIsTower() Then
            ' A non-tower facility hands off to the tower when one can be assigned, with
            ' instr2Send in the form "changeto <freq> tower". Otherwise it reports the tower as
            ' unavailable and returns.
            If gATC.AssignTowerController(Airport) Then
                saIn = saIn & " contact tower on " & gATC.AssignedATCController.SpokenFreq & " " & NameTower(False)
                instr2Send = "changeto " & gATC.AssignedATCController.SpokenFreq & " tower"
                Return
            End If
            saIn = saIn & " Contact request for tower but Tower unavailable at airport"
            Return
        End If
        If ControllerIsTower() Then
            ' A sequence or clearance is given only in the ClearedForApproach state and only until
            ' the "SILCA" trigger is recorded.
            If gATCFlt.State.State = FlightState.ClearedForApproach Then
                If Not gATCFlt.State.LongHandledTriggers.Contains("SILCA") Then
                    ' "Roger" prefixes the instruction only when the caller passed none, so an
                    ' existing instruction is extended.
                    If String.IsNullOrEmpty(instr2Send) Then
                        instr2Send = "Roger"
                    End If
                    ' The sequence number is one more than the count of AI traffic on final: two
                    ' aircraft give "number 3".
                    Dim trafficCount As Integer = gAITrafficOnFinal.Count
                    If trafficCount > 0 Then
                        saIn = saIn & " number " & CStr(trafficCount + 1) & " on final for the " & gATC.AssignedApproach.SpokenName & " runway " & gATC.SpokenAssignedRunway
                        instr2Send = instr2Send & " number " & CStr(trafficCount + 1) & " on final for the " & gATC.AssignedApproach.SpokenName & " runway " & gATC.SpokenAssignedRunway
                    Else
                        ' With no traffic the clearance names the approach by ApproachTypeName,
                        ' while the sequenced reply uses SpokenName.
                        saIn = saIn & " no traffic, cleared " & gATC.AssignedApproach.ApproachTypeName & " runway " & gATC.SpokenAssignedRunway
                        instr2Send = instr2Send & " no traffic, cleared " & gATC.AssignedApproach.ApproachTypeName & " to runway " & gATC.SpokenAssignedRunway
                    End If
                    saIn = saIn & ", report final"
                    instr2Send = instr2Send & ", will report final"
                    ' The trigger is recorded after the reply, so repeat requests in this state
                    ' append nothing.
                    gATCFlt.State.LongHandledTriggers.Add("SILCA")
                End If
            End If
        End If
    End Sub
End Class
