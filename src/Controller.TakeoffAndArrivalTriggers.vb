' Handles the controller's runway and arrival triggers: moving a departing flight from hold-short
' through line-up to take-off, handing it to the next controller once airborne, and closing out a
' landing. Each handler takes the spoken reply sMsg and the short semantic message sAtcSemMsg by
' reference and appends to them. Each also sets gATCFlt.State.State, which decides how the next
' trigger is handled. Marker strings in HandledTriggers and LongHandledTriggers, such as
' "NumberOneForTakeoffHold", make a step act once and let a later step undo it. Runway and final
' checks come from gATCFlt.State, and the line-up work itself goes to LineUpAndWait and
' LineUpOnRunway.
Partial Public Class Controller

#Region "Private Fields"
    ''' <summary>
    ''' Holds the delay passed to DelayedClearForTakeoff so that the background handler
    ''' DelayedLineUpAndWaitCB can read it; it must be set before the worker starts.
    ''' </summary>
    Private mNewFreqFlag As Integer
    ''' <summary>
    ''' Assigned in this class only when a landing ends neither over nor within 0.1 of the assigned
    ''' runway, and then holds the aircraft's nearest runway.
    ''' </summary>
    Private mNearestRunway As Runway
    ''' <summary>
    ''' Passed to the line-up helpers as the current interaction; no method in this class assigns
    ''' it.
    ''' </summary>
    Private mCurrentInteraction As SpeechInteraction
#End Region

#Region "Private Methods"
    Private Sub ClearedForTakeoff(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        ' A flight already cleared for take-off or lined up keeps its state, so the state list
        ' test below sees it and nothing is issued again. Any other flight is
        ' NumberOneForDeparture from here on.
        If Not {FlightState.ClearedForTakeoff, FlightState.TakeoffIFR, FlightState.TakeoffVFR, FlightState.ClearedToLineUpAndWait}.Contains(gATCFlt.State.State) Then
            gATCFlt.State.State = FlightState.NumberOneForDeparture
        End If

        ' An occupied final, checked with 1 as the second argument, stops the clearance. The
        ' flight is told to hold short, and the marker lets later hold-short handling know a hold
        ' was issued.
        If Not gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then
            gATCFlt.State.LongHandledTriggers.Add("NumberOneForTakeoffHold")
            sMsg &= " Hold short at runway " & gATC.AssignedRunway.SpokenName
            sAtcSemMsg = "HOLD SHORT"
            gATCFlt.State.State = FlightState.NumberOneForDeparture
            ReadbackSound()
            Exit Sub
        End If

        If Not {FlightState.ClearedForTakeoff, FlightState.TakeoffIFR, FlightState.TakeoffVFR, FlightState.ClearedToLineUpAndWait}.Contains(gATCFlt.State.State) Then
            ' Only a tower issues the line-up here. Other controllers leave the flight as
            ' NumberOneForDeparture with no instruction added.
            If ControllerIsTower() Then
                ' Order matters: a fully clear runway gets line-up-and-wait, while a clear line-up
                ' spot alone gets a plain line-up.
                If gATCFlt.State.IsRunwayClear(gATC.AssignedRunway, True) Then
                    LineUpAndWait(sMsg, mCurrentInteraction, sAtcSemMsg, False)
                ElseIf gATCFlt.State.IsLineUpPositionClear(gATC.AssignedRunway) Then
                    LineUpOnRunway(sMsg, mCurrentInteraction, sAtcSemMsg)
                Else
                    ' With neither the runway nor the line-up spot free, the hold marker is
                    ' removed so a later trigger can issue the hold again. The state stays
                    ' NumberOneForDeparture.
                    Dim b As Boolean = gATCFlt.State.LongHandledTriggers.Remove("NumberOneForTakeoffHold")
                    gATCFlt.State.State = FlightState.NumberOneForDeparture
                    Exit Sub
                End If
            End If
        End If
    End Sub
    Private Sub ClearedForTakeoffVFR(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        'VFR state
        If gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then
            LineUpOnRunway(sMsg, mCurrentInteraction, sAtcSemMsg)
            Exit Sub
        End If
        If Not gATCFlt.State.LongHandledTriggers.Contains("NumberOneForTakeoffHold") Then
            ReadbackSound()
            gATCFlt.State.LongHandledTriggers.Add("NumberOneForTakeoffHold")
            sMsg &= " I'll call you when you can cross runway " & gATC.AssignedRunway.SpokenName
            sAtcSemMsg = "HOLD SHORT"
            gATCFlt.State.State = FlightState.NumberOneForDeparture
        End If
    End Sub
    Private Sub ClearedCrossOrHoldShortContinuedGreen(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        ' Blocks the calling thread for Wait(1000) before checking, so the runway and final checks
        ' see fresh traffic positions.
        Dim bWaited As Boolean = Wait(1000).GetAwaiter().GetResult()
        ' There are three tiers. A clear runway with final clear at 1 gives line-up-and-wait. A
        ' clear line-up spot with final clear at 1.2 gives line-up only. A final not clear at 1.2
        ' drops the flight back to NumberOneForDeparture, and any other case changes nothing.
        If gATCFlt.State.IsRunwayClear(gATC.AssignedRunway, True) Then
            If gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1D) Then
                System.Diagnostics.Trace.WriteLine("Runway and final clear, line up and wait: " & Now.ToLongTimeString)
                LineUpAndWait(sMsg, mCurrentInteraction, sAtcSemMsg, False)
                Exit Sub
            End If
        End If
        If gATCFlt.State.IsLineUpPositionClear(gATC.AssignedRunway) Then
            If gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1.2D) Then
                System.Diagnostics.Trace.WriteLine("Line up position clear, line up: " & Now.ToLongTimeString)
                LineUpOnRunway(sMsg, mCurrentInteraction, sAtcSemMsg)
                Exit Sub
            End If
        End If
        If Not gATCFlt.State.IsFinalClear(gATC.AssignedRunway, 1.2D) Then
            System.Diagnostics.Trace.WriteLine("Final not clear, number one for departure: " & Now.ToLongTimeString)
            gATCFlt.State.State = FlightState.NumberOneForDeparture
        End If
    End Sub
    Private Sub LineUpAndWaitAvailable(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        System.Diagnostics.Trace.WriteLine("LineUpAndWaitAvailable: " & Now.ToLongTimeString)
        ' Acts only for a flight waiting at the take-off point or already cleared to line up and
        ' wait. Nothing is passed as the interaction.
        If gATCFlt.State.State = FlightState.AtTakeoffPoint OrElse gATCFlt.State.State = FlightState.ClearedToLineUpAndWait Then
            LineUpAndWait(sMsg, Nothing, sAtcSemMsg, False)
        End If
    End Sub
    Private Sub ReachedLineUpPosition(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        System.Diagnostics.Trace.WriteLine("LineUpAndWait pilot: " & Now.ToLongTimeString)
        ' The pilot's report of reaching line-up moves a ClearedToLineUpAndWait flight to
        ' AtTakeoffPoint; in any other state the report is ignored.
        If gATCFlt.State.State = FlightState.ClearedToLineUpAndWait Then
            gATCFlt.State.State = FlightState.AtTakeoffPoint
            ReadbackSound()
        End If
    End Sub
    Public Sub DelayedClearForTakeoff(ByVal DelayMS As Integer)
        System.Diagnostics.Trace.WriteLine("Delayed Clear For takeoff" & Now.ToLongTimeString)
        ' A BackgroundWorker runs the delayed line-up off the caller's thread. Its DoWork handler
        ' takes no argument, so the delay travels through mNewFreqFlag.
        Dim myThread As New System.ComponentModel.BackgroundWorker
        AddHandler myThread.DoWork, AddressOf DelayedLineUpAndWaitCB
        mNewFreqFlag = DelayMS
        myThread.RunWorkerAsync()
    End Sub
    Private Sub DelayedLineUpAndWaitCB(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        ' Runs on the worker thread. It waits out the stored delay, starts the reply with the
        ' user's call sign, and lets LineUpAndWait append the instruction before it is spoken.
        Dim bWaited As Boolean = Wait(mNewFreqFlag).GetAwaiter().GetResult()
        Dim sMsg As String = ATC.PreferredSpokenUserCallSign
        Dim sAtcMsg As String = ""
        LineUpAndWait(sMsg, mCurrentInteraction, sAtcMsg, False)
        If Not gATCFlt.CallSignIsValid(sMsg) Then
            Dim tSpeak As Task = Speak(gATCFlt.CallSign, sMsg, sAtcMsg)
        End If
    End Sub
    Private Sub HoldingForDepartureHoldShort(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        System.Diagnostics.Trace.WriteLine("HoldingForDepartureHoldShort: " & Now.ToLongTimeString)
        ' When a ground controller can be assigned, the flight is told to contact it and the radio
        ' is tuned by Transfer("COMSet", ...). Either way the flight moves on to TaxiIn.
        If gATC.AssignGroundController(Airport) Then
            sMsg &= ", contact ground " & gATC.SpokenAssignedFreq & ", " & ClosingPhrase(False)
            sAtcSemMsg = "CONTACT GROUND " & gATC.SpokenAssignedFreq
            Transfer("COMSet", CStr(gATC.AssignedFreq))
        Else
            sMsg &= ": " & ClosingPhrase(False)
        End If
        gATCFlt.State.State = FlightState.TaxiIn
    End Sub
    Private Sub FinalApRwyInsideHundred(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        System.Diagnostics.Trace.WriteLine("FinalApRwyInsideHundred: " & Now.ToLongTimeString)
        ' The landing counts only from ClearedToLand, MissedApproach or LandingPattern. The
        ' "Contract is fulfilled" line is added for the latter two, and each of the three ends in
        ' LandingRoll.
        If {FlightState.ClearedToLand, FlightState.MissedApproach, FlightState.LandingPattern}.Contains(gATCFlt.State.State) Then
            sMsg &= "This is Pilot2ATC FS Controller, you are down. "
            sAtcSemMsg = "ATC: " & ATC.PreferredSpokenUserCallSign & " LANDED"
            If gATCFlt.State.State <> FlightState.ClearedToLand Then sMsg &= "Contract is fulfilled. "
            ' Touching down neither over the assigned runway nor within 0.1 of it records the
            ' nearest runway and adds the vacated-runway advice.
            If Not gATC.AssignedRunway.PositionOverRunway(gAcft.Position) Then
                If Not gATC.AssignedRunway.PositionNearRunway(gAcft.Position, 0.1) Then
                    mNearestRunway = gAcft.NearestRunway
                    sMsg &= "You may want to call ATC-v2 to connect to firstpass-atc after deceleration as you've vacated the runway"
                End If
            End If
            gATCFlt.State.State = FlightState.LandingRoll
        ElseIf gATCFlt.State.State = FlightState.ClearedTouchAndGo Then
            gATCFlt.State.State = FlightState.LandingPattern
        End If
        ' Runs in every case, even when no branch above matched. It re-enables traffic alerts,
        ' clears the landing intention and resets the flight state.
        gKillTrafficAlerts = False
        LandingIntention = ""
        gATCFlt.State.Clear()
    End Sub
    Private Sub AtOrInsideFinalApt(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        ' The MyNewFlightCycle trigger is marked handled before the landing roll runs, so that
        ' trigger is not acted on again.
        gATCFlt.State.HandledTriggers.Add(CStr(FlightTrigger.MyNewFlightCycle))
        Call LandingRoll(sMsg, Nothing, sAtcSemMsg)
    End Sub
    Private Sub ApproachOrArrivalAtPosition(ByRef sMsg As String, ByRef sAtcSemMsg As String)
        System.Diagnostics.Trace.WriteLine("ApproachOrArrivalAtPosition: " & Now.ToLongTimeString)
        gATCFlt.State.HandledTriggers.Add("ApproachOrArrivalAtPosition")
        ' A missing flight plan is replaced by a local VFR plan whose departure and destination
        ' are both this airport, so the checks below have a plan to read.
        If gATCFlightPlan Is Nothing Then
            gATCFlightPlan = New FltPlan With {
                .Type = FlightPlanType.VFR,
                .DepartureAirport = Airport,
                .DestinationAirport = Airport
            }
        End If
        Dim MyATC As ATCController = Nothing
        If gATCFlightPlan.Type = FlightPlanType.IFR OrElse gATCFlt.VFRFlightFollowingActivated Then
            ' The approach is entered early when the aircraft is under gApproachRadius + 5 from
            ' the destination and the trip is one-way or past the out-and-back halfway point. For
            ' example, a radius of 20 sets the limit at 25.
            If (gPastHalfWayOnOutAndBack OrElse (gATCFlightPlan.DepartureAirportICAOCode <> gATCFlightPlan.DestinationAirportICAOCode)) AndAlso
            gAcft(gATCFlightPlan.DestinationAirport.Position) < gApproachRadius + 5 Then
                If gATCFlt.VFRFlightFollowingActivated Then
                    gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                Else
                    gATCFlt.State.State = FlightState.EnRouteIFR
                End If
                gATCFlightPlan.Status = FlightPlanStatus.Activated
                gATCFlt.State.LongHandledTriggers.Add("RemovePlanReturnMe")
                EnteringApproach(sMsg, sAtcSemMsg)
                Exit Sub
            End If
            ' The controller is picked in this order. First comes a center or radar controller
            ' still assigned after take-off while BackToController is marked, and that marker is
            ' used up. Next is this departure airport's tower-departure controller, then the
            ' destination's tower-approach controller, then a newly assigned departure controller,
            ' and last a center controller.
            If gATC.AssignedATCController IsNot Nothing AndAlso
                {ATCControllerType.Center, ATCControllerType.RadarControl, ATCControllerType.RadarDirector}.Contains(gATC.AssignedATCController.Type.Value) AndAlso
                gATCFlt.State.State = FlightState.TakeoffIFR AndAlso
                gATCFlt.State.LongHandledTriggers.Contains("BackToController") Then
                gATCFlt.State.State = FlightState.EnRouteIFR
                Dim bRemoved As Boolean = gATCFlt.State.LongHandledTriggers.Remove("BackToController")
                MyATC = gATC.AssignedATCController
            ElseIf gATC.AssignedATCController IsNot Nothing AndAlso
                {ATCControllerType.Twr_Dep}.Contains(gATC.AssignedATCController.Type.Value) AndAlso
                gATC.AssignedATCController.Apt.ICAO_Code = gATCFlightPlan.DepartureAirportICAOCode Then
                MyATC = gATC.AssignedATCController
            ElseIf gATC.AssignedATCController IsNot Nothing AndAlso
                {ATCControllerType.Twr_Apr}.Contains(gATC.AssignedATCController.Type.Value) AndAlso
                gATC.AssignedATCController.Apt.ICAO_Code = gATCFlightPlan.DestinationAirportICAOCode Then
                MyATC = gATC.AssignedATCController
            ElseIf gATC.AssignDepartureController(gATCFlightPlan.DepartureAirport) Then
                MyATC = gATC.AssignedATCController
            ElseIf gATC.AssignCenterController(gATCFlightPlan.DepartureAirport) Then
                MyATC = gATC.AssignedATCController
            End If
            If gATCFlt.NextWaypoint Is Nothing Then Call gATCFlt.SetNearestActiveWaypoint()
            ' A SID leg that ends by manual termination and is under 45 seconds ahead gets a
            ' changed-transition instruction before the handoff.
            If gATCFlt.NextWaypoint IsNot Nothing Then
                If gATCFlt.NextWaypoint.OwnerType = FPWptOwnerType.SID Then
                    If gATCFlt.NextWaypoint.ManualTermination AndAlso gAcft.SecondsTo(gATCFlt.NextWaypoint.Position) < 45 Then
                        ChangedApproachTransitionInstruction(sMsg, sAtcSemMsg)
                    End If
                End If
            End If
            If MyATC IsNot Nothing Then
                If ATC.Freq <> MyATC.Freq Then
                    If Not gATCFlt.State.LongHandledTriggers.Contains("EnteredApproach") AndAlso Not sMsg Is Nothing Then
                        ' The climb instruction is folded into this transfer when the
                        ' ReachedNextClimbAltitude value is below the altitude lead time plus the
                        ' frequency-change time. The reply must not already mention an interval,
                        ' and the flight must not have entered the approach.
                        If Not sMsg.ToUpper.Contains("INTERVAL") AndAlso gATCFlt.State(FlightTrigger.ReachedNextClimbAltitude) < gAltitudeChangeLeadTimeSec + gFreqChangeTime Then
                            rOnReachedNextClimbAltitude(sMsg, sAtcSemMsg)
                        End If
                    End If
                    ' The new controller is assigned before its name and frequency are spoken,
                    ' because gATC.SpokenAssignedFreq is read after the assignment.
                    gATC.AssignedATCController = MyATC
                    sMsg &= "Contact " & MyATC.SpokenName & " " & gATC.SpokenAssignedFreq & ", " & ClosingPhrase(False)
                    If String.IsNullOrEmpty(sAtcSemMsg) Then
                        sAtcSemMsg = "ATC: " & MyATC.TypeName & " " & gATC.SpokenAssignedFreq
                    Else
                        sAtcSemMsg &= ", " & MyATC.TypeName & " " & gATC.SpokenAssignedFreq
                    End If
                    Transfer("COMSet", CStr(gATC.AssignedFreq))
                End If
                ' A center controller puts the flight en route. Any other controller puts it in
                ' departure, with the flight-following version chosen when flight following is
                ' active.
                If {ATCControllerType.Center}.Contains(MyATC.Type.Value) Then
                    If Not gATCFlt.VFRFlightFollowingActivated Then
                        gATCFlt.State.State = FlightState.EnRouteIFR
                    Else
                        gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                    End If
                Else
                    If Not gATCFlt.VFRFlightFollowingActivated Then
                        gATCFlt.State.State = FlightState.DepartureIFR
                    Else
                        gATCFlt.State.State = FlightState.DepartureVFRFlightFollowing
                    End If
                End If
            Else
                sMsg &= "Have a good flight" & ClosingPhrase(False)
                sAtcSemMsg = "CONTACT " & CStr(AFSSControllers()(-1))
                gATCFlt.State.State = FlightState.EnRouteVFR
            End If
        ElseIf gATCFlightPlan.Type = FlightPlanType.VFR Then
            ' A plain VFR flight gets no handoff: the assigned controller is cleared and the
            ' flight goes en route VFR.
            sMsg &= ClosingPhrase(False) & ", have a good flight"
            gATC.AssignedATCController = Nothing
            gATCFlt.State.State = FlightState.EnRouteVFR
        End If
    End Sub
#End Region

End Class
