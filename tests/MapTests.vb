Imports System.Drawing
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports P2A2021

Public Class MapTests

    Private Shared Function NewMap() As GMapControl
        Dim map As New GMapControl With {.Size = New Size(800, 600)}
        map.CreateControl()
        Dim h = map.Handle
        map.Position = New PointLatLng(37.6, -122.1)
        map.Zoom = 9
        Return map
    End Function

    ''' <summary>
    ''' An IFR plan from San Jose via MENLO to San Francisco. The airport's approaches are shared: a
    ''' transition an earlier test made active (ILS 28L via MENLO) would be kept, so their transitions
    ''' are cleared.
    ''' </summary>
    Private Shared Function PlanFromSanJoseViaMenlo() As FltPlan
        Dim plan As New FltPlan With {.Type = FlightPlanType.IFR, .PlanGrndSpeed = 120, .CruiseAltitude = 6000,
                                      .DepartureAirport = FlightData.GetAirport("KSJC"), .DestinationAirport = FlightData.GetAirport("KSFO")}
        plan.AddWaypoint("MENLO", New GeoPoint(37.46F, -122.15F))
        For Each appr In plan.DestinationAirport.FINALApproaches
            appr.ActiveAPPRTransition = Nothing
        Next
        Return plan
    End Function

    ''' <summary>Shows the map pane in the form and waits until its load worker has defined its overlays
    ''' (the one named, when a name is given); it then joins the plan-changed event.</summary>
    Private Shared Function ShowMap(f As Form, Optional overlayId As String = Nothing) As ucMap
        Dim map As New ucMap With {.Dock = DockStyle.Fill}
        f.Controls.Add(map)
        f.Show()
        Dim until = Now.AddSeconds(20)
        While Not map.GMap1.Overlays.Any(Function(o) overlayId Is Nothing OrElse o.Id = overlayId) AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Threading.Thread.Sleep(500)
        Application.DoEvents()
        Return map
    End Function

    Private Shared Function Wpt(ident As String, lat As Single, lon As Single) As FPWpt
        ' Reached by an airway: the map marks every waypoint not reached direct ("DCT").
        Return New FPWpt(ident, New GeoPoint(lat, lon), FPWaypointType.Waypoint) With {.Via = "V27"}
    End Function

    ' The map draws a route with a marker on each named waypoint; a marker's screen point
    ' converts back to the marker's latitude and longitude.
    <Fact>
    Public Sub RouteMarkerScreenPointConvertsBackToItsPosition()
        RunWithin(30, Sub() RouteMarkerScreenPointConvertsBackToItsPositionOnUIThread())
    End Sub

    Private Sub RouteMarkerScreenPointConvertsBackToItsPositionOnUIThread()
        Using map = NewMap()
            Dim overlay As New GMapOverlay("route")
            GMapAddOverlay(map, overlay)
            Dim route As New List(Of FPWpt) From {Wpt("KSFO", 37.619F, -122.375F), Wpt("SUNOL", 37.6F, -121.9F), Wpt("KSJC", 37.363F, -121.929F)}

            DisplayRoute(route, overlay, map, Color.Magenta, 2, Brushes.Black)

            Assert.Equal(3, overlay.Markers.Count)
            Assert.Equal(3, overlay.Routes.Single.Points.Count)
            Dim marker = overlay.Markers(1)
            Dim pt = GMapFromPtLatLonToLocalXY(map, marker.Position)
            Dim back = GMapFromLocalXYToPtLatLng(map, CInt(pt.X), CInt(pt.Y))
            Assert.Equal(37.6, back.Lat, 2)
            Assert.Equal(-121.9, back.Lng, 2)
        End Using
    End Sub

    ' A waypoint of the plan not yet resolved to a position is left off the map's route line, and
    ' stays in the plan.
    <Fact>
    Public Sub WaypointWithoutPositionStaysInThePlan()
        RunWithin(30, Sub() WaypointWithoutPositionStaysInThePlanOnUIThread())
    End Sub

    Private Sub WaypointWithoutPositionStaysInThePlanOnUIThread()
        Using map = NewMap()
            Dim overlay As New GMapOverlay("route")
            GMapAddOverlay(map, overlay)
            Dim plan = FlightPlanTests.BayPlan()
            plan.InsertWptFPRoute(2, New FPWpt("NEWFX", Nothing, FPWaypointType.Waypoint))

            DisplayFlightPlanRoute(plan, overlay, map, Color.Magenta, 2, Brushes.Black)

            Assert.Equal(3, overlay.Routes.Single.Points.Count)
            Assert.Equal({"KSFO", "OSI", "NEWFX", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
        End Using
    End Sub

    ' A route across the 180th meridian is drawn as two lines, one each side, so that no line
    ' runs the long way round the world.
    <Fact>
    Public Sub RouteAcrossTheDateLineIsDrawnAsTwoLines()
        RunWithin(30, Sub() RouteAcrossTheDateLineIsDrawnAsTwoLinesOnUIThread())
    End Sub

    Private Sub RouteAcrossTheDateLineIsDrawnAsTwoLinesOnUIThread()
        Using map = NewMap()
            Dim overlay As New GMapOverlay("route")
            GMapAddOverlay(map, overlay)
            Dim route As New List(Of FPWpt) From {Wpt("AAA", 20.0F, 170.0F), Wpt("BBB", 21.0F, 178.0F), Wpt("CCC", 22.0F, -178.0F), Wpt("DDD", 23.0F, -170.0F)}

            DisplayRoute(route, overlay, map, Color.Magenta, 2, Brushes.Black)

            Assert.Equal(2, overlay.Routes.Count)
            Assert.All(overlay.Routes(0).Points, Sub(p) Assert.True(p.Lng > 0))
            Assert.All(overlay.Routes(1).Points, Sub(p) Assert.True(p.Lng < 0))
        End Using
    End Sub

    ' The map pane follows the GPS flight plan: a new plan is drawn as one route line through its
    ' waypoints, a marker on each waypoint reached by an airway, and the map zooms onto it.
    <Fact>
    Public Sub PlanChangeDrawsTheRouteOnTheMap()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gGPSFlightPlan = Nothing
                Using f As New Form With {.Size = New Size(800, 600)}
                    Dim map = ShowMap(f)
                    Dim plan = FlightPlanTests.BayPlan()
                    plan.Route.Last.Via = "V27"
                    gOnGPSFlightPlanChanged(plan)
                    Dim ovl = map.GMap1.Overlays.Single(Function(o) o.Id = ConstantsP2A2021.gOverlays_FlightPlanOvl)
                    Assert.Equal(3, ovl.Routes.Single.Points.Count)
                    Assert.Equal({"KSJC"}, ovl.Markers.OfType(Of GMapMarkerX).Select(Function(m) m.Text))
                    Assert.True(map.GMap1.Zoom >= 9)
                End Using
            End Sub)
    End Sub

    ' Showing the approach on the airport diagram draws a lead-in point before the approach's start
    ' waypoint, the en-route MENLO, the approach's first fix DUMBA or the final fix AXMUL, and leaves
    ' the flight plan, its approach and the airport's final approach as they were.
    <Fact>
    Public Sub ApproachLeadInIsDrawnAndLeavesThePlanAlone()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gGPSFlightPlan = Nothing
                Using f As New Form With {.Size = New Size(800, 600)}
                    Dim map = ShowMap(f, "airportfaf")
                    ' Without a transition, AXMUL, in the approach's final approach, draws the final
                    ' approach only.
                    Dim plan = PlanFromSanJoseViaMenlo()
                    plan.ActiveApproachPlan = plan.DestinationAirport.GetPreferredApproachPlan("28L", plan.Route.Last)
                    plan.BuildFPRoute(True)
                    gGPSFlightPlan = plan
                    Dim route = plan.Route.Select(Function(w) w.Identifier).ToList
                    Dim approach = plan.ActiveApproachPlan.ActiveWaypoints.Select(Function(w) w.Identifier).ToList
                    Dim final = plan.ActiveApproachPlan.FinalApproachRoute.Select(Function(w) w.Identifier).ToList
                    Dim faf = map.GMap1.Overlays.Single(Function(o) o.Id = "airportfaf")
                    For Each start In {"MENLO", "DUMBA", "AXMUL"}
                        plan.VectorStartWpt = Nothing
                        plan.ApprStartWpt = plan.Route.First(Function(w) w.Identifier = start)
                        plan.ApprStartLeadSeconds = 60
                        map.GetType.GetMethod("DisplayAirportDiagram", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, Type.EmptyTypes, Nothing).Invoke(map, Nothing)
                        Dim drawn = If(start = "AXMUL", final, approach)
                        Assert.Equal(drawn.Count + 1, faf.Routes.Single.Points.Count)
                        Assert.Equal(route, plan.Route.Select(Function(w) w.Identifier))
                        Assert.Equal(approach, plan.ActiveApproachPlan.ActiveWaypoints.Select(Function(w) w.Identifier))
                        Assert.Equal(final, plan.ActiveApproachPlan.FinalApproachRoute.Select(Function(w) w.Identifier))
                    Next
                    gGPSFlightPlan = Nothing
                End Using
            End Sub)
    End Sub

    ' A waypoint deleted from the map's route list is the one cleared from the plan: deleting the
    ' fix OSI keeps the destination, deleting the last waypoint, the destination KSJC, clears it.
    <Fact>
    Public Sub DeletedRouteWaypointIsTheOneCleared()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gGPSFlightPlan = Nothing
                Using f As New Form With {.Size = New Size(800, 600)}
                    Dim map = ShowMap(f)
                    ' The route list shows the plan's route.
                    map.bsFltPlanRoute.DataMember = "Route"
                    Dim plan = FlightPlanTests.BayPlan()
                    gOnGPSFlightPlanChanged(plan)
                    Assert.Equal({"KSFO", "OSI", "KSJC"}, map.bsFltPlanRoute.List.Cast(Of FPWpt).Select(Function(w) w.Identifier))

                    map.bsFltPlanRoute.RemoveAt(1)
                    Assert.Equal("KSJC", plan.DestinationAirport?.ICAO_Code)
                    map.bsFltPlanRoute.RemoveAt(1)
                    Assert.Null(plan.DestinationAirport)
                    Assert.Equal("KSFO", plan.DepartureAirport.ICAO_Code)
                    gGPSFlightPlan = Nothing
                End Using
            End Sub)
    End Sub

    ' The map's info panel for an airport with no runways says so.
    <Fact>
    Public Sub InfoPanelShowsAnAirportWithoutRunways()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Using f As New Form
                    Dim info As New ucMapInfo
                    f.Controls.Add(info)
                    f.Show()
                    info.InfoObject = New Airport With {.ICAO_Code = "ZZZZ", .Name = "No Runway Field", .Elevation = 10, .Position = New GeoPoint(37.5F, -122.2F)}
                    info.UpdateInfoObject()
                    Assert.Equal("No Runways available.", info.lblRight.Text)
                End Using
            End Sub)
    End Sub

    ' Fixes switched on on the map show again when the map pans away, to where there are none,
    ' and back.
    <Fact>
    Public Sub FixesShowAgainAfterPanningAwayAndBack()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Using f As New Form With {.Size = New Size(800, 600)}
                    Dim map = ShowMap(f, "controlcoll")
                    map.GMap1.Zoom = 9
                    map.GMap1.Position = New PointLatLng(37.6, -122.1)
                    map.btnIntersection.PerformClick()
                    Dim fixes = map.GMap1.Overlays.Single(Function(o) o.Id = "fixesview")
                    Dim shown = fixes.Markers.Count
                    Assert.True(shown > 0)
                    map.GMap1.Position = New PointLatLng(10, 10)
                    Assert.Equal(0, fixes.Markers.Count)
                    map.GMap1.Position = New PointLatLng(37.6, -122.1)
                    Assert.Equal(shown, fixes.Markers.Count)
                End Using
            End Sub)
    End Sub

    ' Showing the approach on the airport diagram for an IFR plan with no approach of its own draws
    ' the airport's preferred approach to the arrival runway (28L, from MENLO), and leaves the plan
    ' without one.
    <Fact>
    Public Sub PreferredApproachIsDrawnWhenThePlanHasNone()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gGPSFlightPlan = Nothing
                Using f As New Form With {.Size = New Size(800, 600)}
                    Dim map = ShowMap(f, "airportfaf")
                    Dim plan = PlanFromSanJoseViaMenlo()
                    Dim apt = plan.DestinationAirport
                    Dim keptIFR = apt.IFRArrivalRunway, keptActive = apt.ActiveArrivalRunway
                    Try
                        apt.SetIFRArrivalRunway(apt.GetRunway("28L"), True)
                        plan.BuildFPRoute(True)
                        gGPSFlightPlan = plan
                        map.GetType.GetMethod("DisplayAirportDiagram", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, Type.EmptyTypes, Nothing).Invoke(map, Nothing)
                        Dim faf = map.GMap1.Overlays.Single(Function(o) o.Id = "airportfaf")
                        Assert.True(faf.Routes.Single.Points.Count > 1)
                        Assert.Null(plan.ActiveApproachPlan)
                    Finally
                        gGPSFlightPlan = Nothing
                        apt.IFRArrivalRunway = keptIFR
                        apt.ActiveArrivalRunway = keptActive
                    End Try
                End Using
            End Sub)
    End Sub

    ' A ground AI aircraft's marker stays on the map when the flight plan is drawn again.
    <Fact>
    Public Sub TrafficMarkerStaysWhenThePlanIsDrawnAgain()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gGPSFlightPlan = Nothing
                Using f As New Form With {.Size = New Size(800, 600)}
                    Dim map = ShowMap(f, "aisurface")
                    Dim ai As New simAIAcft(New AIInfoXP With {.id = 5, .Position = New GeoPoint(37.6211F, -122.3752F), .OnGnd = True})
                    gNewGroundTraffic = New List(Of simAIAcft) From {ai}
                    map.GetType.GetMethod("AddAITrafficToOverlays", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(map, Nothing)
                    Assert.Contains(map.GMap1.Overlays, Function(o) o.Markers.Contains(ai.Marker))

                    gOnGPSFlightPlanChanged(FlightPlanTests.BayPlan())
                    Assert.Contains(map.GMap1.Overlays, Function(o) o.Markers.Contains(ai.Marker))
                    gGPSFlightPlan = Nothing
                End Using
            End Sub)
    End Sub
End Class
