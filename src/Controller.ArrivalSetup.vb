Imports P2A2021.Phrase

Partial Public Class Controller


    Dim cHdg As Single
    Dim aHdg As Single


    Private Function GetCounterSpokenRunwayName(the411 As SpeechInteraction) As String
        GetCounterSpokenRunwayName = ""
        ' Returns an empty string when there is no interaction, no runway subject or an empty
        ' value.
        If the411 Is Nothing Then Exit Function
        Dim psRWName As PhraseSubject
        psRWName = the411.GetSubject(MESSAGE_RUNWAY_COUNTER)
        If psRWName Is Nothing = False Then
            If String.IsNullOrEmpty(psRWName.Value) = False Then
                ' The counter runway is converted to a runway name, while GetSpokenRunwayName
                ' returns the spoken value as heard.
                GetCounterSpokenRunwayName = modGlobalSpeech.SpokenRunwayToRunwayName(psRWName.Value, False)
            End If
        End If
    End Function

    Private Function GetSpokenRunwayName(the411 As SpeechInteraction) As String

        GetSpokenRunwayName = ""

        If the411 Is Nothing Then Exit Function

        Dim psRWName As PhraseSubject

        psRWName = the411.GetSubject(MESSAGE_RUNWAY)
        If psRWName Is Nothing = False Then
            If String.IsNullOrEmpty(psRWName.Value) = False Then
                GetSpokenRunwayName = psRWName.Value

            End If
        End If

    End Function


    Public Async Sub SetUpIFRArrivalAsync(ByVal STARIsOptional As Boolean, ByVal UpdateATCFPL As Boolean, Optional ByVal ReqRWName As String = "")
        'STARIsOptional When arriving Tower and this is the first Tower to be assigned
        'UpdateATCFPL When True, ATC's FPL gets updated with the new Approach and destination runway. 
        'ReqRWName When set, it is the pilot's requested runway name. When empty, FPL dest runway is used.

    End Sub


    Private Sub SetUpVFRArrival(ByVal tApt As Airport, ByVal tStr As String, ByVal tIRP As GeoPoint)
        'tStr is for info only and should not have periods in it. It can be displayed as the report string.
        'can only set up approach for first airport

        If tApt Is Nothing = False Then
            If tApt Is Nothing = False Then
                ' The flag means each airport's VFR arrival is set up only once. Later calls just
                ' reassign the runway.
                If tApt.AirportVFRArrivalOperationsSetupComplete = False Then
                    tApt.SetUpVFRArrivalOperations(tIRP, tStr)
                End If
            End If
            If modP2ADataGlobal.gATCFlightPlan Is Nothing = False Then
                ' Route names are added to the listener so the pilot can say them.
                gATCListener.AddUserNames(gATCFlightPlan.Route, 30)
            End If
            modGlobalSpeech.gATC.AssignedRunway = tApt.VFRArrivalRunway
        End If

    End Sub


    Private Sub SetUpDirectToFirstActiveApproachWaypoint(ByRef FROMpos As String, ByRef SugRes As String, Optional CallStack As Boolean = False)

        If modGlobalSpeech.gATC.AssignedApproach Is Nothing Then Exit Sub

        gATCFlightPlan.ApprStartWpt = Nothing
        gATCFlightPlan.VectorStartWpt = Nothing
        gATCFlightPlan.VectorStartLeadSeconds = 0
        gATCFlightPlan.ApprStartLeadSeconds = 0

        If gATCFlt.State.LongHandledTriggers.Contains(MESSAGE_AIRCRAFT_ON_FINAL_WITH_APPR_MODE) = False Then
            gATCFlt.State.LongHandledTriggers.Add(MESSAGE_AIRCRAFT_ON_FINAL_WITH_APPR_MODE)
        End If
        ' Short-lived triggers are cleared so they are checked again against the new clearance.
        ' Long-handled triggers are kept.
        gATCFlt.State.HandledTriggers.Clear()

        'Set the next approach waypoint to be the first waypoint after the "first" waypoint if the first waypoint is "At or Above" or should overfly another "At or Above"
        gATCFlt.NextWaypoint = gATC.AssignedApproach.ActiveWaypoints(0)
        ' The aircraft's current position is added as a pseudo-fix ahead of the first approach
        ' waypoint, so the leg heading below is measured from where the aircraft is. If that fix
        ' is already first, nothing is added, so a repeat call does not stack a second one.
        If gATCFlt.NextWaypoint.Identifier.ToLower <> REQFIX_AIRCRAFT AndAlso gAcft Is Nothing = False Then
            'Create new REQFIX_AIRCRAFT waypoint ahead of the next waypoint
            Dim nF As New FPWpt With {.Position = gAcft.Position,
                                      .Identifier = REQFIX_AIRCRAFT,
                                      .SubsequentWaypoint = gATCFlt.NextWaypoint,
                                      .PreviousWaypoint = gATCFlt.NextWaypoint.PreviousWaypoint}
            ' Both neighbours are relinked, which keeps the linked chain in the same order as
            ' ActiveWaypoints after the insert at index 0.
            If nF.PreviousWaypoint Is Nothing = False Then nF.PreviousWaypoint.SubsequentWaypoint = nF
            gATCFlt.NextWaypoint.PreviousWaypoint = nF
            gATC.AssignedApproach.ActiveWaypoints.Insert(0, nF)
        End If
        ' Skips every aircraft pseudo-fix, so NextWaypoint is always a real approach fix. Each
        ' pseudo-fix must have a SubsequentWaypoint.
        Do While gATCFlt.NextWaypoint.Identifier.ToLower = REQFIX_AIRCRAFT
            gATCFlt.NextWaypoint = gATCFlt.NextWaypoint.SubsequentWaypoint
        Loop

        gATCFlt.State.LongHandledTriggers.Add(NEVER_SATISFIED_PHASE_OF_FLIGHT)
        Dim i As Integer
        ' Marks every route entry before the next fix as passed. If the fix is not in Route,
        ' IndexOf gives -1 and the loop does not run.
        For i = gATCFlightPlan.Route.IndexOf(gATCFlt.NextWaypoint) - 1 To 0 Step -1
            gATCFlightPlan.Route(i).Passed = True
        Next

        Trace.WriteLine("Setup Direct-To Next Appr Wp: " & gATCFlt.NextWaypoint.Identifier & " at " & Now.ToLongTimeString)

        gATCFlt.SetWaypointSpeedRestriction(gATCFlt.NextWaypoint)

        If gATCFlt.NextWaypoint.PreviousWaypoint Is Nothing = False Then
            gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar))))
        Else
            gATC.NewAssignedHeading = RoundedHeading5Deg(gAcft.WindAdjustedHeading(CInt(gAcft.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar))))
        End If
        ' Both fields hold the heading just assigned, matching AssignedHeading.
        cHdg = gATC.NewAssignedHeading
        aHdg = gATC.NewAssignedHeading
        gATC.AssignedHeading = gATC.NewAssignedHeading

        If gATCFlt.CallSignIsValid(FROMpos) Then SugRes = CONTINUE_PER_THE_APPROACH
        Dim diff As Integer = gAcft.TurnToBearing(gATC.AssignedHeading)
        If Math.Abs(diff) > 160 Then
            Dim Reset As Integer = gATC.AssignedApproach(gATC.AssignedApproach.ActiveWaypoints(1).Position)
        End If
        ' The pause is the longer of gDirectToPauseSeconds and one second per three degrees of
        ' turn. For example, a 90 degree turn gives 30 seconds, and a 30 degree turn gives 10
        ' seconds, so the floor value wins unless it is under 10.
        gATCFlt.State.StartDirectToWait(CInt(Math.Max(gDirectToPauseSeconds, Math.Abs(diff / 3))))
        'set the timer to fire in 1/3 the number of degrees the airplane has to turn. The faster the aircraft can turn
        'here said 3 degrees in a seond the larger the delay on this timer. 

        If Math.Abs(diff) < 4 Then
            FROMpos &= " fly heading " & GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & ""
            SugRes &= "; " & GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & ""
        Else
            FROMpos &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn)
            ' Here SugRes is replaced, so the continue-per-approach prefix set earlier is kept
            ' only in the small-turn case.
            SugRes = " fly heading " & GenerateHeadingPhonetic(RoundedHeading5Deg(gATC.AssignedHeading)) & vbCrLf
        End If

        FROMpos &= " proceed direct , " & gATC.AssignedApproach.SpokenName & " approach to Runway " & gATC.AssignedApproach.Runway.SpokenName & " at " & gATC.AssignedApproach.Airport.SpokenName
        SugRes &= " proceed direct , " & gATC.AssignedApproach.SpokenName & " approach to Runway " & gATC.AssignedApproach.Runway.SpokenName
        'changed again removed the period after direct before to turn but put back in
        Dim AppInitAlt As Integer = gATC.AssignedApproach.ActiveWaypoints.First.TargetAltitude
        With gATC.AssignedApproach.ActiveWaypoints
            Dim EVR As FPWpt = .Find(Function(N) N.Type = FPWptType.E)
            If EVR Is Nothing = False Then
                ' The E waypoint is removed only when a V or R waypoint is also present.
                If .Any(Function(X) X.Type = FPWptType.V Or X.Type = FPWptType.R) Then .Remove(EVR)
            End If
        End With
        If gATC.AssignedApproach.ActiveWaypoints.First.Identifier.ToLower.StartsWith(REQFIX_AIRCRAFT) Then
            'if our next wp is the aircraft then the next wp might be below the current alt
            'a previous version just went to the initial fix target which is a cost and not in the right direciton.
            'however if this is true then we have already passed the iniital fix. Duh thinking in one direction
            'if you change direction you get to the wrong point. 
            AppInitAlt = gATC.AssignedApproach.ActiveWaypoints(1).TargetAltitude
        End If
        If AppInitAlt > gATC.AssignedAltitude Then AppInitAlt = gATC.AssignedAltitude ' if you're told not to descend so be it.
        ' set the appr init alt to our last assigned alt by the tower instructed to descend ot but as the minimum alt to 
        ' start on approach 
        If gATCFlt.State.LongHandledTriggers.Contains(MESSAGE_CLIMB_ALT) Then
            'if the airplane is asked to climb then we are above the initial fix
            'so we cannot take the initial approach initial point and use it. 
            'instead we will use the minimum altitude that we can legally descend to.
            AppInitAlt = gATCFlt.NextWaypoint.TargetAltitude 'if we're climbing we are above the init fix hence this might be our next speed restriction
            ' A nonzero remainder counts as True. Math.Round rounds halves to even, so 4600
            ' becomes 5000 but 4500 becomes 4000.
            If AppInitAlt Mod 1000 Then
                AppInitAlt = CInt(Math.Round(AppInitAlt / 1000, 0) * 1000)
            End If
        End If


        'minimum descent altitude has to be determined by our crossing the terrain and future waypoint

        Dim cElev As Single = gAcft(gATC.AssignedApproach.ActiveWaypoints.First.Position)

        ' Terrain is searched along the assigned heading plus the destination MagVar, out to the
        ' first active waypoint's elevation. gIFRPatternAGL is then added as clearance.
        Dim maxElev As Integer = Geo.GetMaxElevationAlongPath(
                gAcft.Position,
                gATC.AssignedHeading + gATCFlightPlan.DestinationAirport.MagVar.Value,
                cElev,
                0.2,
                5) +
        gIFRPatternAGL
        ' The MGA is to clear all terrain between aircraft and next WP.

        'Use the Higher of the current assigned descent altitude or minimum descent altitude
        AppInitAlt = CInt(Math.Round(Math.Max(AppInitAlt, maxElev) / 500, 0) * 500)
        ' The stored value is the higher of the approach altitude and the terrain floor, rounded
        ' to 500 with halves to even. For example, 4320 becomes 4500 and 4250 becomes 4000.
        gATCFlt.State.ApproachInitialDescentAltitude = AppInitAlt

        ' Level means under 100 fpm vertical speed, and within 200 ft of the target counts as
        ' already there. In that case the altitude is only restated, and the descent logic below
        ' is skipped.
        If Math.Abs(gAcft.VerticalSpeedFPM) < 100 Then
            'WE ARE LEVEL
            If Math.Abs(gAcft.IndicatedAltitudeMSL - AppInitAlt) < 200 Then
                'WE ARE LEVEL at app init alt.
                gATC.AssignedAltitude = AppInitAlt
                gATC.NewAssignedAltitude = AppInitAlt
                FROMpos &= "; " & SpokenAssignedAltitude
                SugRes &= "; " & SpokenAssignedAltitude
                GoTo L9002
            End If
        End If

        'We are not AT the INiTIAL Descent ALTITUDE.

        If gAcft.IndicatedAltitudeMSL - AppInitAlt > 0 AndAlso CallStack Then
            'we are above the phase intial altitude
            gATC.NewAssignedAltitude = Math.Min(AppInitAlt, gAcft.IndicatedAltitudeMSL)

            ' Above TransitionAltitude the assignment is given as a flight level.
            If gATC.NewAssignedAltitude > TransitionAltitude Then
                gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
            End If
        ElseIf gATCFlt.State.LongHandledTriggers.Contains(MESSAGE_CLIMB_ALT) Then
            'we just asked to climb. 
            maxElev = CInt((Math.Round(maxElev / 1000, 0) + 1) * 1000)
            gATC.NewAssignedAltitude = Math.Min(maxElev, AppInitAlt)   'and next wpt are above the app init alt then use the app init alt.

            If gATC.NewAssignedAltitude > TransitionAltitude Then
                gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
            End If
        Else 'IF Not JUST CLIMBED
            If gATC.AssignedAltitude > 0 Then
                'WE HAVE HISTORICAL ALT. JUST USE IT. "DESCEND AND MAINTAIN 7000"
                gATC.NewAssignedAltitude = Math.Min(AppInitAlt, gATC.AssignedAltitude)
            Else
                ' Rounds to the nearest thousand and then adds one thousand, so 3400 becomes 4000
                ' and 3600 becomes 5000.
                maxElev = CInt((Math.Round(maxElev / 1000, 0) + 1) * 1000)
                gATC.NewAssignedAltitude = Math.Max(AppInitAlt, maxElev)
                'Without a historical alt USE THE FORWARD LOOKING DESCENT IN A PREVIOUS COMIT WE LOOKED
                'AT THE AppInitAlt AND CONDUCTED A FORWARD LOOKING TERRAIN CONDITION TO CALC THE MGA.
                'Note that depending on our next speed restricive wpt have us slow enough to land this can mean
                'Aircft overshooting the init app alt. sort of #65 since we miss shot a trgt.
                'BUT should be prevented since we will cimb in the mean time
            End If

            If gATC.NewAssignedAltitude > TransitionAltitude Then
                gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
            End If
        End If

        ' An altitude instruction is spoken only when the assignment actually changes.
        If gATC.NewAssignedAltitude <> gATC.AssignedAltitude Then
            CheckAssignedAltitude(FROMpos, SugRes, False, True, True)
        End If


L9002:
        'END OF ACTION
        gATCFlightPlan.Type = FlightPlanType.IFR
        If gATCFlt.State.LongHandledTriggers.Contains(MESSAGE_VECTORS_TO_FINAL) Then
            'Aircraft will Contact Tower the 3rd phase of flight handles that function
        End If

    End Sub


    ''' <summary>
    ''' Nothing is added to either string when there is no approach or it has no active waypoints.
    ''' </summary>
    Public Sub SetUpNonVectoredApproach(ByRef tRtn As String, ByRef SugRes As String)
        If gATC.AssignedApproach Is Nothing Then Exit Sub
        If gATC.AssignedApproach.ActiveWaypoints Is Nothing Then Exit Sub
        If gATC.AssignedApproach.ActiveWaypoints.Count = 0 Then Exit Sub

        gApproachIsVectored = False

        'implemented cleared for approach which is a risk as the request is the same is the approach could be verctored
        Dim RW As Runway = gATC.AssignedApproach.Runway
        ' The direct clearance is given when tower is controlling, when the aircraft has reported
        ' on final, or when there is no STAR and the next fix already belongs to the approach.
        If ControllerIsTower() OrElse
            gATCFlt.State.LongHandledTriggers.Contains(MESSAGE_ON_FINAL_1) OrElse
            (gATC.AssignedSTAR Is Nothing AndAlso gATCFlt.NextWaypoint.OwnerType = FPWptOwnerType.APPR) Then
            'GET TO LAND

            If Not {FlightState.ClearedToLand, FlightState.ClearedForApproach}.Contains(gATCFlt.State.State) Then
                ' The altimeter is added only when the reply is not already asking for a runway
                ' and does not already hold the check results.
                If Not tRtn.Contains(REQUEST_RWY_NUMBER) Then
                    If Not tRtn.ToLower.Contains(CheckResults) Then
                        tRtn &= CheckAltimeterEntry(True, gATCFlightPlan.DestinationAirport, False)
                        SugRes = CONTINUE_PER_THE_APPROACH & CheckAltimeterEntry(True, gATCFlightPlan.DestinationAirport, False)
                    End If
                End If
                tRtn &= "; Direct to " & gATC.AssignedApproach.TypeName & " approach Runway " & RW.SpokenName 'Changed to reflect that this not a numbered approach. 
                SugRes &= "; Direct to " & gATC.AssignedApproach.TypeName & " approach Runway " & RW.SpokenName

                If gATC.AssignedApproach.ApproachTransition Is Nothing = False Then 'FP fix sorce
                    tRtn &= "; transitioned by the " & gATC.AssignedApproach.ApproachTransitionName & " Transition. "
                    SugRes &= "; transitioned by the " & gATC.AssignedApproach.ApproachTransitionName & " Transition. "
                End If
                tRtn &= " at " & gATC.AssignedApproach.Airport.SpokenName

                ' Set after the phrase is built, so the next call for this flight takes the
                ' hand-off branch instead.
                gATCFlt.State.State = FlightState.ClearedForApproach

                If gATC.AssignedApproach.ApproachTransition Is Nothing Then
                    ' Only a lower initial fix altitude is assigned, so this never turns into a
                    ' climb instruction.
                    If gATC.AssignedApproach.InitialFixWpt.TargetAltitude < gATC.AssignedAltitude Then
                        'This will announce a change ot alt if the current assigned alt is greater then the iaf init fix

                        gATC.NewAssignedAltitude = gATC.AssignedApproach.InitialFixWpt.TargetAltitude
                        CheckAssignedAltitude(tRtn, SugRes, False, True, False)
                    End If
                Else
                    ' The first active waypoint must have a PreviousWaypoint here.
                    If gATC.AssignedApproach.ActiveWaypoints.First.PreviousWaypoint.ManualTermination Then
                        'An IF holding or F holding or fly inbound on the M Crs. 

                        Dim BRG As Integer = RoundedHeading5Deg(Geo.GetMagneticCourseDegrees(gAcft.Position, gATCFlt.NextWaypoint.Position, gATCFlightPlan.DestinationAirport.MagVar))
                        ' The vector is the magnetic course from the aircraft to the next fix,
                        ' rounded to 5 degrees.
                        tRtn &= "; turn to a " & GenerateSmallNumberPhonetic(BRG) & " vector for the " & gATCFlt.NextWaypoint.Identifier
                        If String.IsNullOrEmpty(SugRes) Then SugRes = CONTINUE_PER_THE_APPROACH
                        SugRes &= "; turn to a " & GenerateSmallNumberPhonetic(BRG) & " deg heading to intercept the " & gATCFlt.NextWaypoint.Identifier
                    End If
                End If

            End If

        ElseIf gATCFlt.State.State = FlightState.ClearedForApproach Then
            If Not ControllerIsTower() Then
                If Not ControllerIsApproach() Then
                    ' A contact instruction is spoken only when an approach controller is found
                    ' and its frequency differs from this controller's.
                    If gATC.AssignApproachController(gATCFlightPlan.DestinationAirport) Then
                        If gATC.AssignedFreq <> Me.ATC.Freq Then
                            tRtn &= " - Your are clear to continue to  " & gATC.AssignedATCController.SpokenName.Trim & " on " & gATC.SpokenAssignedFreq & "." & SpokenSignOff(False)
                            SugRes = CONTINUE_PER_THE_APPROACH & gATC.AssignedATCController.TypeName & " on " & gATC.SpokenAssignedFreq
                            Call ScriptHook("INFO", CStr(gATC.AssignedFreq))
                        End If
                    End If
                End If
            End If
        ElseIf Not gATCFlt.State.LongHandledTriggers.Contains(MESSAGE_INTERCEPT_ARPT_FINAL) Then
            'we are just getting setup.
            gATCFlt.State.LongHandledTriggers.Add(MESSAGE_INTERCEPT_ARPT_FINAL)
            ' The trigger added just above makes this change phrase happen once per flight.
            tRtn &= "; Change to " & gATC.AssignedApproach.TypeName & " approach Runway " & RW.SpokenName & " at " & RW.Airport.SpokenName
            SugRes = "; Change to " & gATC.AssignedApproach.TypeName & " approach Runway " & RW.SpokenName & " at " & RW.Airport.SpokenName
            If gATC.AssignedApproach.ApproachTransition Is Nothing = False Then 'FP Sourced Point 
                tRtn &= "; transitioned by the " & gATC.AssignedApproach.ApproachTransitionName & " Transition. "
                SugRes &= "; transitioned by the " & gATC.AssignedApproach.ApproachTransitionName & " Transition. "
            End If
        End If

        Return
    End Sub
End Class
