' Edits the flight plan's waypoint lists. Route is a list whose entries are also chained through
' PreviousWaypoint and SubsequentWaypoint, and each waypoint also belongs to one owner list:
' ActiveRouteWpts or the ActiveWaypoints of the SID, STAR or approach plan, as named by its
' OwnerType. The public methods insert or remove a waypoint, repair the links of its neighbours
' and update the matching owner list. Some of them then call UpdatePlanFromRouteChange or
' BuildFPRoute(False). The private helpers find approach transitions that meet the end of the STAR
' and look up approaches in DestinationAirport by identifier and type.
Imports P2A2021
Imports ES_XPJoystickClass
Imports System.Xml.Serialization
Imports System.Math
Imports System.Net.Mail


Partial Public Class FltPlan

#Region "Private Functions"
    ''' <summary>
    ''' Get the FinalAPPRTransitions from 
    ''' a FltPlan that would be associated
    ''' with a STAR fix
    ''' </summary>
    ''' <param name="STAR"></param>
    ''' <returns></returns>
    Private Function GetFinalAPPRTransitions(STAR As STARPlan) As List(Of APPRTransition)

        Dim aptList As List(Of APPRTransition)

        If STAR Is Nothing Then
            Return Nothing
        End If

        ' A missing STAR, or one without active waypoints, yields Nothing; every caller in this
        ' file replaces Nothing with an empty list.
        If STAR.ActiveWaypoints Is Nothing OrElse STAR.ActiveWaypoints.Count = 0 Then
            Return Nothing

        End If

        ' The first attempt keeps only transitions whose first leg starts exactly at the position
        ' of the STAR's last active waypoint.
        Dim query = (From apt In DestinationAirport.APPRTransitions
                    Where STAR.ActiveWaypoints.Last.Position = apt.TERP_Legs(0).Position
                    Select apt)

        ' With no exact match, transitions are ordered by the distance in feet from their first
        ' leg to the end of the STAR. Geo.FindNearest then picks the closest leg position sp in
        ' the nearest transition, and every transition with a leg at sp is kept. For example, if
        ' transition A starts 2000 ft away and B 5000 ft away, sp comes from A's legs, and B is
        ' kept too if it passes through that same point.
        If query Is Nothing OrElse query.Count = 0 Then

            Dim tList = (From apt In DestinationAirport.APPRTransitions
                    Select apt).ToList

            Dim apptQuery = (From apt In tList
                    Order By Geo.DistanceFeet(apt.TERP_Legs.First.Position, STAR.ActiveWaypoints.Last.Position))


            If apptQuery IsNot Nothing AndAlso apptQuery.Count > 0 Then

                Dim sp = Geo.FindNearest(STAR.ActiveWaypoints.Last.Position, apptQuery.First.TERP_Legs)

                query = (From apt In apptQuery
                    Where (From leg In apt.TERP_Legs
                    Where leg.Position = sp).Any
                    Select apt).ToList

            End If

        End If

        ' Past the early returns the result is a list, possibly empty.
        aptList = query.ToList

        Return aptList

    End Function

    ''' <summary>
    ''' Set the active transition of the final approach
    ''' from the transitions associated with the 
    ''' ActiveWaypoints of the STAR passed in.
    ''' </summary>
    ''' <param name="Appr"></param>
    ''' <param name="STAR"></param>
    ''' <remarks>sets the ActiveAPPRTransition of Appr</remarks>
    Private Sub ResolveFinalAPPRTransition(ByRef Appr As FINALApproach, STAR As STARPlan)
        ' Appr ends up with the first transition flagged Active, or with Nothing when none is
        ' active or none matches the STAR.
        Dim aptList As List(Of APPRTransition) = If(GetFinalAPPRTransitions(STAR), New List(Of APPRTransition))
        Dim activeTran = (From apt In aptList
                    Where apt.Active).FirstOrDefault
        Appr.ActiveAPPRTransition = activeTran

    End Sub

    ''' <summary>
    ''' Get the active transition of the 
    ''' final approach at the same fix as
    ''' the active STAR plan
    ''' </summary>
    ''' <param name="Appr"></param>
    ''' <param name="STAR"></param>
    Private Function GetActiveAPPRTransition(Appr As FINALApproach, STAR As STARPlan) As APPRTransition
        ' Makes the same selection as ResolveFinalAPPRTransition, but returns the transition
        ' instead of assigning it.
        Dim aptList As List(Of APPRTransition) = If(GetFinalAPPRTransitions(STAR), New List(Of APPRTransition))
        Return (From apt In aptList
                    Where apt.Active).FirstOrDefault

    End Function


    ''' <summary>
    ''' Confirm that a FINALApproach with the
    ''' ApprType and letter (if one is specified) 
    ''' is still in the database.
    ''' </summary>
    ''' <param name="ApprIdentifier"></param>
    ''' <param name="ApprType"></param>
    ''' <returns></returns>
    Private Function ConfirmFinalApproach(ApprIdentifier As String, ApprType As ApproachType) As FINALApproach

        ' An empty identifier or a NULL approach type gives Nothing without searching.
        If String.IsNullOrEmpty(ApprIdentifier) OrElse ApprType = ApproachType.NULL Then
            Return Nothing
        End If

        Dim looFinalApprList = (From appr In DestinationAirport.FINALApproaches
                    Where appr.FullIdentifier = ApprIdentifier AndAlso
                    appr.ApprType = ApprType
                    Select appr)

        If looFinalApprList Is Nothing OrElse looFinalApprList.Count = 0 Then
            Return Nothing
        End If

        ' Several approaches can share the identifier and type. Ordering by FinalAPPRLetter and
        ' taking the last one returns the highest letter, so of letters Y and Z, Z is returned.
        Return (From appr In looFinalApprList.ToList
                     Order By appr.FinalAPPRLetter).LastOrDefault

    End Function

    ''' <summary>
    ''' Confirm that a FINALApproach with the identifier and type
    ''' is still in the database and set its active transition
    ''' from the STAR passed in.
    ''' </summary>
    ''' <param name="STAR"></param>
    ''' <param name="ApprIdentifier"></param>
    ''' <param name="ApprType"></param>
    ''' <returns></returns>
    Private Function ConfirmFinalApproach(STAR As STARPlan, ApprIdentifier As String, ApprType As ApproachType) As FINALApproach

        Dim returnAppr As FINALApproach

        ' This overload rejects only a NULL type; an empty identifier simply matches no approach
        ' unless one has an empty FullIdentifier.
        If ApprType = ApproachType.NULL Then
            Return Nothing
        End If

        Dim apprList = (From appr In DestinationAirport.FINALApproaches
                    Where appr.FullIdentifier = ApprIdentifier AndAlso
                    appr.ApprType = ApprType
                    Select appr)

        If apprList Is Nothing OrElse apprList.Count = 0 Then
            Return Nothing
        End If

        Dim orderAppr = (From appr In apprList.ToList
                    Order By appr.FinalAPPRLetter)

        ' The Count check above guarantees that a match exists here.
        returnAppr = orderAppr.LastOrDefault

        ' ActiveAPPRTransition is overwritten even when no active transition is found, which
        ' leaves it Nothing.
        If STAR IsNot Nothing Then
            Dim apptTrans = (From apt In If(GetFinalAPPRTransitions(STAR), New List(Of APPRTransition))
                             Where apt.Active
                             Select apt).FirstOrDefault
            returnAppr.ActiveAPPRTransition = apptTrans

        End If

        Return returnAppr


    End Function

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Marks the waypoint as Route-owned and appends it to ActiveRouteWpts. While
    ''' gFlightPlanLoading is True the rebuild is skipped, so a plan being loaded is not rebuilt
    ''' after every waypoint.
    ''' </summary>
    Public Sub AddWaypoint(Wpt As FPWpt)

        With Wpt
            .OwnerType = FPWptOwnerType.Route
        End With

        ActiveRouteWpts.Add(Wpt)

        If gFlightPlanLoading = False Then
            BuildFPRoute(False)
        End If

    End Sub

    ''' <summary>
    ''' Links Wpt into the chain before inserting it, so an Index equal to Route.Count appends Wpt
    ''' after the current last entry.
    ''' </summary>
    Public Sub InsertWptFPRoute(Index As Integer, Wpt As FPWpt)

        If Index < 0 Then
            Return
        End If

        ' The entry now at Index is pushed down one place, so it becomes Wpt's successor.
        If Index < Route.Count Then
            Route(Index).PreviousWaypoint = Wpt
            Wpt.SubsequentWaypoint = Route(Index)
        End If

        If Index > 0 Then
            Wpt.PreviousWaypoint = Route(Index - 1)
            Route(Index - 1).SubsequentWaypoint = Wpt
        Else
            Wpt.PreviousWaypoint = Nothing
            If Route.Count > 0 Then
                Wpt.SubsequentWaypoint = Route(0)
            End If
        End If


        Route.Insert(Index, Wpt)

        ' After the insert, Count - 1 is the new last index. For example, inserting at 4 into a
        ' 4-entry route gives 5 entries, and index 4 is last, so a new first or last waypoint
        ' triggers UpdatePlanFromRouteChange.
        If Index = 0 OrElse Index = Route.Count - 1 Then
            UpdatePlanFromRouteChange()
        End If

    End Sub

    Public Sub RemoveWaypoints(Wpts As List(Of FPWpt))

        ' The size check runs once before the loop, so a batch can still shrink the route below
        ' three entries.
        If Route.Count < 3 Then
            Return
        End If

        For Each waypoint In Wpts
            RemoveWaypoint(waypoint)
        Next

    End Sub
    Public Sub RemoveWaypoint(Wpt As FPWpt)

        If Wpt Is Nothing Then
            Return
        End If

        ' A waypoint whose identifier equals an airport code also clears that airport and its
        ' code.
        If DestinationAirportICAOCode = Wpt.Identifier Then
            DestinationAirport = Nothing
            DestinationAirportICAOCode = ""
        End If

        If DepartureAirportICAOCode = Wpt.Identifier Then
            DepartureAirport = Nothing
            DepartureAirportICAOCode = ""
        End If

        ' The waypoint is removed from the owner list named by its OwnerType; the other owner
        ' lists are left untouched.
        If ActiveSIDPlan IsNot Nothing AndAlso Wpt.OwnerType = FPWptOwnerType.SID Then
            If ActiveSIDPlan.ActiveWaypoints IsNot Nothing Then
                If ActiveSIDPlan.ActiveWaypoints.Contains(Wpt) = True Then
                    Dim result = ActiveSIDPlan.ActiveWaypoints.Remove(Wpt)
                End If
            End If


        End If


        If ActiveRouteWpts IsNot Nothing Then
            If Wpt.OwnerType = FPWptOwnerType.Route Then
                If ActiveRouteWpts.Contains(Wpt) = True Then
                    ActiveRouteWpts.Remove(Wpt)
                End If
            End If
        End If

        If ActiveSTARPlan IsNot Nothing AndAlso Wpt.OwnerType = FPWptOwnerType.STAR Then
            If ActiveSTARPlan.ActiveWaypoints IsNot Nothing Then
                If ActiveSTARPlan.ActiveWaypoints.Contains(Wpt) = True Then
                    Dim result = ActiveSTARPlan.ActiveWaypoints.Remove(Wpt)
                End If
            End If

        End If

        If ActiveApproachPlan IsNot Nothing Then
            If Wpt.OwnerType = FPWptOwnerType.APPR Then
                If ActiveApproachPlan.ActiveWaypoints IsNot Nothing Then
                    If ActiveApproachPlan.ActiveWaypoints.Contains(Wpt) = True Then
                        ActiveApproachPlan.ActiveWaypoints.Remove(Wpt)
                    End If
                End If
            End If
        End If

        ' Adding 1 turns the index of the matching entry into the index of its successor. When
        ' there is no match, FindIndex gives -1, so index is 0 and nothing is relinked or removed.
        Dim index = Route.FindIndex(AddressOf Wpt.SameID) + 1

        ' The successor takes over the removed leg: its TrackDistance grows, for example 12 + 30 =
        ' 42. Its predecessor becomes the removed waypoint's predecessor, and its magnetic track
        ' is recomputed from that predecessor using the successor's MagVar, or set to 0 when there
        ' is no usable predecessor position.
        If index < Route.Count AndAlso index > 0 Then
            With Route(index)
                .TrackDistance += Wpt.TrackDistance
            End With


            Route(index).PreviousWaypoint = Wpt.PreviousWaypoint
            If Route(index).PreviousWaypoint IsNot Nothing AndAlso Route(index).PreviousWaypoint.Position IsNot Nothing AndAlso Not Route(index).PreviousWaypoint.Position.IsEmpty Then

                Route(index).Track = Geo.GetMagneticCourseDegrees(Route(index).PreviousWaypoint.Position,
                                                                                  Route(index).Position,
                                                                                  Route(index).MagVar)
                Route(index).PreviousWaypoint.SubsequentWaypoint = Route(index)

            Else
                Route(index).Track = 0

            End If
        End If

        ' index - 1 is the matched entry itself. It is removed even when it was last in the route
        ' and the relinking above was skipped.
        If index > 0 Then
            Route.RemoveAt(index - 1)
        End If

    End Sub
    Public Sub InsertWaypoint(RouteIndex As Integer, Wpt As FPWpt)

        If Route Is Nothing Then
            Return
        End If

        If RouteIndex >= Route.Count Then
            Return
        End If

        If RouteIndex < 0 Then
            Return
        End If

        If Wpt Is Nothing Then
            Return
        End If

        Dim wptTarget As FPWpt = Route(RouteIndex)

        ' Because RouteIndex is below Count, a route with fewer than two entries has exactly one
        ' here. Inserting an airport then sets the departure and destination airports instead of
        ' adding a waypoint, and returns without touching Route.
        If Route.Count < 2 AndAlso Wpt.Type = FPWaypointType.Airport Then
            If RouteIndex = 0 Then
                SetDepartureAirport(Wpt.Tag, False)
                SetDestinationAirport(wptTarget.Tag)
                Return
            End If
            If RouteIndex > 0 Then
                SetDepartureAirport(wptTarget.Tag, False)
                SetDestinationAirport(Wpt.Tag)

                Return
            End If
        End If

        ' A target that is the last SID waypoint puts Wpt at the front of ActiveRouteWpts, between
        ' the SID and the enroute part. Any other SID target gets Wpt before it inside the SID. No
        ' exit follows, so the Route insert below still runs.
        If ActiveSIDPlan IsNot Nothing Then

            If ActiveSIDPlan.ActiveWaypoints.Count > 0 Then
                If ActiveSIDPlan.ActiveWaypoints.Contains(wptTarget) = True Then
                    Dim index = ActiveSIDPlan.ActiveWaypoints.IndexOf(wptTarget)

                    If index = ActiveSIDPlan.ActiveWaypoints.Count - 1 Then
                        ActiveRouteWpts.Insert(0, Wpt)
                    Else
                        If index > -1 Then
                            ActiveSIDPlan.ActiveWaypoints.Insert(index, Wpt)
                        End If
                    End If

                End If
            End If
        End If

        ' For an enroute target, Wpt is placed before it in both ActiveRouteWpts and Route and
        ' linked here. The method then exits, so the generic linking at the end does not run a
        ' second time.
        If ActiveRouteWpts IsNot Nothing AndAlso ActiveRouteWpts.Count > 0 AndAlso ActiveRouteWpts.Contains(wptTarget) = True Then
            Dim index = ActiveRouteWpts.IndexOf(wptTarget)
            If index > -1 Then
                ActiveRouteWpts.Insert(index, Wpt)

                ' The target's PreviousWaypoint, when it has one, is relinked to Wpt.
                Wpt.PreviousWaypoint = Route(RouteIndex).PreviousWaypoint
                If Wpt.PreviousWaypoint IsNot Nothing Then
                    Wpt.PreviousWaypoint.SubsequentWaypoint = Wpt
                End If

                Route(RouteIndex).PreviousWaypoint = Wpt
                Wpt.SubsequentWaypoint = Route(RouteIndex)

                Route.Insert(RouteIndex, Wpt)
                Exit Sub

            End If

        ElseIf ActiveSTARPlan IsNot Nothing AndAlso ActiveSTARPlan.ActiveWaypoints.Count > 0 AndAlso ActiveSTARPlan.ActiveWaypoints.Contains(wptTarget) = True Then
            ' Inserting before the first STAR waypoint appends Wpt to the enroute list, so it sits
            ' between the enroute part and the STAR; any other STAR target gets Wpt before it
            ' within the STAR.
            If ActiveSTARPlan.ActiveWaypoints.First.Identifier = wptTarget.Identifier Then
                ActiveRouteWpts.Add(Wpt)
            Else
                Dim index = ActiveSTARPlan.ActiveWaypoints.IndexOf(wptTarget)
                If index > -1 Then
                    ActiveSTARPlan.ActiveWaypoints.Insert(index, Wpt)
                End If
            End If

        ElseIf ActiveApproachPlan IsNot Nothing AndAlso ActiveApproachPlan.ActiveWaypoints.Count > 0 AndAlso ActiveApproachPlan.ActiveWaypoints.Contains(wptTarget) = True Then
            Dim index = ActiveApproachPlan.ActiveWaypoints.IndexOf(wptTarget)

            ' Before the first approach waypoint, Wpt likewise goes to the end of the enroute list
            ' instead of into the approach.
            If index > 0 Then
                ActiveApproachPlan.ActiveWaypoints.Insert(index, Wpt)
            Else
                ActiveRouteWpts.Add(Wpt)
            End If
        End If

        ' Route always receives Wpt here, even when no owner list contained the target.
        Route.Insert(RouteIndex, Wpt)

        If RouteIndex > 0 Then
            Wpt.PreviousWaypoint = Route(RouteIndex - 1)
            Route(RouteIndex - 1).SubsequentWaypoint = Wpt
            ' Route(RouteIndex + 1) is the target, which always exists because RouteIndex was
            ' below the old count.
            Wpt.SubsequentWaypoint = Route(RouteIndex + 1)
            Route(RouteIndex + 1).PreviousWaypoint = Wpt
        Else
            ' At index 0 Wpt becomes the head of the chain, and Route(1) is the former head.
            Wpt.PreviousWaypoint = Nothing
            Wpt.SubsequentWaypoint = Route(1)
            Route(1).PreviousWaypoint = Wpt
        End If

    End Sub

    Public Sub InsertActiveRouteWaypoint(Index As Integer, Wpt As FPWpt)
        If Index < 0 Then
            Return
        End If

        ActiveRouteWpts.Insert(Index, Wpt)

        ' An AllAircraft constraint always copies FirstSpeed. Otherwise a speed is derived only
        ' when TargetSpeed is 0 for a non-airport AtOrBelow waypoint. At or above 10000 ft it
        ' takes PlanGrndSpeed, unless the already linked subsequent waypoint is below 10000 ft;
        ' for example, 12000 followed by 8000 uses GetRouteSpeedRestriction(Wpt, next). Below
        ' 10000 ft it uses the parameterless restriction.
        If Wpt.SpeedConstraint = SpeedConstraint.AllAircraft Then
            Wpt.TargetSpeed = Wpt.FirstSpeed
        ElseIf Wpt.TargetSpeed = 0 Then
            If Wpt.SpeedConstraint = SpeedConstraint.AtOrBelow Then
                If Wpt.Type <> FPWaypointType.Airport Then
                    If Wpt.TargetAltitude >= 10000 Then
                        Wpt.TargetSpeed = PlanGrndSpeed
                        If Wpt.SubsequentWaypoint IsNot Nothing AndAlso Wpt.SubsequentWaypoint.TargetAltitude < 10000 Then
                            Wpt.TargetSpeed = GetRouteSpeedRestriction(Wpt, Wpt.SubsequentWaypoint)
                        End If

                    Else
                        Wpt.TargetSpeed = GetRouteSpeedRestriction()

                    End If

                End If
            End If
        End If

        ' A new first or last entry also updates the plan before the route is rebuilt.
        If Index = 0 OrElse Index = ActiveRouteWpts.Count - 1 Then
            UpdatePlanFromRouteChange()
        End If

        BuildFPRoute(False)

    End Sub

    Public Sub RemoveWaypointAt(Index As Integer)


        If Index >= Route.Count Then
            Return
        End If

        ' Removing a middle entry links its two neighbours to each other. Removing the head leaves
        ' Route(1) with no predecessor.
        If Index < Route.Count - 1 AndAlso
            Index > 0 Then

            Route(Index + 1).PreviousWaypoint = Route(Index - 1)
            Route(Index - 1).SubsequentWaypoint = Route(Index + 1)

        ElseIf Index = 0 Then
            If Route.Count > 1 Then
                Route(1).PreviousWaypoint = Nothing
                If Route.Count > 2 Then
                    Route(1).SubsequentWaypoint = Route(2)
                End If
            End If

        End If

        ' The entry is also dropped from the SID, STAR or approach list that owns it. A
        ' Route-owned entry keeps its place in ActiveRouteWpts.
        If Route(Index).OwnerType = FPWptOwnerType.SID Then
            Dim result = ActiveSIDPlan.ActiveWaypoints.Remove(Route(Index))

        ElseIf Route(Index).OwnerType = FPWptOwnerType.STAR Then
            Dim result = ActiveSTARPlan.ActiveWaypoints.Remove(Route(Index))

        ElseIf Route(Index).OwnerType = FPWptOwnerType.APPR Then
            Dim result = ActiveApproachPlan.ActiveWaypoints.Remove(Route(Index))

        End If

        Route.RemoveAt(Index)
    End Sub
    ''' <summary>
    ''' Relinks and removes within ActiveRouteWpts only; Route is left as it is until the next
    ''' rebuild.
    ''' </summary>
    Public Sub RemoveActiveRouteWaypointAt(Index As Integer)

        If Index >= ActiveRouteWpts.Count Then
            Return
        End If

        If Index < ActiveRouteWpts.Count - 1 AndAlso
            Index > 0 Then

            ActiveRouteWpts(Index + 1).PreviousWaypoint = ActiveRouteWpts(Index - 1)
            ActiveRouteWpts(Index - 1).SubsequentWaypoint = ActiveRouteWpts(Index + 1)

        ElseIf Index = 0 Then
            If ActiveRouteWpts.Count > 1 Then
                ActiveRouteWpts(Index + 1).PreviousWaypoint = Nothing
                If ActiveRouteWpts.Count > 2 Then
                    ActiveRouteWpts(1).SubsequentWaypoint = ActiveRouteWpts(2)
                End If
            End If

        End If

        ActiveRouteWpts.RemoveAt(Index)
    End Sub

    ''' <summary>
    ''' Only the first waypoint with a matching identifier is removed, and a missing identifier does
    ''' nothing.
    ''' </summary>
    Public Sub RemoveActiveRouteWaypoint(WptID As String)

        Dim query = From wpt In ActiveRouteWpts
                    Where wpt.Identifier = WptID
                     Select wpt

        Dim foundWpt = query.FirstOrDefault

        If foundWpt IsNot Nothing Then
            Dim index = ActiveRouteWpts.IndexOf(foundWpt)

            If index > -1 Then
                RemoveActiveRouteWaypointAt(index)
            End If

        End If


    End Sub

    Public Sub RemoveActiveRouteRouteWaypoint(Wpt As FPWpt)

        ' Airport-owned waypoints are handed to the airport removal routines and return before any
        ' list edit or rebuild.
        If Wpt IsNot Nothing AndAlso Wpt.OwnerType = FPWptOwnerType.DepartureAirport Then
            RemoveDepartureAirport("", True)
            Return

        End If
        If Wpt IsNot Nothing AndAlso Wpt.OwnerType = FPWptOwnerType.DestinationAirport Then
            RemoveDestinationAirport("", True)
            Return
        End If

        If Wpt Is Nothing Then
            MessageBox.Show(Me, "The waypoint cannot be removed.", "Unable to Remove Waypoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return

        End If

        ' BuildFPRoute runs even when Wpt was not found in ActiveRouteWpts.
        Dim index = ActiveRouteWpts.IndexOf(Wpt)
        If index > -1 Then
            If index < ActiveRouteWpts.Count Then
                RemoveActiveRouteWaypointAt(index)
            End If
        End If
        BuildFPRoute(False)

    End Sub

    Public Function AddWaypoint(identifier As String, Pos As GeoPoint) As FPWpt

        ' Finds the nav fix with this identifier nearest to Pos; Nothing is returned when no fix
        ' is found.
        Dim fix = FlightData.GetNearestNavFix(identifier, Pos)

        If fix IsNot Nothing Then
            Return AddWaypoint(fix)
        End If


        Return Nothing

    End Function

    Public Function AddWaypoint(Fix As NavFix) As FPWpt

        ' Returns the new FPWpt after it is appended, so the caller can adjust the waypoint that
        ' is now in ActiveRouteWpts.
        Dim pt As New FPWpt(Fix)

        AddWaypoint(pt)
        Return pt


    End Function

#End Region

End Class

