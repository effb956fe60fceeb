' Builds the controller's spoken message and the pilot's expected reply in the two ByRef strings
' when the active approach waypoint changes. The handler first decides whether to advance the
' flight to the next approach waypoint. It then branches on the approach type and flight state. An
' instrument approach under vectors gets initial-fix vectoring, an approach expectation and a
' tower handoff, or track and altitude corrections. A visual approach gets heading, altitude,
' join, handoff and landing clearances. Both branches share state held in gATCFlt, gATC and gAcft,
' and several paths return early without reaching the common tail that adds landing instructions
' and raises the waypoint-changed notification.
Imports System.Math
Imports P2A2021.ATCCommand

Partial Public Class Controller

    ''' <summary>
    ''' Mostly appends to sMesg and sResponse, so callers can pass in text already built, though
    ''' some paths replace sResponse outright. The whole body is skipped once the handoff trigger is
    ''' in LongHandledTriggers, and then both strings stay as they were.
    ''' </summary>
    Private Sub ActiveWaypointChanged(ByRef sMesg As String, ByRef sResponse As String)

        If Not gATCFlt.State.LongHandledTriggers.Contains(ATCFlightStatus.kHandoffTrigger) Then
            Trace.WriteLine("ActiveWaypointChanged: " & gATCFlt.NextWaypoint.Identifier & " reached; Debounce=" & Now.ToLongTimeString)
            ' create some debounce of multiple inits after turn wpt reached
            m_LastAlarmId = 0
            m_LastAlarmIdx = 0

            ' The capture radius is the value gATCFlt gives for the next waypoint's track and the
            ' ground speed, scaled up by ten percent with a floor of 0.3, plus the absolute
            ' cross-track distance from the inbound leg. For example, a value of 0.2 gives 0.22,
            ' which is raised to 0.3, and being 0.5 NM off course makes the radius 0.8.
            Dim adistance As Double = (Max(gATCFlt(gATCFlt.NextWaypoint.Track, gAcft.GSKts) * 1.1, 0.3))
            adistance += Abs(Geo.GetDistanceOffCourseNM(gATCFlt.NextWaypoint.PreviousWaypoint.Position, gATCFlt.NextWaypoint.Position, gAcft.Position))
            ' Any one of three tests advances the waypoint: being inside the radius, being already
            ' beyond the end of the previous-to-next segment, or the waypoint being flagged as
            ' passed.
            If gATCFlt.NextWaypoint.Position(gAcft.Position) <= adistance OrElse
                PositionIsPastSegment(gAcft.Position, gATCFlt.NextWaypoint.PreviousWaypoint, gATCFlt.NextWaypoint) OrElse
                gATCFlt.NextWaypoint.Passed Then

                ' After this call NextWaypoint refers to the advanced waypoint, so every heading,
                ' altitude and identifier check below works on the new leg.
                gATCFlt.SetNextApproachWaypoint()
            End If
            If gATCFlightPlan IsNot Nothing AndAlso
                gATCFlightPlan.DestinationAirport IsNot Nothing Then
                ' cmdAirport keeps its earlier value when there is no flight plan or destination;
                ' it feeds the bearing and distance phrase at the initial fix.
                cmdAirport = gATCFlightPlan.DestinationAirport
            End If
            ' check on next wpt needing a course correction
            gATCFlt.State.IsOffApproachCourse = False
            ' Instrument branch: only non-visual approaches while the flight is still a vectored
            ' arrival; visual straight-in approaches and VectoredVisualApproach go to the ElseIf
            ' instead.
            If gATC.AssignedApproach.Type <> ApproachType.VisualStraightIn AndAlso
                gATCFlt.State.State = FlightState.IFRVectoredArrival Then
                ' we are vectored and need to fly track.
                If gATCFlt.NextWaypoint Is gATC.AssignedApproach.ActiveWaypoints.Last Then
                    ' Returning here when the next waypoint is the last active approach waypoint
                    ' skips the shared tail, so no landing instructions are appended,
                    ' gOnActiveATCWaypointChanged is not raised and the handled off-course trigger
                    ' is left in place.
                    Return
                End If
                ' Recording InitialFixTrigger in LongHandledTriggers makes the initial-fix block
                ' run only once; the trigger is added before any phrase is built.
                If Not gATCFlt.State.LongHandledTriggers.Contains("InitialFixTrigger") Then
                    If gATCFlt.NextWaypoint.Identifier = kDrawString OrElse gATCFlt.NextWaypoint.Identifier = gATC.AssignedApproach.InitialFixWpt.Identifier Then
                        ' initial fixes have targetaltitide set to initial altitude restriction (if any)
                        ' the last approach waypoint has the target alt for the runway threshold
                        ' we need to give the descend reg way down here for vectored arrivals and converging (compound) approaches
                        m_LastVectorTime = Now
                        gATCFlt.State.LongHandledTriggers.Add("InitialFixTrigger")
                        ' Descent is issued only when the waypoint after the initial fix is lower
                        ' than the current assignment; a higher or equal target leaves
                        ' NewAssignedAltitude untouched. Above TransitionAltitude the value is
                        ' converted with the False flag, unlike the True flag used in the track
                        ' correction below.
                        If gATCFlt.NextWaypoint.SubsequentWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                            gATC.NewAssignedAltitude = gATCFlt.NextWaypoint.SubsequentWaypoint.TargetAltitude
                            If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, False))
                        End If
                        ' Prefers the course of the inbound leg from the previous waypoint. If
                        ' there is no previous waypoint, or it sits at the same position, the
                        ' bearing from the aircraft is used, so the heading never comes from a
                        ' zero-length leg. Either bearing is magnetic using the waypoint's
                        ' variation, wind-corrected, then rounded to 5 degrees.
                        If gATCFlt.NextWaypoint.PreviousWaypoint IsNot Nothing AndAlso Not (gATCFlt.NextWaypoint.Position.Matches(gATCFlt.NextWaypoint.PreviousWaypoint.Position)) Then
                            gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position,
                                                                          gATCFlt.NextWaypoint.MagVar))))
                        Else
                            gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position,
                                                                          gATCFlt.NextWaypoint.MagVar))))
                        End If
                        ' The heading is committed directly rather than through
                        ' CheckAssignedHeading, and it is spoken below as a generic left/right
                        ' turn.
                        gATC.AssignedHeading = gATC.NewAssignedHeading
                        LastNewAssignedHeading = gATC.NewAssignedHeading
                        LastCommandedHeading = gATC.NewAssignedHeading
                        gATCFlt.State.TimeReportedOffCourse = Now
                        sMesg &= gAcft.GetBearingAndDistanceToAirport(cmdAirport)
                        sMesg &= " Turn left/right heading " & GenerateHeadingPhonetic(gATC.NewAssignedHeading)
                        ' Assigning rather than appending discards any earlier reply text at the
                        ' initial fix.
                        sResponse = kOffCoursePilotResponseToVector & GenerateHeadingPhonetic(gATC.NewAssignedHeading)
                        ' Runs after the heading phrase so the altitude instruction follows it in
                        ' both strings.
                        CheckAssignedAltitude(sMesg, sResponse, False, True, False)
                        ' Setting ClearedForApproach also stops later calls from repeating the
                        ' expect phrase through the block further down.
                        If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                            sMesg &= kExpectOn & gATC.AssignedApproach.TypeName & "  approach runway " & gATC.AssignedApproach.Runway.SpokenName
                            If String.IsNullOrEmpty(sResponse) Then
                                sResponse = kkRogerFor & gATC.AssignedApproach.TypeName & " approach runway " & gATC.AssignedApproach.Runway.SpokenName
                            Else
                                sResponse &= ", expect " & gATC.AssignedApproach.TypeName & " approach runway " & gATC.AssignedApproach.Runway.SpokenName
                            End If
                            gATCFlt.State.State = FlightState.ClearedForApproach
                        End If

                        ' When the controller is already the tower, the pilot is told once to stay
                        ' on frequency, guarded by kControllerTowerHandoffTrigger. Otherwise a
                        ' tower controller is assigned for the approach airport, and the frequency
                        ' change is spoken and applied only if that assignment succeeds.
                        If ControllerIsTower() AndAlso Not gATCFlt.State.LongHandledTriggers.Contains(kControllerTowerHandoffTrigger) Then
                            'we are already tower piloted and have been told to change freq
                            sMesg &= ", continue on this frequency"

                            sResponse &= ", staying on this frequency"

                            gATCFlt.State.LongHandledTriggers.Add(kControllerTowerHandoffTrigger)
                        ElseIf gATC.AssignTowerController(gATC.AssignedApproach.Airport) Then
                            With gATC.AssignedATCController
                                sMesg &= kChangeToMsg & .TypeName & kComma & .SpokenFreq & GetClosingPhrase()
                                sResponse &= ", changing to " & .SpokenFreq
                                ChangeCommFreq(kTower, gATC.AssignedFreq.ToString)
                            End With
                        End If
                        ' Clearing both off-course markers lets the off-course check fire again on
                        ' the new leg. The return then skips the landing instructions and the
                        ' waypoint-changed notification in the tail.
                        gATCFlt.State.HandledTriggers.Remove(ATCFlightStatus.kOffCourseTrigger)
                        gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.OffApproachCourse)

                        Return
                    End If
                End If
                ' if it isn't initial fix and we are being vectored, we need to use the standard check approach
                If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                    ' IFRVectoredArrival or init fix issued before here and/or met above requirement
                    If gATCFlt.NextWaypoint.PreviousWaypoint.Identifier = kDrawString OrElse
                        gATCFlt.NextWaypoint.PreviousWaypoint.Identifier = gATC.AssignedApproach.InitialFixWpt.Identifier Then
                        ' do not issue approach clearance, must be verified by above controller logic
                        ' but allow the ATCflightstate to change as we are on final approach fix
                        If String.IsNullOrEmpty(sResponse) Then
                            ' Ensures a reply exists before the expect phrase and handoff text are
                            ' appended to it.
                            sResponse = kRogerMsg
                        End If
                        If gATCFlt.State.State <> FlightState.ClearedForApproach Then
                            sMesg &= kExpectOn & gATC.AssignedApproach.TypeName & "  approach runway " & gATC.AssignedApproach.Runway.SpokenName
                            If String.IsNullOrEmpty(sResponse) Then
                                sResponse = kkRogerFor & gATC.AssignedApproach.TypeName & " approach runway " & gATC.AssignedApproach.Runway.SpokenName
                            Else
                                sResponse &= ", expect " & gATC.AssignedApproach.TypeName & " approach runway " & gATC.AssignedApproach.Runway.SpokenName
                            End If
                            gATCFlt.State.State = FlightState.ClearedForApproach
                        End If

                        ' Same once-only stay-or-handoff logic as at the initial fix.
                        If ControllerIsTower() AndAlso Not gATCFlt.State.LongHandledTriggers.Contains(kControllerTowerHandoffTrigger) Then
                            sMesg &= ", continue on this frequency"

                            sResponse &= ", staying on this frequency"

                            gATCFlt.State.LongHandledTriggers.Add(kControllerTowerHandoffTrigger)
                        ElseIf gATC.AssignTowerController(gATC.AssignedApproach.Airport) Then
                            With gATC.AssignedATCController
                                sMesg &= kChangeToMsg & .TypeName & kComma & .SpokenFreq & GetClosingPhrase()
                                sResponse &= ", changing to " & .SpokenFreq
                                ChangeCommFreq(kTower, gATC.AssignedFreq.ToString)
                            End With
                        End If
                        ' As at the initial fix, the off-course markers are cleared and the shared
                        ' tail is skipped.
                        gATCFlt.State.HandledTriggers.Remove(ATCFlightStatus.kOffCourseTrigger)
                        gATCFlt.State.ActiveTriggers.Remove(FlightTrigger.OffApproachCourse)

                        Return
                    End If
                End If
                ' Past the initial fix, descent goes to the next waypoint's target altitude when
                ' it is lower, converted to a flight level above TransitionAltitude with the True
                ' flag. For example, assigned 6000 and target 4000 gives 4000.
                If gATCFlt.NextWaypoint.TargetAltitude < gATC.AssignedAltitude Then
                    gATC.NewAssignedAltitude = Min(gATC.AssignedAltitude, gATCFlt.NextWaypoint.TargetAltitude)
                    If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
                End If

                If gATCFlt.NextWaypoint.PreviousWaypoint IsNot Nothing AndAlso Not (gATCFlt.NextWaypoint.Position.Matches(gATCFlt.NextWaypoint.PreviousWaypoint.Position)) Then
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position,
                                                  gATCFlt.NextWaypoint.MagVar))))
                Else
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position,
                                                  gATCFlt.NextWaypoint.MagVar))))
                End If
                ' A vector is issued only when the recomputed track heading differs from the
                ' current assignment, so staying on track produces no heading call.
                If gATC.NewAssignedHeading <> gATC.AssignedHeading Then
                    ' then we are off track and need to fix it
                    m_LastVectorTime = Now
                    LastNewAssignedHeading = gATC.NewAssignedHeading
                    LastCommandedHeading = gATC.NewAssignedHeading
                    gATCFlt.State.TimeReportedOffCourse = Now
                    ' The turn is spoken as the shortest way round to the new heading.
                    CheckAssignedHeading(sMesg, sResponse, False, True, False, TurnDirection.ShortestTurn)
                End If
                CheckAssignedAltitude(sMesg, sResponse, False, True, False)
                ' Landing instructions are skipped when the message already holds a landing
                ' clearance or a taxi phrase; only the taxi test ignores case.
                If Not (sMesg.Contains("cleared to land") OrElse sMesg.ToLower.Contains("taxi")) Then
                    sMesg &= GetLandingInstructions(False, Me.Airport, True)
                    sResponse &= GetLandingInstructions(False, Me.Airport, False)
                End If
            ElseIf gATCFlt.State.State = FlightState.VectoredVisualApproach OrElse
                (gATCFlt.State.State = FlightState.IFRVectoredArrival AndAlso gATC.AssignedApproach.Type = ApproachType.VisualStraightIn) Then
                ' Visual branch: VectoredVisualApproach, or a vectored arrival assigned a
                ' straight-in visual approach.
                IsNewWaypoint = True
                ' Uses the same leg-course-or-direct rule as the instrument branch, but here
                ' CheckAssignedHeading is always called, not only when the heading changes.
                If gATCFlt.NextWaypoint.PreviousWaypoint IsNot Nothing AndAlso Not (gATCFlt.NextWaypoint.Position.Matches(gATCFlt.NextWaypoint.PreviousWaypoint.Position)) Then
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position,
                                                                  gATCFlt.NextWaypoint.MagVar))))
                Else
                    gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position,
                                                                  gATCFlt.NextWaypoint.MagVar))))
                End If
                ' we are already vectored and need to fly track.
                LastNewAssignedHeading = gATC.NewAssignedHeading
                LastCommandedHeading = gATC.NewAssignedHeading
                CheckAssignedHeading(sMesg, sResponse, False, True, False, TurnDirection.ShortestTurn)

                If gATCFlt.NextWaypoint.Identifier <> gATC.AssignedApproach.ActiveWaypoints.Last.Identifier Then
                    ' blnSuppressVICALT is raised only around this one CheckAssignedAltitude call.
                    ' The altitude never exceeds the current assignment and never drops below the
                    ' larger of target and minimum safe altitude; for example, assigned 5000,
                    ' target 2000 and safe 3000 gives 3000.
                    blnSuppressVICALT = True
                    gATC.NewAssignedAltitude = Min(gATC.AssignedAltitude, Max(gATCFlt.NextWaypoint.TargetAltitude, gATCFlt.NextWaypoint.MinSafeAltitude))
                    If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, False))
                    CheckAssignedAltitude(sMesg, sResponse, False, True, False)
                    blnSuppressVICALT = False
                ElseIf Not gATCFlt.State.LongHandledTriggers.Contains(ATCFlightStatus.kVisualApproachrequested) Then
                    ' At the last waypoint the visual clearance with distance to touchdown is
                    ' given, unless a visual approach was already requested.
                    sMesg &= ", " & SpokenDistance(gAcft(gATC.AssignedRunway.Position)) &
                        " to touchdown, cleared for visual approach"
                End If
                ' A kDrawString next waypoint means joining final. A tower handoff here replaces
                ' sResponse with only the frequency readback.
                If gATCFlt.NextWaypoint.Identifier = kDrawString Then
                    sMesg &= ", join final approach course runway " & gATC.AssignedApproach.Runway.SpokenName
                    If String.IsNullOrEmpty(sResponse) Then
                        sResponse = kRogerFor & "the joining the approach course runway " & gATC.AssignedApproach.Runway.SpokenName
                    Else
                        sResponse &= ", joining the approach course runway " & gATC.AssignedApproach.Runway.SpokenName
                    End If
                    ' check for controller and assign tower freq
                    If gATC.AssignedATCController Is Nothing OrElse Not ControllerIsTower() Then
                        If gATC.AssignTowerController(gATC.AssignedApproach.Airport) Then
                            With gATC.AssignedATCController
                                sMesg &= kChangeToMsg & .TypeName & kComma & .SpokenFreq & GetClosingPhrase()
                                sResponse = "Changing to " & .SpokenFreq
                                ChangeCommFreq(kTower, gATC.AssignedFreq)
                            End With
                        End If
                    End If
                ElseIf gATCFlt.NextWaypoint.PreviousWaypoint.Identifier = kCancel OrElse
                    gATCFlt.NextWaypoint.PreviousWaypoint.Equals(gATC.AssignedApproach.InitialFixWpt) Then
                    ' When leaving kCancel or the initial fix and not yet on tower, the flight is
                    ' handed off if a tower can be assigned. If no tower can be assigned, the
                    ' visual clearance is given with distance, and the reply is set to the call
                    ' sign only when it is still empty.
                    If Not ControllerIsTower() Then
                        If gATC.AssignTowerController(gATC.AssignedApproach.Airport) Then
                            With gATC.AssignedATCController
                                sMesg &= kChangeToMsg & .TypeName & kComma & .SpokenFreq & GetClosingPhrase()
                                sResponse = "Changing to " & .SpokenFreq
                                ChangeCommFreq(kTower, gATC.AssignedFreq)
                            End With
                        Else
                            sMesg &= ", " & SpokenDistance(gAcft(gATC.AssignedRunway.Position)) &
                                " out, cleared for visual approach"
                            If String.IsNullOrEmpty(sResponse) Then sResponse = kkCallSign & " is"
                        End If
                    End If
                End If

                ' Tests the previous waypoint, so the landing clearance comes one waypoint after
                ' the kDrawString join, and only from a tower controller.
                If gATCFlt.NextWaypoint.PreviousWaypoint.Identifier = kDrawString Then
                    If ControllerIsTower() Then
                        sMesg &= ", " & SpokenDistance(gAcft(gATC.AssignedRunway.Position)) &
                            " from touchdown, cleared to land"
                        If String.IsNullOrEmpty(sResponse) Then
                            sResponse = kRogerMsg
                        End If
                        sResponse &= ", cleared to land"
                    End If
                End If
            End If

            ' Shared tail for the paths that did not return; it applies the same
            ' landing-instruction filter as above.
            If Not sMesg.Contains("cleared to land") AndAlso Not sMesg.ToLower.Contains("taxi") Then
                sMesg &= GetLandingInstructions(False, Me.Airport, True)
                sResponse &= GetLandingInstructions(False, Me.Airport, False)
            End If
            ' The notification receives the possibly advanced waypoint. Afterwards the handled
            ' off-course trigger is removed so a deviation on the new leg can be reported again,
            ' while ActiveTriggers is not touched here.
            gOnActiveATCWaypointChanged(gATCFlt.NextWaypoint)
            gATCFlt.State.HandledTriggers.Remove(ATCFlightStatus.kOffCourseTrigger)
        End If
    End Sub

End Class
