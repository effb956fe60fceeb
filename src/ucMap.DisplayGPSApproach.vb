' Draws an approach route onto the map and handles the toolbar buttons that recenter the map or
' show a taxi route. DisplayGPSApproach first settles a center point and heading from its
' arguments, the GPS flight plan's waypoints or the aircraft. It then draws the first approach it
' finds, in a fixed order of sources, through DisplayRoute into ApproachOverlay, and turns
' btnShowAppr gold. The buttons keep their on/off state in their BackColor: Black means off, and
' turning one center mode on sets the other center buttons back to Black. btnCenterAcft instead
' steps through states held in zoomCount.
Imports FSUIPC
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.WindowsForms.ToolTips
Imports System.Drawing.Drawing2D
Imports System.Math

Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Overlays shared by the handlers in this partial class; each handler clears or fills only its
    ''' own overlay through GMapClearOverlay and the drawing helpers.
    ''' </summary>
    Private AirportOverlay As GMapOverlay
    Private ApproachOverlay As GMapOverlay
    Private AircraftOverlay As GMapOverlay
    Private TaxiRouteOverlay As GMapOverlay

    ''' <summary>
    ''' Click counter for btnCenterAcft that cycles 0,1 or 0,1,2 depending on gEnableHiddenAcft.
    ''' </summary>
    Private zoomCount As Integer

    Private Sub DisplayGPSApproach(Optional centerPt As GeoPoint = Nothing, Optional centerHdg As Integer = 0)
        Dim penColor As Color = Color.Black
        Dim waypointColor As Color = Color.DarkMagenta
        Dim curPosColor As Brush = Brushes.Black

        If Me.MapMode = GMapMode.Satellite Then waypointColor = Color.Gold

        ' A heading of 0 counts as unset, so a caller that passes a valid point with heading 0
        ' still goes into this block.
        If centerPt Is Nothing OrElse centerPt.IsEmpty OrElse centerHdg = 0 Then     'Center map on the plane depending on existing conditions if center point is not set
            ' With no aircraft, or on the ground, the center comes from the GPS plan; if
            ' gGPSFlightPlan is Nothing, centerPt keeps whatever the caller passed.
            If gAcft Is Nothing OrElse gAcft.OnGround Then 'Center in front of the nose of the aircraft
                If gGPSFlightPlan IsNot Nothing Then
                    'if last wpt is same as approach first wpt then show the 2nd last wpt.
                    If gGPSFlightPlan.TODWaypoint Is Nothing Then gGPSFlightPlan.Validate(True, 0, False)

                    If gGPSFlightPlan.ActiveSTARPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveApproachPlan IsNot Nothing Then
                        ' The Count > 1 guard keeps index Count - 2 valid. Example: STAR waypoints
                        ' A, B, C where the final approach starts at C centers on B with B's
                        ' track, not on the shared join point.
                        If gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.Count > 1 AndAlso gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.Last.Identifier = gGPSFlightPlan.ActiveApproachPlan.FinalApproachRoute.First.Identifier Then
                            centerPt = gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints(gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.Count - 2).Position
                            centerHdg = gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints(gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.Count - 2).Track
                        Else
                            centerPt = gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.LastOrDefault.Position
                            centerHdg = gGPSFlightPlan.ActiveSTARPlan.ActiveWaypoints.LastOrDefault.Track
                        End If
                    ElseIf gGPSFlightPlan.ActiveRouteWpts.Count > 0 Then
                        ' Same rule as the STAR branch, but here the approach plan is checked
                        ' inside the condition, so a route without an approach always uses its
                        ' last waypoint.
                        If gGPSFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveRouteWpts.Count > 1 AndAlso gGPSFlightPlan.ActiveRouteWpts.Last.Identifier = gGPSFlightPlan.ActiveApproachPlan.FinalApproachRoute.First.Identifier Then
                            centerPt = gGPSFlightPlan.ActiveRouteWpts(gGPSFlightPlan.ActiveRouteWpts.Count - 2).Position
                            centerHdg = gGPSFlightPlan.ActiveRouteWpts(gGPSFlightPlan.ActiveRouteWpts.Count - 2).Track
                        Else
                            centerPt = gGPSFlightPlan.ActiveRouteWpts.LastOrDefault.Position
                            centerHdg = gGPSFlightPlan.ActiveRouteWpts.LastOrDefault.Track
                        End If
                    ElseIf gGPSFlightPlan.ActiveSIDPlan IsNot Nothing Then
                        If gGPSFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints.Count > 1 AndAlso gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints.Last.Identifier = gGPSFlightPlan.ActiveApproachPlan.FinalApproachRoute.First.Identifier Then
                            centerPt = gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints(gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints.Count - 2).Position
                            centerHdg = gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints(gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints.Count - 2).Track
                        Else
                            centerPt = gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints.LastOrDefault.Position
                            centerHdg = gGPSFlightPlan.ActiveSIDPlan.ActiveWaypoints.LastOrDefault.Track
                        End If
                    Else
                        ' No STAR, route waypoints or SID: centers on the departure airport and
                        ' takes the heading from Route(1), the second route entry.
                        centerPt = gGPSFlightPlan.DepartureAirport.Position
                        centerHdg = gGPSFlightPlan.Route(1).Track
                    End If
                End If
            Else    'Aircraft is in flight
                ' In flight only a missing point is replaced; a supplied point with heading 0 is
                ' kept, and the heading then stays 0.
                If centerPt Is Nothing OrElse centerPt.IsEmpty Then
                    If gAcft IsNot Nothing Then
                        centerPt = gAcft.Position
                        ' Prefers the track to the ATC flight's next waypoint, falling back to the
                        ' aircraft's magnetic heading.
                        If gATCFlt.NextWaypoint IsNot Nothing Then
                            centerHdg = gATCFlt.NextWaypoint.Track
                        Else
                            centerHdg = gAcft.MagHeading
                        End If
                    End If
                End If
            End If
        End If

        ' In flight the sources are tried in order: ATC-assigned approach, ATC flight plan
        ' approach, then GPS plan approach; the first with waypoints is drawn.
        If gATC IsNot Nothing AndAlso gAcft IsNot Nothing Then
            If gAcft.OnGround = False Then
                'If plane is in-flight then always show ATC approach
                If gATC.AssignedApproach IsNot Nothing Then
                    If gATC.AssignedApproach.ActiveWaypoints.Count > 0 Then
                        DisplayRoute(gATC.AssignedApproach.ActiveWaypoints, ApproachOverlay, penColor, waypointColor, 6, curPosColor)
                        btnShowAppr.BackColor = Color.Gold
                        Exit Sub 'This is needed to suppress the ATC flight plan approach and other overheads
                    End If
                End If

                If gATCFlightPlan IsNot Nothing Then
                    If gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                        If gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                            DisplayRoute(gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints, ApproachOverlay, penColor, waypointColor, 6, curPosColor)
                            btnShowAppr.BackColor = Color.Gold
                            Exit Sub 'This is needed to suppress the ATC flight plan approach and other overheads
                        End If
                    End If
                End If

                If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveApproachPlan IsNot Nothing Then
                    If gGPSFlightPlan.ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                        ' Works on the result of Clone, so the waypoint inserted below goes into
                        ' that object's list rather than straight into the active plan.
                        Dim approachWpts = gGPSFlightPlan.ActiveApproachPlan.Clone
                        If gGPSFlightPlan.VectorStartWpt IsNot Nothing Then
                            'Clone of active approach plan seems to be missing the Position value field.
                            approachWpts.SetPointAfterWpt(centerPt)
                            DisplayRoute(approachWpts.ActiveWaypoints, ApproachOverlay, penColor, waypointColor, 4, curPosColor)
                            btnShowAppr.BackColor = Color.Gold
                            Exit Sub 'This is needed to suppress the ATC flight plan approach and other overheads
                        ElseIf approachWpts.ActiveWaypoints.Count > 0 Then
                            ' Prepends a "YOU" waypoint at the center point so the drawn route
                            ' starts there.
                            approachWpts.ActiveWaypoints.Insert(0, New FPWpt() With {.Position = centerPt, .Identifier = "YOU", .Via = "TO"})
                            DisplayRoute(approachWpts.ActiveWaypoints, ApproachOverlay, penColor, waypointColor, 4, curPosColor)
                            btnShowAppr.BackColor = Color.Gold
                            Exit Sub 'This is needed to suppress the ATC flight plan approach and other overheads
                        End If
                    End If
                End If
                ' In flight with ATC present the method always stops here, even when nothing was
                ' drawn, so the ground branches below never run for an airborne aircraft.
                Exit Sub
            End If
        End If

        'Lets check that there are enough approach waypoints drawn properly
        If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.ActiveApproachPlan IsNot Nothing Then
            ' Reached when there is no ATC or no aircraft, or the aircraft is on the ground.
            Dim approachWpts As ApproachPlan = gGPSFlightPlan.ActiveApproachPlan.Clone
            'If no vectors to final start wpt then approarchWpts may be null or count < 2
            'Create an initial waypoint to clone the speed, altitude etc of the start wpt
            If gGPSFlightPlan.ApprStartWpt Is Nothing AndAlso gGPSFlightPlan.VectorStartWpt Is Nothing Then
                ' Computes a vector start only when the plan has neither an approach start nor a
                ' vector start waypoint.
                gGPSFlightPlan.SetVectorStartPoint(False)
            End If

            If gGPSFlightPlan.VectorStartWpt IsNot Nothing Then
                'Clone of active approach plan seems to be missing the Position value field.
                centerPt = gGPSFlightPlan.GetPointBeforeWpt(gGPSFlightPlan.VectorStartWpt, gGPSFlightPlan.VectorStartLeadSeconds * gGPSFlightPlan.PlanGrndSpeed / 3600)
                approachWpts.SetUpVectoredApproach(centerPt, centerHdg, gGPSFlightPlan)
            End If
            ' Unlike the in-flight branch, the "YOU" waypoint is inserted in both the vectored and
            ' non-vectored case.
            approachWpts.ActiveWaypoints.Insert(0, New FPWpt() With {.Position = centerPt, .Identifier = "YOU", .Via = "TO"})
            DisplayRoute(approachWpts.ActiveWaypoints, ApproachOverlay, penColor, waypointColor, 4, curPosColor)
            btnShowAppr.BackColor = Color.Gold

        ElseIf gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.DestinationAirport.ActiveArrivalRunway IsNot Nothing Then
            'There is no approach plan yet so lets find out what is expected
            Dim approachWpts = gGPSFlightPlan.DestinationAirport.GetRecommendedApproachPlan(gGPSFlightPlan, gGPSFlightPlan.DestinationAirport.ActiveArrivalRunway.Name, False)
            If approachWpts IsNot Nothing Then
                If gGPSFlightPlan.VectorStartWpt IsNot Nothing Then
                    ' Vectored case draws the recommended approach without a "YOU" waypoint.
                    approachWpts.SetUpVectoredApproach(centerPt, centerHdg, gGPSFlightPlan)
                    DisplayRoute(approachWpts.ActiveWaypoints, ApproachOverlay, penColor, waypointColor, 4, curPosColor)
                    btnShowAppr.BackColor = Color.Gold
                ElseIf approachWpts.ActiveWaypoints.Count > 0 Then
                    approachWpts.ActiveWaypoints.Insert(0, New FPWpt() With {.Position = centerPt, .Identifier = "YOU", .Via = "TO"})
                    DisplayRoute(approachWpts.ActiveWaypoints, ApproachOverlay, penColor, waypointColor, 6, curPosColor)
                    btnShowAppr.BackColor = Color.Gold
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses BackColor as the toggle: from Black it turns airport centering on, resets the runway
    ''' and other center buttons and redraws; otherwise it only turns the button off, leaving the
    ''' map as it is.
    ''' </summary>
    Private Sub btnCenterApt_Click(sender As Object, e As System.EventArgs) Handles btnCenterApt.Click
        If btnCenterApt.BackColor = Color.Black Then
            btnRwys.BackColor = Color.Black
            GMapClearOverlay(GMap1, AirportOverlay)

            btnCenterAcft.BackColor = Color.Black
            btnCenterRte.BackColor = Color.Black
            btnCenterApt.BackColor = Color.DarkGoldenrod

            GMapCenterDrawRoutes()
        Else
            btnCenterApt.BackColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless the simulator object exists and is connected.
    ''' </summary>
    Private Sub btnCenterAcft_Click(sender As Object, e As System.EventArgs) Handles btnCenterAcft.Click
        'Center the map on the Aircraft symbol
        If gSim Is Nothing Then Exit Sub
        If gSim.IsConnected = False Then Exit Sub

        zoomCount += 1
        ' With gEnableHiddenAcft clicks step 1, 2, 0, 1…; without it they step 1, 0, 1, 0….
        If (gEnableHiddenAcft AndAlso zoomCount > 2) OrElse (gEnableHiddenAcft = False AndAlso zoomCount > 1) Then zoomCount = 0

        Select Case zoomCount
            Case 0
                btnCenterAcft.BackColor = Color.Black
                ' State 0 restores the aircraft overlay that state 2 hides.
                AircraftOverlay.IsVisibile = True

                Me.myToolTips.SetToolTip(Me.btnCenterAcft, "Center the map on the Aircraft")
            Case 1
                ' State 1 clears the airport overlay, resets the other center buttons and centers
                ' on the aircraft.
                GMapClearOverlay(GMap1, AirportOverlay)

                btnCenterApt.BackColor = Color.Black
                btnCenterRte.BackColor = Color.Black

                GMapCenterDrawAircraft()

                btnCenterAcft.BackColor = Color.DarkGoldenrod

                If gEnableHiddenAcft Then
                    Me.myToolTips.SetToolTip(Me.btnCenterAcft, "Show Hidden Aircrfat, Center the map on the Aircraft")
                Else
                    Me.myToolTips.SetToolTip(Me.btnCenterAcft, "Center the map on the Aircraft, center in front of the nose")
                End If

            Case 2
                btnCenterAcft.BackColor = Color.Aqua
                ' State 2, reached only when gEnableHiddenAcft is set, hides the aircraft overlay.
                AircraftOverlay.IsVisibile = False

                Me.myToolTips.SetToolTip(Me.btnCenterAcft, "Center on Route")
        End Select
    End Sub

    Private Sub btnCenterRte_Click(sender As Object, e As System.EventArgs) Handles btnCenterRte.Click
        ' Turning on needs a current flight plan row; without one the button stays Black and
        ' nothing changes.
        If btnCenterRte.BackColor = Color.Black Then
            If bsFlightPlan.Current IsNot Nothing Then
                btnRwys.BackColor = Color.Black
                GMapClearOverlay(GMap1, AirportOverlay)

                btnCenterAcft.BackColor = Color.Black
                btnCenterApt.BackColor = Color.Black
                btnCenterRte.BackColor = Color.DarkGoldenrod

                ' Zooms to fit the routes of the flight plan overlay.
                GMapZoomAndCenterRoutes(GMap1, FltPlanOverlay.Id)
            End If
        Else
            btnCenterRte.BackColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Toggles the taxi route layer; it draws only on the ground, and any other case clears the
    ''' layer and turns the button Black.
    ''' </summary>
    Private Sub btnTaxi_Click(sender As System.Object, e As System.EventArgs) Handles btnTaxi.Click
        'Show Departure or Arrival Taxi route on Airport Layout Map when action button is pressed
        If gSim Is Nothing OrElse gAcft Is Nothing Then
            GMapClearOverlay(GMap1, TaxiRouteOverlay)

            btnTaxi.BackColor = Color.Black
            Exit Sub
        End If

        If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
                ' Compares the values returned by gAcft's default property for the two airport
                ' positions and takes the departure airport when its value is smaller, otherwise
                ' the destination.
                If gAcft(gATCFlightPlan.DepartureAirport.Position) < gAcft(gATCFlightPlan.DestinationAirport.Position) Then
                    gInfoObject = gATCFlightPlan.DepartureAirport
                Else
                    gInfoObject = gATCFlightPlan.DestinationAirport
                End If
            Else
                ' Without a complete ATC flight plan the nearest land airport is used.
                gInfoObject = gAcft.NearestLandAirport
            End If

            ' gInfoObject has already been updated by this point, even when the aircraft is
            ' airborne and the method exits here.
            If gAcft.OnGround = False Then  'If plane is not on ground then clear previously shown taxi route.
                GMapClearOverlay(GMap1, TaxiRouteOverlay)

                btnTaxi.BackColor = Color.Black
                Exit Sub
            End If

            If btnTaxi.BackColor = Color.Black Then
                'Display the Taxi path from the center point of route or start of route
                If gAcft.OnGround Then
                    GMapClearOverlay(GMap1, TaxiRouteOverlay)

                    btnTaxi.BackColor = Color.Blue

                    ' Draws only a taxi route generated for the same airport as gInfoObject;
                    ' otherwise it shows a message, yet the button stays Blue.
                    If gAcft.TaxiRoute IsNot Nothing AndAlso gAcft.TaxiRoute.Airport.Equals(gInfoObject) Then
                        Call DisplayTaxiRoute(gAcft.TaxiRoute.Paths, gAcft.TaxiRoute.HoldPoints)
                    Else
                        Dim userInput = MessageBox.Show(Me, "Taxi route is not generated yet.", "Alert", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                    ' Zooms only when at least one taxi path was drawn, so an empty overlay leaves
                    ' the view unchanged.
                    If TaxiRouteOverlay.Routes.Count > 0 Then 'If any path is found within the distance then only zoom the map
                        GMapZoomAndCenterRoutes(GMap1, "Center Taxi")
                    End If
                End If
            Else
                ' A second click while Blue clears the taxi route and turns the button off.
                GMapClearOverlay(GMap1, TaxiRouteOverlay)

                btnTaxi.BackColor = Color.Black
            End If
        End If
    End Sub

End Class
