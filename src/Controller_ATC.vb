' Builds controller phraseology for arrival triggers. Each Check method appends to two ByRef
' strings, a fuller ATCText and a shorter ATCRadioText, and reads and changes shared global state
' in gATCFlt, gATC, gAcft and gATCFlightPlan. Keys kept in the flight state's ActiveTriggers,
' HandledTriggers and LongHandledTriggers stop a clearance from being issued twice.
' CheckReachedCenterRadius clears the aircraft either direct to the airport or along flight-plan
' vectors, and CheckApproachRadius either clears the assigned approach and hands off to a tower or
' turns the aircraft toward the destination. Several branches withhold the landing clearance when
' the text already asks for the field in sight or a suitable landing site.
Imports System.Math
Partial Public Class Controller
    ''' <summary>
    ''' Read only in CheckReachedCenterRadius, where False lets SpeakSTARClearance run once both an
    ''' approach and a STAR are assigned.
    ''' </summary>
    Private _STARDescentSpoken As Boolean

    ''' <summary>
    ''' Acts only on a manual-termination leg whose TERP_Leg tag has Path_Term 22. It clears the
    ''' aircraft direct to the waypoint after the next one and for the assigned approach, then sets
    ''' ClearedForApproach; any other leg leaves both texts and the state unchanged.
    ''' </summary>
    Private Sub CheckAssignedFinalApproach(ByRef ATCText As String, ByRef ATCRadioText As String)
        ' This is the waypoint after the next one, and it is only dereferenced inside the
        ' Path_Term 22 branch.
        Dim nwpt = gATCFlt.NextWaypoint.SubsequentWaypoint

        ' Hands the caller back an empty string rather than Nothing, even when nothing is
        ' appended.
        If String.IsNullOrEmpty(ATCRadioText) Then ATCRadioText = ""

        'Is this a "Manual Termination" leg (i.e., a DF in the FMS?)
        '
        If gATCFlt.NextWaypoint.ManualTermination Then

            If TypeOf gATCFlt.NextWaypoint.Tag Is TERP_Leg Then
                If gATCFlt.NextWaypoint.Tag.Path_Term = 22 Then
                    ' A descent is added only when the aircraft is more than 900 ft above the
                    ' target. For example, with a 3000 ft target, 4000 indicated is spoken, while
                    ' 3800 is not.
                    If gAcft.IndicatedAltitudeMSL > gATCFlt.NextWaypoint.TargetAltitude + 900 Then
                        ATCText &= " continue descent to " & GenerateAltitudePhonetic(gATCFlt.NextWaypoint.TargetAltitude, TransitionAltitude) & ","
                        ' The radio form ends with "then" so that it runs into the turn
                        ' instruction; the text form ends with a comma.
                        ATCRadioText &= " continue descent to " & GenerateAltitudePhonetic(gATCFlt.NextWaypoint.TargetAltitude, TransitionAltitude) & ", then"
                    End If

                    ATCText &= " turn direct to " & nwpt.Name & " cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.AssignedApproach.Runway.SpokenName

                    ATCRadioText &= " turn direct to " & nwpt.Name & " cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.AssignedApproach.Runway.SpokenName

                    gATCFlt.State.State = FlightState.ClearedForApproach
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Only calls StopDirectToWait on the flight state; neither text argument is touched.
    ''' </summary>
    Private Sub CheckAssignedDirectTo(ByRef ATCText As String, ByRef ATCRadioText As String)
        gATCFlt.State.StopDirectToWait()
    End Sub
    Private Sub CheckReachedCenterRadius(ByRef ATCText As String, ByRef ATCRadioText As String)
        Trace.WriteLine("Checking reached center radius, Time=" & Now.ToLongTimeString)

        'Notify all flight controllers concerning our entry condition

        gATCFlt.State.LongHandledTriggers.Add(NOTIFY_ENTERED_MY_AIRSPACE)

        ' Both radius triggers are put back only at the end of the non-STAR branch. A missing
        ' flight plan, a STARDescent or STARArrival state, or the direct-to-airport exit leaves
        ' them removed.
        gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedCenterRadius)
        gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedApproachRadius)

        If gATCFlightPlan Is Nothing = False Then
            ' Aircraft already on a STAR get nothing further from this trigger.
            If Not {FlightState.STARDescent, FlightState.STARArrival}.Contains(gATCFlt.State.State) Then

                Dim ap = Me.Airport

                ' With no airport of its own, only a Center controller falls back to the plan's
                ' destination; other controller types pass Nothing on to ClearedToLand.
                If ap Is Nothing Then
                    If {ATCControllerType.Center}.Contains(Me.ATC.Type.Value) Then ap = gATCFlightPlan.DestinationAirport
                End If

                ' The direct-to-airport clearance is guarded by both the long-lived key and the
                ' "DirectToAirport" handled trigger. After issuing it the method returns, so STAR
                ' speech and flight-plan vectors are skipped on that call.
                If Not gATCFlt.State.LongHandledTriggers.Contains(NOTIFY_DIRECT_TO_AIRPORT) Then
                    If Not gATCFlt.State.HandledTriggers.Contains("DirectToAirport") Then
                        CheckDirectToAirport(ATCText, ATCRadioText)
                        ' The first test is case-sensitive, while the second lowercases the text
                        ' first.
                        If ATCText.Contains("advise if you have field in sight") OrElse
                           ATCText.ToLower.Contains("suitable landing site") Then
                            'do nothing
                        Else
                            ' The text form passes a third True argument that the radio form
                            ' omits.
                            ATCText &= ClearedToLand(True, ap, True)
                            If String.IsNullOrEmpty(ATCRadioText) Then ATCRadioText = ""
                            ATCRadioText &= ClearedToLand(True, ap)
                        End If
                        Exit Sub
                    End If
                End If

                Dim star = gATC.AssignedSTAR

                If gATC.AssignedApproach IsNot Nothing AndAlso star IsNot Nothing Then
                    If Not _STARDescentSpoken Then SpeakSTARClearance()
                End If

                ' The key is added straight away, so the vectors and landing clearance below are
                ' issued at most once per flight.
                If gATCFlt.State.LongHandledTriggers.Contains(NOTIFY_CLEARED_DIRECT_TO) = False Then

                    gATCFlt.State.LongHandledTriggers.Add(NOTIFY_CLEARED_DIRECT_TO)

                    ' Aircraft already in TOD or IFR descent, or already cleared down to an
                    ' altitude, get vectors with the last argument False.
                    If {FlightState.TODDescent, FlightState.IFRDescent}.Contains(gATCFlt.State.State) OrElse gATCFlt.State.LongHandledTriggers.Contains(NOTIFY_CLEARED_DOWN_TO_ALTITUDE) Then
                        'if we are already descending, then we don't want to accept our destination altitude nec.

                        CheckVFRFlightPlanVectors(ATCText, ATCRadioText, False)

                    Else
                        CheckVFRFlightPlanVectors(ATCText, ATCRadioText, True)

                    End If

                    If ATCText.Contains("advise if you have field in sight") OrElse
                       ATCText.ToLower.Contains("suitable landing site") Then
                        'do nothing
                    Else
                        ATCText &= ClearedToLand(True, ap, True)
                        ATCRadioText &= ClearedToLand(True, ap)
                    End If

                End If

                gATCFlt.State.ActiveTriggers.Add(FlightTrigger.ReachedCenterRadius)
                gATCFlt.State.ActiveTriggers.Add(FlightTrigger.ReachedApproachRadius)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Does nothing without a flight plan. Beyond recording the trigger, it acts only on
    ''' VFRGPSCrossCountry plans that have an assigned approach.
    ''' </summary>
    Private Sub CheckApproachRadius(ByRef ATCText As String, ByRef ATCRadioText As String)
        Trace.WriteLine("Checking reached approach radius..., Time=" & Now.ToLongTimeString)

        If gATCFlightPlan Is Nothing = False Then
            ' Recorded before the plan-type check, so it is set for every plan type.
            gATCFlt.State.LongHandledTriggers.Add(NOTIFY_REACHED_APPROACH_RADIUS)

            Dim ap = gATCFlightPlan.DestinationAirport

            If gATCFlightPlan.Type = FlightPlanType.VFRGPSCrossCountry Then
                If gATC.AssignedApproach IsNot Nothing Then

                    ' The assigned runway is taken from the assigned approach.
                    gATC.AssignedRunway = gATC.AssignedApproach.Runway


                    If {FlightState.ClearedForApproach, FlightState.ClearedForVectoredApproach}.Contains(gATCFlt.State.State) Then
                        'Handoff to the tower
                        If Not gATCFlt.State.LongHandledTriggers.Contains("ApproachHandoffToTower") Then

                            If String.IsNullOrEmpty(ATCRadioText) Then ATCRadioText = ""

                            If Not ATCText.Contains("advise if you have field in sight") AndAlso
                               Not ATCText.ToLower.Contains("suitable landing site") Then

                                Dim s = ClearedToLand(True, ap, True)
                                ATCText &= s
                                ATCRadioText &= ClearedToLand(True, ap)

                            End If


                            ' With towers at the destination, a non-tower controller assigns one
                            ' and hands off, while the tower itself adds nothing. Without towers,
                            ' a CTAF controller on a different frequency from the nearest center
                            ' sends the pilot there and returns; otherwise the pilot continues to
                            ' the IAF.
                            If ap.TowerControllers.Count > 0 Then

                                If Not ControllerIsTower() Then
                                    gATC.AssignTowerController(ap)

                                    ATCText &= ". contact tower on " & gATC.SpokenAssignedFreq & " " & Me.SayStateMessage(False)
                                    ATCRadioText &= ", contact tower on " & gATC.SpokenAssignedFreq

                                    ValidatePushFrequencies(NOTIFY_HANDOFF_TO_TOWER, gATC.AssignedFreq)
                                End If

                            Else
                                If gATC.AssignedATCController.Type = ATCControllerType.CTAF Then
                                    If ap.NearestCenterController.Freq <> gATC.AssignedATCController.Freq Then
                                        ATCText &= ". contact " & ap.NearestCenterController.SpokenFreq & " to identify yourself for the Gps Approach"
                                        ATCRadioText &= ". contact " & ap.NearestCenterController.SpokenFreq & " to identify yourself for the Gps Approach"
                                        Exit Sub
                                    End If
                                End If

                                ATCText &= ". continue inbound to the IAF"
                                ATCRadioText &= ". continue inbound to the IAF"


                            End If

                            ' A cleared aircraft whose handoff key is already present falls
                            ' through, and the uncleared block below does not match it.
                            Exit Sub

                        End If
                    End If

                    If Not {FlightState.ClearedForApproach, FlightState.ClearedForVectoredApproach}.Contains(gATCFlt.State.State) Then

                        ' AndAlso binds tighter than OrElse, so this reads as (an approach is
                        ' assigned and it is not VisualStraightIn or Unknown) or the state is
                        ' VectoredVisualApproach.
                        If gATC.AssignedApproach IsNot Nothing AndAlso _
                        Not {ApproachType.VisualStraightIn, ApproachType.Unknown}.Contains(gATC.AssignedApproach.Type) OrElse _
                           gATCFlt.State.State = FlightState.VectoredVisualApproach Then

                            ' The altitude step is skipped when the text already holds a maintain
                            ' instruction or an "and land" clearance.
                            If ATCText.ToLower.Contains("maintain") = False Then
                                If Not ATCText.ToLower.Contains("and land") Then

                                    'We can't descend to the terp waypoint altitude... there's still obstacles there...
                                    Dim mnoApt = Geo.GetMinSafeAltitude(gAcft.Position, gATCFlt.NextWaypoint.Position, gMinApproachAGL)
                                    ' Takes the higher of the waypoint target and the minimum safe
                                    ' altitude. The next step then keeps a lower positive current
                                    ' assignment: target 2000 and safe 2500 give 2500, but a
                                    ' current assignment of 2000 replaces it, while an assignment
                                    ' of 0 keeps 2500.
                                    gATC.NewAssignedAltitude = Max(gATCFlt.NextWaypoint.TargetAltitude, mnoApt)

                                    'need to make sure we don't issue a lower altitude then what we are currently assigned.
                                    If gATC.AssignedAltitude < gATC.NewAssignedAltitude Then
                                        If gATC.AssignedAltitude > 0 Then
                                            gATC.NewAssignedAltitude = gATC.AssignedAltitude
                                        End If
                                    End If

                                    gATC.NewAssignedHeading = 0

                                    CheckAssignedAltitude(ATCText, ATCRadioText, False, True)
                                End If
                            End If

                            If ap.TowerControllers.Count > 0 Then


                                If ControllerIsTower() Then

                                    If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                                        ATCText &= "you are cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.SpokenAssignedRunway
                                        ATCRadioText = "you are cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.SpokenAssignedRunway & ". "
                                    End If

                                    ' The wake turbulence caution is left out for airports whose
                                    ' ICAO code starts with C or N.
                                    If Not gATC.AssignedApproach.Airport.ICAO_Code.StartsWith("C") AndAlso Not gATC.AssignedApproach.Airport.ICAO_Code.StartsWith("N") Then
                                        ATCText &= ", use caution for wake turbulence"
                                    End If

                                    ' The continue-to-land phrase goes only into ATCText, and only
                                    ' once per flight through NOTIFY_READY_TO_LAND.
                                    If Not gATCFlt.State.LongHandledTriggers.Contains(NOTIFY_READY_TO_LAND) Then
                                        ATCText &= ", continue approach to land runway " & gATC.AssignedApproach.Runway.SpokenName
                                        gATCFlt.State.LongHandledTriggers.Add(NOTIFY_READY_TO_LAND)
                                    End If

                                ElseIf gATC.AssignTowerController(ap) Then

                                    'We've been handed off the tower with permission
                                    If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                                        ' The radio text is replaced here rather than appended to.
                                        ATCText &= "you are cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.SpokenAssignedRunway
                                        ATCRadioText = "you are cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.SpokenAssignedRunway

                                        gATCFlt.State.State = FlightState.ClearedForApproach

                                    End If

                                    ATCText &= ". contact tower on " & gATC.SpokenAssignedFreq & " " & Me.SayStateMessage(False)

                                    ' The handoff starts capitalised when there is no earlier
                                    ' radio text; otherwise it is appended after a comma.
                                    If String.IsNullOrEmpty(ATCRadioText) Then
                                        ATCRadioText = "Contact tower on " & gATC.SpokenAssignedFreq & ". "
                                    Else
                                        ATCRadioText &= ", contact tower on " & gATC.SpokenAssignedFreq & ". "
                                    End If

                                    ValidatePushFrequencies(NOTIFY_HANDOFF_TO_TOWER, gATC.AssignedFreq)


                                End If

                            Else
                                'no tower controllers
                                ATCText &= "you are cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.SpokenAssignedRunway & " you'll automatically be handed off the tower"
                                ' As in the tower branches, the radio text is overwritten with the
                                ' clearance.
                                ATCRadioText = "you are cleared for " & gATC.AssignedApproach.TypeName & " runway " & gATC.SpokenAssignedRunway & ". "

                                If Not gATCFlt.State.LongHandledTriggers.Contains(NOTIFY_READY_TO_LAND) Then
                                    ATCText &= "."
                                    gATCFlt.State.LongHandledTriggers.Add(NOTIFY_READY_TO_LAND)
                                End If

                            End If

                            ' Both the tower and no-tower paths end cleared for the approach, with
                            ' "LevelOff" no longer marked handled.
                            gATCFlt.State.State = FlightState.ClearedForApproach
                            gATCFlt.State.HandledTriggers.Remove("LevelOff")


                        ElseIf Not {FlightState.IFRDescent, FlightState.STARDescent, FlightState.STARArrival, FlightState.VFRVectoredArrival, FlightState.VectoredVisualApproach}.Contains(gATCFlt.State.State) Then

                            ' This branch is reached by states outside the descent and vectored
                            ' lists when no approach clearance applies.
                            If ap.TowerControllers.Count = 0 Then
                                ATCText &= ". you have no runway cleared to land, come to CAVU airspace to land at " & gATCFlt.DestinationAirport.SpokenName
                            End If

                            ' The converted value goes to GenerateHeadingPhonetic, which snaps it
                            ' to a 30 degree step. For example, a turn of -40 becomes 320, and
                            ' 320/30 = 10.67 rounds to 11, which is spoken as 330.
                            Dim dx As Integer = gAcft.SizeOfTurn(gAcft.getBearingToAirport(gATCFlt.DestinationAirport))
                            ' A negative turn is turned into a value above 180. For example, -40
                            ' becomes 320.
                            If dx < 0 Then dx = 360 - Abs(dx)

                            ' The distance is rounded to whole miles before it is appended.
                            ATCText &= ", turn to " & GenerateHeadingPhonetic(dx) & ". " & Round(gAcft.GetDistanceToAirport(gATCFlt.DestinationAirport), 0) & " miles"
                            ATCText &= "" & Me.SayStateMessage()

                            ' The radio text is overwritten, so any earlier radio text from this
                            ' call is lost.
                            ATCRadioText = "Fly a three mile final. " & Me.SayStateMessage(True)

                            gATCFlt.State.State = FlightState.VFRArrival

                        End If
                    End If
                End If
            End If
        End If

    End Sub
    Private Function GenerateHeadingPhonetic(ByVal hdg As Single) As String
        ' Rounds to the nearest 30 degree step and speaks that step as a heading. For example, 95
        ' gives 3 (090) and -30 gives -1, which becomes 11 (330). Math.Round rounds halves to
        ' even, so 45 gives 2 but 75 also gives 2.
        Dim iHr As Integer = Round(hdg / 30, 0)

        ' Headings under 15 round to step 0, which is spoken as 360 rather than 000. For example,
        ' 10 gives 0.33, which rounds to 0, then 12, then 360.
        If iHr = 0 Then
            iHr = 12
        ElseIf iHr < 0 Then
            iHr = iHr + 12
        End If

        ' The module-qualified call reaches the global routine rather than this same-named member,
        ' passing the step multiplied back into degrees.
        Return modP2AGlobals.GenerateHeadingPhonetic(iHr * 30) & " degrees"
    End Function
End Class
