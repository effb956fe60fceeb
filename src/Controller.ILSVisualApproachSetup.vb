' Assigns arrival approaches for the ATC controller: an ILS or localizer approach, a SiTi
' approach, or a VFR traffic pattern to a chosen runway. Each setup picks an ApproachPlan and
' stores it in gATC.AssignedApproach together with AssignedRunway and AssignedApproachType. When
' asked to start at once, it either calls SetUpNonVectoredApproach, or takes a heading and calls
' SetUpVectoredApproach and then SetupVectorsApproach, advancing the flight state. Spoken text and
' suggested responses build up in a pair of ByRef strings. Exceptions are written to Trace and not
' raised, so a failure part way through leaves whatever was already assigned.
Imports P2A2021
Partial Public Class Controller
    ''' <summary>
    ''' Gives the reference point for vectoring. When there is no aircraft or it is on the ground,
    ''' the point comes from the GPS plan: the last STAR waypoint, else the last route waypoint,
    ''' else the top-of-descent waypoint. In the air it is the aircraft's own position.
    ''' </summary>
    Public Function GetVectorStartPosition() As GeoPoint

        If gAcft Is Nothing OrElse gAcft.OnGround Then
            ' Validate is run when there is no TOD waypoint, so the final fallback has a chance to
            ' be filled before it is read.
            If gGPSFlightPlan.TODWaypoint Is Nothing Then
                gGPSFlightPlan.Validate()
            End If
            If gGPSFlightPlan.ActiveSTARPlan IsNot Nothing Then
                Return gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.Last.Position
            ElseIf gGPSFlightPlan.ActiveRouteWpts.Count > 0 Then
                Return gGPSFlightPlan.ActiveRouteWpts.Last.Position
            Else
                Return gGPSFlightPlan.TODWaypoint.Position
            End If
        Else
            Return gAcft.Position
        End If

    End Function
    ''' <summary>
    ''' Airport cached by the setup routines; it is set only while still Nothing, so the first
    ''' runway's airport sticks.
    ''' </summary>
    Private _Airport As Airport
    ''' <summary>
    ''' On a lookup failure the message is appended to tRtn and SugRes is set to "ATC_Runways". A
    ''' failed vector setup replaces tRtn instead of appending to it.
    ''' </summary>
    Public Sub SetUpILSApproach(ByRef tRtn As String, ByRef SugRes As String, Rwy As Runway, Vectors As Boolean, StartApproachNow As Boolean)
        Try
            '** PART I **
            '** Finding and Creating Airport, ApproachPlan, FlightPlan **
            Dim rRwy As Runway = Nothing

            Trace.WriteLine("*** ATC_APPR_ILS 1 ***" & Rwy?.Name & ", " & Rwy?.Airport?.ICAO_Code & ", " & Now.ToLongTimeString)


            ' A missing runway ends the call without any message.
            If Rwy Is Nothing Then

                Exit Sub

            ElseIf _Airport Is Nothing Then
                If Rwy.Airport IsNot Nothing Then
                    _Airport = Rwy.Airport
                End If
            End If

            Dim rAPPR As ApproachPlan

            ' For a runway with ILS entries, the recommended ILS plan is assigned directly,
            ' preferring the STAR when the ATC plan has one. If no plan comes back,
            ' AssignedApproach becomes Nothing and the check further down ends the call silently.
            If Rwy.ILSs.Count > 0 Then
                rRwy = Rwy

                ' As in FltPlan.RecommendedApproachPlan, the recommended STAR is used when the plan has one.
                rAPPR = Rwy.Airport.GetRecommendedApproachPlan(rRwy.Name, "ILS", gATCFlightPlan, gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan IsNot Nothing)
                gATC.AssignedApproach = rAPPR
            Else

                ' An existing assignment is kept when it is an LDA, ILS, localizer or back-course
                ' approach to this same runway. Any other case searches the runway's final
                ' approaches.
                If gATC.AssignedApproach Is Nothing OrElse Not {ApproachType.LDA, ApproachType.ILS, ApproachType.LocalizerOnly, ApproachType.Localizer_Backcourse}.Contains(gATC.AssignedApproach.Type) OrElse gATC.AssignedApproach.RunwayName <> Rwy.Name Then

                    '  Runway in question is CLOSED. Or doesn't have ILS, LDA().
                    If Rwy.FINALApproaches.Where(Function(fa) New ApproachType() {ApproachType.ILS, ApproachType.LDA, ApproachType.LocalizerOnly}.Contains(fa.Type)).Select(Function(fa) fa).ToList.Count = 0 Then
                        ' None of the runway's finals is ILS, LDA or LocalizerOnly, so nothing is
                        ' assigned.
                        tRtn &= "Unable to find an ILS-equipped runway that is active " & Rwy.SpokenName & ". Confirm that your specified Runway is equipped and/or active."

                        SugRes = "ATC_Runways"
                        Exit Sub

                    End If
                    rRwy = Rwy
                    rAPPR = Airport.GetRecommendedApproachPlan(rRwy.Name, "ILS", gATCFlightPlan, gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan IsNot Nothing)

                    'I need to get the Assigned APPR/RWY to match the runway specified by the User
                    ' This is okay becuase the User SPECIFIED the Runway they wanted to land onto,
                    '   we KNOW we have and ILS, and we don't want to change the Red Squawk expectations
                    '   for this Approach to something different than what was specified (if it can't
                    '   be flown, then no change).
                    If rAPPR Is Nothing Then rAPPR = Airport.GetRecommendedApproachPlan(rRwy.Name, "LocalizerOnly", gATCFlightPlan, gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan IsNot Nothing)


                    ' The assigned approach changes only when the ILS or LocalizerOnly lookup
                    ' found a plan; otherwise the earlier assignment stays.
                    If rAPPR IsNot Nothing Then gATC.AssignedApproach = rAPPR
                Else
                    ' The existing assignment already fits, so its own runway is used.
                    rRwy = gATC.AssignedApproach.Runway
                End If
            End If

            If rRwy IsNot Nothing Then
                If gATC.AssignedApproach Is Nothing Then
                    Exit Sub
                End If

                ' Init fills the active waypoints when empty, so the route built below contains
                ' the approach legs.
                If gATC.AssignedApproach.ActiveWaypoints Is Nothing OrElse
                    gATC.AssignedApproach.ActiveWaypoints.Count = 0 Then
                    gATC.AssignedApproach.Init()
                End If
                ' Without an ATC plan the GPS plan is used; with neither there is nothing to
                ' attach the approach to.
                If gATCFlightPlan Is Nothing Then
                    If gGPSFlightPlan Is Nothing Then
                        Exit Sub
                    Else
                        gATCFlightPlan = gGPSFlightPlan
                    End If
                End If
                ' The approach must be set before BuildFPRoute, because the rebuilt route takes
                ' its approach legs from it.
                gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach
                gATCFlightPlan.BuildFPRoute()
                gATC.AssignedRunway = gATC.AssignedApproach.Runway
                ' The type is recorded as ILS even when a LocalizerOnly plan was chosen.
                gATC.AssignedApproachType = ApproachType.ILS
            Else

                tRtn &= "Unable to find a runway you specify to land onto. "

                SugRes = "ATC_Runways"
                Exit Sub

            End If
            ' Without StartApproachNow, the approach is assigned and routed but not begun.
            If StartApproachNow Then
                ' end section set up ILS

                If Vectors = False Then
                    SetUpNonVectoredApproach(tRtn, SugRes)
                Else
                    gApproachIsVectored = True
                    ' The heading to hold is the next waypoint's track when one exists, else the
                    ' aircraft's magnetic heading.
                    Dim rHdg As Integer = 0
                    If gATCFlt.NextWaypoint IsNot Nothing Then
                        rHdg = gATCFlt.NextWaypoint.Track
                    Else
                        rHdg = gAcft.MagHeading
                    End If
                    ' The flight moves to IFRVectoredArrival only when the plan accepts vectoring
                    ' from the current position and heading.
                    If gATC.AssignedApproach.SetUpVectoredApproach(gAcft.Position, rHdg, gATCFlightPlan) Then
                        gATC.AssignedRunway = gATC.AssignedApproach.Runway
                        SetupVectorsApproach(tRtn, SugRes, False)
                        gATCFlt.State.State = FlightState.IFRVectoredArrival
                        gATCFlt.IsAwaitingVectorStart = False
                    Else
                        tRtn = "Unable to set up a Vectored Visual Approach at this time, while holding your current heading."
                        SugRes = "ATC_Continue"
                    End If
                End If
            End If
        Catch ex As Exception
            ' Assignments made before the exception stay in place.
            Trace.WriteLine("*** SetUpILSApproach ***")
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Assigns a SiTi approach, using the same start-up sequence as the ILS setup. An existing
    ''' approach is kept when its trimmed type name is "SiTi Rwy 34 RS" or "LDA" and it serves the
    ''' same runway.
    ''' </summary>
    Private Sub SetUpSiTiApproach(ByRef tSayIt As String, ByRef tSugResp As String, Rwy As Runway, Vectors As Boolean, StartApproachNow As Boolean)

        Try
            Trace.WriteLine("*** ATC_APPR_SiTi 1 ***" & Now.ToLongTimeString)

            If Not gATC.AssignedApproach Is Nothing AndAlso {"SiTi Rwy 34 RS", "LDA"}.Contains(gATC.AssignedApproach.ApproachTypeName.Trim) AndAlso
                Rwy IsNot Nothing AndAlso gATC.AssignedApproach.RunwayName = Rwy.Name Then
                ' the assigned approach already fits this runway

            ElseIf Rwy Is Nothing Then
                Exit Sub
            Else

                ' Fills the cached airport from the runway when none is known yet.
                If Airport Is Nothing Then
                    _Airport = Rwy.Airport
                End If

                ' Candidates are VisualStraightIn finals with a name, belonging to this runway and
                ' marked SiTi blue/red capable. The first match becomes the approach.
                Dim aFINAL As List(Of FINALApproach) = Rwy.FINALApproaches.Where(Function(fa) fa.ApprType = ApproachType.VisualStraightIn AndAlso
                                                                                               fa.ApprName IsNot Nothing AndAlso
                                                                                               Rwy.Equals(fa.Runway) AndAlso
                                                                                               fa.IsSiTiBlueRedCapable).Select(Function(fa) fa).ToList
                ' ToList never yields Nothing, so the count test is the one that matters.
                If aFINAL Is Nothing OrElse aFINAL.Count = 0 Then
                    tSayIt &= "Unable to find a SiTi approach for runway " & Rwy.SpokenName & ". Confirm that your specified Runway is equipped and/or active."
                    tSugResp = "ATC_Runways"
                    Exit Sub
                Else
                    gATC.AssignedApproach = New ApproachPlan(aFINAL(0))
                    ' The new plan is initialised with the second Init argument set; the plain
                    ' Init below runs only if that left no active waypoints.
                    gATC.AssignedApproach.Init(, True)
                End If

            End If

            If gATC.AssignedApproach IsNot Nothing Then

                If gATC.AssignedApproach.ActiveWaypoints Is Nothing OrElse gATC.AssignedApproach.ActiveWaypoints.Count = 0 Then
                    gATC.AssignedApproach.Init()
                End If
                gATC.AssignedRunway = gATC.AssignedApproach.Runway
                ' SiTi approaches are recorded as GPS type.
                gATC.AssignedApproachType = ApproachType.GPS
            Else
                Exit Sub
            End If
            If StartApproachNow Then
                If Vectors = False Then
                    SetUpNonVectoredApproach(tSayIt, tSugResp)
                Else
                    gApproachIsVectored = True
                    Dim rHdg As Integer = 0
                    If gATCFlt.NextWaypoint IsNot Nothing Then
                        rHdg = gATCFlt.NextWaypoint.Track
                    Else
                        rHdg = gAcft.MagHeading
                    End If
                    If gATC.AssignedApproach.SetUpVectoredApproach(gAcft.Position, rHdg, gATCFlightPlan) Then
                        gATC.AssignedRunway = gATC.AssignedApproach.Runway
                        SetupVectorsApproach(tSayIt, tSugResp, False)
                        gATCFlt.State.State = FlightState.IFRVectoredArrival
                        gATCFlt.IsAwaitingVectorStart = False
                    Else
                        tSayIt = "Unable to set up a Vectored Visual Approach at this time, while holding your current heading."
                        tSugResp = "ATC_Continue"
                    End If
                End If
            End If

        Catch ex As Exception
            Trace.WriteLine("*** ATC_APPR_SiTi Start Approach site hit an exception ***")
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a plan for the given runway, or for the airport's first arrival runway. It tries an
    ''' ILS final first, then LDA, then LocalizerOnly. If none exists, it uses a "Traffic Pattern"
    ''' VisualStraightIn final on the currently assigned runway.
    ''' </summary>
    Private Function CreateSiTiRedApproachPlan(pAirport As Airport, Optional pRunway As Runway = Nothing) As ApproachPlan

        Trace.WriteLine("*** ATC_APPR_SiTi 1 ***" & Now.ToLongTimeString)

        'Create a ApproachPlan of any old type
        Dim rRwy As Runway = pRunway
        If rRwy Is Nothing Then
            rRwy = pAirport.ArrivalRunways.FirstOrDefault
        End If
        Dim rFinal As FINALApproach = GetAirportFinalApproach(pAirport, rRwy.Name, "ILS")
        If rFinal Is Nothing Then
            rFinal = GetAirportFinalApproach(pAirport, rRwy.Name, "LDA")
        End If
        If rFinal Is Nothing Then
            rFinal = GetAirportFinalApproach(pAirport, rRwy.Name, "LocalizerOnly")
        End If

        If rFinal IsNot Nothing Then
            ' The final's approach route is filled if empty, before its transition name is read
            ' below.
            If rFinal.ActiveApproachRoute.Count = 0 Then
                rFinal.SetActiveApproachRoute()
            End If
            rRwy = rFinal.Runway
        End If
        If rFinal Is Nothing Then
            rFinal = New FINALApproach With {.ApprName = "Traffic Pattern",
                                             .ApprType = ApproachType.VisualStraightIn,
                                             .ActiveAPPRTransition = Nothing,
                                             .RunwayName = gATC.AssignedRunway.Name}
        End If
        Dim rAppr As New ApproachPlan

        ' The returned plan is built from names only (approach, transition, runway) through
        ' InitApproach.
        rAppr.InitApproach(pAirport, rFinal.ApprName, rFinal.ActiveApproachTransitionName, rFinal.RunwayName)
        Return rAppr
    End Function

    ''' <summary>
    ''' Needs either a known airport or an ATC flight plan. Without a plan, one is created with the
    ''' airport as both departure and destination, taking the nearest airport when none is cached.
    ''' </summary>
    Private Sub SetUpVFRPattern(ByRef tSayIt As String, ByRef tSugResp As String, Rwy As Runway, UseSiTiPattern As Boolean, StartApproachNow As Boolean, Optional PromptForEachWaypoint As Boolean = True)
        Try
            Trace.WriteLine("***SetUpVFRPattern Start***" & Now.ToLongTimeString)
            If Airport Is Nothing AndAlso gATCFlightPlan Is Nothing Then
                Exit Sub
            End If
            If gATCFlightPlan Is Nothing Then
                If Airport Is Nothing Then
                    If gAcft IsNot Nothing Then
                        _Airport = gAcft.NearestAirport
                    End If
                End If
                gATCFlightPlan = New FltPlan With {
                    .DepartureAirport = Airport,
                    .DestinationAirport = Airport
                }
            End If
            ' With a plan but no cached airport, the plan's destination is used.
            If Airport Is Nothing Then
                _Airport = gATCFlightPlan.DestinationAirport
            End If

            If Rwy IsNot Nothing Then
                gATC.AssignedRunway = Rwy
            End If
            gATC.AssignedApproachType = ApproachType.VisualStraightIn
            ' Adds the trigger on every call, whichever branch follows.
            gATCFlt.State.LongHandledTriggers.Add("ATC_APPR_SiTiVFR")

            ' A plain VFR pattern is built from the aircraft position and marked
            ' ClearedForApproach straight away; this branch never starts vectoring.
            If UseSiTiPattern = False Then

                'Take the first default VFR Pattern for the assigned runway
                Dim aFPl As FINALApproach

                aFPl = gATCFlightPlan.DestinationAirport.CreateVFRApproach(gAcft.Position, gATC.AssignedRunway, gATC.AssignedApproachType)
                gATC.AssignedApproach = New ApproachPlan(aFPl)

                ' The suggestion is seeded only when empty, then the runway entry is appended. For
                ' example, an empty tSugResp becomes "ATC_NULL_NULL_FPL" followed directly by
                ' "LR_", the spoken runway name and ", ".
                If String.IsNullOrEmpty(tSugResp) Then
                    tSugResp = "ATC_NULL_NULL_FPL"
                End If
                tSayIt &= "Setting up a Visual Flight Rules Pattern to Runway " & gATC.AssignedRunway.SpokenName
                tSugResp &= "LR_" & gATC.AssignedRunway.SpokenName & ", "

                gATCFlt.State.State = FlightState.ClearedForApproach

            Else
                ' IFR arrival operations are set up when the airport runs VFR or the IFR arrival
                ' setup has not finished.
                If Airport.AirportOperationsType = FlightPlanType.VFR OrElse Not gATC.IFRArrivalSetupComplete Then
                    Airport.SetUpIFRArrivalOperations(gATCFlightPlan, Rwy, True)
                End If

                ' An approach that is already VisualStraightIn is reused unchanged.
                If gATC.AssignedApproach Is Nothing OrElse gATC.AssignedApproach.Type <> ApproachType.VisualStraightIn Then

                    Dim SiTiApproachPlan As ApproachPlan = CreateSiTiRedApproachPlan(Airport, Rwy)
                    Dim TFCPattern As ApproachPlan

                    ' First try a SiTi, if available.
                    If SiTiApproachPlan.Type <> 0 AndAlso SiTiApproachPlan.ActiveWaypoints.Count >= 3 Then
                        If SiTiApproachPlan.Type <> ApproachType.VisualStraightIn Then
                            ' A clone is relabelled, so the plan returned by
                            ' CreateSiTiRedApproachPlan is left as it was.
                            TFCPattern = CType(SiTiApproachPlan.Clone, ApproachPlan)
                            TFCPattern.Type = ApproachType.VisualStraightIn
                            TFCPattern.FINALApproach.ApprType = ApproachType.VisualStraightIn
                            Dim L As Integer = TFCPattern.ActiveWaypoints.Count
                            ' The waypoints before the last one are renamed, counting backward.
                            ' With five waypoints, indices 3, 2 and 1 become FAFIC24, FAFIC30 and
                            ' FAFIC36. With exactly three, indices 1 and 0 become FAFIC24 and
                            ' FAFIC36. The last waypoint keeps its name, and the three-waypoint
                            ' minimum keeps L-4 at zero or above.
                            If L > 3 Then
                                TFCPattern.ActiveWaypoints(L - 2).Name = "FAFIC24"
                                TFCPattern.ActiveWaypoints(L - 2).Via = "(VFR)"
                                TFCPattern.ActiveWaypoints(L - 3).Name = "FAFIC30"
                                TFCPattern.ActiveWaypoints(L - 3).Via = "(VFR)"
                                TFCPattern.ActiveWaypoints(L - 4).Name = "FAFIC36"
                                TFCPattern.ActiveWaypoints(L - 4).Via = "(VFR)"
                            ElseIf L = 3 Then
                                TFCPattern.ActiveWaypoints(L - 2).Name = "FAFIC24"
                                TFCPattern.ActiveWaypoints(L - 2).Via = "(VFR)"
                                TFCPattern.ActiveWaypoints(L - 3).Name = "FAFIC36"
                                TFCPattern.ActiveWaypoints(L - 3).Via = "(VFR)"
                            End If
                        Else
                            TFCPattern = SiTiApproachPlan
                        End If
                    Else
                        'try a Nonsited VFRApproach 
                        Dim VFRWaypoint As FINALApproach = Airport.CreateVFRApproach(gAcft.Position, gATC.AssignedRunway, ApproachType.VisualStraightIn)
                        ' Fallback: a VFR approach built from the aircraft position to the
                        ' assigned runway.
                        TFCPattern = New ApproachPlan(VFRWaypoint)
                    End If
                    gATC.AssignedApproach = TFCPattern

                End If

                ' In the SiTi branch, starting means vectoring. PromptForEachWaypoint is passed
                ' through, and success sets VectoredVisualApproach.
                If StartApproachNow Then
                    gApproachIsVectored = True
                    Dim rHdg As Integer = 0
                    If gATCFlt.NextWaypoint IsNot Nothing Then
                        rHdg = gATCFlt.NextWaypoint.Track
                    Else
                        rHdg = gAcft.MagHeading
                    End If
                    If gATC.AssignedApproach.SetUpVectoredApproach(gAcft.Position, rHdg, gATCFlightPlan) Then
                        gATC.AssignedRunway = gATC.AssignedApproach.Runway

                        SetupVectorsApproach(tSayIt, tSugResp, PromptForEachWaypoint)

                        gATCFlt.State.State = FlightState.VectoredVisualApproach
                        gATCFlt.IsAwaitingVectorStart = False
                    Else
                        ' Replaces the accumulated text rather than adding to it.
                        tSayIt = "Unable to set up a Vectored Visual Approach at this time, while holding your current heading."
                        tSugResp = "ATC_Continue"
                    End If
                End If
            End If

        Catch ex As Exception
            ' Anything already assigned, including the added trigger, stays after an exception.
            Trace.WriteLine("*** ATC_APPR_SiTiVFR Site ***")
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

End Class
