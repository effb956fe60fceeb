' Chooses an arrival approach for the destination and turns it into spoken clearances plus route
' changes. SetUpLandingRunway filters an airport's final approaches by runway name and type
' keyword, returning one approach or Nothing. The NDB and VOR/GPS setup subs follow the same
' sequence: resolve the airport, pick the approach, store it in the flight plan and rebuild the
' route, cap the speed, then build either a direct-to clearance or a vectored approach. Text
' returns through the ByRef sResp and sDirectToResp, and shared state lives in the globals gATC,
' gATCFlightPlan, gATCFlt and gAcft. The approach must be stored and the route rebuilt before any
' step reads its ActiveWaypoints.
Partial Public Class Controller

    ''' <summary>
    ''' Airport the setup subs work against; filled from the flight plan's destination when Airport
    ''' is Nothing at setup time.
    ''' </summary>
    Private m_Airport As Airport

    ''' <summary>
    ''' Returns the single final approach at cArr whose runway name equals cRnwyName and whose type
    ''' matches sAppType, or Nothing when none matches.
    ''' </summary>
    Private Function SetUpLandingRunway(cArr As Airport, cRnwyName As String, sAppType As String) As FINALApproach
        Dim oResults As List(Of FINALApproach)


        Trace.WriteLine("Available Runway at " & Now.ToLongTimeString)

        SetUpLandingRunway = Nothing

        'We have an available runway
        Dim oRnwy As Runway = cArr.GetRunway(cRnwyName)

        ' Only the five listed keywords are handled, and "GPS" maps to ApproachType.RNAV_GPS. Any
        ' other string leaves oResults as Nothing, so the function returns Nothing.
        Select Case sAppType

            Case "ILS"
                oResults = (From x In cArr.FINALApproaches
                            Where _
                                x.Type = ApproachType.ILS AndAlso _
                                x.Runway.Name = cRnwyName
                            Select x).ToList

            Case "NDB"
                oResults = (From x In cArr.FINALApproaches
                            Where _
                                x.Type = ApproachType.NDB AndAlso _
                                x.Runway.Name = cRnwyName
                            Select x).ToList

            Case "VOR"
                oResults = (From x In cArr.FINALApproaches
                            Where _
                                x.Type = ApproachType.VOR AndAlso _
                                x.Runway.Name = cRnwyName
                            Select x).ToList

            Case "VOR_DME"
                oResults = (From x In cArr.FINALApproaches
                            Where _
                                x.Type = ApproachType.VOR_DME AndAlso _
                                x.Runway.Name = cRnwyName
                            Select x).ToList

            Case "GPS"
                oResults = (From x In cArr.FINALApproaches
                            Where _
                                x.Type = ApproachType.RNAV_GPS AndAlso _
                                x.Runway.Name = cRnwyName
                            Select x).ToList
        End Select

        'Pick the runway
        If oResults Is Nothing OrElse oResults.Count = 0 Then
            Return Nothing

        ElseIf oResults.Count > 1 Then
            'Chose last AILES approach first
            oResults = (From x In oResults.ToList
                        Order By x.Type.ToString.ElementAt(0)
                        Select x).ToList
            ' Every entry already shares one type, so all sort keys are the same first letter. For
            ' two ILS approaches to the same runway, both keys are "I", the stable LINQ ordering
            ' keeps their FINALApproaches order, and Last returns the later one listed.
            SetUpLandingRunway = oResults.Last
        Else
            SetUpLandingRunway = oResults.First
        End If

    End Function

    ''' <summary>
    ''' Builds the NDB clearance. sResp is usually appended to, while sDirectToResp is replaced.
    ''' bJustRunway selects between the full direct-to handling and a runway-only path. bVector
    ''' chooses vectoring over a direct route to the approach's first waypoint.
    ''' </summary>
    Private Sub SetUpNDBApproach(ByRef sResp As String, ByRef sDirectToResp As String, ByVal bJustRunway As Boolean, ByVal bVector As Boolean)
        Try


            Trace.WriteLine("SetUp NDB Approach : " & Now.ToLongTimeString)

            ' Falls back to the flight plan's destination. With neither an airport nor a flight
            ' plan, the sub exits and leaves both responses untouched.
            If Airport Is Nothing AndAlso gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan IsNot Nothing Then
                m_Airport = gATCFlightPlan.DestinationAirport
            End If

            If Airport Is Nothing Then

                Exit Sub
            End If

            Dim oArrRnwy As Runway = Airport.ActiveArrivalRunway

            'Add the NDB approach
            If gForcePilotRunwaySelect AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso {ApproachType.NDB, ApproachType.NDB_DME}.Contains(gATCFlightPlan.ActiveApproachPlan.Type) Then
                'Force the pilot's choice
                gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
            Else
                'Get the NDB approach based on our takeoff decision
                gATC.AssignedApproach = gATCFlightPlan.RecommendedApproachPlan(ApproachType.NDB)
            End If

            'if we have selecte dour final approach update the related information
            Dim bModifFpl As Boolean = False

            Trace.WriteLine("Build Route : " & Now.ToLongTimeString)
            ' The assigned approach is written to the flight plan before BuildFPRoute(True), so
            ' the rebuilt route is built with it. If no approach was found, ActiveApproachPlan is
            ' set to Nothing as well.
            gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach
            gATCFlightPlan.BuildFPRoute(True)

            If gATC.AssignedApproach IsNot Nothing Then
                ' The intercept check and the runway assignment need a non-null approach. Later
                ' steps that use gATC.AssignedRunway depend on this assignment.
                gATC.AssignedApproach.CheckForInterceptCourseSegment(gAcft)
                gATC.AssignedRunway = gATC.AssignedApproach.Runway
            End If

            'If we are not cleared for landing, then set up the approach radials
            Dim newWpt As New FPWpt With {
                .Position = gAcft.Position,
                .TargetAltitude = gAcft.IndicatedAltitudeMSL,
                .Name = "Current Position",
                .OwnerType = FPWptOwnerType.Temporary,
                .Type = FPWaypointType.UserDefined
            }

            'Reset approach speed if needed
            If gAcft.TargetSpeed >= 200 AndAlso gATC.AssignedApproach IsNot Nothing AndAlso gAcft.Category >= AircraftCategory.C Then
                ' Caps the target speed only for category C or higher with an approach assigned.
                ' For example, 250 becomes 190, while 199 is left unchanged.
                gAcft.TargetSpeed = 190
            End If

            ' All clearance building requires an approach with at least one active waypoint.
            ' Otherwise the pilot is told to plan direct to the airport, and the airport's spoken
            ' name is appended to sResp.
            If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.ActiveWaypoints IsNot Nothing AndAlso gATC.AssignedApproach.ActiveWaypoints.Count > 0 Then

                Trace.WriteLine("Set up route : " & Now.ToLongTimeString)

                'Insert the approach, then if we need to play with the route, then let's create the direct to
                If Not bJustRunway Then
                    'Direct to the next approach waypoint if we get here.
                    'DIrect to the beacon if we can't vector
                    If Not bVector Then
                        If (bModifFpl) Then
                            sResp &= "CALINZ DIRECT TO " & gATC.AssignedApproach.Runway.SpokenName & " NDB " & gATC.AssignedApproach.Airport.SpokenName & "," & gArrRunwEx.SpokenName
                            sDirectToResp = "CALINZ, CONTINUE VECTORS TO FINAL FOR " & gATC.AssignedRunway.SpokenName & " NDB, " & gArrRunwEx.SpokenName
                        Else
                            ' sResp gains the direct-to phrase, while sDirectToResp is overwritten
                            ' with the cleared NDB approach wording for the approach's runway and
                            ' airport.
                            sResp &= "CALINZ DIRECT TO " & gArrRunwEx.SpokenName & "."
                            sDirectToResp = "CLEARED for a vectored arrival NDB approach to Runway " & gATC.AssignedApproach.Runway.GetSpokenName & " at " & gATC.AssignedApproach.Airport.SpokenName & ", "
                        End If

                        ' A direct-to route is added only when no STAR is active and the
                        ' approach's first waypoint is not already in the route. It runs from the
                        ' aircraft position through the next waypoint to that first waypoint. Both
                        ' responses then name that waypoint phonetically, and a wait of
                        ' gDirectToPauseSeconds starts.
                        If gATCFlightPlan.ActiveSTARPlan Is Nothing Then
                            If gATCFlightPlan.Route.Contains(gATC.AssignedApproach.ActiveWaypoints.First) = False Then

                                Dim oDirectToResult As DirectToResult = CreateDirectToFPL(gATCFlightPlan, gAcft.Position, gATCFlt.NextWaypoint, gATC.AssignedApproach.ActiveWaypoints.First, False)

                                sResp &= " DIRECT TO " & GeneratePhonetic(gATC.AssignedApproach.ActiveWaypoints.First.Identifier)
                                sDirectToResp &= " DIRECT TO " & GeneratePhonetic(gATC.AssignedApproach.ActiveWaypoints.First.Identifier)

                                gATCFlt.State.StartDirectToWait(gDirectToPauseSeconds)
                            End If
                        End If
                        'we are now responsible
                        If gATCFlt.State.State = FlightState.STARDescent Then
                            ' An aircraft still in STAR descent moves to STAR arrival once the
                            ' approach is set up; any other state is left alone.
                            gATCFlt.State.State = FlightState.STARArrival
                        End If
                    Else

                        'That's for the Jetway launch mainly
                        gApproachIsVectored = True
                        ' The vectoring heading is the next waypoint's track when there is one,
                        ' otherwise the aircraft's magnetic heading.
                        Dim lRequestedHeading As Integer = 0

                        If gATCFlt.NextWaypoint IsNot Nothing Then
                            lRequestedHeading = gATCFlt.NextWaypoint.Track
                        Else
                            lRequestedHeading = gAcft.MagHeading
                        End If

                        ' On success the runway is re-read from the approach and
                        ' SetupIntermediateDirection adds the turn instructions. The flight then
                        ' enters IFRVectoredArrival and stops waiting for vectors to start. On
                        ' failure both responses are replaced, not appended, with
                        ' gNoFinalApproachFound.
                        If gATC.AssignedApproach.SetUpVectoredApproach(gAcft.Position, lRequestedHeading, gATCFlightPlan) Then
                            gATC.AssignedRunway = gATC.AssignedApproach.Runway
                            'set directly the beacon
                            SetupIntermediateDirection(sResp, sDirectToResp, False)

                            'we are now responsible
                            gATCFlt.State.State = FlightState.IFRVectoredArrival
                            gATCFlt.IsAwaitingVectorStart = False
                        Else
                            sResp = gNoFinalApproachFound
                            sDirectToResp = gNoFinalApproachFound
                        End If
                    End If
                Else

                    ' In runway-only mode, the non-vectored case is handed entirely to
                    ' SetUpNonVectoredApproach. The vectored case repeats the vectoring steps used
                    ' by the full path.
                    If Not bVector Then


                        SetUpNonVectoredApproach(sResp, sDirectToResp)
                    Else
                        'That's for the Jetway launch mainly
                        gApproachIsVectored = True
                        Dim lRequestedHeading As Integer = 0

                        If gATCFlt.NextWaypoint IsNot Nothing Then
                            lRequestedHeading = gATCFlt.NextWaypoint.Track
                        Else
                            lRequestedHeading = gAcft.MagHeading
                        End If

                        If gATC.AssignedApproach.SetUpVectoredApproach(gAcft.Position, lRequestedHeading, gATCFlightPlan) Then
                            gATC.AssignedRunway = gATC.AssignedApproach.Runway
                            'set directly the beacon
                            SetupIntermediateDirection(sResp, sDirectToResp, False)
                            'we are now responsible
                            gATCFlt.State.State = FlightState.IFRVectoredArrival
                            gATCFlt.IsAwaitingVectorStart = False
                        Else
                            sResp = gNoFinalApproachFound
                            sDirectToResp = gNoFinalApproachFound
                        End If
                    End If

                End If
            Else: sResp &= "My mistake, plan direct to " & Me.Airport.SpokenName & " for approach."

            End If

        Catch ex As Exception
            ' Any exception ends the setup and is only traced. Responses and global state keep
            ' whatever was set before the failure.
            Trace.WriteLine("SetUp NDB Approach : PROBLEM")
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Same flow as the NDB setup for VOR-family approaches. A pilot-selected VOR, VOR_DME or
    ''' VORTAC plan is honoured when pilot runway selection is forced. Otherwise the recommendation
    ''' is always requested with ApproachType.VOR, whatever approach type the caller has in mind.
    ''' </summary>
    Private Sub SetUpVOROrGPSApproach(ByRef sResp As String, ByRef sDirectToResp As String, ByVal bJustRunway As Boolean, ByVal bVector As Boolean)
        Try


            Trace.WriteLine("SetUp VOR Approach : " & Now.ToLongTimeString)

            ' Uses the flight plan's destination as the airport when none is set yet. The sub
            ' exits below if that is still Nothing.
            If Airport Is Nothing Then
                If gATCFlightPlan IsNot Nothing Then
                    m_Airport = gATCFlightPlan.DestinationAirport
                End If

            End If

            If Airport Is Nothing Then
                Exit Sub
            End If

            Dim oArrRnwy As Runway = Airport.ActiveArrivalRunway

            'Add the VOR approach
            If gForcePilotRunwaySelect AndAlso gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso {ApproachType.VOR, ApproachType.VOR_DME, ApproachType.VORTAC}.Contains(gATCFlightPlan.ActiveApproachPlan.Type) Then
                'Force the pilot's choice
                gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
            Else
                'Get the VOR approach based on our takeoff decision
                gATC.AssignedApproach = gATCFlightPlan.RecommendedApproachPlan(ApproachType.VOR)
            End If

            'if we have selecte dour final approach update the related information
            Dim bModifFpl As Boolean = False

            Trace.WriteLine("Build Route : " & Now.ToLongTimeString)
            ' As in the NDB setup, the approach must become the active plan before the route is
            ' rebuilt, so the later waypoint checks see the new route.
            gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach
            gATCFlightPlan.BuildFPRoute(True)

            If gATC.AssignedApproach IsNot Nothing Then
                gATC.AssignedApproach.CheckForInterceptCourseSegment(gAcft)
                gATC.AssignedRunway = gATC.AssignedApproach.Runway
            End If

            'If we are not cleared for landing, then set up the approach radials
            Dim newWpt As New FPWpt With {
                .Position = gAcft.Position,
                .TargetAltitude = gAcft.IndicatedAltitudeMSL,
                .Name = "Current Position",
                .OwnerType = FPWptOwnerType.Temporary,
                .Type = FPWaypointType.UserDefined
            }

            'Reset approach speed if needed
            If gAcft.TargetSpeed >= 200 AndAlso gAcft.Category >= AircraftCategory.C AndAlso gATC.AssignedApproach IsNot Nothing Then
                ' Applies the same 190 cap as the NDB setup; the reordered conditions do not
                ' change the result.
                gAcft.TargetSpeed = 190
            End If

            ' The approach must have active waypoints. Otherwise the "My mistake" fallback text is
            ' appended to sResp.
            If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.ActiveWaypoints IsNot Nothing AndAlso gATC.AssignedApproach.ActiveWaypoints.Count > 0 Then

                Trace.WriteLine("Set up route : " & Now.ToLongTimeString)

                'Insert the approach, then if we need to play with the route, then let's create the direct to
                If Not bJustRunway Then
                    'Direct to the next approach waypoint if we get here.
                    'Direct to the beacon if we can't vector
                    If Not bVector Then
                        If (bModifFpl) Then
                            sResp &= "CALINZ DIRECT TO " & gATC.AssignedApproach.Runway.SpokenName & " VOR " & gATC.AssignedApproach.Airport.SpokenName & "," & gArrRunwEx.SpokenName
                            ' Unlike the NDB branch, both text variants here replace sDirectToResp
                            ' with a cleared VOR approach phrase.
                            sDirectToResp = "CLEARED for a vectored arrival VOR approach to Runway " & gATC.AssignedRunway.SpokenName & " at " & gATC.AssignedApproach.Airport.SpokenName & ", "
                        Else
                            sResp &= "CALINZ DIRECT TO " & gArrRunwEx.SpokenName & "."
                            sDirectToResp = "CLEARED for a vectored arrival VOR approach to Runway " & gATC.AssignedApproach.Runway.GetSpokenName & " at " & gATC.AssignedApproach.Airport.SpokenName & ", "

                        End If

                        ' The direct-to to the first approach waypoint is skipped when a STAR is
                        ' active or that waypoint is already on the route.
                        If gATCFlightPlan.ActiveSTARPlan Is Nothing Then
                            If gATCFlightPlan.Route.Contains(gATC.AssignedApproach.ActiveWaypoints.First) = False Then

                                Dim oDirectToResult As DirectToResult = CreateDirectToFPL(gATCFlightPlan, gAcft.Position, gATCFlt.NextWaypoint, gATC.AssignedApproach.ActiveWaypoints.First, False)

                                sResp &= " DIRECT TO " & GeneratePhonetic(gATC.AssignedApproach.ActiveWaypoints.First.Identifier)
                                sDirectToResp &= " DIRECT TO " & GeneratePhonetic(gATC.AssignedApproach.ActiveWaypoints.First.Identifier)

                                gATCFlt.State.StartDirectToWait(gDirectToPauseSeconds)
                            End If
                        End If
                        'we are now responsible
                        If gATCFlt.State.State = FlightState.STARDescent Then
                            gATCFlt.State.State = FlightState.STARArrival
                        End If

                    Else

                        'That's for the Jetway launch mainly
                        gApproachIsVectored = True

                        Dim lRequestedHeading As Integer = 0

                        If gATCFlt.NextWaypoint IsNot Nothing Then
                            lRequestedHeading = gATCFlt.NextWaypoint.Track
                        Else
                            lRequestedHeading = gAcft.MagHeading
                        End If

                        ' Vectoring success sets the runway, appends intermediate directions and
                        ' marks the flight as a vectored IFR arrival. Failure overwrites both
                        ' responses with gNoFinalApproachFound.
                        If gATC.AssignedApproach.SetUpVectoredApproach(gAcft.Position, lRequestedHeading, gATCFlightPlan) Then
                            gATC.AssignedRunway = gATC.AssignedApproach.Runway
                            'set directly the beacon
                            SetupIntermediateDirection(sResp, sDirectToResp, False)
                            'we are now responsible
                            gATCFlt.State.State = FlightState.IFRVectoredArrival
                            gATCFlt.IsAwaitingVectorStart = False
                        Else
                            sResp = gNoFinalApproachFound
                            sDirectToResp = gNoFinalApproachFound
                        End If
                    End If
                Else

                    If Not bVector Then


                        ' Runway-only, non-vectored setup is left wholly to
                        ' SetUpNonVectoredApproach, with the same ByRef responses.
                        SetUpNonVectoredApproach(sResp, sDirectToResp)
                    Else
                        'That's for the Jetway launch mainly
                        gApproachIsVectored = True

                        Dim lRequestedHeading As Integer = 0

                        If gATCFlt.NextWaypoint IsNot Nothing Then
                            lRequestedHeading = gATCFlt.NextWaypoint.Track
                        Else
                            lRequestedHeading = gAcft.MagHeading
                        End If

                        If gATC.AssignedApproach.SetUpVectoredApproach(gAcft.Position, lRequestedHeading, gATCFlightPlan) Then
                            gATC.AssignedRunway = gATC.AssignedApproach.Runway
                            'set directly the beacon
                            SetupIntermediateDirection(sResp, sDirectToResp, False)
                            'we are now responsible
                            gATCFlt.State.State = FlightState.IFRVectoredArrival
                            gATCFlt.IsAwaitingVectorStart = False
                        Else
                            sResp = gNoFinalApproachFound
                            sDirectToResp = gNoFinalApproachFound
                        End If
                    End If

                End If
            Else: sResp &= "My mistake, plan direct to " & Me.Airport.SpokenName & " for approach."

            End If

        Catch ex As Exception
            ' Exceptions are logged with their full text and otherwise swallowed, so callers get
            ' no signal beyond partially built responses.
            Trace.WriteLine("SetUp VOR/GPS Approach : PROBLEM")
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

End Class
