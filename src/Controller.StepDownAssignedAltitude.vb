' Builds the controller's descent and departure clearances. It steps the assigned altitude down
' toward a target, adds a top-of-descent clearance, lifts SID altitude restrictions once the
' aircraft is past the SID's last constrained waypoint, and vectors from the end of a SID onto the
' route. All methods work on shared global flight, plan and ATC state. Keys in HandledTriggers
' guard a method while it runs and are removed when it exits, while keys in LongHandledTriggers
' persist to mark a phase as done. Message text and speech are passed ByRef and appended to, so
' one clearance can build up across several calls.
Partial Public Class Controller

    ''' <summary>
    ''' Set True while StepDownAssignedAltitude is computing a step and reset on both of its normal
    ''' exit paths.
    ''' </summary>
    Private mAltitudeStepInProgress As Boolean

    ''' <summary>
    ''' gNextAssignedAltitude carries the pending step between calls; each call moves it one
    ''' increment toward gTargetAltitude, writes the result to gATC.NewAssignedAltitude and lets
    ''' CheckAssignedAltitude add the clearance wording.
    ''' </summary>
    Private Sub StepDownAssignedAltitude(ByRef sMsgText As String, ByRef sSpeech As String)
        If gATCFlightPlan Is Nothing Then Exit Sub
        ' The third long-lived key is the one this method adds when the target is reached, so once
        ' descent is complete no further steps are issued; the first HandledTriggers key is this
        ' method's own guard, added just below.
        If gATCFlt.State.LongHandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214146)) Then Exit Sub
        If gATCFlt.State.LongHandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(212653)) Then Exit Sub
        If gATCFlt.State.LongHandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214226)) Then Exit Sub
        If gATCFlt.State.HandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214575)) Then Exit Sub
        If gATCFlt.State.HandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214125)) Then Exit Sub

        Trace.WriteLine(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214610) & Now.ToLongTimeString)
        Dim currentAltitude As Integer = gATC.AssignedAltitude
        gATCFlt.State.HandledTriggers.Add(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214575))

        ' On vectored arrivals the target is raised to the approach's initial descent altitude,
        ' e.g. target 3000 with initial descent 5000 becomes 5000.
        If {FlightState.IFRVectoredArrival, FlightState.VectoredVisualApproach}.Contains(gATCFlt.State.State) Then
            gTargetAltitude = Math.Max(gTargetAltitude, gATCFlt.State.ApproachInitialDescentAltitude)
        End If

        mAltitudeStepInProgress = True

        ' Keeps the pending step from sitting above the current clearance, e.g. after a lower
        ' altitude was assigned directly.
        If gNextAssignedAltitude > gATC.AssignedAltitude Then
            gNextAssignedAltitude = gATC.AssignedAltitude
        End If

        ' Example: assigned 11000, next 11000, increment 4000, target 3000, DescentRate 1500 gives
        ' 7000, which is kept since 7000 is not below 3000+2000; the next call gives 3000 < 5000,
        ' so it snaps to 3000 and marks descent complete.
        If gATC.AssignedAltitude >= gNextAssignedAltitude AndAlso gNextAssignedAltitude > gTargetAltitude Then
            gNextAssignedAltitude = gNextAssignedAltitude - gDescentIncrement
            If gNextAssignedAltitude < gTargetAltitude + Math.Max(2000, gATCFlightPlan.DescentRate) Then
                gNextAssignedAltitude = gTargetAltitude
                gATCFlt.State.LongHandledTriggers.Add(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214226))
            End If
        End If

        ' A step below the next waypoint's minimum safe altitude is stored in
        ' DesiredDescendToAltitude, a dynamic trigger is queued, and only the MSA is cleared; no
        ' clearance is issued unless the MSA is more than 500 ft below the current assignment.
        If gATCFlt.NextWaypoint IsNot Nothing Then
            If gNextAssignedAltitude < gATCFlt.NextWaypoint.MinSafeAltitude Then
                gATCFlt.State.DesiredDescendToAltitude = gNextAssignedAltitude
                gATCFlt.State.DynamicFlightTriggers.Add(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(207371))
                gNextAssignedAltitude = gATCFlt.NextWaypoint.MinSafeAltitude
                If gNextAssignedAltitude < gATC.AssignedAltitude - 500 Then
                    gATC.NewAssignedAltitude = Math.Min(currentAltitude, gNextAssignedAltitude)
                    ' The first flag passed to CheckAssignedAltitude is True only while the new
                    ' altitude stays more than gMinApproachAGL above the target.
                    If gATC.NewAssignedAltitude > gTargetAltitude + gMinApproachAGL Then
                        CheckAssignedAltitude(sMsgText, sSpeech, True, False, False)
                    Else
                        CheckAssignedAltitude(sMsgText, sSpeech, False, False, False)
                    End If
                End If
                mAltitudeStepInProgress = False
                gATCFlt.State.HandledTriggers.Remove(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214575))
                Exit Sub
            End If
        End If

        ' The 1000 ft margin admits any step at or below the current clearance.
        If gNextAssignedAltitude < gATC.AssignedAltitude + 1000 Then
            ' In IFRDescent the step may jump further down to the next waypoint's target altitude,
            ' e.g. a step of 9000 with a waypoint target of 6000 becomes 6000.
            If gATCFlt.State.State = FlightState.IFRDescent AndAlso gATCFlt.NextWaypoint IsNot Nothing Then
                If gATCFlt.NextWaypoint.TargetAltitude < gNextAssignedAltitude Then
                    gNextAssignedAltitude = gATCFlt.NextWaypoint.TargetAltitude
                End If
            End If

            gATC.NewAssignedAltitude = gNextAssignedAltitude
            ' The floor at FlightMinAltitude is capped by the altitude assigned on entry, so
            ' raising to the floor never turns into a climb clearance.
            If gATC.NewAssignedAltitude < gATCFlt.FlightMinAltitude Then
                gATC.NewAssignedAltitude = Math.Min(currentAltitude, gATCFlt.FlightMinAltitude)
                gNextAssignedAltitude = gATC.NewAssignedAltitude
            End If

            ' Reaching the target marks descent complete and puts non-vectored flights into
            ' IFRDescent.
            If gNextAssignedAltitude <= gTargetAltitude Then
                gNextAssignedAltitude = gTargetAltitude
                gATCFlt.State.LongHandledTriggers.Add(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214226))
                If Not {FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) Then
                    gATCFlt.State.State = FlightState.IFRDescent
                End If
            End If

            ' When this clearance takes the aircraft down through the transition altitude,
            ' transition level text is appended once; both Contains checks stop it being added a
            ' second time, and empty speech is first given a leading phrase.
            If currentAltitude >= TransitionAltitude AndAlso gATC.NewAssignedAltitude < TransitionAltitude Then
                If Not sMsgText.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(64031)) AndAlso
                    Not sMsgText.ToLower.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214529)) Then
                    sMsgText = sMsgText & GetTransitionLevelText(True, gATCFlt.DestinationAirport, True)
                    If String.IsNullOrEmpty(sSpeech) Then
                        sSpeech = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(137773)
                    End If
                    sSpeech = sSpeech & GetTransitionLevelText(True, gATCFlt.DestinationAirport, False)
                End If
            End If

            ' Final clamp to the altitude assigned on entry, with the pending step kept in sync so
            ' the next call starts from what was actually cleared.
            gATC.NewAssignedAltitude = Math.Min(currentAltitude, gNextAssignedAltitude)
            gNextAssignedAltitude = gATC.NewAssignedAltitude
            If gATC.NewAssignedAltitude > gTargetAltitude + gMinApproachAGL Then
                CheckAssignedAltitude(sMsgText, sSpeech, True, False, False)
            Else
                CheckAssignedAltitude(sMsgText, sSpeech, False, False, False)
            End If
        ElseIf gNextAssignedAltitude <= gTargetAltitude Then
            gNextAssignedAltitude = gTargetAltitude
            gATCFlt.State.LongHandledTriggers.Add(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214226))
            If Not {FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) Then
                gATCFlt.State.State = FlightState.IFRDescent
            End If
        End If

        ' Clearing the guard lets the next trigger run another step.
        mAltitudeStepInProgress = False
        gATCFlt.State.HandledTriggers.Remove(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214575))
    End Sub

    ''' <summary>
    ''' Adds the descend-to clearance for TODDescendToWpt's target altitude and identifier; unlike
    ''' the other methods it replaces sSpeech rather than appending to it.
    ''' </summary>
    Private Sub TopOfDescentClearance(ByRef sMsgText As String, ByRef sSpeech As String)
        Trace.WriteLine(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214663) & Now.ToLongTimeString)
        sMsgText = sMsgText & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214714) & CStr(gATCFlightPlan.TODDescendToWpt.TargetAltitude) & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214791) & gATCFlightPlan.TODDescendToWpt.Identifier
        sSpeech = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(208269)
    End Sub

    ''' <summary>
    ''' Once the next waypoint lies after the SID's last at/below/between constrained waypoint, or
    ''' at once when there is no SID or it has no such waypoints, this sets ControllerSetAltitude
    ''' and drops the long-lived SID key.
    ''' </summary>
    Private Sub CheckSIDAltitudeRestrictions(ByRef sMsgText As String, ByRef sSpeech As String)
        Trace.WriteLine(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214800) & gATCFlt.NextWaypoint.Identifier & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(30674) & Now.ToLongTimeString)
        ' Speech is given its leading phrase even when the guard below makes the method return
        ' early.
        If String.IsNullOrEmpty(sSpeech) Then
            sSpeech = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(137773)
        End If

        If gATCFlt.State.HandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214863)) Then Exit Sub

        Try
            gATCFlt.State.HandledTriggers.Add(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214863))
            ' The filtered copy compares positions among the remaining waypoints only; if the last
            ' constrained waypoint was filtered out, IndexOf returns -1, which counts as already
            ' passed.
            Dim route As New List(Of FPWpt)
            route.AddRange(gATCFlightPlan.Route)
            route.RemoveAll(AddressOf IsExcludedRouteWaypoint)

            ' Acts only while SID restrictions are honoured and the long-lived SID key is still
            ' present.
            If Not gIgnoreSIDAltitudeRestrictions AndAlso gATCFlt.State.LongHandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214916)) Then
                If gATC.AssignedSID IsNot Nothing AndAlso gATC.AssignedSID.AtBelowOrBetweenAltitudeConstrainedWaypoints.Count > 0 AndAlso
                    route.IndexOf(gATC.AssignedSID.AtBelowOrBetweenAltitudeConstrainedWaypoints.Last) < route.IndexOf(gATCFlt.NextWaypoint) Then
                    gATCFlt.State.ControllerSetAltitude = True
                    gATCFlt.State.LongHandledTriggers.Remove(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214916))
                ElseIf gATC.AssignedSID Is Nothing OrElse gATC.AssignedSID.AtBelowOrBetweenAltitudeConstrainedWaypoints.Count = 0 Then
                    gATCFlt.State.LongHandledTriggers.Remove(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214916))
                    gATCFlt.State.ControllerSetAltitude = True
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214979) & ex.ToString)
        Finally
            ' Finally removes the guard even after a logged exception, so later calls are not
            ' blocked.
            gATCFlt.State.HandledTriggers.Remove(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(214863))
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per flight. It finds the last SID waypoint that passes IsSIDVectorWaypoint, skips
    ''' ahead to the next usable route waypoint, inserts a synthetic vector point after that SID
    ''' waypoint, and recomputes the affected tracks.
    ''' </summary>
    Private Sub VectorToRouteAfterSID(ByRef sMsgText As String, ByRef sSpeech As String)
        If gATCFlt.State.LongHandledTriggers.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(215060)) Then Exit Sub
        gATCFlt.State.LongHandledTriggers.Add(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(215060))

        Dim nextWpt As FPWpt
        Dim magVar As Single
        ' Magnetic variation comes from the controller's airport, or else from the nearest land
        ' airport searched with radius 50.
        If Me.Airport IsNot Nothing Then
            magVar = Me.Airport.MagVar.Value
        Else
            magVar = FlightData.GetNearestLandAirport(gAcft.Position, 50).MagVar.Value
        End If

        Dim lastSidWpt As FPWpt = gATCFlightPlan.ActiveSIDPlan.ActiveWaypoints.Where(AddressOf IsSIDVectorWaypoint).Select(AddressOf SelectSIDWaypoint).LastOrDefault()
        Trace.WriteLine(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(215089) & lastSidWpt.Identifier)

        nextWpt = lastSidWpt.SubsequentWaypoint
        ' Applying one position to another gives the distance, as TrackDistance uses below; a next
        ' waypoint closer than 1 is skipped as coincident.
        If lastSidWpt.Position(nextWpt.Position) < 1.0F Then
            If nextWpt.SubsequentWaypoint IsNot Nothing Then
                nextWpt = nextWpt.SubsequentWaypoint
            End If
        End If

        If nextWpt.Identifier = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(16183) AndAlso nextWpt.SubsequentWaypoint IsNot Nothing Then
            nextWpt = nextWpt.SubsequentWaypoint
        End If

        ' Arc segments and identifiers with either prefix are skipped; the loop expects a later
        ' waypoint to exist.
        Do While nextWpt.Type = FPWaypointType.ArcSegment OrElse
            nextWpt.Identifier.ToUpper.StartsWith(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(215166)) OrElse
            nextWpt.Identifier.ToUpper.StartsWith(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(29422))
            nextWpt = nextWpt.SubsequentWaypoint
        Loop

        If String.IsNullOrEmpty(sSpeech) Then
            sSpeech = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(137773)
        End If

        SpokenVectorToTargetWaypoint(lastSidWpt, nextWpt, magVar, sMsgText, sSpeech)

        ' A positive result means a right turn; zero or negative counts as left.
        Dim turnDegrees As Integer = Geo.GetTurnToCourseDegrees(lastSidWpt.Track, nextWpt.Track)
        Dim turn As TurnDirection = TurnDirection.TurnLeft
        If turnDegrees > 0 Then
            turn = TurnDirection.TurnRight
        End If

        Dim turnEnd As GeoPoint
        ' Only turns over 45 degrees get an arc. Headings are converted with (x + magVar + 360)
        ' Mod 360, e.g. 350 with variation 15 gives 5, and the vector point is the arc's last
        ' point.
        If Math.Abs(turnDegrees) > 45 Then
            turnEnd = GetTurnArc(Nothing, CInt((gAcft.MagHeading + magVar + 360) Mod 360), gAcft.Position, CInt((nextWpt.Track + magVar + 360) Mod 360), turn, gAcft.GSKts, magVar, 3).Last.Position
        Else
            turnEnd = gAcft.Position
        End If

        ' The synthetic point holds the aircraft's current altitude and is owned by the SID.
        Dim vectorWpt As New FPWpt With {
            .Position = turnEnd,
            .Name = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(36216),
            .Identifier = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(26883),
            .TargetAltitude = gAcft.IndicatedAltitudeMSL,
            .Type = FPWaypointType.Named,
            .OwnerType = FPWptOwnerType.SID}

        ' index is an Object, so index + 1 is evaluated late-bound before CInt; the point goes
        ' directly after the last SID waypoint.
        Dim index As Object = gATCFlightPlan.GetWaypointIndex(lastSidWpt, 0)
        gATCFlightPlan.InsertWptFPRoute(CInt(index + 1), vectorWpt)

        ' The next waypoint's track and distance now run from the vector point, and the vector
        ' point's own leg runs from the last SID waypoint.
        nextWpt.Track = CInt(vectorWpt.Position.BearingToMag(nextWpt.Position, magVar))
        nextWpt.TrackDistance = vectorWpt.Position(nextWpt.Position)
        vectorWpt.Track = CInt(lastSidWpt.Position.BearingToMag(vectorWpt.Position, magVar))
        vectorWpt.TrackDistance = lastSidWpt.Position(vectorWpt.Position)
    End Sub

End Class
