' Handles two spoken pilot requests to descend, one with no altitude named and one that names a
' target altitude. Both append phrases to the ByRef responseText and responseTextVoiceOut strings
' and write the chosen altitude into gATC and the speech variable INPUTVAR_ASSIGNEDALTITUDE. The
' spoken-altitude path builds a floor and a ceiling from the next waypoint and its procedure. It
' then either refuses, caps or accepts the request, and hands the result to CheckAssignedAltitude.
' gIFRSTARApproachWptAltConstrainBackFlag is raised only around those CheckAssignedAltitude calls
' and lowered after them, and gPrevAssignedAltCmdTimer is reset after each handled positive
' altitude.
Imports P2ACore

Partial Public Class Controller

    ''' <summary>
    ''' Set to 30 after every handled request whose parsed altitude is positive; it is only written
    ''' in this file.
    ''' </summary>
    Private gPrevAssignedAltCmdTimer As Integer
    ''' <summary>
    ''' Set True just before CheckAssignedAltitude in the below-floor and IFR paths and reset to
    ''' False right after; the held-at-fix path forces it False before its call.
    ''' </summary>
    Private gIFRSTARApproachWptAltConstrainBackFlag As Boolean

    Private Sub DoSpokenCommandDescendToFL(ByRef responseText As String, ByVal input As SpeechInteraction, ByRef responseTextVoiceOut As String)

        Dim str = My.Resources.Logger_Speech_DoSpokenCommandDescendToFL
        Trace.WriteLine(str & Now.ToLongTimeString)
        ' Turns a Nothing voice string into an empty one before the appends below.
        If String.IsNullOrEmpty(responseTextVoiceOut) Then responseTextVoiceOut = String.Empty

        ' Only STAR, cleared-for-approach and the three en-route states produce a reply; in any
        ' other state both texts come back unchanged.
        Select Case gATCFlt.State.State
            Case FlightState.STARDescent, FlightState.STARArrival
                responseText &= "[indistract] maintain flight level " & gATC.AssignedSTAR.SpokenName & " until established on arrival"
                responseTextVoiceOut &= "[indistract] maintain flight level " & gATC.AssignedSTAR.SpokenName & " until established on arrival"

            Case FlightState.ClearedForApproach
                responseText &= "[indistract] established on  " & gATC.AssignedApproach.SpokenName & " " & gATC.SpokenAssignedRunway
                responseTextVoiceOut &= "[indistract] established on  " & gATC.AssignedApproach.SpokenName & " " & gATC.SpokenAssignedRunway

            Case FlightState.EnRouteIFR, FlightState.IFRDescent, FlightState.TODDescent

                ' The final en-route instruction check tests for this trigger, so that check is
                ' skipped when the request arrives in EnRouteIFR or when the trigger is already in
                ' the list.
                If gATCFlt.State.State = FlightState.EnRouteIFR Then gATCFlt.State.LongHandledTriggers.Add("enrouteifrstseq")

                gATCFlt.State.LongHandledTriggers.Add("descendtofl")
                Dim tempAlt As Integer = 0
                'first we check if there is a next waypoint after TOD that is lower than the CruiseAltitude
                If gATCFlightPlan.TODDescendToWpt IsNot Nothing Then
                    ' A top-of-descent waypoint that is the destination airport itself contributes
                    ' no altitude, which leaves tempAlt at 0.
                    If gATCFlightPlan.TODDescendToWpt.Identifier <> gATCFlightPlan.DestinationAirportICAOCode Then
                        tempAlt = gATCFlightPlan.TODDescendToWpt.TargetAltitude

                    End If
                End If

                ' Fallback when no lower top-of-descent altitude was found. It uses the first
                ' active approach waypoint's target, or else the last route waypoint's target plus
                ' gIFRPatternAGL rounded to the nearest hundred. For example, 1234 + 1000 = 2234
                ' gives 22.34, which rounds to 22 and yields 2200.
                If tempAlt = 0 OrElse tempAlt = gATCFlightPlan.CruiseAltitude Then

                    'check if the flight has an approach assigned, and next wpt exists
                    If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.ActiveWaypoints.Count > 0 Then
                        ' FirstOrDefault cannot return Nothing here because the count was checked
                        ' above.
                        tempAlt = gATC.AssignedApproach.ActiveWaypoints.FirstOrDefault.TargetAltitude
                    Else
                        'otherwise, based on the last wpt altitude
                        tempAlt = Math.Round((gATCFlightPlan.Route.LastOrDefault.TargetAltitude + gIFRPatternAGL) / 100,
                                             0) * 100
                    End If


                End If

                ' Both are cleared while the new target is worked out; they receive tempAlt at the
                ' end of this branch.
                gATC.NewAssignedAltitude = 0
                gATC.AssignedAltitude = 0
                gATC.EnrouteDescentAltitude = tempAlt

                ' Any of the three accepted states is moved to IFRDescent.
                gATCFlt.State.State = FlightState.IFRDescent

                Dim txt As String = GenerateAltitudePhonetic(tempAlt, Me.TransitionAltitude)

                ' The verb depends on the aircraft's indicated altitude: at 12000 with tempAlt
                ' 8000 the reply is "descend"; at 7000 it is "maintain". The speech variable gets
                ' tempAlt either way.
                If gAcft.IndicatedAltitudeMSL > tempAlt Then
                    responseText &= "[indistract] descend to flight level " & txt
                    responseTextVoiceOut &= "[indistract] descend to flight level " & txt

                    UpdateGlobalSpeechVariable(INPUTVAR_ASSIGNEDALTITUDE, tempAlt)
                Else
                    responseText &= "[indistract] maintain flight level " & txt
                    responseTextVoiceOut &= "[indistract] maintain flight level " & txt

                    UpdateGlobalSpeechVariable(INPUTVAR_ASSIGNEDALTITUDE, tempAlt)
                End If


                gATC.AssignedAltitude = tempAlt
                gATC.NewAssignedAltitude = tempAlt
                ' Runs only when this request did not carry the EnRouteIFR trigger.
                If Not gATCFlt.State.LongHandledTriggers.Contains("enrouteifrstseq") Then checkenrouteflightinstructions(responseText, responseTextVoiceOut)

        End Select

    End Sub

    ''' <summary>
    ''' Validates a spoken target altitude against the next waypoint's constraints and the
    ''' controller type, then assigns it, adjusts it or refuses it.
    ''' </summary>
    Private Sub DoSpokenCommandDescendSpokenAltitude(ByRef responseText As String, ByVal input As SpeechInteraction,
                                                     ByRef responseTextVoiceOut As String)

        Dim str = My.Resources.Logger_Speech_DoSpokenCommandDescendSpokenAltitude
        Trace.WriteLine(str & Now.ToLongTimeString)

        ' This does not exit: processing continues below. The voice text is replaced rather than
        ' appended.
        If gATCFlt.State.State = FlightState.ClearedForApproach Then
            responseText &= " [indistract] already cleared for the approach"
            responseTextVoiceOut = "[indistract] already cleared for the approach"
        End If

        ' On a vectored visual approach the spoken value is ignored. The request is refused if the
        ' aircraft is at or below the next waypoint's target; otherwise that target becomes the
        ' new assigned altitude.
        If gATCFlt.NextWaypoint IsNot Nothing AndAlso gATCFlt.State.State = FlightState.VectoredVisualApproach Then
            If gAcft.IndicatedAltitudeMSL <= gATCFlt.NextWaypoint.TargetAltitude Then
                responseText &= " [indistract] unable, maintain " & SpokenAssignedAltitude & " until established"
                responseTextVoiceOut = "[indistract] unable, maintain " & SpokenAssignedAltitude
                Exit Sub
            End If
            gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
            CheckAssignedAltitude(responseText, responseTextVoiceOut, True, True, False)
            Exit Sub
        End If

        ' Only these controller types take altitude requests; any other type gets the "not
        ' handled" reply at the end.
        If {ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Apr, ATCControllerType.Twr_FSS,
            ATCControllerType.Twr_Uni, ATCControllerType.Twr_Dep, ATCControllerType.Departure, ATCControllerType.ClearanceDelivery,
            ATCControllerType.Approach, ATCControllerType.Center, ATCControllerType.RadarControl, ATCControllerType.RadarDirector,
            ATCControllerType.App_Dep, ATCControllerType.Gnd_Twr, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Clr_Twr}.Contains(Me.ATC.Type.Value) Then

            ' Both airports are needed because the departure-to-destination bearing below is
            ' computed from their positions.
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then

                ' The altitude is looked up as "altitude", then the assigned-altitude variable,
                ' then "flightlevel". If none is present, only responseText gets the say-again
                ' phrase.
                Dim altSubject = input.GetSubject("altitude")
                If altSubject Is Nothing Then altSubject = input.GetSubject(INPUTVAR_ASSIGNEDALTITUDE)
                If altSubject Is Nothing Then altSubject = input.GetSubject("flightlevel")
                If altSubject Is Nothing Then
                    responseText &= " [indistract] say requested altitude again"
                    Exit Sub
                End If

                ' Parsed values of 600 or less are treated as flight levels and multiplied by 100,
                ' so "flight level 240" becomes 24000, while 700 stays 700.
                Dim EnrouteDescentAltitude = modGlobalSpeech.SpokenAltitudeToInteger(altSubject.Value)
                ' Snapshots taken before any change; the last step compares against them to decide
                ' whether the cruise altitude follows the new assignment.
                Dim oldNewAlt = gATC.AssignedAltitude
                Dim cruiseAlt = gATCFlightPlan.CruiseAltitude
                'then we parse the number
                If EnrouteDescentAltitude <= 600 Then EnrouteDescentAltitude *= 100

                ' This route bearing feeds the ceiling and the IFR assignment, while the airway
                ' floor uses the waypoint's own Track.
                Dim bearing = Geo.GetTrueCourseDegrees(gATCFlightPlan.DepartureAirport.Position, gATCFlightPlan.DestinationAirport.Position)

                ' A zero or negative parse skips all assignment, the speech variable and the
                ' timer; only the final cruise sync still runs.
                If EnrouteDescentAltitude > 0 Then

                    Dim minAltitude As Integer = 0
                    ' Below 18000 the floor starts at the flight's minimum altitude; at or above
                    ' it the floor starts at 0.
                    If EnrouteDescentAltitude < 18000 Then minAltitude = gATCFlt.FlightMinAltitude

                    Dim ConstrainedAltitude As Integer = 0
                    ' For procedure waypoints, a SID searches from the previous waypoint for an
                    ' at-or-below constraint and stores it in ConstrainedAltitude. A STAR or
                    ' approach raises the floor to the next at-or-above constraint.
                    If gATCFlt.NextWaypoint IsNot Nothing AndAlso
                       Not {FPWptOwnerType.Route, FPWptOwnerType.Temporary}.Contains(gATCFlt.NextWaypoint.OwnerType) Then

                        'based on the owner additionally find out the last ALT_WPT loaded onto the next waypoint
                        Select Case gATCFlt.NextWaypoint.OwnerType
                            Case FPWptOwnerType.SID
                                'search backwards and find the next FPWpt with altitude constraints
                                If gATC.AssignedSID IsNot Nothing Then
                                    Dim nfc = gATC.AssignedSID.GetNextAtOrBelowAltConstrainedWpt(gATCFlt.NextWaypoint.PreviousWaypoint)
                                    If nfc IsNot Nothing Then
                                        ' ConstrainedAltitude is only tested for being above 0,
                                        ' where it sends the request down the held-at-fix path.
                                        ConstrainedAltitude = nfc.FirstAltitude
                                    End If
                                End If
                            Case FPWptOwnerType.STAR
                                If gATC.AssignedSTAR IsNot Nothing Then
                                    Dim nfc = gATC.AssignedSTAR.GetNextAtOrAboveAltConstrainedWpt(gATCFlt.NextWaypoint)
                                    If nfc IsNot Nothing Then
                                        minAltitude = Math.Max(minAltitude, nfc.FirstAltitude.Value)
                                    End If
                                End If
                            Case FPWptOwnerType.APPR
                                If gATC.AssignedApproach IsNot Nothing Then
                                    Dim nfc = gATC.AssignedApproach.GetNextAtOrAboveAltConstrainedWpt(gATCFlt.NextWaypoint)
                                    If nfc IsNot Nothing Then
                                        minAltitude = Math.Max(minAltitude, nfc.FirstAltitude.Value)
                                    End If
                                End If
                        End Select
                    ElseIf gATCFlt.NextWaypoint IsNot Nothing Then
                        ' For route and temporary waypoints, an airway waypoint with an at, above
                        ' or between constraint replaces the floor with a bearing-adjusted first
                        ' altitude, not a Math.Max. Any other constraint zeroes the floor and
                        ' drops FlightMinAltitude; non-airway waypoints keep the floor.
                        With gATCFlt.NextWaypoint
                            If .IsAirwayWpt Then
                                Select Case .AltitudeConstraint
                                    Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1
                                        minAltitude = CalculateBearingBasedAltitude(.FirstAltitude, .Track,
                                                                                    gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR,
                                                                                    False)

                                    Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.UserSet_BetweenAlt1AndAlt2
                                        minAltitude = CalculateBearingBasedAltitude(.FirstAltitude, .Track,
                                                                                    gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR,
                                                                                    False)

                                    Case Else
                                        minAltitude = 0
                                End Select
                            End If
                        End With
                    End If


                    Dim enrouteMinAltitude = minAltitude

                    ' A ceiling of 0 means none. It comes from the next waypoint's at or below
                    ' altitude, or from the second altitude of a between constraint when that has
                    ' a value.
                    Dim enrouteMaxAltitude = 0
                    If gATCFlt.NextWaypoint IsNot Nothing Then
                        Select Case gATCFlt.NextWaypoint.AltitudeConstraint
                            Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.BelowAltitude1,
                                 AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BelowAltitude,
                                 AltitudeConstraint.UserSet_AtAlt, AltitudeConstraint.UserSet_BelowAlt
                                enrouteMaxAltitude = CalculateBearingBasedAltitude(gATCFlt.NextWaypoint.FirstAltitude,
                                                                                   bearing, gATCFlightPlan.Type = FlightPlanType.VFR,
                                                                                   False)
                            Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2,
                                 AltitudeConstraint.UserSet_BetweenAlt1AndAlt2
                                If gATCFlt.NextWaypoint.SecondAltitude.HasValue Then
                                    enrouteMaxAltitude = CalculateBearingBasedAltitude(gATCFlt.NextWaypoint.SecondAltitude, bearing,
                                                                                       gATCFlightPlan.Type = FlightPlanType.VFR,
                                                                                       False)
                                End If
                        End Select
                    End If

                    ' Below the floor, IFR flights get the floor assigned and written into both
                    ' the cruise altitude and the next waypoint's target. Other flights get their
                    ' requested altitude at their discretion.
                    If EnrouteDescentAltitude < enrouteMinAltitude Then

                        If gATCFlightPlan.Type = FlightPlanType.IFR Then
                            Me.gIFRSTARApproachWptAltConstrainBackFlag = True
                            gATC.NewAssignedAltitude = enrouteMinAltitude

                            gATCFlightPlan.CruiseAltitude = enrouteMinAltitude
                            If gATCFlt.NextWaypoint IsNot Nothing Then gATCFlt.NextWaypoint.TargetAltitude = gATCFlightPlan.CruiseAltitude

                            ' Only responseText receives this refusal phrase; the voice text is
                            ' left to CheckAssignedAltitude.
                            responseText &= "[indistract] unable at present because of conflicting traffic. Maintain flight level "

                            CheckAssignedAltitude(responseText, responseTextVoiceOut, False, False, True)

                            Me.gIFRSTARApproachWptAltConstrainBackFlag = False

                        Else
                            Me.gIFRSTARApproachWptAltConstrainBackFlag = True
                            gATC.NewAssignedAltitude = EnrouteDescentAltitude

                            responseText &= " [indistract] descend at your discretion, maintain "
                            responseTextVoiceOut = "[indistract] descend at your discretion, maintain "

                            CheckAssignedAltitude(responseText, responseTextVoiceOut, False, False, True)

                            Me.gIFRSTARApproachWptAltConstrainBackFlag = False
                        End If


                    Else

                        ' When the aircraft is held at a fix for traffic, or a SID constraint
                        ' exists, the cruise altitude is assigned. A higher request first raises
                        ' cruise, capped at 60000. With cruise 10000, a request for 12000 assigns
                        ' 12000, while a request for 8000 assigns 10000.
                        If gATCFlt.State.ConditionFlags.Contains(CFAltHoldAtFixDueToTraffic) OrElse
                           ConstrainedAltitude > 0 Then

                            If EnrouteDescentAltitude > cruiseAlt Then gATCFlightPlan.CruiseAltitude =
                                Math.Min(60000, EnrouteDescentAltitude)
                            gATC.NewAssignedAltitude = gATCFlightPlan.CruiseAltitude
                            Dim rs =
                                    gATCFlt.State.ConditionFlags.Remove(
                                        CFAltHoldAtFixDueToTraffic)
                            ' The SID constraints and the hold flag are cleared so this path is
                            ' taken only once. The early exit skips the speech variable and the
                            ' timer.
                            gATCFlightPlan.ActiveSIDPlan.AltitudeConstrainedWaypoints.Clear()
                            gIFRSTARApproachWptAltConstrainBackFlag = False
                            gATCFlt.State.LongHandledTriggers.Add("checkalts")
                            CheckAssignedAltitude(responseText, responseTextVoiceOut, False, False, True)
                            Exit Sub

                        End If

                        If gATCFlightPlan.Type = FlightPlanType.IFR Then
                            gIFRSTARApproachWptAltConstrainBackFlag = True

                            ' A request at or above a known ceiling is replaced by the
                            ' bearing-adjusted ceiling; otherwise the request itself is adjusted
                            ' for bearing.
                            If enrouteMaxAltitude > 0 AndAlso EnrouteDescentAltitude >= enrouteMaxAltitude Then
                                gATC.NewAssignedAltitude =
                                    CalculateBearingBasedAltitude(enrouteMaxAltitude, bearing,
                                                                  False, False)
                            Else
                                'create a new message containing new assignedaltitude and the NEXT wpt waypoint altitude
                                gATC.NewAssignedAltitude = CalculateBearingBasedAltitude(EnrouteDescentAltitude, bearing,
                                                                                         False, True)
                            End If

                            ' Any difference between the assignment and the request produces the
                            ' traffic phrase.
                            If gATC.NewAssignedAltitude <> EnrouteDescentAltitude Then
                                responseText &= " [indistract] requested altitude not available due to conflicting traffic"
                            End If

                            ' When the new assignment equals the current one, the current one is
                            ' reset to the indicated altitude if they differ, so the two values no
                            ' longer match before CheckAssignedAltitude runs.
                            If gATC.NewAssignedAltitude = gATC.AssignedAltitude Then
                                If gAcft.IndicatedAltitudeMSL <> gATC.AssignedAltitude Then gATC.AssignedAltitude = gAcft.IndicatedAltitudeMSL
                            End If

                            CheckAssignedAltitude(responseText, responseTextVoiceOut, False, False, True)

                            gIFRSTARApproachWptAltConstrainBackFlag = False
                            ' The cruise altitude takes whatever CheckAssignedAltitude left as
                            ' assigned, and the plan is then revalidated.
                            gATCFlightPlan.CruiseAltitude = gATC.AssignedAltitude
                            gATCFlightPlan.Validate(True, 0, False)

                        ElseIf gATCFlt.VFRFlightFollowingActivated Then
                            ' VFR flight following only acknowledges and updates the cruise
                            ' altitude; the assigned altitude is unchanged.
                            responseText &= " [indistract] Roger"
                            gATCFlightPlan.CruiseAltitude = EnrouteDescentAltitude

                        Else
                            ' VFR flights without flight following receive the standard no-service
                            ' phrase and no assignment.
                            responseText &= Standard_Phrase_SAY_VFR_SERVICE_NOT_AVAILABLE
                        End If
                    End If

                    ' In the VFR branches this writes the unchanged assigned altitude.
                    UpdateGlobalSpeechVariable(INPUTVAR_ASSIGNEDALTITUDE, gATC.AssignedAltitude)
                    gPrevAssignedAltCmdTimer = 30
                End If

                ' The cruise altitude follows the assignment only if the assignment changed during
                ' this call and differs from the earlier cruise value.
                If gATC.AssignedAltitude <> oldNewAlt AndAlso gATC.AssignedAltitude <> cruiseAlt Then
                    gATCFlightPlan.CruiseAltitude = gATC.AssignedAltitude

                End If

            Else
                ' This branch is reached when the plan or an airport is missing. Without a
                ' destination there is no magnetic variation for the heading below, so the request
                ' is refused.
                If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.DestinationAirport Is Nothing Then
                    responseText &= " [indistract] unable, no flight plan available"
                    Exit Sub
                End If

                ' Highest terrain along the current magnetic heading, corrected by the
                ' destination's MagVar, plus the en-route margin. For example, elevation 3200 plus
                ' a margin of 2000 is reported as 5200.
                Dim minSafeAltitude As Integer = Geo.GetMaxElevationAlongPath(gAcft.Position,
                                                                              gAcft.MagHeading + gATCFlightPlan.DestinationAirport.MagVar,
                                                                              100, 1, 1) + gMinEnrouteAGL
                ' Subtracting the margin back out makes this a test that the terrain result is not
                ' negative; a negative result falls through to the refusal.
                If minSafeAltitude - gMinEnrouteAGL >= 0 Then
                    responseText &= " [indistract] minimum safe altitude along your path is " &
                                    GenerateAltitudePhonetic(minSafeAltitude, Me.TransitionFlightLevelAltitude) &
                                    ", altitude at your discretion"
                    Exit Sub
                End If

                responseText &= " [indistract] unable, no flight plan available"
                Exit Sub
            End If

        Else
            ' Reply for controller types outside the list above; no altitude state is changed.
            responseText &= " [indistract] altitude requests are not handled by " & Me.ATC.Name & " at this time"
        End If

    End Sub

End Class
