' Routes a simulator flight trigger to one handler per trigger, and each handler builds the
' controller's reply and changes the shared flight, controller and aircraft state. The dispatcher
' seeds the spoken text with the user's call sign, and each handler appends its instruction
' through ByRef strings; the dispatcher then speaks the result. Handlers read and write the
' globals gATCFlt.State, gATC and gAcft, so their order of calls matters. Runway crossing takes
' two steps: rOnArrivedAtCrossRunwayHoldPt either clears the crossing or issues a hold short,
' saving PrevFltState and RunwayToCross. rOnClearedToCrossRunway later uses those saved values,
' restores the state and consumes the hold point.
Option Strict Off
Option Explicit On

Imports System.Timers

Partial Public Class Controller

    ''' <summary>
    ''' Returns without speaking unless the sim is connected and both the aircraft and the ATC
    ''' object exist. The list of allowed flight states depends on the ATC type, so the same trigger
    ''' can be answered in one state and ignored in another.
    ''' </summary>
    Public Sub RespondToFlightTrigger(Trigger As FlightTrigger)

        'some "shotgun" approach to detect when to start
        If Not gSim.IsConnected OrElse gAcft Is Nothing OrElse ATC Is Nothing Then Exit Sub

        'first determine if it should respond by seeing if it is in any of the ValidStates
        'that are associated with that trigger.
        Dim ValidStates As List(Of FlightState) = ValidTriggerStates(ATC.Type)
        ' Every handler takes these strings ByRef and appends with &=, so the spoken text becomes
        ' the call sign followed by the instruction.
        Dim CallSignStr As String = ATC.PreferredSpokenUserCallSign
        ' PrntStr starts empty, so a handler that sets no printed text leaves it empty for Speak.
        Dim PrntStr As String = ""

        ' When the current state is not in the list, no handler runs, and the untouched strings
        ' still reach the speak step below.
        If ValidStates.Contains(gATCFlt.State.State) Then
            Select Case Trigger
                Case FlightTrigger.ClearOfActiveRunway
                    rOnClearOfActiveRunway(CallSignStr, PrntStr)
                Case FlightTrigger.OffAssignedFrequency
                    rOnOffAssignedFrequency(CallSignStr, PrntStr)
                    ' This handler calls Speak itself, so returning here keeps the instruction
                    ' from being spoken a second time.
                    Exit Sub
                Case FlightTrigger.LineUpPositionClear
                    rOnLineUpPositionClear(CallSignStr, PrntStr)
                Case FlightTrigger.NumberOneForDeparture
                    rOnNumberOneForDeparture(CallSignStr, PrntStr)
                Case FlightTrigger.FinalClearForTakeoff
                    rOnFinalClearForTakeoff(CallSignStr, PrntStr)
                Case FlightTrigger.RunwayClearForTakeoff
                    rOnRunwayClearForTakeoff(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedDepartureManualTermination
                    rOnReachedDepartureManualTermination(CallSignStr, PrntStr)
                Case FlightTrigger.AboveSIDAltitudeRestriction
                    rOnAboveSIDAltitudeRestriction(CallSignStr, PrntStr)
                Case FlightTrigger.PastLastSIDAltitudeRestriction
                    rOnPastLastSIDAltitudeRestriction(CallSignStr, PrntStr)
                Case FlightTrigger.AboveAssignedAltitude
                    rOnAboveAssignedAltitude(CallSignStr, PrntStr)
                Case FlightTrigger.BelowAssignedAltitude
                    rOnBelowAssignedAltitude(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedApproachDelayedDescent
                    rOnReachedApproachDelayedDescent(CallSignStr, PrntStr)
                Case FlightTrigger.ClearedToCrossRunway
                    rOnClearedToCrossRunway(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedApproachInitialFix
                    rOnReachedApproachInitialFix(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedApproachIAF
                    rOnReachedApproachIAF(CallSignStr, PrntStr)
                Case FlightTrigger.DynamicFlightTrigger
                    rOnDynamicFlightTrigger(CallSignStr, PrntStr)
                Case FlightTrigger.DirectToWaitOver
                    rOnDirectToWaitOver(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedArrivalSetup
                    rOnReachedArrivalSetup(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedArrivalManualTermination
                    rOnReachedArrivalManualTermination(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedApproachStartWpt
                    rOnReachedApproachStartWpt(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedVectorStartPoint
                    rOnReachedVectorStartPoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedVectoredApproachTODDistance
                    rOnReachedVectoredApproachTODDistance(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedFirstVectoredApproachWaypoint
                    rOnReachedFirstVectoredApproachWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedNextVectoredApproachWaypoint
                    rOnReachedNextVectoredApproachWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedLastVectoredApproachWaypoint
                    rOnReachedLastVectoredApproachWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedNextFltPlanWaypoint
                    rOnReachedNextFltPlanWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedNextClimbAltitude
                    rOnReachedNextClimbAltitude(CallSignStr, PrntStr)
                Case FlightTrigger.ArrivedAtCrossRunwayHoldPt
                    rOnArrivedAtCrossRunwayHoldPt(CallSignStr, PrntStr)
                Case FlightTrigger.ArriveAtDepartureRunway
                    rOnArriveAtDeparture(CallSignStr, PrntStr)
                Case FlightTrigger.ArrivedAtTakeoffPoint
                    rOnArriveAtTakeoffPoint(CallSignStr, PrntStr)
                Case FlightTrigger.LandingTouchdown
                    rOnLandingTouchdown(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedTowerRadius
                    rOnReachedTowerRadius(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedDestinationTowerRadius
                    rOnReachedFinalTowerRadius(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedApproachRadius
                    rOnReachedApproachRadius(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedDepartureRadius
                    rOnReachedDepartureRadius(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedFirstSTARWaypoint
                    rOnReachedFirstSTARWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedNextSTARWaypoint
                    rOnReachedNextSTARWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedLastSTARWaypoint
                    rOnReachedLastSTARWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedFirstApproachWaypoint
                    rOnReachedFirstApproachWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedNextApproachWaypoint
                    rOnReachedNextApproachWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedLastApproachWaypoint
                    rOnReachedLastApproachWaypoint(CallSignStr, PrntStr)
                Case FlightTrigger.OffEnRouteCourse
                    rOnOffEnrouteCourse(CallSignStr, PrntStr)
                Case FlightTrigger.OffAssignedHeading
                    rOnOffAssignedHeading(CallSignStr, PrntStr)
                Case FlightTrigger.OffEnRouteAltitude
                    rOnOffEnrouteAltitude(CallSignStr, PrntStr)
                Case FlightTrigger.OffApproachCourse
                    rOnOffApproachCourse(CallSignStr, PrntStr)
                Case FlightTrigger.OffRestrictedSpeed
                    rOnOffRestrictedSpeed(CallSignStr, PrntStr)
                Case FlightTrigger.OffAltitudeSpeed
                    rOnOffAltitudeSpeed(CallSignStr, PrntStr)
                Case FlightTrigger.ReturnedToApproachCourse
                    rOnReturnedToApproachCourse(CallSignStr, PrntStr)
                Case FlightTrigger.OffApproachHeading
                    rOnOffApproachHeading(CallSignStr, PrntStr)
                Case FlightTrigger.OffApproachAltitude
                    rOnOffApproachAltitude(CallSignStr, PrntStr)
                Case FlightTrigger.ReturnedToCourse
                    rOnReturnedToCourse(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedTOD
                    rONReachedTOD(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedTODNextAltitude
                    rOnReachedTODNextAltitude(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedCenterRadius
                    rOnReachedCenterRadius(CallSignStr, PrntStr)
                Case FlightTrigger.Reached2MileFinal
                    rOnReached2MileFinal(CallSignStr, PrntStr)
                Case FlightTrigger.ReachedFinalGoAroundDistance
                    rOnReachedFinalGoAroundDistance(CallSignStr, PrntStr)
            End Select
        End If

        ' If CallSignIsValid accepts CallSignStr as it stands after the handler, nothing is
        ' spoken.
        If gATCFlt.CallSignIsValid(CallSignStr) Then Exit Sub

        Dim UserCallSignStr As String = gATCFlt.CallSign

        ' The returned Task is kept but never awaited, so this method returns while the speech may
        ' still be running.
        Dim TskSpeak As Task = Speak(UserCallSignStr, CallSignStr, PrntStr)


    End Sub

    ''' <summary>
    ''' Acts only on fired dynamic triggers equal to ClimbTOAltitude and ignores any other names in
    ''' the list.
    ''' </summary>
    Private Sub rOnDynamicFlightTrigger(ByRef CallSignStr As String, ByRef PrntStr As String)
        For Each DynamicTrigger As String In gATCFlt.State.FiredDynamicFlightTriggers
            'this trigger is fired when the desired altitude is changed
            If DynamicTrigger = DynamicTriggerStr.ClimbTOAltitude Then
                ' Example: a minimum of 3000 and a desired descent altitude of 6000 takes the
                ' first branch, which assigns 6000 directly.
                Dim MinAltitude As Integer = gATCFlt.FlightMinAltitude
                If MinAltitude < gATCFlt.State.DesiredDescendToAltitude Then
                    gATC.NewAssignedAltitude = gATCFlt.State.DesiredDescendToAltitude
                Else
                    ' In the four approach and landing clearances the desired altitude is assigned
                    ' as it is. The altitude check then runs with a different second flag, and
                    ' Exit Sub stops the loop over any remaining triggers.
                    If {FlightState.ClearedForApproach, FlightState.ClearedForVectoredApproach, FlightState.ClearedToLand, FlightState.ClearedTouchAndGo}.Contains(gATCFlt.State.State) Then
                        gATC.NewAssignedAltitude = gATCFlt.State.DesiredDescendToAltitude
                        Call CheckAssignedAltitude(CallSignStr, PrntStr, False, True, False)
                        Exit Sub
                    End If
                    'do we need to issue anything different?
                    If gATC.AssignedAltitude - MinAltitude > 3000 Then
                        ' Example: assigned 9000 with a minimum of 5000 gives a difference of
                        ' 4000, which is over 3000, so a new altitude is computed from the
                        ' minimum, the route bearing and whether the plan is VFR. With assigned
                        ' 7000 the difference is 2000, so no new value is set here.
                        gATC.NewAssignedAltitude = CalculateBearingBasedAltitude(MinAltitude, gATCFlightPlan.RouteBearing, gATCFlightPlan.Type = FlightPlanType.VFR, True)
                    End If
                End If

                ' Runs for each ClimbTOAltitude trigger, including when neither altitude branch
                ' set a new value.
                Call CheckAssignedAltitude(CallSignStr, PrntStr, False, False, False)
            End If
        Next

    End Sub

    Private Sub rOnOffAssignedFrequency(ByRef CallSignStr As String, ByRef PrntStr As String)

        CallSignStr &= "contact " & gATC.AssignedATCController.TypeName & " at " & gATC.SpokenAssignedFreq

        PrntStr = "Contact " & gATC.AssignedATCController.TypeName & " at " & gATC.SpokenAssignedFreq
        ' Sets the global bypass flag before the direct Speak call below.
        gBypassSpeechPauseCheck = True
        Speak(gATCFlt.CallSign, CallSignStr, PrntStr)
        ' Stores a time ten seconds from now in gAssignFreqTime.
        gAssignFreqTime = Now.AddSeconds(10)

    End Sub

    Private Sub rOnClearedToCrossRunway(ByRef CallSignStr As String, ByRef PrntStr As String)
        Trace.WriteLine("RemoveRwyCross" & Now.ToLongTimeString)
        ' This first branch runs only when the runway to cross is a path in the current taxi
        ' route. That lets the reply name where the aircraft goes after the crossing.
        If gATCFlt.State.RunwayToCross Is Nothing = False AndAlso gAcft.TaxiRoute Is Nothing = False AndAlso gAcft.TaxiRoute.Paths Is Nothing = False AndAlso gAcft.TaxiRoute.Paths.Any(Function(P) P.RwyName = gATCFlt.State.RunwayToCross.Name) Then
            Dim NextRwyHoldLtr As String = ""
            Dim CompleteToHoldPointIndex As Integer = gAcft.TaxiRoute.Paths.FindIndex(Function(P) P.RwyName = gATCFlt.State.RunwayToCross.Name)
            ' If the crossing path is the last one in the route, there is no next path, so
            ' NextRwyHoldLtr stays empty.
            If CompleteToHoldPointIndex > -1 AndAlso CompleteToHoldPointIndex < gAcft.TaxiRoute.Paths.Count - 1 Then
                Dim NextWaypoint As TaxiPath = gAcft.TaxiRoute.Paths(CompleteToHoldPointIndex + 1)
                If NextWaypoint.Type = TaxiPathType.Taxi Then
                    NextRwyHoldLtr = "proceed to " & NextWaypoint.Name
                ElseIf NextWaypoint.Type = TaxiPathType.Runway Then
                    ' A runway path is looked up by its name with "RW" in front. If the lookup
                    ' fails, the path's own name is spoken instead.
                    Dim NextRwy As Runway = Airport.GetRunway("RW" & NextWaypoint.RwyName)
                    If NextRwy Is Nothing = False Then
                        NextRwyHoldLtr = "runway " & NextRwy.SpokenName
                    Else
                        NextRwyHoldLtr = NextWaypoint.Name
                    End If
                Else
                    NextRwyHoldLtr = NextWaypoint.Name
                End If

            End If
            CallSignStr &= "continue across runway " & gATCFlt.State.RunwayToCross.SpokenName & ", " & NextRwyHoldLtr

            PrntStr = "Continue across runway " & gATCFlt.State.RunwayToCross.SpokenName & ", " & NextRwyHoldLtr

            gATCFlt.State.RunwayToCross = Nothing
            ' Restores the state saved by the hold-short step in rOnArrivedAtCrossRunwayHoldPt and
            ' removes the hold point that step left in place.
            gATCFlt.State.State = PrevFltState
            gAcft.RemoveNextHoldPoint()
            ' Leaves before the ExitOnError label, but RunwayToCross has already been cleared
            ' above.
            Exit Sub
        End If

        'need to save these since waiting for 2500 ms.
        If gATCFlt.State.RunwayToCross Is Nothing = False Then
            ' GetResult blocks the calling thread for the 2500 ms wait before the crossing is read
            ' back.
            Dim comp As Boolean = Wait(2500).GetAwaiter.GetResult

            CallSignStr &= "proceed across runway " & gATCFlt.State.RunwayToCross.SpokenName
            PrntStr = "Proceed across runway " & gATCFlt.State.RunwayToCross.SpokenName

            gATCFlt.State.RunwayToCross = Nothing
            ' As in the branch above, this undoes the WaitingToCrossRunway state set by the
            ' hold-short step.
            gATCFlt.State.State = PrevFltState
            gAcft.RemoveNextHoldPoint()
        End If

        ' Without an assigned controller nothing more is added, and the jump still clears
        ' RunwayToCross.
        If gATC.AssignedATCController Is Nothing Then GoTo ExitOnError

        ' Only the nine tower-type controllers listed here go on to the taxi-in handoff to Ground.
        If {ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Dep, ATCControllerType.Twr_Apr, ATCControllerType.Twr_Uni,
            ATCControllerType.Twr_FSS, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Gnd_Twr,
            ATCControllerType.Clr_Twr}.Contains(gATC.AssignedATCController.Type.Value) Then
            If gATCFlt.State.State = FlightState.TaxiIn Then
                If gAcft.ComingHoldPoints.Count > 0 AndAlso gATCFlt.State.RunwayToCross Is Nothing = False AndAlso gAcft.ComingHoldPoints(0).RunwayName <> gATCFlt.State.RunwayToCross.Name Then
                    'cancel taxi to cross
                    CallSignStr &= "runway cross on previously assigned taxi path removed. New cross taxi route will be computed if requested."
                    PrntStr &= "Previously assigned taxi route crossing runway is now canceled. Request new route if needed."
                    GoTo ExitOnError
                End If

                'here if either no holdpoints ahead or the next holdpoint is the one we want to cross
                If ControllerIsGround = False Then
                    ' If no Ground controller can be assigned, no handoff text is added. On
                    ' success PrntStr is replaced rather than appended, while CallSignStr is
                    ' appended.
                    If gATC.AssignGroundController(ATC.Apt) Then
                        CallSignStr &= "contact Ground at " & gATC.SpokenAssignedFreq & " when ready to move"
                        PrntStr = "contact Ground at " & gATC.SpokenAssignedFreq & "."
                    End If
                End If

            End If

        End If

' All paths that reach this label end with RunwayToCross cleared, whether they jumped here or fell
' through.
ExitOnError:
        gATCFlt.State.RunwayToCross = Nothing
    End Sub


    Private Sub rOnArrivedAtCrossRunwayHoldPt(ByRef CallSignStr As String, ByRef PrntStr As String)

        Trace.WriteLine("AddRwyCross" & Now.ToLongTimeString)

        ' With no hold point ahead, the handler ends at ExitError with no text added.
        Dim GndHoldPt As TaxiHoldPoint = gAcft.NextHoldPoint
        If GndHoldPt Is Nothing Then GoTo ExitError

        'one last check
        Dim TwrRwy As Runway = GndHoldPt.Runway
        ' The signed turn from the assigned runway heading to the hold point runway heading.
        ' Exactly 180 means the two are opposite ends of the same strip.
        Dim GndRwyDifHdg As Single = Geo.TurnToBearingDegrees(gATC.AssignedRunway.Heading, TwrRwy.Heading)

        'if twr is SE bound and grd is NW bound, must reverse
        'if they are both the same bound (not 180 degrees) then we don't care
        'which one we choose
        If Math.Abs(GndRwyDifHdg) = 180 Then
            TwrRwy = TwrRwy.OppositeRunway
        End If

        ' The hold point is consumed once the flight may cross: below, or by the crossing
        ' clearance (rOnClearedToCrossRunway) after a hold short.

        'we now have two possible designations of the same runway and since
        'Ground only gets one, but we have to cross both, we sort and pick 
        'the first one, the SE end desig most commonly, but not always.
        If TwrRwy Is Nothing Then GoTo ExitError
        ' Of the two ends, the one with the smaller gAcft(...) value for its position is kept.
        ' Example: values of 5 and 3 select the end whose value is 3, so both designations resolve
        ' to one end.
        If TwrRwy.OppositeRunway Is Nothing = False AndAlso gAcft(TwrRwy.Position) > gAcft(TwrRwy.OppositeRunway.Position) Then TwrRwy = TwrRwy.OppositeRunway


        'Check to see if other aircraft are crossing this runway - returns gAITrafficOnOrOverRunway
        gATC.CrossRunwayName = TwrRwy.SpokenName
        ' Fills gAITrafficOnOrOverRunway for the chosen runway, and the check below reads it.
        UpdateAITrafficOnRunway(TwrRwy)
        If gAITrafficOnOrOverRunway.Count <> 0 Then
            ' This is true only if some AI aircraft has the type TaxingToDepartAndCross. Other
            ' traffic on or over the runway does not force a hold short.
            If Not gAITrafficOnOrOverRunway.All(Function(acft) acft.Type <> AITrafficType.TaxingToDepartAndCross) Then
                'here if other cross orders are in effect
                GoTo HoldShort
            End If
        End If

        UpdateAITrafficOnFinal(TwrRwy)
        ' Only the first entry in the final list is measured. Example: 3.1 from the runway
        ' position clears the crossing, and 1.4 leads to the hold short.
        If gAITrafficOnFinal.Count = 0 OrElse gAITrafficOnFinal.First.DistanceTo(TwrRwy.Position) > 2 Then
            'here if no aircraft is within 2 miles
            CallSignStr &= " cross runway " & gATC.CrossRunwayName
            PrntStr = "Proceed across runway " & gATC.CrossRunwayName

            'just in case we hit this before we start the taxi to cross
            gATCFlt.State.RunwayToCross = Nothing
            ' The crossing is granted here, so the hold point is consumed now and
            ' rOnClearedToCrossRunway is not needed.
            gAcft.RemoveNextHoldPoint()
            Exit Sub
        End If
        'here if another plane is within 2 miles

HoldShort:
        CallSignStr &= " hold short of " & gATC.CrossRunwayName & " for further instructions"
        PrntStr = "Hold short of runway " & gATC.CrossRunwayName

        ' These three assignments are what rOnClearedToCrossRunway relies on later. The runway is
        ' kept for the readback, and PrevFltState is saved before the state changes, so that
        ' handler can restore it.
        gATCFlt.State.RunwayToCross = TwrRwy
        PrevFltState = gATCFlt.State.State
        gATCFlt.State.State = FlightState.WaitingToCrossRunway
        Exit Sub

' Reached only when there is no hold point or no runway, and it returns with the strings
' unchanged.
ExitError:


    End Sub


    Private Sub rOnArriveAtDeparture(ByRef CallSignStr As String, ByRef PrntStr As String)
        'from taxiing to runway - you may already have a tower controller, but it is only 
        'the local field unicom, or perhaps the departure field controller that you had
        'won't have tower for the field you are taking off from - so find tower controller
        'and change if needed
        Trace.WriteLine("rOnArriveAtDeparture: " & Now.ToLongTimeString)
        ' The tower is looked up for the nearest land airport, not for the assigned runway.
        Dim FromAirport As Airport = gAcft.NearestLandAirport

        ' The state is set before the controller checks, so every branch below starts from
        ' AtDepartureRunway.
        gATCFlt.State.State = FlightState.AtDepartureRunway

        If Not ControllerIsTower Then
            If gATC.AssignTowerController(FromAirport) Then
                ' AuthorizeTakeoffStr(False) is appended to the handoff text, so the take-off
                ' authorization is spoken along with the tower frequency.
                CallSignStr &= "contact Tower at " & gATC.SpokenAssignedFreq & " when ready for take off. " & AuthorizeTakeoffStr(False)
                PrntStr = "Contact Tower at " & gATC.SpokenAssignedFreq
                ' Fires the ManItemTakeoffNorth dynamic trigger with the new frequency as text,
                ' then returns with the state left at AtDepartureRunway.
                TriggerDynamicFlightTrigger(DynamicTriggerStr.ManItemTakeoffNorth, CStr(gATC.AssignedFreq))
                Exit Sub
            Else
                ' No tower could be assigned, so PrntStr keeps whatever the caller passed in,
                ' which the dispatcher sets to empty.
                CallSignStr &= " when ready for take off. " & AuthorizeTakeoffStr(False)
            End If

            ' Only the path with no tower available moves on to TakeoffVFR.
            gATCFlt.State.State = FlightState.TakeoffVFR

            Exit Sub

        Else
            ' A tower controller is already assigned, so no frequency is looked up and the state
            ' stays AtDepartureRunway.
            CallSignStr &= "contact Tower on tower frequency when ready for takeoff. "
            PrntStr = "Contact Tower when ready for takeoff"

            Exit Sub
        End If

    End Sub

End Class
