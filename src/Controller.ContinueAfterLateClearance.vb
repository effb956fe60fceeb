' Builds the spoken continuation clearance after a late approach or STAR clearance, appending the
' same wording to an ATC phrase and a pilot phrase that are both passed by reference. Each routine
' first adds a hold-short or alternative prefix, then the "cleared to" text, then marks the flight
' state with the "CTN_Flight" trigger and a descent state. It then picks a waypoint whose altitude
' becomes gATC.NewAssignedAltitude. If that equals the current assignment, the flight-call text
' becomes a maintain phrase; otherwise AssignedAltitude is updated and a descend or cross-fix
' instruction follows. Both routines read and write the shared globals gATC, gATCFlt and
' gATCFlightPlan.
Partial Public Class Controller

    ''' <summary>
    ''' Needs gATC.AssignedApproach to be set, because its transition, name, runway and final
    ''' approach route are read without checks.
    ''' </summary>
    Private Sub ContinueAfterNAIILate(ByRef notificationPhraseATC As String, ByRef notificationPhrasePilot As String, HoldShort As Boolean)

        ' Seeds an empty pilot phrase with gATCMessageNull, so the text appended below always has
        ' a lead-in.
        If String.IsNullOrEmpty(notificationPhrasePilot) Then notificationPhrasePilot = gATCMessageNull

        If HoldShort Then
            notificationPhraseATC &= gATCPleaseHoldShort
            notificationPhrasePilot &= gATCPleaseHoldShort
        Else
            notificationPhraseATC &= gATCSaDacL
            notificationPhrasePilot &= gATCSaDacL
        End If

        ' The ATC and pilot phrases receive identical clearance text, so a change to one statement
        ' must be mirrored in the next.
        notificationPhraseATC &= gATCApprClearedTo & gATC.AssignedApproach.ApproachTransitionName & gATCOn & gATC.AssignedApproach.SpokenName & gATCRwy & gATC.AssignedApproach.Runway.SpokenName

        notificationPhrasePilot &= gATCApprClearedTo & gATC.AssignedApproach.ApproachTransitionName & gATCOn & gATC.AssignedApproach.SpokenName & gATCRwy & gATC.AssignedApproach.Runway.SpokenName

        ' The trigger is added before the state moves to approach descent.
        gATCFlt.State.LongHandledTriggers.Add("CTN_Flight")
        gATCFlt.State.State = FlightState.APPRDescent

        ' The first waypoint of the final approach route supplies the new altitude target.
        Dim ddfd As FPWpt = gATC.AssignedApproach.FinalApproachRoute.First

        gATC.NewAssignedAltitude = ddfd.TargetAltitude

        ' With no altitude change, the flight call already in the phrase is swapped for the
        ' maintain wording, and SpokenAltitudeChange is given equal from and to altitudes. For
        ' example, an assignment of 5000 with a waypoint target of 5000 takes this branch.
        If gATC.AssignedAltitude = gATC.NewAssignedAltitude Then

            notificationPhraseATC = notificationPhraseATC.Replace(gATCFlightCall, gATCMaintain)
            notificationPhraseATC &= SpokenAltitudeChange(gATC.AssignedAltitude, gATC.NewAssignedAltitude, 100, TransitionAltitude, False, True)

            notificationPhrasePilot = notificationPhrasePilot.Replace(gATCFlightCall, gATCMaintain)
            notificationPhrasePilot &= SpokenAltitudeChange(gATC.AssignedAltitude, gATC.NewAssignedAltitude, 100, TransitionAltitude, False, True)

        Else

            ' The assignment is updated before the phrase is chosen, so the phonetic altitude
            ' below is the new one.
            gATC.AssignedAltitude = gATC.NewAssignedAltitude

            ' A zero target altitude gives the plain descend-and-maintain for sequencing; the else
            ' branch instead names the fix to cross.
            If ddfd.TargetAltitude = 0 OrElse ddfd.TargetAltitude < gATC.AssignedAltitude Then

                notificationPhraseATC &= gATCDescendAndMaintain & GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionAltitude) & gATCForSequencing
                notificationPhrasePilot &= gATCDescendAndMaintain & GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionAltitude) & gATCForSequencing

            Else
                Dim AssStr As Object = gATCFlightCall & ddfd.Identifier & gATCUntil

                ' Descend-and-maintain wording is added only when the fix constraint is not one of
                ' the at-altitude or below-altitude kinds. IIf evaluates both of its arguments.
                AssStr &= IIf(Not (New AltitudeConstraint() {AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude}.Contains(ddfd.AltitudeConstraint)), gATCDescendAndMaintain, "")

                notificationPhraseATC &= AssStr & gATC(TransitionAltitude)
                notificationPhrasePilot &= AssStr & gATC(TransitionAltitude)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Unlike the approach routine, the pilot phrase gets its own prefix, and it gets none when
    ''' there is no hold-short.
    ''' </summary>
    Private Sub ContinueAfterSTARLate(ByRef notificationPhraseATC As String, ByRef notificationPhrasePilot As String, HoldShort As Boolean)

        If String.IsNullOrEmpty(notificationPhrasePilot) Then notificationPhrasePilot = gATCMessageNull

        If HoldShort Then
            notificationPhraseATC &= gATCPleaseHoldShort
            ' A pilot phrase that was empty on entry now equals the null marker and gets the
            ' flight call; any real prior text gets the may-continue wording.
            If notificationPhrasePilot = gATCMessageNull Then
                notificationPhrasePilot &= gATCFlightCall
            Else
                notificationPhrasePilot &= gATCMayContinue
            End If
        Else
            notificationPhraseATC &= gATCSaDacL
        End If

        notificationPhraseATC &= gATCApprClearedTo & gATC.AssignedSTAR.SpokenName & gATCDescent

        notificationPhrasePilot &= gATCApprClearedTo & gATC.AssignedSTAR.SpokenName & gATCDescent

        ' The transition-route phrase is added only when the STAR names an enroute transition and
        ' the active STAR plan still begins at that fix.
        If Not String.IsNullOrEmpty(gATC.AssignedSTAR.EnrouteTransitionName) AndAlso gATCFlightPlan.ActiveSTARPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.First().Identifier = gATC.AssignedSTAR.EnrouteTransitionName Then

            notificationPhraseATC &= gATCRoute & gATC.AssignedSTAR.EnrouteTransitionName & gATCNasTransitionRoute

            notificationPhrasePilot &= gATCRoute & gATC.AssignedSTAR.EnrouteTransitionName & gATCNasTransitionRoute

        End If

        ' Marks STAR descent instead of approach descent.
        gATCFlt.State.LongHandledTriggers.Add("CTN_Flight")
        gATCFlt.State.State = FlightState.STARDescent

        Dim ddfd As FPWpt

        '   Determine the next assigned altitude
        If gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints IsNot Nothing Then

            '   If this is a vectored approach, the next assigned altitude is the STAR fix altitude
            If gApproachIsVectored Then
                ' For vectored approaches, a leading predefined FAF or MAP entry is skipped by
                ' taking index 1, which needs at least two active waypoints.
                ddfd = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints(0)

                '   This is the second waypoint if the approach plan contains the Missed Approach waypoint or Final Approach waypoint also
                If ddfd.Identifier = gPreDefVectorFAF OrElse ddfd.Identifier = gPreDefVectorMAP Then ddfd = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints(1)

            Else
                ddfd = gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.First
            End If

        Else
            ' With no usable approach plan, the last STAR waypoint sets the altitude.
            ddfd = gATC.AssignedSTAR.ActiveWaypoints.Last

        End If

        ' Above and at constraints use the waypoint's first altitude value; all others use its
        ' target altitude. For example, an "above 4000" fix yields 4000.
        If New AltitudeConstraint() {AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude}.Contains(ddfd.AltitudeConstraint) Then
            gATC.NewAssignedAltitude = ddfd.FirstAltitude.Value
        Else
            gATC.NewAssignedAltitude = ddfd.TargetAltitude
        End If

        ' In the vectored case the altitude chosen above may be replaced by the vectored plan's
        ' altitude.
        If gApproachIsVectored Then

            '   If there is no active approach plan, use the assigned or recommended approach
            If gATCFlightPlan.ActiveApproachPlan Is Nothing Then
                If gATC.AssignedApproach IsNot Nothing Then
                    gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach

                Else
                    '   Set up the vector to final and retrieve the approach used
                    gATCFlightPlan.DestinationAirport.SetUpIFRArrivalOperations(gATCFlightPlan, Nothing, False)
                    ' SetUpIFRArrivalOperations runs first so that RecommendedApproachPlan is read
                    ' after the arrival setup.
                    gATCFlightPlan.ActiveApproachPlan = gATCFlightPlan.DestinationAirport.RecommendedApproachPlan

                End If

            End If

            '   If there is a Vector start waypoint, then adjust the Vector to final plan to start at the STAR
            '   last waypoint
            If gATCFlightPlan.VectorStartWpt IsNot Nothing Then
                ' The vectored setup runs on the clone, anchored at the last STAR waypoint's
                ' position and track.
                Dim vap As ApproachPlan = gATCFlightPlan.ActiveApproachPlan.Clone
                Dim rr As Boolean = vap.SetUpVectoredApproach(gATC.AssignedSTAR.ActiveWaypoints.Last.Position, gATC.AssignedSTAR.ActiveWaypoints.Last.Track, gATCFlightPlan)

                ' The second waypoint of the vectored plan gives the altitude.
                gATC.NewAssignedAltitude = vap.ActiveWaypoints(1).TargetAltitude

            End If

        End If


        If gATC.AssignedAltitude = gATC.NewAssignedAltitude Then
            notificationPhraseATC = notificationPhraseATC.Replace(gATCFlightCall, gATCMaintain)
            notificationPhraseATC &= SpokenAltitudeChange(gATC.AssignedAltitude, gATC.NewAssignedAltitude, 100, TransitionAltitude, False, True)

            notificationPhrasePilot = notificationPhrasePilot.Replace(gATCFlightCall, gATCMaintain)
            notificationPhrasePilot &= SpokenAltitudeChange(gATC.AssignedAltitude, gATC.NewAssignedAltitude, 100, TransitionAltitude, False, True)

        Else
            If gApproachIsVectored Then
                ' Only descents are issued here. For example, assigned 8000 and new 6000 gives a
                ' descend to 6000 and an early return, while new 9000 leaves the assignment and
                ' both phrases unchanged.
                If gATC.NewAssignedAltitude < gATC.AssignedAltitude Then
                    gATC.AssignedAltitude = gATC.NewAssignedAltitude

                    notificationPhraseATC &= gATCDescendAndMaintain & GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionAltitude) & gATCForSequencing
                    notificationPhrasePilot &= gATCDescendAndMaintain & GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionAltitude) & gATCForSequencing

                    Return
                End If
            End If

            If Not gApproachIsVectored Then
                ' As in the vectored case, a higher new altitude adds no altitude wording and
                ' keeps the old assignment.
                If gATC.NewAssignedAltitude < gATC.AssignedAltitude Then
                    gATC.AssignedAltitude = gATC.NewAssignedAltitude

                    If ddfd.TargetAltitude = 0 OrElse ddfd.TargetAltitude < gATC.AssignedAltitude Then
                        notificationPhraseATC &= gATCDescendAndMaintain & GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionAltitude) & gATCForSequencing
                        notificationPhrasePilot &= gATCDescendAndMaintain & GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionAltitude) & gATCForSequencing

                    Else
                        ' The cross-fix phrase is built the same way as in the approach routine,
                        ' from the selected waypoint's identifier and constraint.
                        Dim AssStr As Object = gATCFlightCall & ddfd.Identifier & gATCUntil

                        AssStr &= IIf(Not (New AltitudeConstraint() {AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude}.Contains(ddfd.AltitudeConstraint)), gATCDescendAndMaintain, "")

                        notificationPhraseATC &= AssStr & gATC(TransitionAltitude)
                        notificationPhrasePilot &= AssStr & gATC(TransitionAltitude)

                    End If
                End If
            End If

        End If

    End Sub

End Class
