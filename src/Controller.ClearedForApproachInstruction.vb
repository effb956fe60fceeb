' Builds the spoken controller reply for a clearance to fly the assigned approach, and the
' matching trigger text, appending to both ByRef strings in step. The first routine reads the
' assigned approach, the ATC flight plan and the GPS route, and may announce the approach
' activation and move the shared flight state to ClearedForApproach. It then derives an intercept
' heading or waypoint routing from where the approach start waypoint lies relative to the final
' approach course, and finally arranges a frequency hand-over. The second routine instead
' dispatches on approach type to the SetUp helpers, advances the next waypoint and may add an
' approach-controller hand-over. Both record their own name in LongHandledTriggers first.
Imports P2A2021.FPWptOwnerType
Imports P2A2021.FlightState
Imports P2A2021.modP2ADataGlobal
Imports P2A2021.modP2AGlobals
Imports P2A2021.modGlobalSpeech

Partial Public Class Controller


    ''' <summary>
    ''' Function to activate (respond toll Clear for the ILS/NAVAID Approach
    ''' or to check if we are still going for the Approach and if reporting Cleared for the Approach is really required.
    ''' </summary>
    ''' <param name="cAnswer">Controller generated response, which is completed with the correct answer used.</param>
    ''' <param name="cTriggerStr">Recognized trigger string.</param>
    Private Sub ClearedForApproachInstruction(ByRef cAnswer As String, ByRef cTriggerStr As String)

        Const cMethName As String = "ClearedForApproachInstruction"

        ' The method name goes into LongHandledTriggers on every call, even when no approach is
        ' assigned and nothing is added to the reply.
        GATCFlt.State.LongHandledTriggers.Add(cMethName)

        Trace.WriteLine(cMethName & " activated at: " & Now.ToLongTimeString)

        ' A caller may pass an empty trigger, so it starts from the resource ClearedForApproach
        ' text and later appends have a base phrase.
        If String.IsNullOrEmpty(cTriggerStr) Then
            cTriggerStr = My.Resources.gInstr2.ClearedForApproach
        End If

        ' Without an assigned approach the routine adds nothing to either string beyond the
        ' trigger default.
        If gATC.AssignedApproach IsNot Nothing Then

#Region "Clear for Approach"
            'Still proceeding to Clearance for APPR Transition?
            If GATCFlt.State.State <> FlightState.ClearedForApproach Then

                cAnswer = cAnswer & gAcft.GetBearingAndDistanceToAirport(gATC.AssignedApproach.Airport)

                cAnswer = cAnswer & "[activating your " & gATC.AssignedApproach.TypeName & _
                    " approach to RW " & gATC.AssignedApproach.Runway.SpokenName & _
                    " at " & gATC.AssignedApproach.Airport.SpokenName
                ' The trigger string mirrors the answer but leaves out the bearing, the distance
                ' and the airport name.
                cTriggerStr = cTriggerStr & _
                    "[activating your " & gATC.AssignedApproach.TypeName & _
                    " approach to RW " & gATC.AssignedApproach.Runway.SpokenName

                'Use of Transition Name if used.
                If Not gATC.AssignedApproach.ApproachTransition Is Nothing Then
                    cAnswer = cAnswer & " via the transition " & gATC.AssignedApproach.ApproachTransitionName & _
                        " to "
                    cTriggerStr = cTriggerStr & " via the transition " & gATC.AssignedApproach.ApproachTransitionName & _
                        " to "
                End If

                ' The first active approach waypoint is named only when it is not already in the
                ' GPS route, compared with FPWpt.Equals rather than by identifier. ActiveWaypoints
                ' must hold at least one entry here.
                If gGPSFlightPlan.Route.Any(Function(c As FPWpt) _
                                                c.Equals(gATC.AssignedApproach.ActiveWaypoints(0))) = False Then
                    cAnswer = cAnswer & " to '" & gATC.AssignedApproach.ActiveWaypoints.First.Identifier
                    cTriggerStr = cTriggerStr & " to '" & gATC.AssignedApproach.ActiveWaypoints.First.Identifier
                End If

                ' The vector start waypoint goes into the answer only, so the trigger text does
                ' not change for it.
                If Not gATCFlightPlan.VectorStartWpt Is Nothing Then
                    cAnswer = cAnswer & " waypoint " & gATCFlightPlan.VectorStartWpt.Name
                End If

                GATCFlt.State.State = FlightState.ClearedForApproach

            End If
#End Region

#Region "Contact Tower"
            Dim aTrack As Integer
            Dim aHdg As Integer
            Dim aMATCCHdgExtDeg As Integer
            Dim aTrueWpt As FPWpt = Nothing
            Dim aStarHdg As Integer
            Dim TowerATCFTM As String
            Dim TowerFreq As Single

            ' Heading guidance is derived here only when the start waypoint is owned by the
            ' approach and either there is no transition or the waypoint is not the first active
            ' approach waypoint. A manually terminated STAR start is handled in the ElseIf further
            ' down, and any other case gets no routing text.
            If gATCFlightPlan.ApprStartWpt.OwnerType = APPR AndAlso
                (gATC.AssignedApproach.ApproachTransition Is Nothing OrElse
                 gATCFlightPlan.ApprStartWpt.Identifier <> gATC.AssignedApproach.ActiveWaypoints.First.Identifier) Then

                ' A manual termination on the start waypoint or on its predecessor leads to an
                ' explicit heading or waypoint routing. PreviousWaypoint must be set for this
                ' test.
                If gATCFlightPlan.ApprStartWpt.ManualTermination OrElse
                    gATCFlightPlan.ApprStartWpt.PreviousWaypoint.ManualTermination Then

                    If gATC.AssignedApproach.ApproachTransition Is Nothing Then

                        ' Without a transition, the base heading is the outbound track from the
                        ' start waypoint to its successor. A stored track of 0 is treated as
                        ' missing and recomputed as the magnetic course between the two positions,
                        ' using the destination airport's magnetic variation.
                        aTrack = gATCFlightPlan.ApprStartWpt.SubsequentWaypoint.Track
                        If aTrack = 0 Then
                            aTrack = Geo.GetMagneticCourseDegrees(gATCFlightPlan.ApprStartWpt.Position,
                                                                  gATCFlightPlan.ApprStartWpt.SubsequentWaypoint.Position,
                                                                  gATCFlightPlan.DestinationAirport.MagVar)
                        End If
                        aHdg = RoundedHeading5Deg(aTrack)
                        ' aTrack now holds the inbound track at the start waypoint and is used
                        ' only for the turn check below. When TrackDistance is zero, the
                        ' predecessor's track is taken instead.
                        aTrack = gATCFlightPlan.ApprStartWpt.Track
                        'if only manually terminated Transition included
                        If gATCFlightPlan.ApprStartWpt.TrackDistance = 0 Then
                            aTrack = gATCFlightPlan.ApprStartWpt.PreviousWaypoint.Track
                        End If

                        ' When the inbound track and the runway heading differ by more than 90
                        ' degrees, the heading is offset by 30 degrees, with the side taken from
                        ' the sign of the cross-track distance to the first final approach leg.
                        ' For example, aHdg 010 with a positive distance gives (10 + 330) Mod 360
                        ' = 340, otherwise (10 + 30) Mod 360 = 040. Adding 330 instead of
                        ' subtracting 30 keeps the result within 0-359.
                        If Math.Abs(Geo.TurnToBearingDegrees(aTrack, gATC.AssignedRunway.Heading)) > 90 Then
                            If Geo.GetDistanceOffCourseNM(gATC.AssignedApproach.FinalApproachRoute(0).Position,
                                                          gATC.AssignedApproach.FinalApproachRoute(1).Position,
                                                          gATCFlightPlan.ApprStartWpt.Position) > 0 Then
                                'ApprWpt is Left of Appr Leg
                                aHdg = (aHdg + 330) Mod 360
                            Else
                                aHdg = (aHdg + 30) Mod 360
                            End If
                        End If

                        cAnswer = cAnswer & _
                            " waypoint " & gATCFlightPlan.ApprStartWpt.Name & _
                            " heading " & GenerateHeadingPhonetic(aHdg) & " until established on the approach"

                        cTriggerStr = cTriggerStr & _
                            " waypoint " & gATCFlightPlan.ApprStartWpt.Name & _
                            " heading " & GenerateHeadingPhonetic(aHdg)

                    Else

                        'Adjust MATCHdgExtDeg for ManualFlag
                        aMATCCHdgExtDeg = RoundedHeading5Deg(gATC.AssignedApproach.ActiveWaypoints(1).Track)

                        If gATCFlightPlan.ApprStartWpt.ManualTermination Then
                            aMATCCHdgExtDeg = RoundedHeading5Deg(gATC.AssignedApproach.FinalApproachRoute(1).Track)
                        End If

                        'Use of TrueWptRef
                        aTrueWpt = gATCFlightPlan.ApprStartWpt
                        'if Manual flag is set - use ManualWaypoint
                        If Not aTrueWpt.ManualTermination Then
                            'Check whether it is the previous one that has the manual flag
                            If aTrueWpt.PreviousWaypoint.ManualTermination Then
                                ' The code falls back to the predecessor only when the start
                                ' waypoint lacks the manual flag and the predecessor has it.
                                ' aTrueWpt thus ends as the flagged waypoint used for the side and
                                ' turn tests below.
                                aTrueWpt = aTrueWpt.PreviousWaypoint
                            End If
                        End If

                        ' Here the 30-degree offset is a plain subtraction or addition. A positive
                        ' cross-track distance lowers the heading, so 090 becomes 060; otherwise
                        ' it rises to 120.
                        If Geo.GetDistanceOffCourseNM(gATC.AssignedApproach.FinalApproachRoute(0).Position,
                                                      gATC.AssignedApproach.FinalApproachRoute(1).Position,
                                                      aTrueWpt.Position) > 0 Then
                            'ApprWpt is Left of Approach course. Subtract 30°
                            aMATCCHdgExtDeg = aMATCCHdgExtDeg - 30
                        Else
                            'Add 30°
                            aMATCCHdgExtDeg = aMATCCHdgExtDeg + 30
                        End If

                        ' A turn of more than 120 degrees from aTrueWpt's track onto the second
                        ' active waypoint's track, or else onto the second final approach point's
                        ' track, issues the offset heading, and both heading branches produce the
                        ' same text. Smaller turns are routed via aTrueWpt and its successor
                        ' instead.
                        If (Math.Abs(Geo.GetTurnToCourseDegrees(aTrueWpt.Track, gATC.AssignedApproach.ActiveWaypoints(1).Track)) = 180) OrElse
                            (Math.Abs(Geo.GetTurnToCourseDegrees(aTrueWpt.Track, gATC.AssignedApproach.ActiveWaypoints(1).Track)) > 120) Then
                            'Via Init Fix
                            cAnswer = cAnswer & _
                                " heading " & GenerateHeadingPhonetic(aMATCCHdgExtDeg) & _
                                " until established on the approach"

                            cTriggerStr = cTriggerStr & _
                                " heading " & GenerateHeadingPhonetic(aMATCCHdgExtDeg)

                        ElseIf Math.Abs(Geo.GetTurnToCourseDegrees(aTrueWpt.Track, gATC.AssignedApproach.FinalApproachRoute(1).Track)) > 120 Then
                            'Via MATC Hdg extending course
                            cAnswer = cAnswer & _
                                " heading " & GenerateHeadingPhonetic(aMATCCHdgExtDeg) & _
                                " until established on the approach"

                            cTriggerStr = cTriggerStr & _
                                " heading " & GenerateHeadingPhonetic(aMATCCHdgExtDeg)

                        Else
                            'Via FinalApprossRoute(1)
                            cAnswer = cAnswer & _
                                " waypoint " & aTrueWpt.Name & _
                                " reaching which waypoint " & aTrueWpt.SubsequentWaypoint.Name & _
                                " until established on the approach"

                            cTriggerStr = cTriggerStr & _
                                " waypoint " & aTrueWpt.Name & _
                                " reaching which waypoint " & aTrueWpt.SubsequentWaypoint.Name

                        End If

                    End If

                ElseIf gATC.AssignedApproach.ActiveWaypoints.Any(Function(w As FPWpt) _
                                                                     w.Identifier = gATCFlightPlan.ApprStartWpt.Identifier) Then

                    ' When no manual termination applies but the start waypoint's identifier is
                    ' among the active approach waypoints, only an altitude restriction is given.
                    ' It uses the first final approach point's target altitude, spoken relative to
                    ' TransitionAltitude.
                    cAnswer = cAnswer & ", descend and maintain " & _
                        GenerateAltitudePhonetic(gATC.AssignedApproach.FinalApproachRoute.First.TargetAltitude, TransitionAltitude) & _
                        " until established on the final approach course"
                    cTriggerStr = cTriggerStr & ", descend and maintain " & _
                        GenerateAltitudePhonetic(gATC.AssignedApproach.FinalApproachRoute.First.TargetAltitude, TransitionAltitude) & _
                        " until established"

                End If 'ApprStart=APPR

            ElseIf gATCFlightPlan.ApprStartWpt.OwnerType = FPWptOwnerType.STAR AndAlso
                gATCFlightPlan.ApprStartWpt.ManualTermination Then

                'Manually terminated STAR waypoint
                If gATC.AssignedApproach.ApproachTransition Is Nothing Then

                    ' For a manually terminated STAR waypoint without a transition, the heading
                    ' defaults to the first active approach waypoint's track, passed through
                    ' RoundedHeading5Deg.
                    aStarHdg = RoundedHeading5Deg(gATC.AssignedApproach.ActiveWaypoints(0).Track)

                    ' When the value the approach returns for the start waypoint's position
                    ' exceeds 70 in magnitude, the heading is rebased on the second final approach
                    ' point's track. It is then offset by 30 degrees using the same +330 / +30 Mod
                    ' 360 rule as above.
                    If Math.Abs(gATC.AssignedApproach(gATCFlightPlan.ApprStartWpt.Position)) > 70 Then
                        aStarHdg = RoundedHeading5Deg(gATC.AssignedApproach.FinalApproachRoute(1).Track)
                        If Geo.GetDistanceOffCourseNM(gATC.AssignedApproach.FinalApproachRoute(0).Position,
                                                      gATC.AssignedApproach.FinalApproachRoute(1).Position,
                                                      gATCFlightPlan.ApprStartWpt.Position) > 0 Then
                            aStarHdg = (aStarHdg + 330) Mod 360
                        Else
                            aStarHdg = (aStarHdg + 30) Mod 360
                        End If
                    End If

                    ' A STAR with fewer than two active waypoints is initialised through
                    ' Init(True) before the reply is finished.
                    If gATC.AssignedSTAR.ActiveWaypoints.Count < 2 Then
                        gATC.AssignedSTAR.Init(True)
                    End If

                    ' The spoken answer names the intercept point, which is the first final
                    ' approach waypoint, while the trigger text ends with "until established on
                    ' the approach" instead.
                    cAnswer = cAnswer & _
                        " waypoint " & gATCFlightPlan.ApprStartWpt.Name & _
                        " heading " & GenerateHeadingPhonetic(aStarHdg) & _
                        " to intercept the final approach course at " & gATC.AssignedApproach.FinalApproachRoute.First.Name

                    cTriggerStr = cTriggerStr & _
                        " waypoint " & gATCFlightPlan.ApprStartWpt.Name & _
                        " heading " & GenerateHeadingPhonetic(aStarHdg) & _
                        " until established on the approach"

                Else

                    ' With a transition, the STAR exit is routed via the start waypoint and its
                    ' successor rather than by heading, so SubsequentWaypoint must be set.
                    cAnswer = cAnswer & _
                        " waypoint " & gATCFlightPlan.ApprStartWpt.Name & _
                        " reaching which waypoint " & gATCFlightPlan.ApprStartWpt.SubsequentWaypoint.Name & _
                        " until established on the approach"

                    cTriggerStr = cTriggerStr & _
                        " waypoint " & gATCFlightPlan.ApprStartWpt.Name & _
                        " reaching which waypoint " & gATCFlightPlan.ApprStartWpt.SubsequentWaypoint.Name

                End If

            End If

            ' The hand-over here happens when there is no transition or the aircraft's next
            ' waypoint is already the initial fix. Otherwise only a Departure controller passes
            ' the aircraft on, to approach.
            If gATC.AssignedApproach.ApproachTransition Is Nothing OrElse _
                gATC.AssignedApproach.InitialFixWpt.Equals(gATCFlt.NextWaypoint) Then

                'Process the contact transfers only if the corresponding frequencies
                ' are not already used
                If Not (ATC.Type = ATCControllerType.Tower) Then
                    ' AssignTowerController decides whether any contact phrase is added. On
                    ' success, AssignedATCController is read for the new controller's name and
                    ' frequency.
                    If gATC.AssignTowerController(gATC.AssignedApproach.Airport) Then
                        With gATC.AssignedATCController
                            ' UntilPassingFinalApproachFixPhrase is appended to the spoken answer
                            ' only, so the trigger text stays shorter.
                            cAnswer = cAnswer & ", contact " & .TypeName & _
                                " on " & .SpokenFreq & UntilPassingFinalApproachFixPhrase()
                            cTriggerStr = cTriggerStr & ", contact " & gATC.AssignedATCController.TypeName & _
                                " on " & .SpokenFreq

                            ' The frequency from AssignedFreq is converted to text and passed with
                            ' the " 8" code to DispatchCallToDisplayGModel.
                            TowerATCFTM = " 8"
                            TowerFreq = gATC.AssignedFreq
                            DispatchCallToDisplayGModel(TowerATCFTM, TowerFreq.ToString)
                        End With
                    End If
                ElseIf ATC.Type = ATCControllerType.Approach AndAlso
                    Not GATCFlt.State.LongHandledTriggers.Contains(CommandFinalApproachName) Then
                    cAnswer = cAnswer &
                        "; report passing the final approach fix or overhead beacon when switching to the Tower freq"
                    cTriggerStr = cTriggerStr &
                        ", report passing the final approach fix or overhead beacon when switching to the Tower freq"
                    ' Adding CommandFinalApproachName to LongHandledTriggers stops this report
                    ' request from being appended again on a later call, since the condition above
                    ' checks for it.
                    GATCFlt.State.LongHandledTriggers.Add(CommandFinalApproachName)
                End If

            ElseIf ATC.Type = ATCControllerType.Departure Then
                'AssignApproachController will schedule a fm hand-over trigger.
                If gATC.AssignApproachController(gATC.AssignedApproach.Airport) Then
                    ' This gives the same contact phrase and display dispatch as the tower branch,
                    ' but for the approach controller assigned at the approach airport.
                    With gATC.AssignedATCController
                        cAnswer = cAnswer & ", contact " & .TypeName & _
                            " on " & .SpokenFreq & UntilPassingFinalApproachFixPhrase()
                        cTriggerStr = cTriggerStr & ", contact " & gATC.AssignedATCController.TypeName & _
                            " on " & .SpokenFreq

                        TowerATCFTM = " 8"
                        TowerFreq = gATC.AssignedFreq
                        DispatchCallToDisplayGModel(TowerATCFTM, TowerFreq.ToString)
                    End With
                End If
            End If
#End Region

        End If

    End Sub


    ''' <summary>
    ''' This variant leaves the clearance wording to the per-type SetUp helpers instead of computing
    ''' headings itself. SetUpApproachAlreadyDone, set to True, and a final True argument are passed
    ''' to each helper.
    ''' </summary>
    Private Sub ClearedForApproachInstruction_A320v2(ByRef cAnswer As String, ByRef cTriggerStr As String)

        Const cMethName As String = "ClearedForApproachInstruction_A320v2"

        GATCFlt.State.LongHandledTriggers.Add(cMethName)

        Trace.WriteLine(cMethName & " activated at: " & Now.ToLongTimeString)

        Dim DestAirport As Airport = gATCFlightPlan.DestinationAirport
        Dim SetUpApproachAlreadyDone As Boolean = True

        If gATC.AssignedApproach Is Nothing Then
            ' When no approach is assigned yet, the flight plan's active approach plan is adopted
            ' into gATC, so later calls see it as assigned.
            gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
        End If

        If gATC.AssignedApproach Is Nothing Then
            ' If neither source yields an approach, the reply is left to
            ' NoApproachAssignedInstruction and nothing below runs, including the waypoint
            ' advance.
            NoApproachAssignedInstruction(cAnswer, cTriggerStr)
            Exit Sub
        End If

        Dim ApprRunway As Runway = gATC.AssignedApproach.Runway

        If String.IsNullOrEmpty(cTriggerStr) Then
            cTriggerStr = My.Resources.gInstr2.ClearedForApproach
        End If

        ' Approach types not listed here add no clearance text, yet the waypoint advance and the
        ' hand-over below still run.
        Select Case gATC.AssignedApproach.Type

            Case ApproachType.ILS, ApproachType.LocalizerOnly,
                ApproachType.LDA, ApproachType.Localizer_Backcourse
                SetUpILSApproach(cAnswer, cTriggerStr, ApprRunway, SetUpApproachAlreadyDone, True)

            Case ApproachType.VisualStraightIn
                SetUpVisualApproach(cAnswer, cTriggerStr, ApprRunway, SetUpApproachAlreadyDone, True, True)

            Case ApproachType.VOR_DME, ApproachType.VORTAC, ApproachType.VOR
                SetUpVORApproach(cAnswer, cTriggerStr, SetUpApproachAlreadyDone, True)

            Case ApproachType.NDB, ApproachType.NDB_DME
                SetUpNDBApproach(cAnswer, cTriggerStr, SetUpApproachAlreadyDone, True)

            Case ApproachType.IGS, ApproachType.GPS, ApproachType.RNAV
                SetUpGPSApproach(cAnswer, cTriggerStr, ApprRunway, SetUpApproachAlreadyDone, True)

        End Select

        'In any case
        gATCFlt.SetNextWaypoint(gATC.AssignedApproach.ActiveWaypoints(1))

        ' Before this check, the next waypoint is set to the second active approach waypoint
        ' whatever the approach type, which needs at least two entries. AssignApproachController
        ' for the destination airport is called only after both tests show that neither the
        ' current nor the assigned controller is an App_Dep, Approach or Twr_Apr type, because
        ' AndAlso stops at the first failing test.
        If {ATCControllerType.App_Dep, ATCControllerType.Approach, ATCControllerType.Twr_Apr}.Contains(ATC.Type.Value) = False _
            AndAlso {ATCControllerType.App_Dep, ATCControllerType.Approach, ATCControllerType.Twr_Apr}.Contains(gATC.AssignedATCController.Type.Value) = False _
            AndAlso gATC.AssignApproachController(DestAirport) Then

            ' Unlike the first routine, no display dispatch or final approach fix phrase is added
            ' here, so answer and trigger get identical contact text.
            cAnswer = cAnswer &
                ", contact " & gATC.AssignedATCController.TypeName &
                " on " & gATC.AssignedATCController.SpokenFreq
            cTriggerStr = cTriggerStr &
                ", contact " & gATC.AssignedATCController.TypeName &
                " on " & gATC.AssignedATCController.SpokenFreq

        End If

    End Sub


End Class
