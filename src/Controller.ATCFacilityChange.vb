' Handles a pilot's radio request to change to a center or to an airport departure or approach
' facility, turning the exchange into flight-state, flight-plan and altitude updates plus reply
' text. Both handlers append the spoken reply to strTmp and hint text to strATCHOT, both ByRef so
' the caller sees what was added, and they stop early by leaving an explanation in strTmp. They
' read and change shared globals (gATCFlt, gATC, gAcft, gGPS and the global flight plan). The
' order is: check the controller type, check the flight plan or controller, record the reported
' altitude and heading, call CheckHandledTrigger, then run the altitude and tower-contact steps.
' The instance flag mAltitudeCheckInProgress is raised only around the altitude work.
Partial Public Class Controller

    ''' <summary>
    ''' Set to True just before the assigned altitude is worked out and CheckAssignedAltitude is
    ''' called, and set back to False afterwards, in both handlers.
    ''' </summary>
    Private mAltitudeCheckInProgress As Boolean

    Private Sub ProcessCommunicationATCFacilityChange(ByRef strTmp As String, ByVal si As SpeechInteraction, ByRef strATCHOT As String)
        Trace.WriteLine(ResourceStringsEng.GenericTest & Now.ToLongTimeString)

        ' The controller-type subject is optional; when it is missing or empty the type check is
        ' skipped, and a non-numeric value makes CInt throw.
        Dim subject As PhraseSubject = si.GetSubject(modGlobalSpeech.SpeechSubjects.ATCControllerType.ToString)
        If subject IsNot Nothing Then
            If Not String.IsNullOrEmpty(subject.Value) Then
                Dim controllerType As ATCControllerType = CInt(subject.Value)

                ' The center handler accepts only Center; any other spoken type ends with a "no
                ' such controller" reply and no state change.
                If Not {ATCControllerType.Center}.Contains(controllerType) Then
                    strTmp &= "There is no " & ATC.FullName & " controller at this airport."
                    Exit Sub
                End If
            End If
        End If

        ' With no active ATC flight nothing is changed and no reply is added.
        If gATCFlt IsNot Nothing Then

            If Not gATCFlt.VFRFlightFollowingActivated Then
                If modP2ADataGlobal.gATCFlightPlan Is Nothing Then
                    strTmp &= ResourceStringsEng.ATCNoFlightPlan
                    Exit Sub
                End If

                ' The waypoint is re-chosen when none is set or the flight is still Initialized,
                ' for both the ATC flight and the GPS.
                If gATCFlt.NextWaypoint Is Nothing OrElse gATCFlt.State.State = FlightState.Initialized Then
                    gATCFlt.SetNearestActiveWaypoint()
                End If

                If gGPS.NextWaypoint Is Nothing OrElse gATCFlt.State.State = FlightState.Initialized Then
                    gGPS.SetNearestActiveWaypoint()
                End If

                If modP2ADataGlobal.gATCFlightPlan.Type = FlightPlanType.IFR Then
                    ' From a pre-en-route state, a usable plan (Delivered, Filed or Activated)
                    ' moves the flight to EnRouteIFR and activates the plan. A pre-en-route state
                    ' with any other plan status passes through unchanged and is not refused.
                    If {FlightState.Initialized, FlightState.EnRouteVFR, FlightState.TakeoffVFR, FlightState.DepartureVFR,
                        FlightState.TakeoffIFR, FlightState.DepartureIFR, FlightState.FlightPlanDelivered}.Contains(gATCFlt.State.State) Then
                        If {FlightPlanStatus.Delivered, FlightPlanStatus.Filed, FlightPlanStatus.Activated}.Contains(modP2ADataGlobal.gATCFlightPlan.Status) Then
                            gATCFlt.State.State = FlightState.EnRouteIFR
                            modP2ADataGlobal.gATCFlightPlan.Status = FlightPlanStatus.Activated
                        End If
                    ElseIf Not {FlightState.EnRouteIFR, FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival, FlightState.STARArrival,
                               FlightState.STARDescent, FlightState.IFRDescent, FlightState.ClearedForApproach, FlightState.TODDescent,
                               FlightState.APPRDescent}.Contains(gATCFlt.State.State) Then
                        ' A state outside both lists is refused only when the plan is also not
                        ' usable; en-route and arrival states are never refused here.
                        If Not {FlightPlanStatus.Delivered, FlightPlanStatus.Filed, FlightPlanStatus.Activated}.Contains(modP2ADataGlobal.gATCFlightPlan.Status) Then

                            strTmp &= ResourceStringsEng.PlanStateDoesNotPermitTransfer
                            Exit Sub
                        End If
                    End If
                End If

                ' Altitude, heading and position are recorded at the moment of handoff, after any
                ' state change above.
                gATCFlt.LastReportedAltitude = gAcft.IndicatedAltitudeMSL
                gATCFlt.LastReportedHeading = gAcft.MagHeading
                gATC.PositionWhenAssignedLastATCCenter = gAcft.Position
            Else
                ' With VFR flight following the state and plan status are set directly, without
                ' the IFR checks.
                gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                modP2ADataGlobal.gATCFlightPlan.Status = FlightPlanStatus.Activated
            End If

            ' Called before the waypoint and altitude steps, so whatever it adds to the reply
            ' strings comes ahead of the altitude text.
            Dim bSTARDelivered As Boolean = CheckHandledTrigger(strTmp, strATCHOT)

            ' Needed again because the VFR path above never sets a waypoint.
            If gATCFlt.NextWaypoint Is Nothing Then
                gATCFlt.SetNearestActiveWaypoint()
            End If

            ' Altitude handling runs only toward a non-airport waypoint outside STAR and
            ' top-of-descent states; otherwise the STAR name the pilot read back is checked.
            If gATCFlt.NextWaypoint IsNot Nothing AndAlso gATCFlt.NextWaypoint.Type <> FPWaypointType.Airport AndAlso
                Not {FlightState.STARDescent, FlightState.STARArrival, FlightState.TODDescent}.Contains(gATCFlt.State.State) Then
                Dim assignedAltitudeSpeechSubject As PhraseSubject
                Dim assignedFlightLevelSpeechSubject As PhraseSubject
                Dim assignedAltitude As Integer
                Dim assignedFlightLevel As Integer
                ' Skipped when a climb-to-cruise clearance was already recognized in this
                ' exchange.
                If gATCFlt.State.State = FlightState.EnRouteIFR AndAlso si.GetSubject(SpeechSubjects.ATCClimbToCruiseClearanceGiven.ToString) Is Nothing Then
                    mAltitudeCheckInProgress = True

                    assignedAltitudeSpeechSubject = si.GetSubject(SpeechSubjects.Altitude.ToString)
                    assignedFlightLevelSpeechSubject = si.GetSubject(SpeechSubjects.FlightLevel.ToString)
                    If assignedFlightLevelSpeechSubject IsNot Nothing Then
                        If Not String.IsNullOrEmpty(assignedFlightLevelSpeechSubject.Value) Then
                            ' Flight level and altitude are parsed separately; a missing or empty
                            ' subject leaves its value at 0.
                            assignedFlightLevel = modGlobalSpeech.SpokenAltitudeToInteger(assignedFlightLevelSpeechSubject.Value)
                        End If
                    End If

                    If assignedAltitudeSpeechSubject IsNot Nothing Then
                        If Not String.IsNullOrEmpty(assignedAltitudeSpeechSubject.Value) Then
                            assignedAltitude = modGlobalSpeech.SpokenAltitudeToInteger(assignedAltitudeSpeechSubject.Value)
                        End If
                    End If

                    ' With no altitude assigned yet, the source order is the plan's cruise
                    ' altitude, then the spoken flight level, then the spoken altitude.
                    If gATC.AssignedAltitude = 0 Then
                        If modP2ADataGlobal.gATCFlightPlan IsNot Nothing Then
                            gATC.AssignedAltitude = modP2ADataGlobal.gATCFlightPlan.CruiseAltitude
                        ElseIf assignedFlightLevel > 0 Then
                            gATC.AssignedAltitude = assignedFlightLevel
                        Else
                            gATC.AssignedAltitude = assignedAltitude
                        End If
                    End If

                    ' Example: assigned 24000 and new assigned 24000, the pilot reads back 22000
                    ' with no flight level. 22000 differs and the level is 0, so with no SID, or
                    ' no at-or-below constrained SID waypoint after the previous waypoint, the
                    ' assigned altitude drops to 23000.
                    If (assignedAltitude <> gATC.AssignedAltitude AndAlso assignedFlightLevel = 0) OrElse
                        (assignedFlightLevel > 0 AndAlso assignedFlightLevel <> gATC.AssignedAltitude) Then
                        If gATC.NewAssignedAltitude = gATC.AssignedAltitude Then 'The aircraft probably has to be given an altitude to meet the star
                            ' NextWaypoint is non-null here because the outer condition required
                            ' it.
                            If gATC.AssignedSID Is Nothing OrElse gATC.AssignedSID.GetNextAtOrBelowAltConstrainedWpt(gATCFlt.NextWaypoint.PreviousWaypoint) Is Nothing Then
                                gATC.AssignedAltitude -= 1000
                            End If
                        End If
                    End If

                    ' Runs on the altitude as adjusted above.
                    CheckAssignedAltitude(strTmp, strATCHOT, True, False, False)

                    mAltitudeCheckInProgress = False
                End If
            Else
                ' Spaces are removed from both names before comparing, so spacing differences in
                ' the spoken STAR name do not count as a mismatch.
                Dim controllerSpokenStarName As PhraseSubject = si.GetSubject(SpeechSubjects.STARName.ToString)
                If controllerSpokenStarName IsNot Nothing Then
                    If Not String.IsNullOrEmpty(controllerSpokenStarName.Value) Then
                        If modP2ADataGlobal.gATCFlightPlan.ActiveSTARPlan.SpokenName.Replace(" ", "") <>
                            controllerSpokenStarName.Value.Replace(" ", "") Then
                            'The STAR that is given is not the STAR that is in the flight plan
                            strTmp &= "Have you looked at the " & modP2ADataGlobal.gATCFlightPlan.ActiveSTARPlan.SpokenName & " arrival chart."
                            ' The hint is started fresh when empty; otherwise it is appended after
                            ' a leading space.
                            If strATCHOT.Length = 0 Then
                                strATCHOT = "Review the " & modP2ADataGlobal.gATCFlightPlan.ActiveSTARPlan.SpokenName & " arrival chart."
                            Else
                                strATCHOT &= " Review the " & modP2ADataGlobal.gATCFlightPlan.ActiveSTARPlan.SpokenName & " arrival chart."
                            End If
                        End If
                    End If
                End If
            End If

            ' Tower contact is offered below the transition level, or when cleared below it and
            ' less than one descent increment above it. With a level of 18000 and an increment of
            ' 1000, an aircraft at 18500 cleared to 17000 qualifies.
            If gAcft.ActualAltitudeMSL < TransitionFlightLevelAltitude OrElse (gATC.AssignedAltitude < TransitionFlightLevelAltitude AndAlso gAcft.ActualAltitudeMSL < TransitionFlightLevelAltitude + gDescentIncrement) Then
                ' Skipped when the reply already arms push-to-talk or holds short. Only strTmp is
                ' lowercased, so HoldShortLanguage matches only if it is itself lowercase.
                If Not strTmp.Contains(ResourceStringsEng.ArmPTTCommand) Then
                    If Not strTmp.ToLower.Contains(ResourceStringsEng.HoldShortLanguage) Then
                        Dim strTmp2 As String = ContactTowerForTakeoffClearance(False, Nothing, False)
                        ' Once InitialContact has been handled, the destination airport's tower is
                        ' used instead of the default.
                        If gATCFlt.State.LongHandledTriggers.Contains("InitialContact") Then
                            strTmp2 = ContactTowerForTakeoffClearance(False, gATCFlt.DestinationAirport, False)
                        End If

                        If strTmp2.Length > 0 Then
                            strTmp &= strTmp2
                            ' The handled-trigger prefix is added only when the hint starts empty.
                            If strATCHOT.Length > 0 Then
                                strATCHOT &= strTmp2
                            Else
                                strATCHOT = ResourceStringsEng.HandledTriggerPrefix & strTmp2
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ProcessCommunicationATCAirportFacilityChange(ByRef strTmp As String, ByVal si As SpeechInteraction, ByRef strATCHOT As String)
        Trace.WriteLine(ResourceStringsEng.GenericTest & Now.ToLongTimeString)

        Dim subject As PhraseSubject = si.GetSubject(modGlobalSpeech.SpeechSubjects.ATCControllerType.ToString)
        If subject IsNot Nothing Then
            If Not String.IsNullOrEmpty(subject.Value) Then
                Dim controllerType As ATCControllerType = CInt(subject.Value)

                ' The airport handler accepts only departure, approach and radar types; Center is
                ' refused here.
                If Not {ATCControllerType.Departure, ATCControllerType.App_Dep, ATCControllerType.Twr_Dep, ATCControllerType.RadarDirector, ATCControllerType.RadarControl, ATCControllerType.Approach}.Contains(controllerType) Then
                    strTmp &= "There is no " & ATC.FullName & " controller at this airport."
                    Exit Sub
                End If
            End If
        End If


        ' With no assigned controller, the active radio controller is adopted if its type fits. If
        ' it does not fit, the first branch is still taken, so execution continues with no
        ' controller assigned.
        If gATC.AssignedATCController Is Nothing AndAlso gRadioStack.ActiveComController IsNot Nothing Then
            If {ATCControllerType.Center, ATCControllerType.Departure, ATCControllerType.Twr_Dep, ATCControllerType.Approach,
                ATCControllerType.App_Dep, ATCControllerType.RadarDirector, ATCControllerType.RadarControl}.Contains(gRadioStack.ActiveComController.Type.Value) Then
                gATC.AssignedATCController = gRadioStack.ActiveComController
            End If
        ElseIf gATC.AssignedATCController Is Nothing OrElse
            Not {ATCControllerType.Center, ATCControllerType.Departure, ATCControllerType.Twr_Dep, ATCControllerType.App_Dep,
            ATCControllerType.Approach, ATCControllerType.RadarDirector, ATCControllerType.RadarControl}.Contains(gATC.AssignedATCController.Type.Value) Then

            ' This path is reached only when an assigned controller already exists with an
            ' unsuitable type, or when there is neither an assigned nor an active controller.
            HandleNoComController(strTmp, strATCHOT)
            Exit Sub

        End If

        If modP2ADataGlobal.gATCFlightPlan Is Nothing Then
            strTmp &= ResourceStringsEng.ATCNoFlightPlan
            Exit Sub
        End If

        gATCFlt.LastReportedAltitude = gAcft.IndicatedAltitudeMSL
        gATCFlt.LastReportedHeading = gAcft.MagHeading


        CheckHandledTrigger(strTmp, strATCHOT)

        ' This check uses TransitionAltitude, not the transition flight level used by the center
        ' handler.
        If gAcft.ActualAltitudeMSL < TransitionAltitude Then

            If Not strTmp.Contains(ResourceStringsEng.ArmPTTCommand) Then
                If Not strTmp.ToLower.Contains(ResourceStringsEng.HoldShortLanguage) Then
                    strTmp &= ContactTowerForTakeoffClearance(False, Airport, False)
                    If String.IsNullOrEmpty(strATCHOT) Then
                        strATCHOT = ResourceStringsEng.HandledTriggerPrefix
                    End If
                    ' The tower text is built a second time for the hint, after the prefix is
                    ' ensured.
                    strATCHOT &= ContactTowerForTakeoffClearance(False, Airport, False)
                End If
            End If
        End If

        ' Altitude and departure-state handling apply only to IFR plans with a usable status.
        If {FlightPlanStatus.Delivered, FlightPlanStatus.Filed, FlightPlanStatus.Activated}.Contains(modP2ADataGlobal.gATCFlightPlan.Status) AndAlso
            modP2ADataGlobal.gATCFlightPlan.Type = FlightPlanType.IFR Then
            If gATCFlt.NextWaypoint Is Nothing OrElse gATCFlt.State.State = FlightState.Initialized Then
                gATCFlt.SetNearestActiveWaypoint()
            End If

            If gGPS.NextWaypoint Is Nothing OrElse gATCFlt.State.State = FlightState.Initialized Then
                gGPS.SetNearestActiveWaypoint()
            End If

            ' When the next assignment is still the cruise altitude, an intermediate altitude for
            ' the next waypoint is computed; only a positive result replaces NewAssignedAltitude.
            If gNextAssignedAltitude = modP2ADataGlobal.gATCFlightPlan.CruiseAltitude Then
                Dim nextAltitudeAssignment As Integer = CalcNextAltitudeAssignment(gATCFlt.NextWaypoint)

                If nextAltitudeAssignment > 0 Then
                    gATC.NewAssignedAltitude = nextAltitudeAssignment
                End If
            End If

            mAltitudeCheckInProgress = True
            Dim assignedAltitudeSpeechSubject As PhraseSubject = si.GetSubject(SpeechSubjects.Altitude.ToString)
            Dim assignedFlightLevelSpeechSubject As PhraseSubject = si.GetSubject(SpeechSubjects.FlightLevel.ToString)

            Dim assignedFlightLevel As Integer

            If si.GetSubject(SpeechSubjects.ATCClimbToCruiseClearanceGiven.ToString) Is Nothing Then
                Dim NewCruiseAltitude As Integer
                If assignedFlightLevelSpeechSubject IsNot Nothing Then
                    If Not String.IsNullOrEmpty(assignedFlightLevelSpeechSubject.Value) Then
                        assignedFlightLevel = modGlobalSpeech.SpokenAltitudeToInteger(assignedFlightLevelSpeechSubject.Value)
                    End If
                End If

                If assignedAltitudeSpeechSubject IsNot Nothing Then
                    If Not String.IsNullOrEmpty(assignedAltitudeSpeechSubject.Value) Then
                        NewCruiseAltitude = modGlobalSpeech.SpokenAltitudeToInteger(assignedAltitudeSpeechSubject.Value)
                    End If
                End If

                ' A spoken altitude equal to the plan's cruise is adopted directly. Otherwise a
                ' mismatch lowers the assigned altitude by 1000 when new and assigned are equal,
                ' with no SID check here.
                If modP2ADataGlobal.gATCFlightPlan IsNot Nothing AndAlso modP2ADataGlobal.gATCFlightPlan.CruiseAltitude = NewCruiseAltitude Then
                    gATC.AssignedAltitude = NewCruiseAltitude
                ElseIf (NewCruiseAltitude <> gATC.AssignedAltitude AndAlso assignedFlightLevel = 0) OrElse
                    (assignedFlightLevel > 0 AndAlso assignedFlightLevel <> gATC.AssignedAltitude) Then
                    If gATC.NewAssignedAltitude = gATC.AssignedAltitude Then
                        gATC.AssignedAltitude -= 1000
                    End If
                End If

                ' NewAssignedAltitude is seeded from the assigned altitude only if it is still 0
                ' and the assigned altitude is positive.
                If gATC.NewAssignedAltitude = 0 Then
                    If gATC.AssignedAltitude > 0 Then
                        gATC.NewAssignedAltitude = gATC.AssignedAltitude
                    End If
                End If

                CheckAssignedAltitude(strTmp, strATCHOT, False, False, False)
            End If

            mAltitudeCheckInProgress = False

            ' Set to DepartureIFR whether or not a climb-to-cruise clearance subject was present.
            gATCFlt.State.State = FlightState.DepartureIFR
            ' Airborne traffic alerts follow the global setting once the IFR departure begins.
            AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled
        ElseIf modP2ADataGlobal.gATCFlightPlan.Type = FlightPlanType.VFR AndAlso gATCFlt.VFRFlightFollowingActivated Then
            gATCFlt.State.State = FlightState.DepartureVFRFlightFollowing
        End If


    End Sub


End Class
