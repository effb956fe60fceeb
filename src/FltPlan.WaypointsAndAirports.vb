Imports System.ServiceModel
Imports FSClasses
Imports PFPX.Flightdata.WindData
Imports SharpDX.DirectInput

Partial Public Class FltPlan

    Private IsValidating As Boolean

    ''' <summary>
    ''' Add a waypoint for this Airport to the Route, returning a new FPWpt to allow customisation by the caller.
    ''' </summary>
    ''' <param name="Apt">The Airport FPWaypoint to add to the flight plan.</param>
    ''' <returns>A newly-created FPWpt that can be further modified by the code.</returns>
    Public Function AddWaypoint(Apt As Airport) As FPWpt
        Dim Wpt As New FPWpt(Apt)
        ' When the route is empty, this airport becomes the first entry and its Via is cleared.
        If Route.Count = 0 Then
            Wpt.Via = ""
        End If

        Me.AddWaypoint(Wpt)

        Return Wpt
    End Function

    ''' <summary>
    ''' Add a waypoint for this VOR to the Route, returning a new FPWpt to allow customisation by the caller.
    ''' </summary>
    ''' <param name="VOR">The VOR FPWaypoint to add to the flight plan.</param>
    ''' <returns>A newly-created FPWpt that can be further modified by the code.</returns>
    Public Function AddWaypoint(VOR As VOR) As FPWpt
        Dim Wpt As New FPWpt(VOR)

        AddWaypoint(Wpt)

        Return Wpt
    End Function

    ''' <summary>
    ''' Add a waypoint for this NDB to the Route, returning a new FPWpt to allow customisation by the caller.
    ''' </summary>
    ''' <param name="NDB">The NDB FPWaypoint to add to the flight plan.</param>
    ''' <returns>A newly-created FPWpt that can be further modified by the code.</returns>
    Public Function AddWaypoint(NDB As NDB) As FPWpt
        Dim Wpt As New FPWpt(NDB)

        AddWaypoint(Wpt)

        Return Wpt
    End Function

    ''' <summary>
    ''' Returns the new index, or -1 when the waypoint is not in ActiveRouteWpts or is already
    ''' first.
    ''' </summary>
    Public Function MoveWaypointUp(Wpt As FPWpt) As Integer

        Dim index = ActiveRouteWpts.IndexOf(Wpt)
        If index <= 0 Then
            Return -1
        End If
        If index >= ActiveRouteWpts.Count Then
            Return -1
        End If

        ' Removing before inserting means the target index is just index - 1: moving the item at 3
        ' puts it at 2, ahead of the one that was at 2.
        Me.RemoveActiveRouteWaypointAt(index)
        index -= 1
        Me.InsertActiveRouteWaypoint(index, Wpt)

        Return index

    End Function

    ''' <summary>
    ''' Returns the new index, or -1 when the waypoint is not found or is already last.
    ''' </summary>
    Public Function MoveWaypointDn(Wpt As FPWpt) As Integer

        Dim index = ActiveRouteWpts.IndexOf(Wpt)
        If index <= -1 Then
            Return -1
        End If
        ' The last item is refused, so index + 1 never exceeds the count of the shortened list at
        ' the insert below.
        If index >= ActiveRouteWpts.Count - 1 Then
            Return -1
        End If

        ' After the removal the list is one shorter, so inserting at index + 1 puts it after its
        ' old neighbour: moving A in [A,B,C] gives [B,A,C].
        Me.RemoveActiveRouteWaypointAt(index)
        index += 1
        Me.InsertActiveRouteWaypoint(index, Wpt)

        Return index

    End Function

    Private Sub GetDepTopArrAirport()
        'Find the Dep Airport, if any, and set the appropriate property

        If Me.Route.Count <= 0 Then Exit Sub

        ' The departure is taken only from the first entry, and only when that entry is an
        ' airport.
        If Me.Route(0).Type = FPWaypointType.Airport Then
            DepartureAirport = FlightData.GetAirport(Route(0).Identifier, True, True)
            If DepartureAirport IsNot Nothing Then DepartureAirportICAOCode = DepartureAirport.ICAO_Code
            RaiseEvent DepartureAirportChanged(Me.DepartureAirport)
        End If

        'Find the Dest Airport, if any, and set the appropriate property
        If Me.Route.Count <= 1 Then Exit Sub

        If Me.Route.Last.Type = FPWaypointType.Airport Then
            DestinationAirport = FlightData.GetAirport(Route.Last.Identifier, True, True)
            If DestinationAirport IsNot Nothing Then DestinationAirportICAOCode = DestinationAirport.ICAO_Code
            RaiseEvent DestinationAirportChanged(Me.DestinationAirport)
        End If
    End Sub

    Public Function SetDepartureAirport(Apt As Airport, Optional BuildFPL As Boolean = True)
        'This Sub is called with Apt being the new Departure Airport. If the new airport is nothing then the
        'principal purpose of this sub is to remove any existing departure airport FPWpt from the Route.
        Dim DepAirWpt As FPWpt = Nothing
        If Me.DepartureAirport IsNot Nothing Then
            'The current flightplan has a Departure Airport
            Dim index = Route.FindIndex(Function(x) x.OwnerType = FPWptOwnerType.DepartureAirport)
            If index > -1 Then
                'Therefore remove it from the route.
                Route.RemoveAt(index)
                ActiveSIDPlan = Nothing
            End If
        End If
        If Apt IsNot Nothing Then
            'The new departure airport isn't nothing (ie this call isn't specifying the removal of the current Depart Apt)
            'Therefore create a FlightPlan FPWpt for the new Depart Apt
            DepAirWpt = New FPWpt(Apt)
            DepAirWpt.OwnerType = FPWptOwnerType.DepartureAirport
            DepartureAirport = Apt
            DepartureAirportICAOCode = Apt.ICAO_Code
            ' The departure waypoint always goes at the head of the route.
            Route.Insert(0, DepAirWpt)
        Else
            DepartureAirport = Nothing
            DepartureAirportICAOCode = ""
        End If

        ' The event is raised whether an airport was set or cleared.
        RaiseEvent DepartureAirportChanged(Me.DepartureAirport)

        If BuildFPL Then
            Call BuildFPRoute(False)
        End If

        Return DepAirWpt
    End Function

    Private Sub SetDepartureAirport(Icao As String, Optional BuildFPL As Boolean = True)
        If String.IsNullOrEmpty(Icao) Then
            ' An empty code clears the departure and always rebuilds the route, whatever BuildFPL
            ' says.
            Call SetDepartureAirport(DirectCast(Nothing, Airport), True)
            Exit Sub
        End If

        Dim Apt = FlightData.GetAirport(Icao, True, True)
        If Apt IsNot Nothing Then
            SetDepartureAirport(Apt, BuildFPL)
        Else
            ' An ICAO code that is not found clears the departure airport.
            SetDepartureAirport(DirectCast(Nothing, Airport), BuildFPL)
        End If
    End Sub

    Public Function SetDestinationAirport(Apt As Airport, Optional BuildFPL As Boolean = True) As FPWpt
        'This Sub is called with Apt being the new Destination Airport. If the new airport is nothing then the
        'principal purpose of this sub is to remove any existing destination airport FPWpt from the Route.
        Dim DestAirWpt As FPWpt = Nothing
        If Me.DestinationAirport IsNot Nothing Then
            'The current flightplan has a Destination Airport
            Dim index = Route.FindLastIndex(Function(x) x.OwnerType = FPWptOwnerType.DestinationAirport)
            If index > -1 Then
                'Therefore remove it from the route.
                Route.RemoveAt(index)
                DestinationAirport = Nothing
                ActiveSTARPlan = Nothing
                ActiveApproachPlan = Nothing
            End If
        End If
        If Apt IsNot Nothing Then
            'The new destination airport isn't nothing (ie this call isn't specifying the removal of the current Dest Apt)
            'Therefore create a FlightPlan FPWpt for the new Dest Apt
            DestAirWpt = New FPWpt(Apt)
            DestAirWpt.OwnerType = FPWptOwnerType.DestinationAirport
            DestinationAirport = Apt
            DestinationAirportICAOCode = Apt.ICAO_Code
            Route.Add(DestAirWpt)
        Else
            DestinationAirport = Nothing
            DestinationAirportICAOCode = ""
        End If

        RaiseEvent DestinationAirportChanged(Me.DestinationAirport)

        If BuildFPL Then
            Call BuildFPRoute(False)
        End If

        Return DestAirWpt
    End Function

    Private Sub SetDestinationAirport(Icao As String, Optional BuildFPL As Boolean = True)
        If String.IsNullOrEmpty(Icao) Then
            ' An empty code clears the destination and always rebuilds the route, whatever
            ' BuildFPL says.
            Call SetDestinationAirport(DirectCast(Nothing, Airport), True)
            Exit Sub
        End If

        Dim Apt = FlightData.GetAirport(Icao, True, True)
        If Apt IsNot Nothing Then
            SetDestinationAirport(Apt, BuildFPL)
        Else
            SetDestinationAirport(DirectCast(Nothing, Airport), BuildFPL)
        End If
    End Sub

    ''' <summary>
    ''' Gets the index of a wpt in the Route list; the search can optionally be started at a specified index, allowing for duplicate wpts to be found.
    ''' </summary>
    ''' <param name="Wpt">Required. The wpt to find</param>
    ''' <param name="StartIndex">Optional. The index at which to start the search, allowing for finding the nth occurrence of the wpt if required</param>
    ''' <returns>The index of the wpt if found or -1 if not found. If the wpt is null, -1 will be returned</returns>
    Public Function GetWaypointIndex(Wpt As FPWpt, Optional StartIndex As Integer = 0)
        If Wpt Is Nothing Then Return -1

        ' The order matters: an exact match first, then a match by position, then, for unnamed
        ' points, any plan point. StartIndex must lie between 0 and Route.Count, or List.IndexOf
        ' throws.
        Dim index = Route.IndexOf(Wpt, StartIndex)        'Look for an identical wpt, starting at StartIndex
        If index > -1 Then Return index                   'If it has already been found in the Route, return the index 

        index = Route.FindIndex(StartIndex, Function(x) x.PosMatches(Wpt.Position))     'If not, try to find a wpt at a matching geographic position
        If index > -1 Then Return index                                                 'If found, return the index

        If Wpt.Identifier = NoNameEnteredByUser Then
            index = Route.FindIndex(StartIndex, Function(x) x.IsPlanPoint)  'If the specified wpt is an unnamed plan point and we didn't find it at the same position, try to find another plan point
            If index > -1 Then Return index                                 'If we find one, return the index
        End If

        Return -1   'If all else fails, the wpt isn't in the Route
    End Function

    Public ReadOnly Property NearestWaypoint(Pos As GeoPoint) As FPWpt
        Get
            If Route Is Nothing Then Return Nothing
            If Route.Count = 0 Then Return Nothing

            ' OrderBy is stable, so when two entries tie on CrossTrackErrorDistNM the earlier one
            ' in the route wins.
            Return (From wpt As FPWpt In Route Order By wpt.CrossTrackErrorDistNM(Pos) Select wpt).FirstOrDefault
        End Get
    End Property

    ''' <summary>
    ''' Route needs at least two entries. With no position, the second route entry is returned.
    ''' </summary>
    Public Function FindNextWaypoint(Pos As GeoPoint, Optional AcftMagHdg As Integer = 0) As FPWpt
        'Just returns nothing during initialisation (because Setting up the FS Aircraft calls this function before Route has something in it)
        If Route.Count < 2 Then Return Nothing
        If Pos Is Nothing Then Return Route(1)
        Dim NearestWpt As FPWpt = Nothing
        ' The list holds each entry's SubsequentWaypoint, so it depends on the links Validate sets
        ' and starts after the first linked entry.
        Dim SchedList = (From wpt In Route Where wpt.SubsequentWaypoint IsNot Nothing Select wpt.SubsequentWaypoint).ToList
        If modP2AGlobals.gApproachIsVectored Then
            'Also check the ApproachWpts that could display
            SchedList = (From wpt In SchedList Where Not wpt.IsCandidateWpt Select wpt).ToList
            ' Candidate waypoints are dropped, and the predecessor of the first remaining one is
            ' put back so the opening segment can also be tested.
            If SchedList.Count > 0 Then
                Dim PrevWpt = SchedList.First.PreviousWaypoint
                If PrevWpt IsNot Nothing Then SchedList.Insert(0, PrevWpt)
            End If
        End If

        'Copy the list of waypoints for the calc, adding the Previous Wpt, if any to the beginning
        ' of the list so that the PositionIsBeforeSegment() is done for that as well (below)
        'Add the Previous Wpt if the list is not empty AND the Approach is vectored

        'Loop through each segment of the scheduled route (as traversed) in sequence
        For i = 1 To SchedList.Count - 2
            'Ignore Consecutive Wpts with matching Positions
            '          Also ignore any wpts that have already been flagged as 'Passed'
            '          Or 'computed' i.e. invalid wpts created for DrivesFMS purposes 
            Do While (SchedList(i - 1).Position.Matches(SchedList(i).Position) OrElse SchedList(i).Identifier = "" OrElse SchedList(i).Passed) AndAlso i < SchedList.Count - 2
                ' Changing i here also advances the For loop. The skip stops at Count - 2 so that
                ' i + 1 stays in range.
                i += 1
            Loop

            'Check if the current position is before the start (near end) of this segment.It may be correct to turn
            ' onto a heading long before the actual turning point (schedwpt) for which the heading is set.
            If modP2ADataGlobal.PositionIsBeforeSegment(Pos, SchedList(i), SchedList(i + 1), 0D) Then
                ' The waypoint is accepted only within its TrackDistance plus a 1.5 margin.
                If Pos(SchedList(i).Position) < SchedList(i).TrackDistance + 1.5 Then
                    NearestWpt = SchedList(i)
                    Exit For
                End If
            End If

            'Check if we are abeam the current segment
            If modP2ADataGlobal.PositionIsAbeamSegment(Pos, SchedList(i - 1), SchedList(i)) Then
                'Drivesfms constantly wanted to hop to a point that wasn't on track
                '  to the approach at the end (and also the first point after the dest airport that I simply could not get
                '  rid of) - anyway I added more constraints to the normal methods of jumping to the next point.
                Dim OC_Wpt = 0, OC_Index = -1
                ' Off-course distance is signed by side, so Abs is used to compare sizes. This is
                ' the distance from segment (i-1, i) and is the value to beat.
                Dim OC_DistMin As Double = Math.Abs(Geo.GetDistanceOffCourseNM(SchedList(i - 1).Position, SchedList(i).Position, Pos))
                'Find out if another segment on the route comes closer abreast of the aircraft position while
                ' we're loking at or when only the first segment that we're abeaming is good enough
                Do Until (OC_Wpt + i >= SchedList.Count - 2)
                    Dim DistOffC = Math.Abs(Geo.GetDistanceOffCourseNM(SchedList(i + OC_Wpt).Position, SchedList(i + OC_Wpt + 1).Position, Pos))
                    If PositionIsAbeamSegment(Pos, SchedList(i + OC_Wpt), SchedList(i + OC_Wpt + 1)) AndAlso DistOffC < OC_DistMin Then
                        OC_DistMin = DistOffC
                        OC_Index = OC_Wpt
                    End If
                    OC_Wpt += 1
                Loop
                If OC_Index > -1 Then
                    NearestWpt = SchedList(i + OC_Index + 1)
                Else
                    NearestWpt = SchedList(i)
                End If
                Exit For
            End If

            'Check if we have passed the current segment
            If modP2ADataGlobal.PositionIsPastSegment(Pos, SchedList(i - 1), SchedList(i)) Then
                ' The next entry's TrackDistance is the limit, except at the last tested index,
                ' where 5 is used.
                If Pos(SchedList(i).Position) < If(i < SchedList.Count - 2, SchedList(i + 1).TrackDistance, 5) Then
                    NearestWpt = SchedList(i + 1)
                    Exit For
                End If
            End If
        Next

        If NearestWpt Is Nothing Then
            'PositionIsBeforeSegment didn't apply now this will, this next bit is vital for the Departure airport leg 
            NearestWpt = (From Wpt As FPWpt In SchedList Where Not Wpt.Passed Select Wpt).FirstOrDefault
            If NearestWpt IsNot Nothing Then
                'Check if the point is the Dep Airport and ignore it if it is 
                'The Distance off track does not change from segment to segment as the aircraft nears the end of the departure leg, instead it's as if the check
                'for aircraft being past the current segment just isn't working properly
                If NearestWpt.Equals(SchedList(0)) Then
                    NearestWpt.Passed = True
                    NearestWpt = NearestWpt.SubsequentWaypoint
                End If
            End If
        End If

        If NearestWpt IsNot Nothing Then
            ' When the chosen waypoint is not in the list, iSched is -1 and the loop below does
            ' nothing.
            Dim iSched = SchedList.IndexOf(NearestWpt)
            If iSched = SchedList.Count - 1 Then
                Trace.WriteLine("Destination Airport as ref point means position is NOT 'Beforeseg' segment, aircraft is in Destination airport area" & NearestWpt.Identifier & "")
            End If

            ' Every entry before the chosen one is flagged Passed, so later calls skip it in the
            ' Do While above.
            For i = iSched - 1 To 0 Step -1
                SchedList(i).Passed = True
            Next
        End If

        Return NearestWpt

    End Function

#Region "VALIDATION"
    Public Sub Validate(Optional CalcTOD As Boolean = True, Optional AcftGS As Integer = 0, Optional SuppressBuildRte As Boolean = False)
        ' The flag is reset first, so any early exit leaves the plan marked as not validated.
        IsValidated = False
        ' Without a ground speed and a cruise altitude no timing can be derived, so nothing is
        ' done.
        If PlanGrndSpeed = 0 OrElse CruiseAltitude = 0 Then
            Exit Sub
        End If

        'Flag that we are validating this flight plan
        Me.IsValidating = True

        If Not SuppressBuildRte Then Call BuildFPRoute(False)
        If Route.Count < 1 Then    'No waypoints so nothing to do
            Me.IsValidating = False
            Exit Sub
        End If


        'Calculate distances, bearings and tracks for route segments
        CalcRouteSegmentTrackandDistances()
        ValidateRouteSegments() 'NOTE that all the Timing stuff is within the scheduled route, so this applies to routes with a standard preroute, althernate routes
        '                        and standard routes.
        'If the STAR plan was "overwritten" with 0 waypoints then set it to nothing rather than cause an exception when trying to use it.
        If ActiveSTARPlan IsNot Nothing Then
            ' An empty STAR plan is initialised once. If it is still empty, it is removed so later
            ' steps do not use it.
            If ActiveSTARPlan.ActiveWaypoints.Count = 0 Then
                If ActiveSTARPlan.ActiveWaypoints.Count = 0 Then
                    'This happens when loading the default flightplan using a first time load (after pre-checkin)
                    'or using a filter that does not allow for the flightplan STAR (which is probably small anyway)
                    ActiveSTARPlan.Init(True)
                End If
                If ActiveSTARPlan.ActiveWaypoints.Count = 0 Then
                    SetActiveSTARPlan(Nothing)
                End If
            End If
        End If

        'All cruising altitude calculations and setting of step climb altitudes are done by this function.
        ' We can't calculate TOD descent if cruising altitude hasn't been validated first!
        If Me.CruiseAltitude > 0 Then
            If Me.PlanGrndSpeed > 0 Then
                If DestinationAirport IsNot Nothing Then
                    ' Step climb and climb are computed only for en-route plans, and only when a
                    ' destination is set.
                    If Me.Type = FlightPlanType.Enroute Then
                        Call CalcStepClimb()
                        Call CalculateClimb()       ' Subroutine to replace the hacky way that the top of climb was found by sharing a loop
                    End If
                    ' DoTODAdjustments runs in both branches. Only the descent calculation depends
                    ' on CalcTOD.
                    If CalcTOD Then
                        'Only do this if CalcTOD = True so that wind computations can recalc
                        Dim Success As Boolean = Me.CalculateTODDescent(AcftGS)

                        Call DoTODAdjustments()
                    Else
                        Call DoTODAdjustments()
                    End If
                End If
            End If
        End If

        'Assign Previous and Next waypoints for the route and calculate route length and totals
        For i = 1 To Route.Count - 1                ' Index starts from 1 (not 0) and ends at Count -1
            Route(i).PreviousWaypoint = Route(i - 1)
            Route(i - 1).SubsequentWaypoint = Route(i)
        Next

        'Calculate total ETE and Distance data for the full route
        Dim dEte = (From Wpt As FPWpt In Route Select Wpt.ETE_Leg).Sum
        ' ETE_Leg values are minutes: legs of 30 and 45.5 give a PlanETE of 1:15:30.
        PlanETE = TimeSpan.FromMinutes(dEte)

        PlanDistance = (From Wpt As FPWpt In Route Select Wpt.DistanceToNext).Sum

        'When the function reaches this point, then the flight plan is validated
        Me.IsValidating = False         'Flag validation complete
        ' The plan is marked validated only when Validate runs to the end.
        IsValidated = True

    End Sub

#End Region

End Class
