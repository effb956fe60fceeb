' Builds the map's right-click menu and turns its choices into flight-plan edits: setting the
' departure or destination airport, or appending a waypoint. The Opening handler stores the chosen
' object in ContextMenuTarget, and the click handlers read it later, so they rely on Opening
' having run first. Each edit resets the flight-plan and route binding sources, redraws the
' flight-plan overlays, raises the GPS flight-plan-changed event and clears FltPlanEditMarker1. A
' redraw clears and refills the route, extended-centerline and missed-approach overlays, with
' colours chosen by map mode. The route list's change handler keeps a snapshot of the route so
' that deleting an airport waypoint can clear the matching departure or destination.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' The items are rebuilt on every opening, so the menu always matches the current edit marker
    ''' or click position. While Control alone is held, no items are added.
    ''' </summary>
    Private Sub ContextMenu_GMap1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenu_GMap1.Opening
        Dim m2 As Integer
        ContextMenu_GMap1.Items.Clear()
        ' This is an exact comparison, so Ctrl+Shift (Keys.Control Or Keys.Shift) does not equal
        ' Keys.Control and still builds the menu.
        If ModifierKeys <> Keys.Control Then
            If FltPlanEditMarker1 IsNot Nothing Then
                ' An airport marker offers three items: departure, destination and waypoint. The
                ' type tests are separate Ifs, so a Tag that matches none of them adds no items
                ' and leaves ContextMenuTarget as it was.
                If TypeOf FltPlanEditMarker1.Tag Is Airport Then
                    ' Handle airport.
                    ContextMenuTarget = FltPlanEditMarker1.Tag
                    m2 = ContextMenu_GMap1.Items.Add(New ToolStripMenuItem(ConstantsP2A2021.Context_AirportStart & FltPlanEditMarker1.Tag.ICAO_Code & ConstantsP2A2021.Context_ToDepOf, Nothing, AddressOf FltPlanDepAptClick))
                    ContextMenu_GMap1.Items.Add(New ToolStripMenuItem(ConstantsP2A2021.Context_AirportStart & FltPlanEditMarker1.Tag.ICAO_Code & ConstantsP2A2021.Context_ToDestOf, Nothing, AddressOf FltPlanDestAptClick))
                    Dim m3 As Integer = ContextMenu_GMap1.Items.Add(New ToolStripMenuItem(ConstantsP2A2021.Context_AirportStart & FltPlanEditMarker1.Tag.ICAO_Code & ConstantsP2A2021.Context_AirportEnd, Nothing, AddressOf NavWYPTClick))
                    e.Cancel = False
                End If
                If TypeOf FltPlanEditMarker1.Tag Is VOR Then
                    ' Handle VOR waypoint
                    ContextMenuTarget = FltPlanEditMarker1.Tag
                    ContextMenu_GMap1.Items.Add(New ToolStripMenuItem(Context_bksToVOR & FltPlanEditMarker1.Tag.ICAO_Code & ConstantsP2A2021.Context_AirportEnd, Nothing, AddressOf NavWYPTClick))
                End If
                If TypeOf FltPlanEditMarker1.Tag Is NDB Then
                    ' Handle NDB waypoint
                    ContextMenuTarget = FltPlanEditMarker1.Tag
                    ContextMenu_GMap1.Items.Add(New ToolStripMenuItem(Context_bksToNDB & FltPlanEditMarker1.Tag.ICAO_Code & ConstantsP2A2021.Context_AirportEnd, Nothing, AddressOf NavWYPTClick))
                End If

                ' A NavFix is labelled by its Identifier rather than an ICAO code. Exit Sub ends
                ' the handler once its single item is added.
                If TypeOf FltPlanEditMarker1.Tag Is NavFix Then
                    ' Handle NavFix waypoint
                    ContextMenuTarget = FltPlanEditMarker1.Tag
                    ContextMenu_GMap1.Items.Add(New ToolStripMenuItem(Context_bksToWaypoint & FltPlanEditMarker1.Tag.Identifier & ConstantsP2A2021.Context_AirportEnd, Nothing, AddressOf NavWYPTClick))
                    Exit Sub
                End If
            Else
                ' With no marker being edited, the mouse position is converted from screen to
                ' control coordinates and then to lat/lon. A placeholder user fix is built there
                ' with identifier Context_UserCreatedFix and MagVar 0. It gets a real identifier
                ' only if the item is clicked, in NavWYPTClick.
                Dim MousePos = modGMapGlobal.GMapPointToClient(GMap1, MousePosition)
                Dim tmpClickPoint As New GeoPoint
                tmpClickPoint.SetFromGMAPPointLatLon(modGMapGlobal.GMapFromLocalXYToPtLatLng(GMap1, MousePos.X, MousePos.Y))
                Dim tmpUserFix As New NavFix With {.Identifier = Context_UserCreatedFix, .Position = tmpClickPoint, .Type = NavFixType.UserDefined, .MagVar = 0.0F}
                ContextMenuTarget = tmpUserFix
                ContextMenu_GMap1.Items.Add(New ToolStripMenuItem(ConstantsP2A2021.Context_AddWYPT, Nothing, AddressOf NavWYPTClick))
            End If
        End If
    End Sub

    ''' <summary>
    ''' If no plan is current, one is created through AddNew with the default name. The cast of
    ''' ContextMenuTarget holds because this item is offered only for Airport tags. The bindings are
    ''' reset before the redraw, and the redraw comes before the broadcast, so overlays and
    ''' listeners see the updated plan.
    ''' </summary>
    Private Sub FltPlanDestAptClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim curFltPlan As FltPlan = DirectCast(Me.bsFlightPlan.Current, FltPlan)
        If curFltPlan Is Nothing Then
            curFltPlan = DirectCast(Me.bsFlightPlan.AddNew(), FltPlan)
            curFltPlan.Name = ConstantsP2A2021.bsFltPln_DfltFlPlName
            Me.bsFlightPlan.ResetBindings(False)
        End If
        Dim tempApt As Airport = DirectCast(ContextMenuTarget, Airport)
        curFltPlan.SetDestinationAirport(tempApt, False)
        Me.bsFlightPlan.ResetBindings(False)
        Me.bsFltPlanRoute.ResetBindings(False)
        DisplayFlightPlanOverlays()
        modP2AEventGlobal.gOnGPSFlightPlanChanged(bsFlightPlan.Current)
        ' Clearing the edit marker means the next menu opening works from the click position
        ' instead.
        FltPlanEditMarker1 = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors FltPlanDestAptClick but calls SetDepartureAirport with True as its second argument.
    ''' </summary>
    Private Sub FltPlanDepAptClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim curFltPlan As FltPlan = DirectCast(Me.bsFlightPlan.Current, FltPlan)
        If curFltPlan Is Nothing Then
            curFltPlan = DirectCast(Me.bsFlightPlan.AddNew(), FltPlan)
            curFltPlan.Name = ConstantsP2A2021.bsFltPln_DfltFlPlName
            Me.bsFlightPlan.ResetBindings(False)
        End If
        Dim tempApt As Airport = DirectCast(ContextMenuTarget, Airport)
        Dim tempRunway As Object = curFltPlan.SetDepartureAirport(tempApt, True)
        Me.bsFlightPlan.ResetBindings(False)
        Me.bsFltPlanRoute.ResetBindings(False)
        DisplayFlightPlanOverlays()
        modP2AEventGlobal.gOnGPSFlightPlanChanged(bsFlightPlan.Current)
        FltPlanEditMarker1 = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the airport handlers, this one creates no plan: with no current plan the click does
    ''' nothing. Any NavFix, VOR, NDB, airport or placeholder user fix stored by Opening is appended
    ''' through AddWaypoint.
    ''' </summary>
    Private Sub NavWYPTClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim crntFltPlan As Object = Me.bsFlightPlan.Current
        If crntFltPlan Is Nothing Then Exit Sub
        With DirectCast(Me.bsFlightPlan, BindingSource)
            Dim g As FltPlan = DirectCast(.Current, FltPlan)
            If g Is Nothing Then Exit Sub
            If TypeOf ContextMenuTarget Is NavFix Then
                ' The placeholder identifier is replaced on the target object itself. Each user
                ' fix therefore gets a distinct name once and is not renamed if added again.
                If ContextMenuTarget.Identifier = Context_UserCreatedFix Then ContextMenuTarget.Identifier = GetNextUserCreatedFixIdentifier()
            End If
            Dim insertWaypoint As Object = g.AddWaypoint(ContextMenuTarget)
            Me.bsFlightPlan.ResetBindings(False)
            Me.bsFltPlanRoute.ResetBindings(False)
            ' Moves the route list's selection to the waypoint just added.
            Me.bsFltPlanRoute.Position = Me.bsFltPlanRoute.IndexOf(insertWaypoint)

            DisplayFlightPlanOverlays()
            modP2AEventGlobal.gOnGPSFlightPlanChanged(CType(Me.bsFlightPlan, BindingSource).Current)
            FltPlanEditMarker1 = Nothing
        End With

    End Sub

    ''' <summary>
    ''' The counter is incremented before use, so from a count of 0 the first fix ends in "1" and
    ''' the next in "2". The count lives in a field, and nothing here resets it.
    ''' </summary>
    Private Function GetNextUserCreatedFixIdentifier() As String
        UserFixCounter = UserFixCounter + 1
        Return ConstantsP2A2021.ussFix_UserFixSuffix & UserFixCounter.ToString

    End Function

    ''' <summary>
    ''' Acts only while the button is Gold. Black marks that no recalculation is pending. Transition
    ''' info is cleared in both branches, then either the button turns Black because a prerequisite
    ''' is missing or the transition point is recomputed.
    ''' </summary>
    Private Sub SetShowApproachButtonBackcolorIfNeeded(ctx As String)
        If btnShowAppr.BackColor = Color.Gold Then
            ClearApproachTransInfo()

            ' OrElse stops at the first missing object, so the later members are read only when
            ' the earlier ones exist.
            If gSim Is Nothing OrElse gAcft Is Nothing OrElse gATCFlightPlan Is Nothing OrElse gATCFlightPlan.ActiveApproachPlan Is Nothing OrElse
                            gATCFlt.State.LongHandledTriggers.Contains(ConstantsP2A2021.ATCState_BasedOnPilotSelectedApproach) = False Then
                btnShowAppr.BackColor = Color.Black    ' just marking there is no need for a recalc
                Exit Sub
            End If

            RefreshApproachTransitionPt(Nothing, 0)
        End If
    End Sub


    ''' <summary>
    ''' Refresh comes before redraw. The map zooms to the plan only when its zoom is below 10, so a
    ''' closer view chosen by the user is kept.
    ''' </summary>
    Private Sub UpdateStatusOnNewGPSFlightPlan(FP As FltPlan)
        RefreshFlightPlan(FP)
        DisplayFlightPlanOverlays()
        If GMapGetZoom(GMap1) < 10 Then ZoomOnCurrentFlightPlan(FP)

        If FP.DepartureAirport IsNot Nothing Then
            RaiseInfoObjectChangedEvent(FP.DepartureAirport)
        End If

        btnShowAppr.BackColor = Color.Black
    End Sub

    Private Sub ZoomOnCurrentFlightPlan(fp As FltPlan)
        ' Zooming needs at least one drawn route; with none, the view is left unchanged.
        If FltPlanOverlay.Routes.Count > 0 Then
            GMapZoomAndCenterRoutes(GMap1, ConstantsP2A2021.gOverlays_FlightPlanOvl)
        End If
    End Sub

    ' Adds the current flight plan to the map

    Private Sub DisplayFlightPlanOverlays()
        ' Both overlays are cleared first, so a stale route disappears even when there is no
        ' current plan to draw.
        GMapClearOverlay(GMap1, FltPlanOverlay)
        GMapClearOverlay(GMap1, FltPlanReshapeOverlay)
        If bsFlightPlan.Current Is Nothing Then Exit Sub
        If bsFltPlanRoute Is Nothing Then Exit Sub
        FltPlanEdtMkrPrevPos.Clear()
        Dim curFltPl As FltPlan = CType(bsFlightPlan.Current, FltPlan)
        bsFltPlanRoute.ResetBindings(False)
        If curFltPl Is Nothing Then Exit Sub
        DisplayFlightPlanOverlays(curFltPl)
    End Sub

    ' Draws the given flight plan
    Private Sub DisplayFlightPlanOverlays(ByVal curFltPL As FltPlan)

        ' Any exception while drawing is written to Trace and not rethrown, so a bad plan leaves
        ' the map partly drawn instead of failing the caller.
        Try
            GMapClearOverlay(GMap1, FltPlanOverlay)
            GMapClearOverlay(GMap1, ExtendedRunwayCLOverlay)
            GMapClearOverlay(GMap1, MissedApprOverlay)

            ' The surface traffic overlay is cleared on each redraw. The AI traffic markers are on
            ' the ground and airborne overlays, which the redraw leaves as they are.
            ClearGMapTrafficOverlay()
            If curFltPL Is Nothing Then Exit Sub

            Dim RouteColHiLow As Color, RouteColSatellite As Color
            Dim RouteLineWidth As Integer = 2
            Dim ProfileBrush As Brush
            ' Satellite mode uses light route colours and a white profile brush. The IFR Hi/Lo
            ' modes use fuchsia at width 7. Every other mode uses blue at width 2.
            If Me.MapMode = GMapMode.Satellite Then
                RouteColHiLow = Color.AliceBlue
                RouteColSatellite = Color.DarkBlue
                ProfileBrush = Brushes.White
            ElseIf (Me.MapMode = GMapMode.IFR_Hi) OrElse (Me.MapMode = GMapMode.IFR_Lo) Then
                RouteColHiLow = Color.Fuchsia
                RouteColSatellite = Color.Black
                ProfileBrush = Brushes.Black
                RouteLineWidth = 7
            Else
                RouteColHiLow = Color.Blue
                RouteColSatellite = Color.Black
                ProfileBrush = Brushes.Red
            End If
            'Display the extended runway centerline itself
            If curFltPL.ActiveApproachPlan Is Nothing Then  'An approach plan will propose its own extended centerline
                ' Drawn only without an active approach plan, and only if a destination is set.
                If curFltPL.DestinationAirport IsNot Nothing Then
                    DisplayExtendedCenterline(curFltPL.DestinationAirport.ActiveArrivalRunway, ExtendedRunwayCLOverlay, GMap1)
                End If
            End If

            ' Display the approach route if active
            If curFltPL.ActiveApproachPlan IsNot Nothing Then
                If curFltPL.ActiveApproachPlan.ApproachTransition IsNot Nothing Then
                    ' The transition name is upper-cased before the substring test, so matching
                    ' ignores case.
                    If curFltPL.ActiveApproachPlan.ApproachTransition.Name.ToUpper.Contains(ConstantsP2A2021.AppPln_ATCRadarVectorsStr) Then
                        'Display the Vectors to IAF if they are prepared
                        DisplayVectorsToIAF(curFltPL.ActiveApproachPlan, FltPlanOverlay, GMap1)

                    End If
                End If
            End If

            'Display the Flight Plan route
            DisplayFlightPlanRoute(curFltPL, FltPlanOverlay, GMap1, RouteColHiLow, RouteLineWidth, ProfileBrush)

            ' The missed-approach route is drawn in red at width 2 on its own overlay, which every
            ' redraw clears.
            If curFltPL.ActiveApproachPlan IsNot Nothing Then
                'Display the Missed Approach Segment (if it exists)
                If curFltPL.ActiveApproachPlan.MissedApproachRoute IsNot Nothing Then
                    DisplayMissedApprRoute(curFltPL.ActiveApproachPlan.MissedApproachRoute, MissedApprOverlay, GMap1, Color.Red, 2, Brushes.DarkRed)
                End If
            End If

            'Display the TOD waypoint (if there is one)
            If curFltPL.TODWaypoint IsNot Nothing Then
                ' Places the marker at the top-of-descent waypoint's position.
                SetMarkerToNewGPSPosition(curFltPL.TODWaypoint.Position)
            End If
        Catch ex As Exception
            Trace.WriteLine(ConstantsP2A2021.BuggyDisplayFlightPLan)
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ' The route as the list last showed it: ItemDeleted comes after the removal, so the deleted
    ' waypoint is read from here.
    Private shownRouteItems As New List(Of Object)

    ''' <summary>
    ''' Deletions edit the global gGPSFlightPlan, not bsFlightPlan.Current. Example: with route [A,
    ''' W, B], deleting index 2 reads B from the snapshot. If B's identifier equals the
    ''' destination's ICAO code, the destination and its code are cleared.
    ''' </summary>
    Private Sub bsFltPlanRoute_ListChanged(sender As Object, e As ListChangedEventArgs) Handles bsFltPlanRoute.ListChanged
        If e.ListChangedType = ListChangedType.ItemDeleted Then
            Dim deletedWaypoint As FPWpt = DirectCast(shownRouteItems(e.NewIndex), FPWpt)
            If deletedWaypoint.Type = FPWaypointType.Airport Then
                If gGPSFlightPlan.DestinationAirport IsNot Nothing AndAlso deletedWaypoint.Identifier = gGPSFlightPlan.DestinationAirport.ICAO_Code Then
                    gGPSFlightPlan.DestinationAirport = Nothing
                    gGPSFlightPlan.DestinationAirportICAOCode = ""
                End If
            End If
            ' This test is separate, not an Else, so an airport that is both departure and
            ' destination has both cleared.
            If deletedWaypoint.Type = FPWaypointType.Airport Then
                If gGPSFlightPlan.DepartureAirport IsNot Nothing AndAlso deletedWaypoint.Identifier = gGPSFlightPlan.DepartureAirport.ICAO_Code Then
                    gGPSFlightPlan.DepartureAirport = Nothing
                    gGPSFlightPlan.DepartureAirportICAOCode = ""
                End If
            End If

            ' ResetBindings raises ListChanged again with type Reset, which re-enters this
            ' handler. That re-entry only refreshes the snapshot.
            bsFltPlanRoute.ResetBindings(False)
            DisplayFlightPlanOverlays()
        End If
        ' The snapshot is refreshed after every change type, so the next ItemDeleted index lines
        ' up with the list as last shown.
        shownRouteItems = bsFltPlanRoute.List.Cast(Of Object).ToList
    End Sub



End Class
