' Builds the controller's replies to three pilot intentions: taxiing in after landing, returning
' to land, and flying the VFR traffic pattern. Each handler appends controller wording to
' speechText and sets or appends FAA-style wording in FAAspokenText; both are passed ByRef, so the
' caller gets the combined reply. The handlers read and change flight state shared across the
' class, such as gATCFlt.State, the runway, approach and frequency held by gATC, and
' gSelectedGate. HandleGoIntention leaves its chosen taxi destination in gTaxiTo.
Imports System.Math
Imports clsUtility.clsUtility
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class Controller
    ''' <summary>
    ''' String-to-string map that HandleVFRTrafficPattern reads only through its Count.
    ''' </summary>
    Private subsForCorrectionNeeded As New Dictionary(Of String, String)
    ''' <summary>
    ''' Taxi destination set by HandleGoIntention. It is the selected gate's position if there is
    ''' one, else the mean position of ground traffic, else the mean position of the taxi points,
    ''' else the airport position.
    ''' </summary>
    Private gTaxiTo As GeoPoint

    ''' <summary>
    ''' Puts the flight in TaxiIn, picks a gate and taxi target, then adds runway-exit or
    ''' frequency-change wording depending on the current controller type.
    ''' </summary>
    Private Sub HandleGoIntention(ByRef speechText As String, intRec As SpeechInteraction, ByRef FAAspokenText As String)
        Trace.WriteLine("HandleGoIntention " & Now.ToLongTimeString)
        gATCFlt.State.State = FlightState.TaxiIn
        'Gate selection logic
        Dim newGate As Gate = Nothing
        ' CBool(Len(...)) is True for any nonzero length, so only airline call signs with a
        ' non-empty code reach the airline branch. A current gate that already serves the airline
        ' is kept. Otherwise a new gate replaces it only if the returned gate also lists the code.
        If gCallSign.Type = CallSignType.Airline AndAlso CBool(Len(gCallSign.AirlineCode)) Then
            If gSelectedGate IsNot Nothing Then
                If gSelectedGate.AirlineCodes.Contains(gCallSign.AirlineCode) Then
                    'keep current selection
                Else
                    'find a new one
                    newGate = Airport.AvailableAirlineGate(gCallSign.AirlineCode)
                    If newGate IsNot Nothing Then
                        'found, change it
                        If newGate.AirlineCodes.Contains(gCallSign.AirlineCode) Then
                            gSelectedGate = newGate
                        Else
                            'keep current gate
                        End If
                    Else
                        'keep current gate
                    End If
                End If
            Else
                ' With no gate selected yet, whatever AvailableAirlineGate returns is taken,
                ' including Nothing, which falls through to the fallbacks below.
                gSelectedGate = Airport.AvailableAirlineGate(gCallSign.AirlineCode)
            End If
        Else
            'not an airline, try whatever is available.
            If gSelectedGate Is Nothing Then
                ' Non-airline flights only fill an empty selection; a gate chosen earlier is kept.
                gSelectedGate = Airport.GateOfType("PG") 'Prefered, Unassigned (and available)
            End If
        End If
        If gSelectedGate Is Nothing Then
            ' Final gate fallback: the first gate in the list, regardless of airline or gate type.
            If Airport.GateList.Count > 0 Then gSelectedGate = Airport.GateList(0)
        End If
        If gSelectedGate IsNot Nothing Then
            gTaxiTo = gSelectedGate.Position
        Else
            'Last resort... we have traffic but no gates ... drive to the averageish spot of the rest of the traffic
            If gTrafficGround.Count > 0 Then
                ' Plain arithmetic mean of coordinates. For example, traffic at (10, 20) and (12,
                ' 22) gives (11, 21).
                gTaxiTo = New GeoPoint(gTrafficGround.Average(Function(acft) acft.Pos_Lat), gTrafficGround.Average(Function(acft) acft.Pos_Long))
            Else
                ' Only non-null taxi points are averaged. When there are none, the airport
                ' reference position is used.
                Dim tps As IEnumerable(Of TaxiPoint) = (From tp In Airport.TaxiPoints Where tp IsNot Nothing).Select(Function(tp) tp)
                If tps IsNot Nothing Then
                    If tps.Count > 0 Then
                        gTaxiTo = New GeoPoint(tps.Average(Function(tp) tp.Position.Lat), tps.Average(Function(tp) tp.Position.Long))
                    Else
                        gTaxiTo = Airport.Position
                    End If
                Else
                    gTaxiTo = Airport.Position
                End If
            End If
        End If
        ' Ground-family controllers skip this block. For them, only the UNICOM/MULTICOM check at
        ' the end can add text.
        If Not {ATCControllerType.Ground,
            ATCControllerType.Gnd_Twr,
            ATCControllerType.Clr_Gnd_Twr,
            ATCControllerType.Operations,
            ATCControllerType.Clr_Gnd}.Contains(ATC.Type.Value) Then
            ' A tower controller with the aircraft still on the assigned runway tells the pilot to
            ' exit and arms ClearOfActiveRunway. Removing that trigger from HandledTriggers first
            ' lets it fire again even if it was handled earlier in the flight.
            If gATC.AssignedRunway IsNot Nothing AndAlso gAcft.OnRunway(gATC.AssignedRunway) AndAlso ControllerIsTower() Then
                speechText &= " " & "Exit left or right on a taxiway, follow ground control instructions, give way to aircraft landing."
                FAAspokenText &= " exit left or right on a taxiway, follow ground control instructions, give way to aircraft landing."
                gATCFlt.State.HandledTriggers.RemoveAll(Function(s) s = FlightTrigger.ClearOfActiveRunway)
                gATCFlt.State.ActiveTriggers.Add(FlightTrigger.ClearOfActiveRunway)
            Else
                ' If the aircraft is off the runway, or the controller is not a tower, the exit
                ' trigger is disarmed and a handoff is attempted instead.
                gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ClearOfActiveRunway)
                If ATC IsNot Nothing Then
                    If ATC.Apt IsNot Nothing Then
                        If gCallSign.Type = CallSignType.GA Then
                            speechText &= "Follow directions from " & ATC.Apt.SpokenName
                        End If
                    End If
                End If
                ' When a ground controller is assigned, FAAspokenText is replaced rather than
                ' appended. The frequency is also stored as the "frequency" subject for later
                ' exchanges.
                If gATC.AssignGroundController(ATC.Apt) Then
                    speechText &= " Contact ground control on " & gATC.SpokenAssignedFreq & " " & IntentionCommand(False)
                    FAAspokenText = " Contact " & gATC.SpokenAssignedFreq & ". "
                    SetSubject("frequency", CStr(gATC.AssignedFreq))
                Else
                    ' With no ground controller available, only these tower and advisory types add
                    ' a taxi-to-ground hint; other types add nothing.
                    If {ATCControllerType.Tower,
                        ATCControllerType.Info_Twr,
                        ATCControllerType.Clr_Twr,
                        ATCControllerType.Twr_Apr,
                        ATCControllerType.Twr_Dep,
                        ATCControllerType.Twr_Uni,
                        ATCControllerType.UNICOM,
                        ATCControllerType.Twr_FSS,
                        ATCControllerType.MULTICOM,
                        ATCControllerType.Info_FIS}.Contains(ATC.Type.Value) Then
                        speechText &= " Eventually taxi to ground"
                    End If
                End If
            End If
        End If
        ' Checked after every branch above, so UNICOM and MULTICOM users get the self-announce
        ' line even when the block above adds text.
        If {ATCControllerType.UNICOM,
            ATCControllerType.MULTICOM}.Contains(ATC.Type.Value) Then
            speechText &= " Self announce your position."
        End If
    End Sub

    ''' <summary>
    ''' Handles three kinds of flight differently: VFR flights (or IFR flights with no approach),
    ''' visual-approach flights, and IFR flights with an assigned instrument approach.
    ''' </summary>
    Private Sub HandleReturningToLanding(ByRef speechText As String, intRec As SpeechInteraction, ByRef FAAspokenText As String)
        'return to landing
        Trace.WriteLine("HandleReturningToLanding " & Now.ToLongTimeString)
        If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR OrElse (gATCFlightPlan.Type = FlightPlanType.IFR AndAlso gATC.AssignedApproach Is Nothing) Then
            If {FlightState.LandingPattern,
                FlightState.ClearedToLand,
                FlightState.ClearedTouchAndGo}.Contains(gATCFlt.State.State) Then
                ' The "MissedApproach" condition flag works once. While it is set, nothing is
                ' spoken and the flag is removed, so the next call speaks normally. The same
                ' pattern is used in the two branches below.
                If gATCFlt.State.ConditionFlags.Contains("MissedApproach") = False Then
                    If gATC.AssignedRunway Is Nothing Then
                        speechText &= " Return to land"
                        FAAspokenText = " Return to land runway "
                    Else
                        speechText &= " Return to land runway " & gATC.AssignedRunway.SpokenName
                        FAAspokenText = " Return to land runway " & gATC.AssignedRunway.SpokenName
                    End If
                Else
                    gATCFlt.State.ConditionFlags.Remove("MissedApproach")
                End If
            End If
            ' This branch always ends in LandingPattern, even when the flight was in none of the
            ' listed states.
            gATCFlt.State.State = FlightState.LandingPattern
        Else
            If gATC.AssignedApproachType = ApproachType.VisualStraightIn OrElse gATC.AssignedApproachType = ApproachType.VFROverheadPattern OrElse gATCFlt.State.State = FlightState.VectoredVisualApproach Then
                If gATCFlt.State.ConditionFlags.Contains("MissedApproach") = False AndAlso gATC.AssignedRunway IsNot Nothing Then
                    ' Rounds the pattern altitude to the nearest hundred feet. Math.Round without
                    ' a mode rounds half to even, so 1049 gives 1000, 1050 gives 10.5 → 10 → 1000,
                    ' and 1150 gives 11.5 → 12 → 1200.
                    Dim ALTFt As Single = Round(CInt(gATC.AssignedRunway.PatternAltitudeFt) / 100, 0) * 100
                    Dim Direction As String = gATC.AssignedRunway.CurrentPatternDirection
                    ' An empty pattern direction is spoken as right.
                    If String.IsNullOrEmpty(Direction) Then Direction = "right"
                    Dim ju As String = "Join " & GenerateAltitudePhonetic(ALTFt, TransitionAltitude) & " feet " & Direction & " downwind"
                    speechText = speechText & ". " & ju
                    ' The FAA wording reuses the joined phrase with its leading "Join " removed.
                    FAAspokenText = "Cleared for a visual approach for runway " & ju.Replace("Join ", "")
                Else
                    gATCFlt.State.ConditionFlags.Remove("MissedApproach")
                End If
                gATCFlt.State.State = FlightState.LandingPattern
            Else
                'new runway or approach, usually missed.
                gATCFlt.State.Clear()
                gATCFlt.State.State = FlightState.MissedApproach
                gATC.AssignedSTAR = Nothing
                gATCFlt.State.LongHandledTriggers.Add("MissedApproach")
                If gATCFlt.State.ConditionFlags.Contains("MissedApproach") = False AndAlso gATC.AssignedApproach IsNot Nothing Then
                    speechText = speechText & " Proceed with the " & gATC.AssignedApproach.TypeName & " approach for runway " & gATC.AssignedApproach.Runway.SpokenName
                    FAAspokenText = "Cleared for the " & gATC.AssignedApproach.TypeName & " approach for runway " & gATC.AssignedApproach.Runway.SpokenName
                    ' Handoff order is the approach controller, then Center, then a generic
                    ' fallback phrase.
                    If gATC.AssignApproachController(Airport) Then
                        speechText &= " Contact final approach " & gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq & " now."
                        FAAspokenText &= ". " & gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq
                    ElseIf gATC.AssignController(ATCControllerType.Center, Airport) Then
                        speechText &= " Contact final approach " & gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq & " now."
                        FAAspokenText &= gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq
                    Else
                        speechText &= " Contact Enroute"
                        FAAspokenText &= " Contact tower."
                    End If
                    ' Set to False only when an approach clearance is actually spoken.
                    gKillTrafficAlerts = False
                Else
                    gATCFlt.State.ConditionFlags.Remove("MissedApproach")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reconciles the runway and pattern side the pilot spoke with the controller's choice, then
    ''' clears to land or touch-and-go, or tells the pilot to continue.
    ''' </summary>
    Private Sub HandleVFRTrafficPattern(ByRef speechText As String, intRec As SpeechInteraction, ByRef FAAspokenText As String)
        'VFR Traffic Pattern
        If Airport Is Nothing Then
            Trace.WriteLine("Airport is Nothing in Controller.HandleVFRTrafficPattern " & Now.ToLongTimeString)
            Exit Sub
        End If
        Trace.WriteLine("HandleVFRTrafficPattern " & Now.ToLongTimeString)
        ' Switches the airport to VFR arrival operations based on the aircraft position when it is
        ' not already in them.
        If Airport.AirportOperationsType <> FlightPlanType.VFR Then Airport.SetUpVFRArrivalOperations(gAcft.Position, "")
        'This is whatever runway the pilot says.
        Dim subRunway As PhraseSubject = intRec.GetSubject("runway")
        Dim proposedRunway As Runway
        If subRunway IsNot Nothing Then
            If Not String.IsNullOrEmpty(subRunway.Value) Then
                ' The spoken runway is converted to a runway name and looked up. The result is
                ' Nothing if no runway matches, and a Nothing result never triggers a correction.
                proposedRunway = Airport.GetRunway(SpokenRunwayToRunwayName(subRunway.Value, False))
                ' Unless pilot selection is forced, a request for a runway other than the assigned
                ' one gets the assigned runway back. It is recorded as the "runway" subject and
                ' the handler returns without any landing clearance.
                If gATC.AssignedRunway IsNot Nothing Then
                    If Not gForcePilotRunwaySelect Then
                        If proposedRunway IsNot Nothing Then
                            If proposedRunway IsNot gATC.AssignedRunway Then
                                '(1) RESPOND TO PILOT
                                speechText &= " You are cleared for a visual approach runway " & gATC.AssignedRunway.SpokenName & ". "
                                PronunciationCorrect("runway", speechText)
                                SetSubject("runway", gATC.AssignedRunway.SpokenName)
                                Exit Sub
                            End If
                        End If
                    End If
                ElseIf Airport.VFRArrivalRunway IsNot Nothing Then
                    If Not gForcePilotRunwaySelect Then
                        If proposedRunway IsNot Nothing Then
                            If proposedRunway IsNot Airport.VFRArrivalRunway Then
                                '(1) RESPOND TO PILOT
                                speechText &= " You are cleared for a visual approach runway " & Airport.VFRArrivalRunway.SpokenName & ". "
                                PronunciationCorrect("runway", speechText)
                                SetSubject("runway", Airport.VFRArrivalRunway.SpokenName)
                                Exit Sub
                            End If
                        End If
                    End If
                    gATC.AssignedRunway = Airport.VFRArrivalRunway
                End If
            End If
        End If
        'this is the side the traffic pattern will be flown on.
        Dim subPattern As PhraseSubject = intRec.GetSubject("pattern")
        If Not subPattern Is Nothing Then
            If Not String.IsNullOrEmpty(subPattern.Value) Then
                If gATC.AssignedRunway IsNot Nothing Then
                    ' The pattern side is compared case-insensitively. A mismatch is corrected,
                    ' but there is no early exit, so a clearance can follow in the same reply.
                    If subPattern.Value.ToUpper <> gATC.AssignedRunway.CurrentPatternDirection.ToUpper Then
                        speechText &= " Traffic pattern to the " & gATC.AssignedRunway.CurrentPatternDirection
                        PronunciationCorrect("pattern", speechText)
                        SetSubject("pattern", gATC.AssignedRunway.CurrentPatternDirection)
                    End If
                End If
            End If
        End If

        ' Clearance is withheld while subsForCorrectionNeeded holds any entry.
        If subsForCorrectionNeeded.Count = 0 Then
            'what is the landing intention? none/touch and go//full stop
            Dim intention As String = intRec.GetSubjectValue("landing intention")
            ' With no assigned runway, this section adds nothing to the reply.
            If gATC.AssignedRunway IsNot Nothing Then
                ' A clearance needs a stated landing intention and no AI traffic on the runway.
                ' With one AI aircraft on the runway, the reply ends ", Runway X, continue" and
                ' the state stays LandingPattern.
                If CBool(Len(intention)) AndAlso gAITrafficOnRunway.Count = 0 Then
                    Me.LandingIntention = intention
                    ' Wind information goes before the clearance message.
                    speechText &= gATCFlt.SpokenWinds(Airport)
                    ' Only the exact value "touchAndGoIntention" gives a touch-and-go clearance;
                    ' any other non-empty intention is cleared to land.
                    If intention = "touchAndGoIntention" Then
                        gATCFlt.State.State = FlightState.ClearedTouchAndGo
                        speechText = "" & speechText & ClearedLandingMsg(False, Airport, False) & ", Runway " & gATC.AssignedRunway.SpokenName
                        FAAspokenText = "Cleared touch and go runway " & gATC.AssignedRunway.SpokenName
                    Else
                        gATCFlt.State.State = FlightState.ClearedToLand
                        speechText = "" & speechText & ClearedLandingMsg(False, Airport, False) & ", Runway " & gATC.AssignedRunway.SpokenName
                        FAAspokenText = "Cleared to land runway " & gATC.AssignedRunway.SpokenName
                    End If
                Else
                    gATCFlt.State.State = FlightState.LandingPattern
                    speechText = "" & speechText & ", Runway " & gATC.AssignedRunway.SpokenName & ", continue"
                End If
            End If
        End If
    End Sub
End Class
