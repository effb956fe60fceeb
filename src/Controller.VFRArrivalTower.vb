' Handles the tower and arrival-related pilot requests: VFR arrival, inbound reports, cancelling
' VFR flight following and downwind landing clearance. Each handler takes the recognized
' SpeechInteraction, appends the controller's reply to the ByRef transcript text and, where a
' short spoken readback is wanted, sets PlayResponseText. State is shared through the current
' controller (ATC), the global gATC runway and controller assignment, the flight state in gATCFlt
' and the saved LandingIntention. Control passes from gating on controller type, to a tower
' handoff when the current controller is not the tower, to runway assignment and finally to a
' flight-state change to ClearedToLand or ClearedTouchAndGo.
Partial Public Class Controller

#Region "ATCAction Responses -- Request (landing) Authorization, etc"

    Private Sub VFR_Arrival_Twr(ByRef TransmittedText As String, Interaction As SpeechInteraction, ByRef PlayResponseText As String)

        System.Diagnostics.Trace.WriteLine($"Tower - VFR Arrival {Now.ToLongTimeString}")
        ' With no current controller the request only gets a "no response" note appended, and no
        ' state changes.
        If ATC Is Nothing Then
            TransmittedText = TransmittedText & ": no response"
            Exit Sub
        End If

        'Can't help with something that's more than 30 seconds away.
        If ((((Not ATC.IsTower And Not ATC.IsApproach And Not ATC.IsCenter) AndAlso
                (Not gInfoActsAsTower OrElse Not ATC.IsInfo) AndAlso       'If Info acting as Tower
                (Not gFSSActsAsTower OrElse Not ATC.IsFSS))) OrElse  'If FSS acting as Tower
                    (gATC.AssignedRunway IsNot Nothing) AndAlso gAcft(gATC.AssignedRunway.Position) > 30) Then

            TransmittedText = TransmittedText & ": did not respond - handled by " & ATC.FullName & "."

            Exit Sub

        End If

        If gATC.AssignedRunway IsNot Nothing Then
            If gAcft(gATC.AssignedRunway.Position) > 30 Then
                TransmittedText = TransmittedText & ": " & gATC.AssignedRunway.SpokenName & " is occupied by another aircraft. Unable."
                PlayResponseText = "Unable."
            End If
        End If

        ' Off the tower frequency, AssignTowerController decides between handing the pilot to the
        ' tower frequency and deferring approval until the pilot calls the tower.
        If Not ControllerIsTower() Then

            If gATC.AssignTowerController(Airport) Then
                TransmittedText = TransmittedText & ": cleared on your own, contact " & gATC.AssignedATCController.SpokenFreq & " at any time."
                PlayResponseText = "Contact " & gATC.AssignedATCController.SpokenFreq & "."
            Else
                TransmittedText = TransmittedText & ": will approve VFR arrival when called to Tower."
            End If

        Else

            ' Copies the global traffic-alert setting so airborne alerts follow the user's
            ' preference once the tower takes the arrival.
            AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled

            Dim rwy As PhraseSubject

            ' An existing runway assignment is kept; only when none exists is the runway named in
            ' the call looked up at this airport, and a name that doesn't match a runway leaves
            ' the assignment empty.
            If gATC.AssignedRunway Is Nothing Then
                'this will position if it's part of the landing intention report
                rwy = Interaction.GetSubject("Runway")
                If rwy IsNot Nothing Then
                    If Not String.IsNullOrEmpty(rwy.Value) Then
                        Dim _r = Airport.GetRunway(SpokenRunwayToRunwayName(rwy.Value, True))
                        If _r IsNot Nothing Then
                            gATC.AssignedRunway = _r
                        End If
                    End If
                End If
            End If

            If ControllerIsTower() Then
                'Save the landing intention - which they may have responded to just now, too
                Dim intention = Interaction.GetSubjectValue("landing_intention")
                If intention IsNot Nothing Then
                    LandingIntention = intention
                Else
                    If String.IsNullOrEmpty(LandingIntention) Then LandingIntention = "l-u"
                End If

                'From here, assume they landed pattern entry then downwind, so they should be cleared to land
                If gATCFlt.State.State = FlightState.VectoredVisualApproach Then
                    ' The distance spoken here is the gAcft value for the assigned runway's
                    ' position, passed through GenerateSmallNumberPhonetic.
                    TransmittedText = TransmittedText & ": extend for sequencing, will call the tower when closer to the airport, " &
                        GenerateSmallNumberPhonetic(gAcft(gATC.AssignedRunway.Position)) & " miles out, on final."
                Else
                    'I'm assuming they'll call the tower 5 - 6 miles out.
                    UpdateAITrafficOnFinal(gATC.AssignedRunway)
                    ' The global list size only gates the check; only aircraft whose
                    ' HeadingForRunway is the assigned runway are counted, plus one. For example,
                    ' two matching aircraft make GenerateSmallNumberPhonetic receive 3.
                    Dim TrafficOnFinal = gAITrafficOnFinal.Count
                    If TrafficOnFinal > 0 Then
                        Dim arptTraffic = gAITrafficOnFinal.Where(Function(x) x.HeadingForRunway = gATC.AssignedRunway).ToList
                        If arptTraffic.Count > 0 Then
                            TrafficOnFinal = arptTraffic.Count + 1
                            TransmittedText = TransmittedText & ": cleared to land, additional sequencing " &
                                GenerateSmallNumberPhonetic(TrafficOnFinal) & " aircraft in-trail"
                        End If
                    End If

                    'need to cancel any traffic alerts about aircraft on final
                    If gATCFlt.State.State = FlightState.LandingPattern Then gKillTrafficAlerts = True

                    ' Both branches speak the same clearance; they differ only in the flight state
                    ' set, which decides whether a touch-and-go or a full stop follows. Any
                    ' intention other than "l-u" counts as a full stop.
                    Select Case LandingIntention
                        Case "l-u"
                            TransmittedText = TransmittedText & ", wind " & gATCFlt.SpokenWinds(Airport) & ", runway " & gATC.SpokenAssignedRunway
                            PlayResponseText = "Runway " & gATC.SpokenAssignedRunway & ", cleared to land."
                            gATCFlt.State.State = FlightState.ClearedTouchAndGo
                        Case Else 'a full stop assumes you're landing and going to parking
                            TransmittedText = TransmittedText & ", wind " & gATCFlt.SpokenWinds(Airport) & ", runway " & gATC.SpokenAssignedRunway
                            PlayResponseText = "Runway " & gATC.SpokenAssignedRunway & ", cleared to land."
                            gATCFlt.State.State = FlightState.ClearedToLand
                    End Select

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Only appends text, and only for the listed controller types; PlayResponseText and flight
    ''' state are left untouched, and any other controller type leaves the transcript unchanged.
    ''' </summary>
    Private Sub Inbound_Twr(ByRef TransmittedText As String, Interaction As SpeechInteraction, ByRef PlayResponseText As String)

        System.Diagnostics.Trace.WriteLine($"Tower - inbound {Now.ToLongTimeString}")
        If ATC IsNot Nothing Then
            If {ATCControllerType.Center, ATCControllerType.RadarControl, ATCControllerType.RadarDirector, ATCControllerType.TerminalControlArea,
                ATCControllerType.Twr_Dep, ATCControllerType.Approach, ATCControllerType.Departure, ATCControllerType.App_Dep,
                ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Apr, ATCControllerType.Twr_FSS,
                ATCControllerType.Twr_Uni, ATCControllerType.Gnd_Twr}.Contains(ATC.Type.Value) Then

                'arrival traffic
                Dim callsign As String = Interaction.GetSubjectValue("")
                Dim dist As String = Interaction.GetSubjectValue("Dist")
                Dim dir As String = Interaction.GetSubjectValue("Dir")

                ' The line break separates the pilot's call from the reply, which carries the
                ' callsign when one was recognized.
                TransmittedText &= vbCrLf
                If dir = "" Then
                    TransmittedText &= ""
                Else
                    TransmittedText &= ""
                End If

                If Not String.IsNullOrEmpty(callsign) Then
                    TransmittedText &= callsign
                End If

                If Not String.IsNullOrEmpty(dist) Then
                    If dist.Trim() = "" Then
                        TransmittedText &= ""
                    End If
                    TransmittedText &= ""
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' The pilot's flight-following service ends here, but only for non-IFR flights and only on a
    ''' controller type in the list below.
    ''' </summary>
    Private Sub CancelVFRFlightFollowing(ByRef TransmittedText As String, Interaction As SpeechInteraction, ByRef PlayResponseText As String)

        System.Diagnostics.Trace.WriteLine($"ATC - cancel VFR flight following {Now.ToLongTimeString}")
        If gATCFlightPlan IsNot Nothing Then
            ' For an IFR plan the call returns after tracing, appending nothing to the transcript,
            ' so the pilot sees no reply at all.
            If gATCFlightPlan.Type = FlightType.IFR Then
                'IFR can't be canceled - they have to land.
                System.Diagnostics.Trace.WriteLine($"Flight plan is IFR - cancel not valid {Now.ToLongTimeString}")
                Exit Sub
            End If
        End If

        If ATC IsNot Nothing Then
            If {ATCControllerType.FSS, ATCControllerType.Info_FIS, ATCControllerType.Info_Twr, ATCControllerType.Center,
                ATCControllerType.Twr_Dep, ATCControllerType.RadarControl, ATCControllerType.RadarDirector, ATCControllerType.Approach,
                ATCControllerType.Twr_Apr, ATCControllerType.Departure, ATCControllerType.App_Dep, ATCControllerType.MULTICOM,
                ATCControllerType.UNICOM}.Contains(ATC.Type.Value) Then

                Dim firstSubject As PhraseSubject = Interaction.GetSubject("")
                Dim lastSubject As PhraseSubject = Interaction.GetSubject("")
                Dim secondSubject As PhraseSubject = Interaction.GetSubject("")
                ' Falls back to a second lookup when the first finds nothing, so the second slot
                ' can come from either subject.
                If secondSubject Is Nothing Then
                    secondSubject = Interaction.GetSubject("")
                End If

                TransmittedText &= "You are released from flight following, squawk VFR."

                ' Subject values are appended in the order first, second, last, and each one is
                ' skipped when missing or empty.
                If firstSubject IsNot Nothing Then
                    If Not String.IsNullOrEmpty(firstSubject.Value) Then
                        TransmittedText &= "" & firstSubject.Value
                    End If
                End If

                If secondSubject IsNot Nothing Then
                    If Not String.IsNullOrEmpty(secondSubject.Value) Then
                        TransmittedText &= "" & secondSubject.Value
                    End If
                End If

                If lastSubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(lastSubject.Value) Then
                    TransmittedText &= "" & lastSubject.Value & ""
                End If

                ' Leaving here keeps the "did not reply" text below from being added after a valid
                ' release.
                Exit Sub
            End If
        End If

        TransmittedText &= "ATC did not reply."

    End Sub

    ''' <summary>
    ''' Takes the same gate as VFR_Arrival_Twr, then either hands off to the tower or assigns a
    ''' runway and clears the aircraft to land.
    ''' </summary>
    Private Sub RequestDownwindLandingClearance(ByRef TranscriptText As String, Interaction As SpeechInteraction, ByRef PlayResponseText As String)

        'ATCRequestDownwindLandingClearance"
        System.Diagnostics.Trace.WriteLine($"Tower - request downwind landing clearance {Now.ToLongTimeString}")

        If ATC Is Nothing Then
            TranscriptText = TranscriptText & ": no response."
            Exit Sub
        End If

        'Can't help with something that's more than 30 seconds away.
        If ((((Not ATC.IsTower And Not ATC.IsApproach And Not ATC.IsCenter) AndAlso
                (Not gInfoActsAsTower OrElse Not ATC.IsInfo) AndAlso       'If Info acting as Tower
                (Not gFSSActsAsTower OrElse Not ATC.IsFSS))) OrElse  'If FSS acting as Tower
                    (gATC.AssignedRunway IsNot Nothing) AndAlso gAcft(gATC.AssignedRunway.Position) > 30) Then

            TranscriptText = TranscriptText & ": did not respond - handled by " & ATC.FullName & "."
            Exit Sub

        End If

        ' Recorded only after the gate passes, so a request that got no response does not mark the
        ' trigger as handled.
        gATCFlt.State.LongHandledTriggers.Add("downwindLandingClearance")

        Dim rwy As PhraseSubject

        If Not ControllerIsTower() Then

            ' The airport is resolved in order: current airport, then flight plan destination. The
            ' controller's airport or the nearest airport is tried only when there is no flight
            ' plan at all, so a plan without a destination leaves arpt empty.
            Dim arpt = Airport
            If arpt Is Nothing AndAlso gATCFlightPlan IsNot Nothing Then
                arpt = gATCFlightPlan.DestinationAirport
            End If
            If arpt Is Nothing AndAlso gATCFlightPlan Is Nothing Then
                If gATC.AssignedATCController.Airport IsNot Nothing Then
                    arpt = gATC.AssignedATCController.Airport
                Else
                    arpt = gAcft.NearestAirport
                End If
            End If

            ' A successful tower assignment ends the request with a handoff; otherwise the state
            ' becomes VFRArrival so the arrival continues when the pilot later calls the tower.
            If gATC.AssignTowerController(arpt) Then
                TranscriptText = TranscriptText & "" & gATC.AssignedATCController.SpokenFreq & "" & SpokenCallsign(False)
                PlayResponseText = "" & gATC.AssignedATCController.SpokenFreq & "."
                Exit Sub
            End If

            TranscriptText = TranscriptText & "" & SpokenCallsign(False)
            gATCFlt.State.State = FlightState.VFRArrival
            Exit Sub

        End If

        rwy = Interaction.GetSubject("Runway")
        If rwy IsNot Nothing AndAlso Not String.IsNullOrEmpty(rwy.Value) Then
            ' A spoken runway that differs from the assigned one is not accepted. The assigned
            ' runway is read back, and the phrase subject is rewritten to its spoken name so later
            ' phrases use the assigned runway.
            If gATC.AssignedRunway IsNot Nothing AndAlso gATC.AssignedRunway.RwyName <> SpokenRunwayToRunwayName(rwy.Value, False) Then
                TranscriptText = TranscriptText & "" & gATC.SpokenAssignedRunway
                UpdatePhraseSubject("Runway", gATC.AssignedRunway.SpokenName)
            Else
                ' Reached when the spoken runway matches the assignment or nothing is assigned;
                ' the lookup result replaces the assignment only when a runway is found.
                Dim _r = Airport.GetRunway(SpokenRunwayToRunwayName(rwy.Value, True))
                If _r IsNot Nothing Then
                    gATC.AssignedRunway = _r
                End If
            End If
        ElseIf Airport IsNot Nothing Then
            ' With no runway spoken, VFR arrival operations are set up from the aircraft position
            ' whenever no runway is assigned or the assigned one belongs to a different airport,
            ' compared by ICAO code.
            If gATC.AssignedRunway Is Nothing OrElse gATC.AssignedRunway.Airport.ICAO_Code <> Airport.ICAO_Code Then
                Airport.SetUpVFRArrivalOperations(gAcft.Position, "")
            End If
        End If

        If ControllerIsTower() Then

            ' Skips repeat requests once the aircraft is already cleared to land or for a
            ' touch-and-go, so the clearance and state are not issued twice.
            If Not {FlightState.ClearedToLand, FlightState.ClearedTouchAndGo}.Contains(gATCFlt.State.State) Then

                Dim intention = Interaction.GetSubjectValue("landing_intention")
                If intention IsNot Nothing Then
                    LandingIntention = intention
                End If
                ' Unlike VFR_Arrival_Twr, the default is applied after any new value, so an empty
                ' spoken intention also becomes "l-u".
                If String.IsNullOrEmpty(LandingIntention) Then LandingIntention = "l-u"

                If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso
                        (gATCFlightPlan.DestinationAirport.ICAO_Code.StartsWith("") OrElse
                        gATCFlightPlan.DestinationAirport.ICAO_Code.StartsWith("")) Then
                    TranscriptText = TranscriptText & ""
                Else
                    TranscriptText = TranscriptText & ""
                End If

                ' As in VFR_Arrival_Twr, "l-u" leads to ClearedTouchAndGo and any other intention
                ' leads to ClearedToLand, with the same spoken runway readback in both.
                Select Case LandingIntention
                    Case "l-u"
                        TranscriptText = TranscriptText & "." & gATCFlt.SpokenWinds(Airport) & "" & gATC.SpokenAssignedRunway
                        PlayResponseText = "Runway " & gATC.SpokenAssignedRunway & "."
                        gATCFlt.State.State = FlightState.ClearedTouchAndGo
                    Case Else
                        TranscriptText = TranscriptText & "." & gATCFlt.SpokenWinds(Airport) & ", runway " & gATC.SpokenAssignedRunway
                        PlayResponseText = "Runway " & gATC.SpokenAssignedRunway & "."
                        gATCFlt.State.State = FlightState.ClearedToLand
                End Select

            End If

        End If

    End Sub

#End Region

End Class
