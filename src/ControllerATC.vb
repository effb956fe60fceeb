' Builds the spoken landing request and the pilot's readback when an aircraft nears its
' destination. It also updates the shared global ATC state: controller and frequency, STAR,
' approach, transition, runway and flight-plan start points. A destination controller that is not
' yet in charge gets a handoff first. VFR flights get an arrival clearance, and IFR flights are
' matched to a STAR and approach from the pilot's loaded procedures or the airport's recommended
' ones. Two handled-trigger flags coordinate calls. LandingRequestMade records that the request
' was issued, and LandingRequestTimer blocks a second run while one is in progress. Option Strict
' Off lets untyped results such as IIf's Object be assigned to typed variables.
Option Strict Off

Imports BeatlesBlog.SimConnect
Imports P2ACommon
Imports System.Data.Common
Imports System.Drawing.Imaging
Imports System.IO.Compression
Imports System.Reflection.Emit
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports System.Web.Script.Serialization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.Serialization
Imports fsuipcClient

Partial Public Class Controller
    ''' <summary>
    ''' pLandingMsg is only ever appended to, so callers pass in any prefix they want spoken first.
    ''' pLandingReadback is sometimes replaced and sometimes appended, depending on the branch.
    ''' </summary>
    Private Sub MakeLandingRequest(ByRef pLandingMsg As String, ByRef pLandingReadback As String)
        Try
            Trace.WriteLine("ControllerATC.MakeLandingRequest()" & Now.ToLongTimeString)
            ' The ATC plan's destination is preferred over the GPS plan's destination. If neither
            ' plan exists, gInfoObject keeps its previous value.
            If gATCFlightPlan IsNot Nothing Then
                gInfoObject = gATCFlightPlan.DestinationAirport
            ElseIf gGPSFlightPlan IsNot Nothing Then
                gInfoObject = gGPSFlightPlan.DestinationAirport
            End If
            ' A vectored IFR arrival that is already under way, with no runway change, needs no
            ' new request. The flag is set silently, and exiting here also skips the closing
            ' "request landing clearance" phrase.
            If gATCFlt.State.State = FlightState.IFRVectoredArrival AndAlso Not gArrivalRunwayChanging Then
                gATCFlt.State.LongHandledTriggers.Add(HandledTrigger.LandingRequestMade)
                Exit Sub
            ElseIf gATCFlightPlan Is Nothing Then
                gATCFlt.State.LongHandledTriggers.Add(HandledTrigger.LandingRequestMade)
                Exit Sub
            ElseIf Not gATCFlt.State.LongHandledTriggers.Contains(HandledTrigger.LandingRequestMade) OrElse gArrivalRunwayChanging Then
                If gATCFlightPlan IsNot Nothing Then
                    ' LandingRequestTimer is removed on every exit from this block, including the
                    ' exception handler. While it is set, an overlapping call skips straight to
                    ' the closing phrase.
                    If Not gATCFlt.State.HandledTriggers.Contains(HandledTrigger.LandingRequestTimer) Then
                        gATCFlt.State.HandledTriggers.Add(HandledTrigger.LandingRequestTimer)

                        Dim theArrivalAirport As Airport = Nothing
                        If gATCFlightPlan.DestinationAirport IsNot Nothing Then
                            theArrivalAirport = gATCFlightPlan.DestinationAirport
                            ' Hands off when this controller sits at another airport and the
                            ' assigned controller belongs to another airport or is Approach, but
                            ' is not Center. Approach is tried first, then Center, and Center only
                            ' if this controller is not already Center.
                            If Me.Airport IsNot Nothing AndAlso Me.Airport.Id <> theArrivalAirport.Id AndAlso
                                    (gATC.AssignedATCController.Airport_Id <> theArrivalAirport.Id OrElse (gATC.AssignedATCController.Type = ATCControllerType.Approach)) AndAlso
                                    gATC.AssignedATCController.Type <> ATCControllerType.Center Then
                                If gATC.AssignApproachController(theArrivalAirport) Then
                                    pLandingMsg &= "approach control on " & gATC.AssignedATCController.SpokenName.Trim & " frequency " & gATC.SpokenAssignedFreq & "." & Router(False)
                                    pLandingReadback = "Approach control on " & gATC.AssignedATCController.TypeName & " frequency " & gATC.SpokenAssignedFreq
                                    AdviseAtcFreq("PATC", gATC.AssignedFreq)
                                ElseIf Me.ATC.Type <> ATCControllerType.Center Then
                                    If gATC.AssignCenterController(theArrivalAirport) Then
                                        pLandingMsg &= "center on " & gATC.AssignedATCController.SpokenName.Trim & " frequency " & gATC.SpokenAssignedFreq & "." & Router(False)
                                        pLandingReadback = "Center on " & gATC.AssignedATCController.TypeName & " frequency " & gATC.SpokenAssignedFreq
                                        AdviseAtcFreq("PATC", gATC.AssignedFreq)
                                    End If
                                End If
                                ' Both flags are cleared so the landing request fires again and is
                                ' made to the new controller. The closing phrase is skipped here.
                                gATCFlt.State.HandledTriggers.Remove(HandledTrigger.LandingRequestTimer)
                                gATCFlt.State.LongHandledTriggers.Remove(HandledTrigger.LandingRequestMade)
                                Exit Sub
                            End If
                        ElseIf Me.Airport IsNot Nothing Then
                            theArrivalAirport = Me.Airport
                        Else
                            ' There is no arrival airport, so nothing is marked as made and a
                            ' later call can try again.
                            gATCFlt.State.HandledTriggers.Remove(HandledTrigger.LandingRequestTimer)
                            gATCFlt.State.LongHandledTriggers.Remove(HandledTrigger.LandingRequestMade)
                            Exit Sub
                        End If

                        ' Either a VFR plan type or a VFR flight state takes the VFR path. Only
                        ' flight-following states add the runway phrase. Otherwise ClearForArrival
                        ' is the only effect, and the closing phrase is skipped.
                        If gATCFlightPlan.Type = FlightPlanType.VFR OrElse {FlightState.DepartureVFR, FlightState.EnRouteVFR, FlightState.EnRouteVFRFlightFollow}.Contains(gATCFlt.State.State) Then
                            Trace.WriteLine("Controller.MakeLandingRequest branch VFR")
                            ClearForArrival(theArrivalAirport, "", gAcft.Position)
                            If {FlightState.VFRFlightFollowArrival, FlightState.EnRouteVFRFlightFollow, FlightState.DepartureVFRFlightFollowing}.Contains(gATCFlt.State.State) Then
                                pLandingMsg &= "landing runway " & gATCFlightPlan.DestinationAirport.VFRArrivalRunway.SpokenName & " at " & gATCFlightPlan.DestinationAirport.SpokenName & " by."
                                pLandingReadback = "landing runway " & gATCFlightPlan.DestinationAirport.VFRArrivalRunway.SpokenName & " by."
                            End If
                            gATCFlt.State.LongHandledTriggers.Add(HandledTrigger.LandingRequestMade)
                            gATCFlt.State.HandledTriggers.Remove(HandledTrigger.LandingRequestTimer)
                            Exit Sub
                        End If
                        ' The next waypoint is needed later to decide whether a direct-to-STAR is
                        ' required. If none is set, the nearest active waypoint is selected first.
                        Dim theNextWaypoint As FPWpt = gATCFlt.NextWaypoint
                        If theNextWaypoint Is Nothing Then
                            gATCFlt.SetNearestActiveWaypoint()
                            theNextWaypoint = gATCFlt.NextWaypoint
                            If theNextWaypoint Is Nothing Then
                                Trace.WriteLine("Controller.MakeLandingRequest cannot find next waypoint")
                                ' Only the timer is cleared, not LandingRequestMade, so the
                                ' request is retried on a later call.
                                gATCFlt.State.HandledTriggers.Remove(HandledTrigger.LandingRequestTimer)
                                Exit Sub
                            End If
                        End If
                        ' A "DIRECT" leg is not a real fix, so the waypoint after it is used
                        ' instead.
                        If theNextWaypoint.Identifier = "DIRECT" Then theNextWaypoint = theNextWaypoint.SubsequentWaypoint
                        Dim theNextSTARWpt As FPWpt = Nothing
                        If gATCFlightPlan.Type = FlightPlanType.IFR Then
                            ' When the destination has no arrival runways yet, arrival is set up
                            ' first. If pilot runway selection is forced, the runway comes from
                            ' the active approach, else the active STAR, else the GPS plan's
                            ' active arrival runway.
                            If gATCFlightPlan.DestinationAirport.ArrivalRunways.Count = 0 Then
                                If gForcePilotRunwaySelect Then
                                    Dim theRunway As String
                                    If gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                                        theRunway = gATCFlightPlan.ActiveApproachPlan.RunwayName
                                    ElseIf gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                                        theRunway = gATCFlightPlan.ActiveSTARPlan.RunwayName
                                    Else
                                        theRunway = gGPSFlightPlan.DestinationAirport.ActiveArrivalRunway.Name
                                    End If
                                    gATCFlightPlan.DestinationAirport.SetUpForArrival(gATCFlightPlan, False, True, theRunway, True, "")
                                Else
                                    gATCFlightPlan.DestinationAirport.SetUpForArrival(gATCFlightPlan, False, True, "", True, "")
                                End If
                            End If
                            ' The pilot's loaded approach is accepted when its runway is in use at
                            ' the airport or a runway-forcing option is set. Otherwise ATC picks
                            ' the procedures in the Else branch below.
                            If gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso
                                    (gATCFlightPlan.DestinationAirport.ArrivalRunways.Any(Function(r) r.Name = gATCFlightPlan.ActiveApproachPlan.RunwayName) _
                                            OrElse gATCFlightPlan.DestinationAirport.ActiveArrivalRunway.Name = gATCFlightPlan.ActiveApproachPlan.RunwayName _
                                            OrElse gForceArrRwy OrElse gForcePilotRunwaySelect) Then
                                gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
                                gATC.AssignedRunway = gATCFlightPlan.ActiveApproachPlan.Runway

                                ' The pilot's own STAR is always kept. A recommended STAR is added
                                ' only when the flag is true, and that flag becomes a random coin
                                ' flip when SIDs and STARs are randomized.
                                Dim theSTARFlag As Boolean = gATCAssignsSTARs
                                If gRandomizeSIDsSTARs Then theSTARFlag = RandomBoolean()
                                gATC.AssignedSTAR = gATCFlightPlan.ActiveSTARPlan
                                If gATC.AssignedSTAR Is Nothing Then
                                    If theSTARFlag Then gATC.AssignedSTAR = theArrivalAirport.RecommendedSTARPlan
                                End If
                                If gATC.AssignedSTAR IsNot Nothing Then
                                    ' A STAR whose first fix is also the approach's first fix adds
                                    ' nothing, so it is dropped and the vector start point is
                                    ' recomputed.
                                    If gATC.AssignedSTAR.ActiveWaypoints.First.Identifier = gATC.AssignedApproach.ActiveWaypoints.First.Identifier Then
                                        gATC.AssignedSTAR = Nothing
                                        gATCFlightPlan.ActiveSTARPlan = Nothing
                                        gATCFlightPlan.SetVectorStartPoint(False)
                                    Else
                                        Dim theIAP As ApproachPlan = gATC.AssignedApproach
                                        ' Only transitions enabled for this aircraft count. When
                                        ' several exist, the one with the smallest Distance wins;
                                        ' for example, distances 12 and 7 pick the 7. If none are
                                        ' enabled, the STAR is kept.
                                        Dim theTransitionList As List(Of APPRTransition) = theIAP.FINALApproach.Transitions.Where(Function(t) t.IsEnabledForAircraft(gAcft)).
                                                        Select(Function(tt) tt).ToList
                                        If theTransitionList.Count > 0 Then
                                            If theTransitionList.Count > 1 Then
                                                theIAP.ApproachTransition = theTransitionList.OrderBy(Function(t) t.Distance).Select(Function(tt) tt).FirstOrDefault
                                            ElseIf theTransitionList.Count = 1 Then
                                                theIAP.ApproachTransition = theTransitionList(0)
                                            End If
                                            If theIAP.ApproachTransition IsNot Nothing Then
                                                theIAP.ApproachTransitionName = theIAP.ApproachTransition.Name
                                                ' Init is rerun after the transition name is set so
                                                ' the approach reflects the chosen transition. The
                                                ' approach then replaces the STAR, which is cleared.
                                                theIAP.Init(Nothing, True)
                                            End If
                                            gATC.AssignedSTAR = Nothing
                                            gATC.AssignedApproach = theIAP
                                        End If
                                    End If
                                End If
                                ' The planned values mirror the assignments just made.
                                gATC.PlannedSTAR = gATC.AssignedSTAR
                                gATC.PlannedApproach = gATC.AssignedApproach
                                gATC.PlannedArrivalRunway = gATC.AssignedRunway
                                Trace.WriteLine("Controller.MakeLandingRequest case 1")
                            Else
                                Trace.WriteLine("Controller.MakeLandingRequest branch IFR")
                                ' An IFR plan still in the EnRouteVFR state is moved to EnRouteIFR
                                ' before ATC procedures are chosen.
                                If gATCFlt.State.State = FlightState.EnRouteVFR Then gATCFlt.State.State = FlightState.EnRouteIFR

                                ' The second argument is False only when procedures are not
                                ' auto-loaded and the GPS plan has no approach. During a runway
                                ' change in the other cases, no setup call is made.
                                If Not gAutoLoadRecommendedProcedures AndAlso gGPSFlightPlan.ActiveApproachPlan Is Nothing Then
                                    SetUpIFRArrivalAsync(Not gATCAssignsSTARs, False, "")
                                ElseIf Not gArrivalRunwayChanging Then
                                    SetUpIFRArrivalAsync(Not gATCAssignsSTARs, True, "")
                                End If

                                ' If the recommended approach offers a transition with the same
                                ' name as the STAR's en-route transition, the approach replaces
                                ' the STAR. Unlike the branch above, the STAR is dropped here even
                                ' when no transition is enabled.
                                If gATC.AssignedSTAR IsNot Nothing Then
                                    Dim theSTARRunway As Runway = gATC.AssignedSTAR.Runway
                                    Dim theIAP As ApproachPlan = theArrivalAirport.RecommendedApproachPlan
                                    If theIAP.FINALApproach.TransitionNames.Contains(gATC.AssignedSTAR.EnrouteTransitionName) Then
                                        Dim theTransitionList As List(Of APPRTransition) = theIAP.FINALApproach.Transitions.Where(Function(t) t.IsEnabledForAircraft(gAcft)).
                                        Select(Function(tt) tt).ToList
                                        If theTransitionList.Count > 1 Then
                                            theIAP.ApproachTransition = theTransitionList.OrderBy(Function(t) t.Distance).Select(Function(tt) tt).
                                                FirstOrDefault
                                        ElseIf theTransitionList.Count = 1 Then
                                            theIAP.ApproachTransition = theTransitionList(0)
                                        End If
                                        If theIAP.ApproachTransition IsNot Nothing Then
                                            theIAP.ApproachTransitionName = theIAP.ApproachTransition.Name
                                            theIAP.Init(Nothing, True)
                                        End If
                                        gATC.AssignedSTAR = Nothing
                                        gATC.AssignedApproach = theIAP
                                    End If
                                End If

                                ' Fallback order for the approach is: what was already assigned,
                                ' then the ATC plan's active approach, then the airport's
                                ' recommended approach. The runway follows the approach, else the
                                ' active arrival runway, else it keeps its previous value.
                                If gATC.AssignedApproach Is Nothing AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
                                If gATC.AssignedApproach Is Nothing Then gATC.AssignedApproach = theArrivalAirport.RecommendedApproachPlan
                                If gATC.AssignedApproach IsNot Nothing Then
                                    gATC.AssignedRunway = gATC.AssignedApproach.Runway
                                ElseIf theArrivalAirport.ActiveArrivalRunway IsNot Nothing Then
                                    gATC.AssignedRunway = theArrivalAirport.ActiveArrivalRunway
                                End If
                            End If
                        End If

                        ' This runs for every non-VFR path that reaches here and can set the
                        ' active approach to Nothing. Validate is then given the current ground
                        ' speed.
                        gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach
                        gATCFlightPlan.Validate(True, gAcft.GSKts, False)
                        If gATCFlightPlan.VectorStartWpt Is Nothing AndAlso
                                gATCFlightPlan.ApprStartWpt Is Nothing Then
                            Trace.WriteLine("Controller.MakeLandingRequest setvectorstart")
                            gATCFlightPlan.SetVectorStartPoint(False)
                        End If
                        ' Applies only when the GPS plan has no approach. If the start waypoint
                        ' (vector start preferred, otherwise approach start) belongs to the
                        ' approach, its lead time grows by the time to fly on to the destination.
                        ' For example, 15 divided by 150 knots times 3600 gives 360 seconds.
                        If gGPSFlightPlan.ActiveApproachPlan Is Nothing Then
                            Dim theWpt As FPWpt = IIf(gATCFlightPlan.VectorStartWpt IsNot Nothing, gATCFlightPlan.VectorStartWpt, gATCFlightPlan.ApprStartWpt)
                            If theWpt IsNot Nothing Then
                                If gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.Contains(theWpt) Then
                                    Dim theAddedSecs As Single = theWpt(gATCFlightPlan.DestinationAirport.Position) / gAcft.GSKts * 3600
                                    If gATCFlightPlan.VectorStartWpt IsNot Nothing Then
                                        gATCFlightPlan.VectorStartLeadSeconds += theAddedSecs
                                    Else
                                        gATCFlightPlan.ApprStartLeadSeconds += theAddedSecs
                                    End If
                                End If
                            End If
                        End If

                        ' This STAR phrasing applies only while the STAR's first fix lies ahead.
                        If gATC.AssignedSTAR IsNot Nothing AndAlso Not gATC.AssignedSTAR.ActiveWaypoints.First.Passed Then
                            theNextSTARWpt = gATC.AssignedSTAR.ActiveWaypoints.First
                            Trace.WriteLine("Controller.MakeLandingRequest STAR not passed")

                            ' Once a direct-to-STAR has been issued, LandingMsg builds the phrase,
                            ' with its flag set from whether that fix is already passed.
                            If gATCFlt.State.LongHandledTriggers.Contains(HandledTrigger.DirectToSTAR) Then
                                If theNextSTARWpt.Passed Then
                                    LandingMsg(pLandingMsg, pLandingReadback, False)
                                Else
                                    LandingMsg(pLandingMsg, pLandingReadback, True)
                                End If
                            Else
                                pLandingMsg &= "descending via the " & gATC.AssignedSTAR.SpokenName & " arrival"
                                pLandingReadback = "descending via the " & gATC.AssignedSTAR.SpokenName & " arrival"
                                If Not String.IsNullOrEmpty(gATC.AssignedSTAR.EnrouteTransitionName) Then
                                    If gATCFlightPlan.ActiveSTARPlan IsNot Nothing Then
                                        ' The en-route transition is spoken only when the ATC
                                        ' plan's STAR actually starts at the fix with that
                                        ' transition's name.
                                        If gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.First.Identifier = gATC.AssignedSTAR.EnrouteTransitionName Then
                                            pLandingMsg &= " runway transition " & gATC.AssignedSTAR.EnrouteTransitionName & ","
                                            pLandingReadback &= " runway transition " & gATC.AssignedSTAR.EnrouteTransitionName & ","
                                        End If
                                    End If
                                End If
                            End If

                            If gATC.AssignedApproach IsNot Nothing Then
                                ' A vectored approach is announced as "vector" ahead of the
                                ' approach name. The " at <airport> by." tail goes into the
                                ' message only, not the readback.
                                If gApproachIsVectored Then
                                    pLandingMsg &= ", vector"
                                    pLandingReadback &= ", vector"
                                Else
                                    pLandingMsg &= ", "
                                    pLandingReadback &= ", "
                                End If
                                pLandingMsg &= gATC.AssignedApproach.SpokenName & " runway " & gATC.AssignedApproach.Runway.SpokenName
                                pLandingReadback &= gATC.AssignedApproach.SpokenName & " runway " & gATC.AssignedApproach.Runway.SpokenName

                                If gATC.AssignedApproach.ApproachTransition IsNot Nothing Then
                                    pLandingMsg &= " runway transition " & gATC.AssignedApproach.ApproachTransitionName & ","
                                    pLandingReadback &= " runway transition " & gATC.AssignedApproach.ApproachTransitionName & ","
                                End If

                                pLandingMsg &= " at " & gATC.AssignedApproach.Airport.SpokenName & " by."
                            End If

                            ' No direct-to is needed in STAR descent, without a STAR fix, or when
                            ' the STAR's first fix opens the approach. The empty Then branch
                            ' intentionally does nothing in those cases.
                            If gATCFlt.State.State = FlightState.STARDescent OrElse
                                    theNextSTARWpt Is Nothing OrElse
                                    (gATC.AssignedApproach IsNot Nothing AndAlso theNextSTARWpt.Identifier = gATC.AssignedApproach.ActiveWaypoints.First.Identifier) Then
                            Else
                                Dim theNSWptIdx As Integer = gATCFlightPlan.Route.IndexOf(theNextSTARWpt)
                                Dim theNWptIdx As Integer = gATCFlightPlan.Route.IndexOf(theNextWaypoint)
                                ' IndexOf gives -1 for a waypoint that is not in the route, and >
                                ' 0 also excludes index 0. For example, a next waypoint at index 4
                                ' and a STAR fix at index 6 add DirectDestinations. A STAR fix
                                ' missing from the route (-1) adds nothing.
                                If theNWptIdx > 0 AndAlso theNSWptIdx >= theNWptIdx Then
                                    gATCFlt.State.LongHandledTriggers.Add(HandledTrigger.DirectDestinations)
                                ElseIf gAutoLoadRecommendedProcedures OrElse theNextWaypoint.Identifier <> gATCFlightPlan.DestinationAirportICAOCode Then
                                Else
                                    If gATCFlightPlan.ActiveSTARPlan Is Nothing Then gATCFlightPlan.ActiveSTARPlan = gATC.AssignedSTAR
                                    If gATCFlightPlan.ActiveSTARPlan.Equals(gATC.AssignedSTAR) Then
                                        ' True bearing minus magnetic variation gives a magnetic
                                        ' heading; for example, a true bearing of 95 with MagVar 5
                                        ' gives 90. A non-negative turn value means a right turn.
                                        gATC.NewAssignedHeading = CInt(gAcft.Position.BearingToTrue(theNextSTARWpt.Position) - theNextSTARWpt.MagVar)
                                        Dim theWptHdg As Integer = gAcft.TurnToPosition(theNextSTARWpt.Position)
                                        Dim theDir As TurnDirection = TurnDirection.TurnLeft
                                        If theWptHdg >= 0 Then theDir = TurnDirection.TurnRight
                                        ' The wait lasts at least the configured pause, or half
                                        ' the turn if that is longer. For example, an 80-degree
                                        ' turn gives 40 seconds when the pause is shorter.
                                        gATCFlt.State.StartDirectToWait(CInt(Math.Max(gDirectToPauseSeconds, Math.Abs(theWptHdg / 2))))
                                        LandingMsg(pLandingMsg, pLandingReadback, False, True, True, theDir)
                                        pLandingMsg &= ", expect to rejoin " & gATC.AssignedSTAR.ActiveWaypoints.First.Name
                                        pLandingReadback &= ", expect to rejoin " & gATC.AssignedSTAR.ActiveWaypoints.First.Name
                                    End If
                                End If
                            End If
                        ElseIf gATC.AssignedApproach IsNot Nothing Then
                            ' Without a STAR, the approach is announced only in EnRouteIFR or
                            ' DepartureIFR, or during a runway change. In those cases the readback
                            ' is replaced rather than appended.
                            If {FlightState.EnRouteIFR, FlightState.DepartureIFR}.Contains(gATCFlt.State.State) OrElse
                                    gArrivalRunwayChanging Then
                                gATCFlt.State.LongHandledTriggers.Add(HandledTrigger.LandingRequestMade)
                                If gApproachIsVectored Then
                                    Dim theRwyCmdText As Runway = gATC.AssignedApproach.Runway
                                    Trace.WriteLine("Controller.MakeLandingRequest vectored RunwayCommandText=" & theRwyCmdText.Name & " AssignedApproach=" & gATC.AssignedApproach.FullName)
                                    pLandingMsg &= ", advise assigned approach " & gATC.AssignedApproach.SpokenName & " runway " & gATC.AssignedApproach.Runway.SpokenName
                                    pLandingReadback = ", advise assigned approach " & gATC.AssignedApproach.SpokenName & " runway " & gATC.AssignedApproach.Runway.SpokenName
                                    pLandingMsg &= " at " & gATC.AssignedApproach.Airport.SpokenName
                                    ' A vectored approach discards its transition and marks the
                                    ' flight as awaiting its vector start, so no transition is
                                    ' spoken.
                                    gATCFlt.IsAwaitingVectorStart = True
                                    gATC.AssignedApproach.ApproachTransition = Nothing
                                Else
                                    pLandingMsg &= "descending via the " & gATC.AssignedApproach.SpokenName & " runway " & gATC.AssignedApproach.Runway.SpokenName
                                    pLandingReadback = "descending via the " & gATC.AssignedApproach.SpokenName & " runway " & gATC.AssignedApproach.Runway.SpokenName

                                    If gATC.AssignedApproach.ApproachTransition IsNot Nothing Then
                                        pLandingMsg &= " runway transition " & gATC.AssignedApproach.ApproachTransitionName & ","
                                        pLandingReadback &= " runway transition " & gATC.AssignedApproach.ApproachTransitionName & ","
                                    End If

                                    pLandingMsg &= " at " & gATC.AssignedApproach.Airport.SpokenName
                                End If
                            End If
                        End If

                    End If
                End If
            End If

            ' Reached after any path that did not exit early, including calls that skipped the
            ' main block because the request was already made or the timer was set.
            pLandingMsg &= ", request landing clearance."
            pLandingReadback &= ", request landing clearance."
            ' The short-flight remark is added when the value recorded for ReachedDepartureRadius
            ' is below 30.
            If gATCFlt.State(FlightTrigger.ReachedDepartureRadius) < 30 Then
                AddShortFlightRemark(pLandingMsg, pLandingReadback)
            End If
            gATCFlt.State.LongHandledTriggers.Add(HandledTrigger.LandingRequestMade)
            gATCFlt.State.HandledTriggers.Remove(HandledTrigger.LandingRequestTimer)
        Catch ex As Exception
            ' On error the timer is released so the request can be retried. The message may be
            ' left partly built, and any flag set before the error stays set.
            Trace.WriteLine("Controller.MakeLandingRequest error: " & ex.ToString)
            If gATCFlt IsNot Nothing Then gATCFlt.State.HandledTriggers.Remove(HandledTrigger.LandingRequestTimer)
        End Try
    End Sub
End Class
