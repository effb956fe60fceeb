' Handles a pilot's request to descend toward the approach by updating shared flight-plan, ATC and
' flight-state globals and appending instruction phrases to two by-reference strings. It first
' calls ProcessSTARDescentRequest. While the reminder names are absent from LongHandledTriggers,
' it then takes one of three paths: an approach transition with no STAR, no STAR or a vectored
' arrival, or an assigned STAR while en route IFR. The transition and STAR paths build
' crossing-altitude text and hand off to ProcessApproachTransitionDescent or
' ProcessSTARCrossingDescent. The vectored path picks a target waypoint and altitude, steps the
' assigned altitude down by an increment, and calls CheckAssignedAltitude.
Imports System.Math
Imports P2A2021.MagVarMethods

Partial Public Class Controller

    ''' <summary>
    ''' Both strings are only appended to, except that rst gets a default sentence when it is still
    ''' empty. Several paths leave early with Exit Sub or Return, so the reminder removal near the
    ''' end does not run for them.
    ''' </summary>
    Private Sub ProcessApproachDescentRequest(ByRef rs As String, ByRef rst As String)
        Trace.WriteLine("DESCENT REQUEST: " & gAcft.IndicatedAltitudeMSL.ToString & " at " & Now.ToLongTimeString)
        ' The STAR descent handler runs first, so any text it adds is already in rs and rst when
        ' the later checks look for the trim character or the briefing marker. It is skipped once
        ' ApproachDescentRequest is in the long-lived set.
        If Not gATCFlt.State.LongHandledTriggers.Contains("ApproachDescentRequest") Then
            ProcessSTARDescentRequest(rs, rst)
        End If
        If gATCFlightPlan IsNot Nothing Then
            ' Both nested guards must pass. The flight must be neither in STARDescent nor
            ' ClearedForApproach, and neither reminder name may be in the long-lived set, so the
            ' block below runs at most once while those names stay recorded.
            If gATCFlt.State.State <> FlightState.STARDescent AndAlso Not gATCFlt.State.LongHandledTriggers.Contains("ClearedForApproachTODReminder") Then
                If gATCFlt.State.State <> FlightState.ClearedForApproach AndAlso Not gATCFlt.State.LongHandledTriggers.Contains("Seen_TOD_Reminder") Then
                    ' The name goes into both sets at once. The short-lived HandledTriggers entry
                    ' is removed again at the end of the STAR branch, while the long-lived entry
                    ' stays.
                    gATCFlt.State.HandledTriggers.Add("ClearedForApproachTODReminder")
                    gATCFlt.State.LongHandledTriggers.Add("ClearedForApproachTODReminder")
                    ' The cruise altitude is lowered only when the aircraft is more than 1000 ft
                    ' below it. Example: cruise 12000 and 8500 indicated gives 8500 < 11000, so
                    ' the bearing-based altitude for 9500 is computed and the cruise becomes the
                    ' smaller of that value and 12000.
                    If gAcft.IndicatedAltitudeMSL < gATCFlightPlan.CruiseAltitude - (1000) Then
                        If gATCFlt.State.State = FlightState.EnRouteIFR Then
                            gATCFlightPlan.CruiseAltitude = Min(gATCFlightPlan.CruiseAltitude, CalculateBearingBasedAltitude(gAcft.IndicatedAltitudeMSL + (1000), gATCFlightPlan.RouteBearing, False, True))
                            ' The plan is revalidated after the cruise change, and the new cruise
                            ' becomes the pending assigned altitude.
                            gATCFlightPlan.Validate(True, gAcft.GSKts, False)
                            gATC.NewAssignedAltitude = gATCFlightPlan.CruiseAltitude
                        End If
                    End If
                    ' A default sentence is supplied only when nothing has been written to rst
                    ' yet, including by the STAR handler above. Later phrases are appended after
                    ' it.
                    If String.IsNullOrEmpty(rst) Then
                        rst = "descend now at pilots discretion to cross TOD waypoint before approach transition; "
                    End If

                    ' Path one covers no STAR but an approach with a transition. It always ends
                    ' with Exit Sub or Return, so the vectored and STAR logic below is not
                    ' reached.
                    If gATC.AssignedSTAR Is Nothing AndAlso gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.ApproachTransition IsNot Nothing Then
                        Dim approach As ApproachPlan = gATC.AssignedApproach
                        Dim firstWpt As FPWpt = approach.ActiveWaypoints.First

                        ' No crossing text is built when the first active approach waypoint is at
                        ' or above cruise. The trim check and allow-descent text after this block
                        ' still run.
                        If firstWpt IsNot Nothing AndAlso firstWpt.TargetAltitude < gATCFlightPlan.CruiseAltitude Then
                            gATCFlt.State.LongHandledTriggers.Add("Seen_TOD_Reminder")
                            gATCFlt.State.LongHandledTriggers.Add("Seen_ClearedForApproach_TOD_Reminder")
                            ' Both reminder names are marked as seen, and any pending
                            ' ReachedTODNextAltitude trigger is dropped from the active set.
                            gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedTODNextAltitude)
                            Dim wptAlt As Integer = firstWpt.TargetAltitude
                            Dim w2Alt As Integer = wptAlt
                            ' w2Alt starts as the target altitude. Between constraints replace it
                            ' with SecondAltitude, and at or above constraints replace it with
                            ' FirstAltitude. Any other constraint keeps the target.
                            If {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(firstWpt.AltitudeConstraint) Then
                                If {AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(firstWpt.AltitudeConstraint) Then
                                    w2Alt = firstWpt.SecondAltitude
                                ElseIf {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude}.Contains(firstWpt.AltitudeConstraint) Then
                                    w2Alt = firstWpt.FirstAltitude
                                End If
                            End If
                            ' minACAlt is the highest at-or-above constraint of the approach, or 0
                            ' when there are none. It is typed Object, so the comparisons below
                            ' are late bound. With no constraints, the test is false for any
                            ' non-negative altitude.
                            Dim minACAlt As Object = If(approach.AtOrAboveAltitudeConstraints.Count > 0, approach.AtOrAboveAltitudeConstraints.Max, 0)
                            ' If either the target or w2Alt lies under that highest floor, the
                            ' pilot is told to hold present altitude instead. Example: a first
                            ' waypoint at 3000 with a 4000 at-or-above constraint gives 3000 <
                            ' 4000, so the hold phrase is used.
                            If wptAlt < minACAlt OrElse w2Alt < minACAlt Then
                                rs &= "maintain present altitude until cleared for approach to avoid a lower stop altitude; "
                                rst &= "stop at present altitude and wait until cleared for approach to avoid lower stop altitude; "
                            ElseIf {AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.NoRestriction}.Contains(firstWpt.AltitudeConstraint) Then
                                rs &= "Once cleared for approach: descend to cross " & firstWpt.Name & " at " & GenerateAltitudePhonetic(firstWpt.TargetAltitude, TransitionAltitude) & "; then "
                                rst &= "once cleared for approach stop at " & firstWpt.Name & " at " & GenerateAltitudePhonetic(firstWpt.TargetAltitude, TransitionAltitude) & "; then "
                            ElseIf {AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude}.Contains(firstWpt.AltitudeConstraint) Then
                                rs &= "Once cleared for approach: descend to cross " & firstWpt.Name & " at or below " & GenerateAltitudePhonetic(firstWpt.TargetAltitude, TransitionAltitude) & "; then "
                                rst &= "once cleared for approach stop at " & firstWpt.Name & " at or below " & GenerateAltitudePhonetic(firstWpt.TargetAltitude, TransitionAltitude) & "; then "
                            End If
                            ' The state is switched to APPRDescent before the transition handler
                            ' appends its own text.
                            gATCFlt.State.State = FlightState.APPRDescent
                            ProcessApproachTransitionDescent(rs, rst, True)
                        End If
                        ' If rs already holds the trim character or the briefing marker, the
                        ' method ends without the allow-descent sentence. Otherwise that sentence
                        ' is appended with True as its first argument.
                        If rs.Contains(gFPTrimChar) OrElse rs.ToLower.Contains(WTJP_BRIEFING) Then
                            Exit Sub
                        End If
                        rs &= GetAllowDescentText(True, gATCFlightPlan.DestinationAirport, True)
                        rst &= GetAllowDescentText(True, gATCFlightPlan.DestinationAirport, False)
                        Return
                    End If
                    ' Path two covers no STAR, or a vectored visual or IFR arrival even when a
                    ' STAR exists. mAllowDescentPending stays True unless a changed assigned
                    ' altitude is handled below.
                    If gATC.AssignedSTAR Is Nothing OrElse {FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) Then
                        mAllowDescentPending = True
                        ' A new target is chosen only when none is set (0) or it still equals the
                        ' cruise altitude. Otherwise the whole target and step-down block is
                        ' skipped and only the assigned-altitude check below runs.
                        If gTargetAltitude = 0 OrElse gTargetAltitude = gATCFlightPlan.CruiseAltitude Then
                            If gATCFlightPlan.TODDescendToWpt IsNot Nothing Then
                                ' In vectored states, the descend-to waypoint moves to the start
                                ' of the final approach route, taking the second entry when the
                                ' first is DCT_Wpt. The method then exits with no target altitude
                                ' set, no state change and the descent still pending.
                                If {FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) Then
                                    If gATC.AssignedApproach.FinalApproachRoute.FirstOrDefault.Identifier.ToLower <> DCT_Wpt Then
                                        gATCFlightPlan.TODDescendToWpt = gATC.AssignedApproach.FinalApproachRoute.FirstOrDefault
                                    Else
                                        gATCFlightPlan.TODDescendToWpt = gATC.AssignedApproach.FinalApproachRoute(1)
                                    End If
                                    Exit Sub
                                Else
                                    ' A DCT_Wpt placeholder as the descend-to waypoint is replaced
                                    ' by a later route waypoint. If none of the three index cases
                                    ' applies, it stays as it is.
                                    If gATCFlightPlan.TODDescendToWpt.Identifier = DCT_Wpt Then
                                        Dim indexOfTODWpt As Integer = gATCFlightPlan.Route.IndexOf(gATCFlightPlan.TODDescendToWpt)
                                        Dim indexOfTOD As Integer = gATCFlightPlan.Route.IndexOf(gATCFlightPlan.TODWaypoint)
                                        ' With no TOD waypoint in the route, the waypoint right
                                        ' after the placeholder is taken. Example: 10 waypoints,
                                        ' TOD absent (-1) and placeholder at 5 gives Route(6).
                                        If indexOfTOD < 0 AndAlso indexOfTODWpt > -1 AndAlso indexOfTODWpt < gATCFlightPlan.Route.Count - 1 Then
                                            gATCFlightPlan.TODDescendToWpt = gATCFlightPlan.Route(indexOfTODWpt + 1)
                                        ElseIf indexOfTODWpt > 0 AndAlso indexOfTODWpt > indexOfTOD AndAlso indexOfTODWpt < gATCFlightPlan.Route.Count - 1 Then
                                            gATCFlightPlan.TODDescendToWpt = gATCFlightPlan.Route(indexOfTODWpt + 1)
                                        ElseIf indexOfTOD > indexOfTODWpt AndAlso indexOfTOD < gATCFlightPlan.Route.Count - 1 Then
                                            gATCFlightPlan.TODDescendToWpt = gATCFlightPlan.Route(indexOfTOD + 1)
                                        End If
                                    End If

                                End If

                                ' For airport and runway waypoints, gIFRPatternAGL is added to the
                                ' waypoint altitude. Example: a runway at 500 with a pattern
                                ' height of 1500 targets 2000. Other waypoint types use their
                                ' target altitude directly.
                                If {FPWaypointType.Airport, FPWaypointType.Runway}.Contains(gATCFlightPlan.TODDescendToWpt.Type) Then
                                    gTargetAltitude = gATCFlightPlan.TODDescendToWpt.TargetAltitude + gIFRPatternAGL
                                Else
                                    gTargetAltitude = gATCFlightPlan.TODDescendToWpt.TargetAltitude
                                End If
                                gTargetDescentWpt = gATCFlightPlan.TODDescendToWpt
                            Else
                                ' Without a descend-to waypoint, the first active approach
                                ' waypoint becomes the target, with a leading DCT_Wpt skipped only
                                ' when the approach is vectored. With no approach plan, the last
                                ' route waypoint and the destination elevation plus pattern height
                                ' are used.
                                If gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                                    If gApproachIsVectored Then
                                        If gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.First.Identifier <> DCT_Wpt Then
                                            gTargetDescentWpt = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.First
                                        Else
                                            gTargetDescentWpt = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints(1)
                                        End If
                                        gTargetAltitude = gTargetDescentWpt.TargetAltitude
                                    Else
                                        gTargetDescentWpt = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.First
                                        gTargetAltitude = gTargetDescentWpt.TargetAltitude

                                    End If
                                Else
                                    gTargetAltitude = CInt(gATCFlightPlan.DestinationAirport.Elevation + gIFRPatternAGL)
                                    gTargetDescentWpt = gATCFlightPlan.Route.Last

                                End If
                            End If
                            ' For vectored arrivals, the target is raised to at least the state's
                            ' initial approach descent altitude. For other states, a set
                            ' VectorStartWpt replaces the target with the arrival start altitude.
                            If {FlightState.IFRVectoredArrival, FlightState.VectoredVisualApproach}.Contains(gATCFlt.State.State) Then
                                gTargetAltitude = Max(gTargetAltitude, gATCFlt.State.ApproachInitialDescentAltitude)
                            Else
                                If gATCFlightPlan.VectorStartWpt IsNot Nothing Then
                                    Dim ps As GeoPoint = gATCFlightPlan.ArrivalStartPoint
                                    gTargetAltitude = gATCFlightPlan.ArrivalStartAltitude
                                End If
                            End If
                            ' The step-down runs only when the target lies below the current
                            ' assigned altitude. Otherwise no new assigned altitude is computed in
                            ' this block.
                            If gTargetAltitude < gATC.AssignedAltitude Then
                                ' The increment is looked up from the total descent rounded to
                                ' whole thousands. Example: cruise 11000 and target 2500 gives
                                ' 8.5, which Math.Round rounds to even as 8, so 8000 is passed.
                                gDescentIncrement = GetDescentIncrement(Round((gATCFlightPlan.CruiseAltitude - gTargetAltitude) / 1000, 0) * 1000)
                                ' The next step is taken from the assigned altitude only while the
                                ' aircraft is above one increment below it. Otherwise the next
                                ' altitude is the target, raised to the next waypoint's minimum
                                ' safe altitude when there is one.
                                If gAcft.IndicatedAltitudeMSL > gATC.AssignedAltitude - gDescentIncrement Then
                                    gNextAssignedAltitude = gATC.AssignedAltitude - gDescentIncrement
                                    ' The step is rounded to hundreds, and above the current
                                    ' transition altitude to thousands. Example: assigned 11000
                                    ' and an increment of 2500 give 8500. Above transition that
                                    ' becomes 8000, because Round takes 8.5 to even.
                                    gNextAssignedAltitude = Round(gNextAssignedAltitude / 100, 0) * 100
                                    If gNextAssignedAltitude > gATCFlt.CurrentTransitionAltitude Then
                                        gNextAssignedAltitude = Round(gNextAssignedAltitude / 1000, 0) * 1000
                                    End If
                                    ' When the step would end less than 2000 ft above the target,
                                    ' the target itself is assigned instead, capped at the
                                    ' assigned altitude, and a TODDescent phase becomes
                                    ' IFRDescent. Example: target 3000 and step 4000 gives 5000 >
                                    ' 4000, so 3000 is used.
                                    If gTargetAltitude + (2000) > gNextAssignedAltitude Then
                                        gNextAssignedAltitude = Min(gTargetAltitude, gATC.AssignedAltitude)
                                        If gATCFlt.State.State = FlightState.TODDescent Then
                                            gATCFlt.State.State = FlightState.IFRDescent
                                        End If
                                    End If
                                    ' The step is raised to the next waypoint's minimum safe
                                    ' altitude when a next waypoint exists.
                                    If gATCFlt.NextWaypoint IsNot Nothing Then
                                        gNextAssignedAltitude = Max(gNextAssignedAltitude, gATCFlt.NextWaypoint.MinSafeAltitude)
                                    End If
                                    ' A new altitude is issued only when it is lower than the
                                    ' assigned one. Otherwise both values are reset to the
                                    ' assigned altitude, so no change is seen by the check below.
                                    If gNextAssignedAltitude < gATC.AssignedAltitude Then
                                        gATC.NewAssignedAltitude = gNextAssignedAltitude
                                    Else
                                        gATC.NewAssignedAltitude = gATC.AssignedAltitude
                                        gNextAssignedAltitude = gATC.AssignedAltitude
                                    End If
                                    If Not {FlightState.IFRVectoredArrival, FlightState.VectoredVisualApproach, FlightState.IFRDescent}.Contains(gATCFlt.State.State) Then
                                        gATCFlt.State.State = FlightState.TODDescent
                                    End If
                                Else
                                    If gATCFlt.NextWaypoint IsNot Nothing Then
                                        gNextAssignedAltitude = Max(gTargetAltitude, gATCFlt.NextWaypoint.MinSafeAltitude)
                                    Else
                                        gNextAssignedAltitude = gTargetAltitude
                                    End If
                                End If
                            End If

                        End If
                        ' A differing new assigned altitude is passed to CheckAssignedAltitude and
                        ' clears the pending flag; this includes one from the cruise lowering
                        ' earlier. The allow-descent text with False as its first argument follows
                        ' unless rs holds the trim character or the briefing marker.
                        If gATC.NewAssignedAltitude <> gATC.AssignedAltitude Then
                            CheckAssignedAltitude(rs, rst, True, False, False)
                            mAllowDescentPending = False
                            If Not rs.Contains(gFPTrimChar) Then
                                If Not rs.ToLower.Contains(WTJP_BRIEFING) Then
                                    rs &= GetAllowDescentText(False, gATCFlightPlan.DestinationAirport, True)
                                    rst &= GetAllowDescentText(False, gATCFlightPlan.DestinationAirport, False)
                                End If
                            End If
                        End If
                        ' The phase becomes TODDescent here unless it is already IFRDescent or
                        ' one of the vectored states.
                        If Not {FlightState.IFRVectoredArrival, FlightState.VectoredVisualApproach, FlightState.IFRDescent}.Contains(gATCFlt.State.State) Then
                            gATCFlt.State.State = FlightState.TODDescent
                        End If
                    Else
                        ' Path three covers a STAR with active waypoints while en route IFR. In
                        ' any other state or STAR shape, only the reminder removal below runs.
                        If gATC.AssignedSTAR IsNot Nothing AndAlso gATC.AssignedSTAR.ActiveWaypoints.Count > 0 Then
                            If gATCFlt.State.State = FlightState.EnRouteIFR Then
                                Dim ss As STARPlan = gATC.AssignedSTAR
                                Dim af As ApproachPlan = gATC.AssignedApproach
                                ' hh is the first route waypoint, in route order, that is among
                                ' the STAR's active waypoints. When the route shares none, only
                                ' the allow-descent text is added.
                                Dim hh As FPWpt = gATCFlightPlan.Route.Find(Function(start2) ss.ActiveWaypoints.Contains(start2))
                                If hh IsNot Nothing Then
                                    ' As in the transition path, no crossing text is built when
                                    ' that waypoint is at or above cruise.
                                    If hh.TargetAltitude < gATCFlightPlan.CruiseAltitude Then
                                        gATCFlt.State.LongHandledTriggers.Add("ResponseSeen_AltitudeCrossWptList")
                                        gATCFlt.State.LongHandledTriggers.Add("Seen_ClearedForApproach_TOD_Reminder")
                                        Dim removedTrigger As Boolean = gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.ReachedTODNextAltitude)
                                        Dim wptAlt As Integer = hh.TargetAltitude
                                        Dim w2Alt As Integer = wptAlt
                                        ' For between constraints the bound depends on the owner:
                                        ' STAR waypoints use SecondAltitude and SID waypoints use
                                        ' FirstAltitude. At or above constraints use
                                        ' FirstAltitude, and anything else keeps the target
                                        ' altitude.
                                        If {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(hh.AltitudeConstraint) Then
                                            If {AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(hh.AltitudeConstraint) Then
                                                If hh.OwnerType = FPWptOwnerType.STAR Then
                                                    w2Alt = hh.SecondAltitude
                                                ElseIf hh.OwnerType = FPWptOwnerType.SID Then
                                                    w2Alt = hh.FirstAltitude
                                                End If
                                            ElseIf {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude}.Contains(hh.AltitudeConstraint) Then
                                                w2Alt = hh.FirstAltitude
                                            End If
                                        ElseIf {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude}.Contains(hh.AltitudeConstraint) Then
                                            w2Alt = hh.FirstAltitude
                                        End If
                                        ' Here the floor is the highest at-or-above constraint of
                                        ' the STAR rather than of the approach, and it is again 0
                                        ' when there are none.
                                        Dim minACAlt As Object = If(ss.AtOrAboveAltitudeConstraints.Count > 0, ss.AtOrAboveAltitudeConstraints.Max, 0)
                                        If wptAlt < minACAlt OrElse w2Alt < minACAlt Then
                                            rs &= "maintain present altitude until cleared for approach to avoid a lower stop altitude; "
                                            rst &= "stop at present altitude and wait until cleared for approach to avoid lower stop altitude; "
                                        ElseIf {AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.NoRestriction}.Contains(hh.AltitudeConstraint) Then
                                            rs &= "Once cleared for approach: descend to cross " & hh.Name & " at " & GenerateAltitudePhonetic(hh.TargetAltitude, TransitionAltitude) & "; then "
                                            rst &= "once cleared for approach stop at " & hh.Name & " at " & GenerateAltitudePhonetic(hh.TargetAltitude, TransitionAltitude) & "; then "
                                        Else
                                            rs &= "Once cleared for approach: descend to cross " & hh.Name & " at " & GenerateAltitudePhonetic(hh.TargetAltitude, TransitionAltitude) & "; then "
                                            rst &= "once cleared for approach stop at " & hh.Name & " at " & GenerateAltitudePhonetic(hh.TargetAltitude, TransitionAltitude) & "; then "
                                        End If
                                        ' STARDescent is set and ClearedForApproachNumXing
                                        ' recorded before the crossing handler appends its own
                                        ' text.
                                        gATCFlt.State.State = FlightState.STARDescent
                                        gATCFlt.State.LongHandledTriggers.Add("ClearedForApproachNumXing")
                                        ProcessSTARCrossingDescent(rs, rst, True)
                                    End If
                                End If
                                ' The allow-descent text with True as its first argument is added
                                ' unless rs holds the trim character or the briefing marker.
                                If Not rs.Contains(gFPTrimChar) Then
                                    If Not rs.ToLower.Contains(WTJP_BRIEFING) Then
                                        rs &= GetAllowDescentText(True, gATCFlightPlan.DestinationAirport, True)
                                        rst &= GetAllowDescentText(True, gATCFlightPlan.DestinationAirport, False)
                                    End If
                                End If
                            End If
                        End If
                        ' Only the short-lived entry is dropped. The long-lived
                        ' ClearedForApproachTODReminder stays, so the opening guard still blocks
                        ' this block on later requests.
                        Dim reminderRemoved As Boolean = gATCFlt.State.HandledTriggers.Remove("ClearedForApproachTODReminder")
                    End If
                End If
            End If
        End If

    End Sub


End Class
