' Draws flight-plan routes, missed-approach routes, runway centerlines and procedure legs onto
' GMap.NET map controls. It also wraps GMapControl members so they can be called from any thread.
' The drawing routines turn waypoint lists into PointLatLng lists and GMapMarkerX markers, then
' pass them to the GMapAdd…/GMapUpdate… wrappers below instead of touching the control directly.
' Each wrapper checks InvokeRequired and, if needed, re-enters itself on the control's thread
' through a matching delegate; otherwise it acts only once the control's handle exists, so calls
' made before then are silently dropped. The module-level lists MapPointList, LineOffsetPoints and
' MissedAppPoints keep point data between calls and are reset at the start of each drawing call.
Imports P2A2021
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.MapProviders

Module modGMapGlobal

    ''' <summary>
    ''' One dialog instance shared by everything that uses the module; it is created together with
    ''' the module's other fields and is never replaced here.
    ''' </summary>
    Public gDlgAlphaPad As New dlgAlphaPad

#Region "Map Providers Global"
    ''' <summary>
    ''' Provider singletons are kept as Object so they can be handed straight to GMapSetMapProvider,
    ''' which also takes Object. The topo and IFR base fields both refer to the same terrain
    ''' provider instance.
    ''' </summary>
    Public gStreetMapSource As Object = OpenStreetMapProvider.Instance
    Public gSatelliteMapSource As Object = BingSatelliteMapProvider.Instance
    Public gGoogleSatelliteMapSource As Object = GoogleSatelliteMapProvider.Instance
    Public gTopoMapSource As Object = GoogleTerrainMapProvider.Instance
    Public gReliefMapSource As Object = OpenCycleLandscapeMapProvider.Instance
    Public gIFRMapBaseSource As Object = GoogleTerrainMapProvider.Instance

#End Region

    ''' <summary>
    ''' Stays Nothing unless the route lies within 30 degrees of longitude of ±180. In that case
    ''' DisplayRoute fills it with the part of the route after the crossing and draws it as a second
    ''' line, separate from MapPointList.
    ''' </summary>
    Private LineOffsetPoints As List(Of GMap.NET.PointLatLng)

    ''' <summary>
    ''' Display route
    ''' </summary>
    ''' <param name="FP">Flightplan</param>
    ''' <param name="RouteOverlay">MapOverlay</param>
    ''' <param name="Map">Map</param>
    ''' <param name="RouteColor">RouteColor</param>
    ''' <param name="RouteWidth">RouteWidth</param>
    ''' <param name="TextBrush">Brush colour for text (deprecated)</param>
    Public Sub DisplayFlightPlanRoute(FP As FltPlan, RouteOverlay As GMap.NET.WindowsForms.GMapOverlay, Map As GMap.NET.WindowsForms.GMapControl, RouteColor As Color, RouteWidth As Integer, TextBrush As Brush)
        ' Clearing first means the overlay shows only this plan; DisplayRoute does not clear it.
        ' When fewer than two waypoints have positions, DisplayRoute returns before drawing, so
        ' the overlay is left empty here.
        GMapClearOverlay(Map, RouteOverlay)
        DisplayRoute(FP.Route, RouteOverlay, Map, RouteColor, RouteWidth, TextBrush)
    End Sub


    ''' <summary>
    ''' Point buffer shared by every DisplayRoute call. It first holds the main route line and is
    ''' then reused for the two-point segment leaving an "NTAP" waypoint.
    ''' </summary>
    Private MapPointList As List(Of GMap.NET.PointLatLng) = New List(Of PointLatLng)
    ''' <summary>
    ''' Display route
    ''' </summary>
    ''' <param name="Route">Route</param>
    ''' <param name="RouteOverlay">MapOverlay</param>
    ''' <param name="Map">Map</param>
    ''' <param name="RouteColor">RouteColor</param>
    ''' <param name="RouteWidth">RouteWidth</param>
    ''' <param name="TextBrush">Brush colour for text (deprecated)</param>
    Public Sub DisplayRoute(Route As List(Of FPWpt), RouteOverlay As GMap.NET.WindowsForms.GMapOverlay, Map As GMap.NET.WindowsForms.GMapControl, RouteColor As Color, RouteWidth As Integer, TextBrush As Brush, Optional HitTestEnabled As Boolean = True, Optional DisplayWptName As Boolean = True)
        ' A Nothing route returns before the shared lists are reset, so they keep whatever the
        ' previous call left in them.
        If Route Is Nothing Then Exit Sub

        If Route Is Nothing Then Return
        ' Resetting here keeps points from a previous route out of this one; LineOffsetPoints is
        ' only recreated below when the route comes near ±180.
        MapPointList.Clear()
        LineOffsetPoints = Nothing

        ' RemoveAll works on a copy of the caller's list, so waypoints with no position or an empty
        ' position are left out of what is drawn, and the flight plan itself is not changed.
        Route = New List(Of FPWpt)(Route)
        Dim cnt As Integer = Route.RemoveAll(Function(fw As FPWpt) fw.Position Is Nothing OrElse fw.Position.IsEmpty)
        ' With zero or one positioned waypoint there is no line to draw, so the method leaves
        ' before any marker is added and without calling GMapUpdate.
        If Route.Count <= 1 Then Exit Sub
        ' The extreme longitudes decide whether the route is near ±180, and later mark the
        ' waypoints where the crossing is handled.
        Dim MinFinalLon As Single? = Route.Min(Function(w) w.Position.Longitude)
        Dim MaxFinalLon As Single? = Route.Max(Function(w) w.Position.Longitude)

        ' Example: a route spanning 170 to -175 gives MinFinalLon -175, and -175 + 180 = 5 < 30,
        ' so LineOffsetPoints is created. A route from -100 to 100 gives 80 on both tests and
        ' stays a single line. Both inner branches do the same thing, so either end being near
        ' ±180 is enough.
        If ((MinFinalLon + 180) < 30) OrElse ((180 - MaxFinalLon) < 30) Then
            If (MinFinalLon + 180) < 30 Then
                LineOffsetPoints = New List(Of PointLatLng)
            ElseIf (180 - MaxFinalLon) < 30 Then
                LineOffsetPoints = New List(Of PointLatLng)
            End If
        End If
        ' Counts the waypoints met so far whose longitude equals MinFinalLon or MaxFinalLon, but
        ' only while LineOffsetPoints exists. Its value picks the list each point goes to below,
        ' and it stays 0 for routes far from ±180.
        Dim co = 0

        Dim FFWpt As FPWpt = Nothing
        Dim SFWpt As FPWpt = Nothing
        ' Trace for longitudes 170, 178, -179, -175 (Min -179, Max 178). 170 has co 0 and joins
        ' MapPointList. 178 makes co 1, becomes FFWpt and joins MapPointList. -179 makes co 2 and
        ' becomes SFWpt; co jumps to 3, their midpoint goes to one list or the other, and -179
        ' starts LineOffsetPoints. -175 then goes to LineOffsetPoints.
        For Each wp As FPWpt In Route
            If wp Is Nothing Then Continue For
            ' Waypoints named "NTAP" get neither a point nor a marker here; the segment leaving an
            ' "NTAP" waypoint is drawn on its own after the loop.
            If wp.Name <> "NTAP" Then
                If Not wp.Position.IsEmpty Then
                    If LineOffsetPoints IsNot Nothing Then
                        If wp.Position.Longitude = MaxFinalLon OrElse wp.Position.Longitude = MinFinalLon Then
                            co += 1
                        End If
                    End If
                    ' While co stays 1, each further waypoint that is not at an extreme overwrites
                    ' FFWpt and joins the main line. FFWpt therefore ends up as the last waypoint
                    ' before the second extreme.
                    If co < 1 Then
                        MapPointList.Add(New PointLatLng(wp.Position.Latitude.Value, wp.Position.Longitude.Value))
                    ElseIf co = 1 Then
                        FFWpt = wp
                        MapPointList.Add(New PointLatLng(wp.Position.Latitude.Value, wp.Position.Longitude.Value))
                    ElseIf co = 2 Then
                        SFWpt = wp
                        co += 1
                        ' The midpoint between the last main-line waypoint and the first waypoint
                        ' past the crossing is the point where the two lines meet.
                        Dim middlePoint = Geo.GetMidPoint(FFWpt.Position, SFWpt.Position)
                        ' The midpoint goes to the list whose side of ±180 it shares by longitude
                        ' sign. Same sign as SFWpt: it starts the second line. Otherwise it ends
                        ' the main line.
                        If Math.Sign(middlePoint.Longitude.Value) = Math.Sign(wp.Position.Longitude.Value) Then
                            LineOffsetPoints.Add(New PointLatLng(middlePoint.Latitude.Value, middlePoint.Longitude.Value))
                        Else
                            MapPointList.Add(New PointLatLng(middlePoint.Latitude.Value, middlePoint.Longitude.Value))
                        End If
                        ' From here on points go to LineOffsetPoints. co is already 3, so later
                        ' waypoints take the final Else branch even if they also sit at an extreme
                        ' longitude.
                        LineOffsetPoints.Add(New PointLatLng(wp.Position.Latitude.Value, wp.Position.Longitude.Value))
                    Else
                        LineOffsetPoints.Add(New PointLatLng(wp.Position.Latitude.Value, wp.Position.Longitude.Value))
                    End If
                    ' Markers are placed only for waypoints whose Via is not "DCT"; "DCT"
                    ' waypoints still shape the line but get no marker.
                    If wp.Via <> "DCT" Then
                        Dim WptName As String = wp.Identifier
                        ' A Nothing identifier, or one starting with "RW", leaves WptName empty,
                        ' which sends the waypoint to the unlabelled marker branch below.
                        If wp.Identifier Is Nothing OrElse wp.Identifier.StartsWith("RW") Then
                            WptName = ""
                        End If
                        Dim Direction As String
                        ' Direction only chooses where the label sits; with no usable previous
                        ' position it defaults to "UP".
                        If wp.PreviousWaypoint Is Nothing OrElse wp.PreviousWaypoint.Position Is Nothing OrElse wp.PreviousWaypoint.Position.IsEmpty Then
                            Direction = "UP"
                        Else
                            Dim cse = Geo.GetTrueCourseDegrees(wp.PreviousWaypoint.Position, wp.Position)
                            ' Courses strictly inside 0–90 or 180–270 give "UP", with the label
                            ' right and above. Everything else, including exactly 0, 90, 180 and
                            ' 270, gives "DOWN", with the label left and below. Example: 45 gives
                            ' "UP" and 135 gives "DOWN".
                            If (True = (cse > 0 And cse < 90) OrElse True = (cse > 180 And cse < 270)) Then
                                Direction = "UP"
                            Else
                                Direction = "DOWN"
                            End If
                        End If
                        Dim WptGMapPoint As PointLatLng = New PointLatLng(wp.Position.Latitude.Value, wp.Position.Longitude.Value)

                        Dim WptGMarker As GMapMarkerX
                        ' A waypoint whose Identifier is "Deleted" keeps its place in the line but
                        ' gets no marker at all.
                        If wp.Identifier <> "Deleted" Then
                            If Not String.IsNullOrEmpty(WptName) Then
                                ' Tag carries the FPWpt object itself, so code reading the marker
                                ' later gets the waypoint. The Brush uses the route colour, and
                                ' HitTestEnabled sets the default clickability.
                                WptGMarker = New GMapMarkerX(WptGMapPoint, My.Resources.UpArrow16Trans, Map.Zoom) With {.IsHitTestVisible = HitTestEnabled, .Tag = wp, .Brush = New SolidBrush(RouteColor)}

                                ' A procedure waypoint matching its end of the route is made
                                ' unclickable. That means an APPR or STAR waypoint whose
                                ' Identifier equals the last waypoint's, or a SID waypoint whose
                                ' Identifier equals the first waypoint's. The match is by
                                ' identifier, so every such waypoint sharing that identifier is
                                ' affected.
                                If ((wp.OwnerType = FPWptOwnerType.APPR OrElse wp.OwnerType = FPWptOwnerType.STAR) AndAlso wp.Identifier = Route.Last.Identifier) _
                                    OrElse (wp.OwnerType = FPWptOwnerType.SID AndAlso wp.Identifier = Route.First.Identifier) Then
                                    WptGMarker.IsHitTestVisible = False
                                End If

                                ' With DisplayWptName False the marker is still placed, tagged and
                                ' coloured, only without text.
                                If DisplayWptName Then
                                    WptGMarker.Text = WptName
                                    ' gLargeFont swaps in a 16-point bold font of the same family
                                    ' as the marker's current font.
                                    If gLargeFont Then WptGMarker.Font = New Font(WptGMarker.Font.Name, 16, FontStyle.Bold)
                                    If Direction = "UP" Then
                                        WptGMarker.HorizontalTextPosition = HorizontalOffset.Right
                                        WptGMarker.VerticalTextPosition = VerticalOffset.Above
                                    Else
                                        WptGMarker.HorizontalTextPosition = HorizontalOffset.Left
                                        WptGMarker.VerticalTextPosition = VerticalOffset.Below
                                    End If
                                End If
                                GMapAddMarkerToOverlay(Map, RouteOverlay, WptGMarker)
                            Else
                                ' Waypoints without a displayable name get a bare arrow: no Tag,
                                ' no text and no route-colour brush. Their hit-testing is left at
                                ' the marker's default rather than HitTestEnabled.
                                Dim noNamedWptGMarker As GMapMarkerX = New GMapMarkerX(WptGMapPoint, My.Resources.UpArrow16Trans, Map.Zoom)
                                GMapAddMarkerToOverlay(Map, RouteOverlay, noNamedWptGMarker)
                            End If
                        End If
                    End If
                End If

            End If
        Next
        Dim Route1 As GMapRoute = Nothing
        ' With fewer than two main-line points the overlay is cleared, which also removes the
        ' markers added in the loop above.
        If MapPointList.Count > 1 Then
            Dim RoutePen As New Pen(RouteColor, RouteWidth)
            Route1 = New GMapRoute(MapPointList, "")
            Route1.Stroke = RoutePen
            GMapAddRouteToOverlay(Map, RouteOverlay, Route1)
        Else
            GMapClearOverlay(Map, RouteOverlay)
        End If
        ' The part after the crossing is drawn as a second route with the same colour and width;
        ' it needs at least two points to be drawn.
        If LineOffsetPoints IsNot Nothing Then
            If LineOffsetPoints.Count > 1 Then
                Dim RoutePen As New Pen(RouteColor, RouteWidth)
                Route1 = New GMapRoute(LineOffsetPoints, "")
                Route1.Stroke = RoutePen
                GMapAddRouteToOverlay(Map, RouteOverlay, Route1)
            End If
        End If

        ' Finds "NTAP" by Identifier, while the loop above skipped by Name. It draws a fuchsia
        ' segment from that waypoint to the next one in the filtered list, so it expects a
        ' waypoint after it. MapPointList is cleared first and reused for the two points.
        Dim FWpt As FPWpt = (From fw As FPWpt In Route Where fw.Identifier = "NTAP" Select fw).FirstOrDefault
        If FWpt IsNot Nothing Then
            MapPointList.Clear()
            MapPointList.Add(New PointLatLng(FWpt.Position.Latitude.Value, FWpt.Position.Longitude.Value))
            Dim rindex = Route.IndexOf(FWpt) + 1
            MapPointList.Add(New PointLatLng(Route(rindex).Position.Latitude.Value, Route(rindex).Position.Longitude.Value))
            Route1 = New GMapRoute(MapPointList, "")
            Route1.Stroke = Pens.Fuchsia
            GMapAddRouteToOverlay(Map, RouteOverlay, Route1)
        End If
        ' One GMapUpdate at the end covers all the markers and routes added above.
        GMapUpdate(Map)
    End Sub


    ''' <summary>
    ''' Point buffer shared by every DisplayMissedApprRoute call; it is cleared at the start of each
    ''' call and reused for the "NTAP" segment.
    ''' </summary>
    Private MissedAppPoints As List(Of GMap.NET.PointLatLng) = New List(Of PointLatLng)
    ''' <summary>
    ''' For the N,S,E,W coast patterns, the destination and approach are not on the same screen.
    ''' This function displays the approach start part of the missed approach.
    ''' </summary>
    ''' <param name="Route">Route</param>
    ''' <param name="RouteOverlay">MapOverlay</param>
    ''' <param name="Map">Map</param>
    ''' <param name="RouteColor">RouteColor</param>
    ''' <param name="RouteWidth">RouteWidth</param>
    ''' <param name="TextBrush">Brush colour for text (deprecated)</param>
    Public Sub DisplayMissedApprRoute(Route As List(Of FPWpt), RouteOverlay As GMap.NET.WindowsForms.GMapOverlay, Map As GMap.NET.WindowsForms.GMapControl, RouteColor As Color, RouteWidth As Integer, TextBrush As Brush)

        ' Unlike DisplayRoute, this method clears the overlay itself before drawing.
        GMapClearOverlay(Map, RouteOverlay)
        ' This builds a new list, so like DisplayRoute the caller's list is not changed.
        ' Waypoints with no position are left out.
        Dim MissedWpts As List(Of FPWpt) = (From fw In Route Where fw.Position IsNot Nothing Select fw).ToList
        If MissedWpts Is Nothing Then Exit Sub
        MissedAppPoints.Clear()
        ' An empty list leaves only the cleared overlay, and GMapUpdate is not called.
        If MissedWpts.Count > 0 Then
            For Each wp As FPWpt In MissedWpts
                ' Each waypoint is handled inside its own Try, so an exception on one waypoint
                ' ends only that waypoint's work and the loop moves on to the next.
                Try
                    If wp Is Nothing Then Continue For
                    If wp.Name = "NTAP" Then Continue For
                    If wp.Position.IsEmpty Then Continue For
                    ' The point is added before the Via test, so "DCT" waypoints still shape the
                    ' line; only "NTAP" names and empty positions are left out.
                    MissedAppPoints.Add(New PointLatLng(wp.Position.Latitude, wp.Position.Longitude))
                    ' Every non-"DCT" waypoint gets a plain arrow marker below. Those with a
                    ' non-empty Identifier also get a second, labelled and tagged marker at the
                    ' same point. No "RW" filtering, hit-test setting or large font applies in
                    ' this method.
                    If wp.Via <> "DCT" Then
                        Dim WptName As String = wp.Identifier

                        Dim Direction As String
                        ' Only a missing previous waypoint defaults to "UP"; otherwise the
                        ' previous waypoint's position is passed to the course calculation as it
                        ' is.
                        If wp.PreviousWaypoint Is Nothing Then
                            Direction = "UP"
                        Else
                            Dim cse = Geo.GetTrueCourseDegrees(wp.PreviousWaypoint.Position, wp.Position)
                            ' Same label rule as in DisplayRoute: a course strictly inside 0–90 or
                            ' 180–270 gives "UP", anything else "DOWN".
                            If (True = (cse > 0 And cse < 90) OrElse True = (cse > 180 And cse < 270)) Then
                                Direction = "UP"
                            Else
                                Direction = "DOWN"
                            End If
                        End If
                        Dim WptGMapPoint As PointLatLng
                        WptGMapPoint = New PointLatLng(wp.Position.Latitude, wp.Position.Longitude)
                        If Not String.IsNullOrEmpty(WptName) Then
                            Dim WptGMarker As GMapMarkerX

                            WptGMarker = New GMapMarkerX(WptGMapPoint, My.Resources.UpArrow16Trans, Map.Zoom)
                            WptGMarker.Text = WptName
                            WptGMarker.Tag = wp
                            WptGMarker.Brush = New SolidBrush(RouteColor)

                            If Direction = "UP" Then
                                WptGMarker.HorizontalTextPosition = HorizontalOffset.Right
                                WptGMarker.VerticalTextPosition = VerticalOffset.Above
                            Else
                                WptGMarker.HorizontalTextPosition = HorizontalOffset.Left
                                WptGMarker.VerticalTextPosition = VerticalOffset.Below
                            End If
                            GMapAddMarkerToOverlay(Map, RouteOverlay, WptGMarker)
                        End If

                        ' This unlabelled arrow is added for every non-"DCT" waypoint, whether
                        ' named or not.
                        Dim WptGMarker1 As GMapMarkerX
                        WptGMarker1 = New GMapMarkerX(WptGMapPoint, My.Resources.UpArrow16Trans, Map.Zoom)
                        GMapAddMarkerToOverlay(Map, RouteOverlay, WptGMarker1)
                    End If
                Catch ex As Exception
                    Dim errText = ex.ToString
                End Try
            Next

            Dim R1 As GMapRoute = Nothing
            ' As in DisplayRoute, fewer than two points clears the overlay, markers included.
            If MissedAppPoints.Count > 1 Then
                Dim RoutePen As New Pen(RouteColor, RouteWidth)
                R1 = New GMapRoute(MissedAppPoints, "")
                R1.Stroke = RoutePen
                GMapAddRouteToOverlay(Map, RouteOverlay, R1)
            Else
                GMapClearOverlay(Map, RouteOverlay)
            End If

            ' As in DisplayRoute, the segment from the "NTAP" waypoint to the next one in
            ' MissedWpts is drawn in fuchsia and expects a waypoint after it.
            Dim FWpt As FPWpt = (From fw As FPWpt In MissedWpts Where fw.Identifier = "NTAP" Select fw).FirstOrDefault

            If FWpt IsNot Nothing Then
                MissedAppPoints.Clear()
                MissedAppPoints.Add(New PointLatLng(FWpt.Position.Latitude.Value, FWpt.Position.Longitude.Value))
                Dim rindex = MissedWpts.IndexOf(FWpt) + 1
                MissedAppPoints.Add(New PointLatLng(MissedWpts(rindex).Position.Latitude.Value, MissedWpts(rindex).Position.Longitude.Value))
                R1 = New GMapRoute(MissedAppPoints, "")
                R1.Stroke = Pens.Fuchsia
                GMapAddRouteToOverlay(Map, RouteOverlay, R1)
            End If
            GMapUpdate(Map)
        End If
    End Sub

    ''' <summary>
    ''' Display Extended centerline
    ''' </summary>
    ''' <param name="Rwy">Runway</param>
    ''' <param name="Overlay">MapOverlay</param>
    ''' <param name="Map">Map</param>
    ''' <remarks>Used in the various runway maps views</remarks>
    Public Sub DisplayExtendedCenterline(Rwy As Runway, Overlay As GMap.NET.WindowsForms.GMapOverlay, Map As GMap.NET.WindowsForms.GMapControl)
        ' The overlay is cleared before the null check, so a Nothing runway leaves it empty.
        GMapClearOverlay(Map, Overlay)
        If Rwy Is Nothing Then Exit Sub
        ' The line points away from the runway along the opposite runway heading plus the
        ' airport's MagVar; the same value is also given to the airport marker.
        Dim heading As Single? = Rwy.OppositeRunwayHeading + Rwy.Airport.MagVar
        ' The far end is the point Geo.GetLatLonOfRadialDistanceNM returns for the runway
        ' position, this heading and 20. DisplayCenterLine then joins the two in fuchsia at width
        ' 2.
        Dim pos = Geo.GetLatLonOfRadialDistanceNM(Rwy.Position, heading, 20)
        DisplayCenterLine(Rwy.Position, pos, Overlay, Color.Fuchsia, 2, Rwy.Airport.MagVar, Map)
        ' The airport marker is not clickable, and its local position is recomputed right after it
        ' is added.
        Dim airMarker As New GMapMarkerX(Rwy.Airport.Position.GMapPoint, My.Resources.AirportVFRMultiRWBlue, Map.Zoom, heading)
        airMarker.IsHitTestVisible = False
        GMapAddMarkerToOverlay(Map, Overlay, airMarker)
        GMapUpdateMarkerLocalPosition(Map, airMarker)
    End Sub

    ''' <summary>
    ''' Display vectors to IAF
    ''' </summary>
    ''' <param name="Appr">ApproachPlan</param>
    ''' <param name="Overlay">Mapoverlay</param>
    ''' <param name="Map">Map</param>
    ''' <remarks>This is just a Radil distance + radial in the opposite direction such that the RWY -> Radial distance ends around the IAF.. from RWY extended</remarks>
    Public Sub DisplayVectorsToIAF(Appr As ApproachPlan, Overlay As GMap.NET.WindowsForms.GMapOverlay, Map As GMap.NET.WindowsForms.GMapControl)
        ' Uses the approach's ActiveApproachLegs; with none, the method returns before clearing
        ' the overlay, so earlier drawings stay.
        Dim FINALAppr As FINALApproach = Appr.FINALApproach
        If FINALAppr.ActiveApproachLegs Is Nothing OrElse FINALAppr.ActiveApproachLegs.Count = 0 Then Exit Sub

        GMapClearOverlay(Map, Overlay)
        ' The first leg's position is where the line starts; if it is Nothing, DisplayCenterLine
        ' draws nothing.
        Dim FWpt As GeoPoint = FINALAppr.ActiveApproachLegs.FirstOrDefault.Position
        Dim SWpt As GeoPoint = Nothing
        ' The second point is the next leg that has a position, skipping legs without one. If no
        ' leg has one, the runway position is used. With no runway either, nothing is drawn after
        ' the clear.
        For si = 1 To FINALAppr.ActiveApproachLegs.Count - 1
            If FINALAppr.ActiveApproachLegs(si).Position IsNot Nothing Then
                SWpt = FINALAppr.ActiveApproachLegs(si).Position
                Exit For
            End If
        Next
        If SWpt Is Nothing Then If Appr.Runway IsNot Nothing Then SWpt = Appr.Runway.Position

        If SWpt IsNot Nothing Then
            ' The course from the first leg to the second point is reversed, so the line runs back
            ' from the first leg, away from the second point. Example: a course of 90 becomes 270,
            ' and the line ends 10 along 270 from the first leg. The course is held as Integer, so
            ' a fractional value is rounded.
            Dim Rwy1Course As Integer = Geo.GetRecipricalCourseDegrees(Geo.GetTrueCourseDegrees(FWpt, SWpt))
            Dim Dist As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(FWpt, Rwy1Course, 10)
            DisplayCenterLine(FWpt, Dist, Overlay, Color.Fuchsia, 2, Appr.Airport.MagVar, Map)
        End If
    End Sub

    ''' <summary>
    ''' Display vectors to IAF
    ''' </summary>
    ''' <param name="FINALAppr">Final Approach</param>
    ''' <param name="Overlay">MapOverlay</param>
    ''' <param name="Map">GMap Map</param>
    ''' <remarks>This is just a Radil distance + radial in the opposite direction such that the RWY -> Radial distance ends around the IAF.. from RWY extended</remarks>
    Public Sub DisplayVectorsToIAF(FINALAppr As FINALApproach, Overlay As GMap.NET.WindowsForms.GMapOverlay, Map As GMap.NET.WindowsForms.GMapControl)
        ' Draws the same line as the ApproachPlan overload, but reads TERP_Legs, checks the
        ' FINALApproach itself for Nothing, and takes the runway and MagVar from the
        ' FINALApproach.
        If FINALAppr Is Nothing OrElse FINALAppr.TERP_Legs Is Nothing OrElse FINALAppr.TERP_Legs.Count = 0 Then Exit Sub

        GMapClearOverlay(Map, Overlay)
        Dim FWpt As GeoPoint = FINALAppr.TERP_Legs.FirstOrDefault.Position
        Dim SWpt As GeoPoint = Nothing
        For si = 1 To FINALAppr.TERP_Legs.Count - 1
            If FINALAppr.TERP_Legs(si).Position IsNot Nothing Then
                SWpt = FINALAppr.TERP_Legs(si).Position
                Exit For
            End If
        Next
        If SWpt Is Nothing Then If FINALAppr.Runway IsNot Nothing Then SWpt = FINALAppr.Runway.Position

        If SWpt IsNot Nothing Then
            Dim Rwy1Course As Integer = Geo.GetRecipricalCourseDegrees(Geo.GetTrueCourseDegrees(FWpt, SWpt))
            Dim Dist As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(FWpt, Rwy1Course, 10)
            DisplayCenterLine(FWpt, Dist, Overlay, Color.Fuchsia, 2, FINALAppr.Airport.MagVar, Map)
        End If
    End Sub



#Region "Procedures Routes"
    ''' <summary>
    ''' Draws one procedure-leg marker: an arrow at the leg's PositionLatLon, tagged with the
    ''' Identifier string. The label is the identifier followed by the constraint text from
    ''' DisplayProcLegAlts, placed right and vertically centred, in TextBrush.
    ''' </summary>
    Private Sub DisplayProcLegAirwayMarker(cp As TERP_Leg, routeOverlay As GMapOverlay, Map As GMapControl, TextBrush As Brush)
        Dim img = My.Resources.UpArrow16Trans
        Dim routeMarker As New GMapMarkerX(cp.PositionLatLon, img, Map.Zoom) With {.Tag = cp.Identifier, .Brush = TextBrush}
        Dim alt = DisplayProcLegAlts(cp)
        routeMarker.Text = cp.Identifier & alt
        routeMarker.HorizontalTextPosition = HorizontalOffset.Right
        routeMarker.VerticalTextPosition = VerticalOffset.Center
        GMapAddMarkerToOverlay(Map, routeOverlay, routeMarker)
        GMapUpdateMarkerLocalPosition(Map, routeMarker)
    End Sub

    ''' <summary>
    ''' Draws the points Geo.GetDMEArcRoute returns for a start position, radial and distance as a
    ''' dotted polyline, then may label the arc with DMEArc at its middle point. A Nothing result
    ''' draws nothing, and an empty list draws no line.
    ''' </summary>
    Private Sub DisplayDMEArc(wp1GeoPos As GeoPoint, Radial As Integer, TurnDir As TurnDirection, DMEDistance As Double, Rad As Single, TURNCW As Integer,
                              DMEArc As Integer,
                                   Map As GMapControl, Overlay As GMapOverlay, RouteColor As Color, RoutePenWidth As Integer)
        Dim DMEArcPts = Geo.GetDMEArcRoute(wp1GeoPos, Radial, TurnDir, DMEDistance, Rad, TURNCW)
        If DMEArcPts Is Nothing Then Exit Sub
        Dim RoutePoints As List(Of GMap.NET.PointLatLng)
        Dim RouteLine As GMap.NET.WindowsForms.GMapRoute
        If DMEArcPts.Count > 0 Then
            RoutePoints = New List(Of GMap.NET.PointLatLng)
            For Each RoutePt As GeoPoint In DMEArcPts
                RoutePoints.Add(RoutePt.GMapPoint)
            Next
            RouteLine = New GMap.NET.WindowsForms.GMapRoute(RoutePoints, "")
            RouteLine.Stroke = New Pen(RouteColor, RoutePenWidth) With {.DashStyle = Drawing.Drawing2D.DashStyle.Dot}
            GMapAddRouteToOverlay(Map, Overlay, RouteLine)
            GMapUpdateRouteLocalPosition(Map, RouteLine)
        End If

        If DMEArc > 0 Then
            If DMEArcPts.Count > 1 Then
                ' The middle index comes from Math.Round, which rounds halves to even. Five points
                ' give 2.5, rounded to 2; three points give 1.5, rounded to 2; four points give 2.
                ' With at least two points the index always stays inside the list.
                Dim DMEArcPoint As PointLatLng = DMEArcPts(CInt(Math.Round(DMEArcPts.Count / 2, 0))).GMapPoint
                ' The label is bold and underlined, uses the route colour, and appears only when
                ' DMEArc is positive and the arc has at least two points.
                Dim DMEArcText As New GMapMarkerText(DMEArcPoint, DMEArc, New Font(System.Drawing.SystemFonts.MessageBoxFont, FontStyle.Bold Or FontStyle.Underline), New SolidBrush(RouteColor))
                GMapAddMarkerToOverlay(Map, Overlay, DMEArcText)
                GMapUpdateMarkerLocalPosition(Map, DMEArcText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overload that gets the arc points from two waypoint positions plus cpGeoPos. The line is
    ''' drawn the same way; the label uses an underline-only font and is placed whenever DMEArc is
    ''' positive.
    ''' </summary>
    Private Sub DisplayDMEArc(wp1GeoPos As GeoPoint, wp2GeoPos As GeoPoint, cpGeoPos As GeoPoint,
                              Rad As Single, TurnDir As TurnDirection,
                              TURNCW As Integer, DMEArc As Integer, Map As GMapControl, Overlay As GMapOverlay, RouteColor As Color, RoutePenWidth As Integer)
        Dim DMEArcPts = Geo.GetDMEArcRoute(wp1GeoPos, wp2GeoPos, cpGeoPos, Rad, TurnDir, TURNCW)
        If DMEArcPts Is Nothing Then Exit Sub
        Dim RoutePoints As List(Of GMap.NET.PointLatLng)
        Dim RouteLine As GMap.NET.WindowsForms.GMapRoute
        If DMEArcPts.Count > 0 Then
            RoutePoints = New List(Of GMap.NET.PointLatLng)
            For Each RoutePt As GeoPoint In DMEArcPts
                RoutePoints.Add(RoutePt.GMapPoint)
            Next
            RouteLine = New GMap.NET.WindowsForms.GMapRoute(RoutePoints, "")
            RouteLine.Stroke = New Pen(RouteColor, RoutePenWidth) With {.DashStyle = Drawing.Drawing2D.DashStyle.Dot}
            GMapAddRouteToOverlay(Map, Overlay, RouteLine)
            GMapUpdateRouteLocalPosition(Map, RouteLine)
        End If

        If DMEArc > 0 Then
            Dim DMEArcPoint As PointLatLng = DMEArcPts(CInt(Math.Round(DMEArcPts.Count / 2, 0))).GMapPoint
            Dim DMEArcText As New GMapMarkerText(DMEArcPoint, DMEArc, New Font(System.Drawing.SystemFonts.MessageBoxFont, FontStyle.Underline), New SolidBrush(RouteColor))
            GMapAddMarkerToOverlay(Map, Overlay, DMEArcText)
            GMapUpdateMarkerLocalPosition(Map, DMEArcText)
        End If
    End Sub

    ''' <summary>
    ''' This is used for both DPs and STARs
    ''' </summary>
    ''' <param name="PrevWpt">Previous Waypoint</param>
    ''' <param name="Wpt">Current Waypoint</param>
    ''' <param name="Overlay">GMap Overlay</param>
    ''' <param name="RouteColor">Color of the line</param>
    ''' <param name="RoutePenWidth">Width of the line</param>
    ''' <param name="RoutePenLineStyle">Dash/solid/dotted line style</param>
    ''' <param name="Map">The GMap associated with this funciton flow</param>
    Public Sub ShowArcLeg(PrevWpt As FPWpt,
                          Wpt As FPWpt,
                          Overlay As GMapOverlay, RouteColor As Color, RoutePenWidth As Integer, RoutePenLineStyle As Drawing2D.DashStyle, Map As GMapControl)

        ' A leg is drawn only when both waypoints and both of their positions exist.
        If PrevWpt Is Nothing Then Exit Sub
        If Wpt Is Nothing Then Exit Sub
        If PrevWpt.Position Is Nothing OrElse Wpt.Position Is Nothing Then Exit Sub

        If Wpt.Identifier.Length > Wpt.Name.Length Then
            If IsNumeric(Wpt.Identifier.Last) Then
                If Wpt.Identifier.Remove(0, Wpt.Name.Length) = "UP" Then
                    Dim img As Bitmap

                    img = My.Resources.UpArrow16Trans

                    Dim routeMarker As GMapMarkerX
                    Dim Course As Single
                    Course = Geo.GetTrueCourseDegrees(PrevWpt.Position, Wpt.Position)
                    Dim Direction As String
                    If True = (Course > 0 And Course < 90) OrElse True = (Course > 180 And Course < 270) Then
                        Direction = "UP"
                    Else
                        Direction = "DOWN"
                    End If
                    routeMarker = New GMapMarkerX(PrevWpt.Position.GMapPoint, img, Map.Zoom) With {.Tag = PrevWpt.Identifier}
                    routeMarker.Text = PrevWpt.Name
                    If Direction = "UP" Then
                        routeMarker.HorizontalTextPosition = HorizontalOffset.Right
                        routeMarker.VerticalTextPosition = VerticalOffset.Above
                    Else
                        routeMarker.HorizontalTextPosition = HorizontalOffset.Left
                        routeMarker.VerticalTextPosition = VerticalOffset.Below
                    End If
                    routeMarker.Brush = New SolidBrush(RouteColor)
                    GMapAddMarkerToOverlay(Map, Overlay, routeMarker)
                    GMapUpdateMarkerLocalPosition(Map, routeMarker)
                End If
            End If
        End If
        Dim routeLine As GMapRoute = Nothing

        ' The leg is a straight two-point route from PrevWpt to Wpt.
        routeLine = New GMapRoute(New PointLatLng() {PrevWpt.Position.GMapPoint, Wpt.Position.GMapPoint}, "")
        ' After an "NTAP" waypoint the route keeps its default pen and only its colour becomes
        ' magenta, so RoutePenWidth and RoutePenLineStyle are not applied to that leg.
        If PrevWpt.Identifier = "NTAP" Then
            routeLine.Stroke.Color = Color.Magenta
        Else
            routeLine.Stroke = New Pen(RouteColor, RoutePenWidth) With {.DashStyle = RoutePenLineStyle}
        End If
        GMapAddRouteToOverlay(Map, Overlay, routeLine)
        GMapUpdateRouteLocalPosition(Map, routeLine)
    End Sub


    ''' <summary>
    ''' Draws one procedure leg from PrevWpt to Wpt, with a label on PrevWpt. Nothing is drawn when
    ''' either waypoint or position is missing or empty, or when the two positions match, so
    ''' zero-length legs are skipped.
    ''' </summary>
    Public Sub ShowProcLeg(PrevWpt As FPWpt,
                           Wpt As FPWpt,
                           Overlay As GMapOverlay, RouteColor As Color, RoutePenWidth As Integer, RoutePenLineStyle As Drawing2D.DashStyle, Map As GMapControl, MagVar As Single)

        Dim MapPoints As New List(Of FPWpt)
        MapPoints.Add(PrevWpt)
        If PrevWpt Is Nothing OrElse Wpt Is Nothing OrElse PrevWpt.Position Is Nothing OrElse Wpt.Position Is Nothing OrElse PrevWpt.Position.IsEmpty OrElse Wpt.Position.IsEmpty OrElse PrevWpt.Position.Matches(Wpt.Position) Then
        Else
            MapPoints.Add(Wpt)

            Dim img As Bitmap
            img = My.Resources.UpArrow16Trans

            Dim routeMarker As GMapMarkerX
            Dim Course As Single
            Course = Geo.GetTrueCourseDegrees(PrevWpt.Position, Wpt.Position)
            Dim Direction As String
            If True = (Course > 0 And Course < 90) OrElse True = (Course > 180 And Course < 270) Then
                Direction = "UP"
            Else
                Direction = "DOWN"
            End If
            ' The label marker sits on PrevWpt, not Wpt. It is added only when PrevWpt's Via is
            ' not "DCT" and its Identifier does not start with "RW". Its text is the identifier, a
            ' space, then TargetAltitudeString.
            If PrevWpt.Via <> "DCT" Then
                routeMarker = New GMapMarkerX(PrevWpt.Position.GMapPoint, img, Map.Zoom) With {.Tag = PrevWpt.Identifier}
                If Not PrevWpt.Identifier.StartsWith("RW") Then
                    routeMarker.Text = PrevWpt.Identifier & " " & PrevWpt.TargetAltitudeString
                    If Direction = "UP" Then
                        routeMarker.HorizontalTextPosition = HorizontalOffset.Right
                        routeMarker.VerticalTextPosition = VerticalOffset.Above
                    Else
                        routeMarker.HorizontalTextPosition = HorizontalOffset.Left
                        routeMarker.VerticalTextPosition = VerticalOffset.Below
                    End If
                    routeMarker.Brush = New SolidBrush(RouteColor)
                    GMapAddMarkerToOverlay(Map, Overlay, routeMarker)
                    GMapUpdateMarkerLocalPosition(Map, routeMarker)
                End If
            End If

            Dim routeLine As GMapRoute = Nothing
            If MapPoints.Count > 2 Then
                For i As Integer = 0 To MapPoints.Count - 2
                    routeLine = New GMapRoute(New PointLatLng() {MapPoints(i).Position.GMapPoint, MapPoints(i + 1).Position.GMapPoint}, "")
                    routeLine.Stroke = New Pen(RouteColor, RoutePenWidth) With {.DashStyle = RoutePenLineStyle}
                    GMapAddRouteToOverlay(Map, Overlay, routeLine)
                    GMapUpdateRouteLocalPosition(Map, routeLine)
                Next
            Else
                ' Same segment rule as in ShowArcLeg, including the magenta default pen after
                ' "NTAP".
                routeLine = New GMapRoute(New PointLatLng() {PrevWpt.Position.GMapPoint, Wpt.Position.GMapPoint}, "")
                If PrevWpt.Identifier = "NTAP" Then
                    routeLine.Stroke.Color = Color.Magenta
                Else
                    routeLine.Stroke = New Pen(RouteColor, RoutePenWidth) With {.DashStyle = RoutePenLineStyle}
                End If
                GMapAddRouteToOverlay(Map, Overlay, routeLine)
                GMapUpdateRouteLocalPosition(Map, routeLine)
            End If

        End If


    End Sub


    ''' <summary>
    ''' Marks a single waypoint, using its Identifier as both text and Tag, with the label at the
    ''' marker's default placement. Wpt and its Position are used without a Nothing check.
    ''' </summary>
    Public Sub ShowWptOnly(Wpt As FPWpt, Overlay As GMapOverlay, RouteColor As Color, Map As GMapControl)
        Dim img As Bitmap
        Dim routeMarker As GMapMarkerX

        img = My.Resources.UpArrow16Trans

        routeMarker = New GMapMarkerX(Wpt.Position.GMapPoint, img, Map.Zoom) With {.Tag = Wpt.Identifier}
        routeMarker.Text = Wpt.Identifier
        routeMarker.Brush = New SolidBrush(RouteColor)
        GMapAddMarkerToOverlay(Map, Overlay, routeMarker)
        GMapUpdateMarkerLocalPosition(Map, routeMarker)
    End Sub

    ''' <summary>
    ''' Draws a plain solid line between two TERP_Leg positions, with no checks, no markers and no
    ''' dash style.
    ''' </summary>
    Public Sub ShowProcLegRouteOnly(Wpt1 As TERP_Leg, Wpt2 As TERP_Leg, Overlay As GMapOverlay, RouteColor As Color, RoutePenWidth As Integer, Map As GMapControl)
        Dim routeLine As GMapRoute
        routeLine = New GMapRoute(New PointLatLng() {Wpt1.Position.GMapPoint, Wpt2.Position.GMapPoint}, "")
        routeLine.Stroke = New Pen(RouteColor, RoutePenWidth)
        GMapAddRouteToOverlay(Map, Overlay, routeLine)
        GMapUpdateRouteLocalPosition(Map, routeLine)
    End Sub

    ''' <summary>
    ''' Joins two positions with a solid line; if either position is missing, nothing is drawn.
    ''' </summary>
    Private Sub DisplayCenterLine(FWpt As GeoPoint,
                                  SWpt As GeoPoint,
                                  Overlay As GMapOverlay, RouteColor As Color, RoutePenWidth As Integer, MagVar As Integer, Map As GMapControl)
        If FWpt Is Nothing OrElse SWpt Is Nothing Then Exit Sub
        Dim routeLine As GMapRoute = Nothing
        routeLine = New GMapRoute(New PointLatLng() {FWpt.GMapPoint, SWpt.GMapPoint}, "")
        routeLine.Stroke = New Pen(RouteColor, RoutePenWidth)
        GMapAddRouteToOverlay(Map, Overlay, routeLine)
        GMapUpdateRouteLocalPosition(Map, routeLine)
    End Sub

    ''' <summary>
    ''' Builds the label suffix from the leg's constraint codes, which are matched in pairs that
    ''' give the same text. Code 1 with FirstAltitude 3000 gives " At or Above 3000'". Code 4 with
    ''' altitudes 3000 and 5000 gives " At or Above 3000' and At or Below 5000'", or " @ 3000'" when
    ''' SecondAltitude is Nothing. Any other code gives no altitude text.
    ''' </summary>
    Private Function DisplayProcLegAlts(cp As TERP_Leg) As String
        Dim str As String = ""
        If cp.AltitudeConstraint = 2 OrElse cp.AltitudeConstraint = 6 Then
            str &= " @ " & cp.FirstAltitude & "'"
        ElseIf cp.AltitudeConstraint = 1 OrElse cp.AltitudeConstraint = 5 Then
            str &= " At or Above " & cp.FirstAltitude & "'"
        ElseIf cp.AltitudeConstraint = 3 OrElse cp.AltitudeConstraint = 7 Then
            str &= " At or Below " & cp.FirstAltitude & "'"
        ElseIf cp.AltitudeConstraint = 4 OrElse cp.AltitudeConstraint = 8 Then
            If cp.SecondAltitude IsNot Nothing Then
                str &= " At or Above " & cp.FirstAltitude & "' and At or Below " & cp.SecondAltitude & "'"
            Else
                str &= " @ " & cp.FirstAltitude & "'"
            End If
        End If

        Dim str1 As String = ""
        ' Only speed code 1 adds text; for example 210 gives " At or Above 210 Knots". The result
        ' is the altitude text then the speed text, or "" when neither applies.
        If cp.SpeedConstraint = 1 Then
            str1 &= " At or Above " & cp.FirstSpeed & " Knots"
        End If

        Return str & str1
    End Function
#End Region

    ''' <summary>
    ''' Every wrapper below follows one pattern. Off the control's thread, it calls itself again
    ''' through Control.Invoke with a delegate of the same shape, which blocks until the UI thread
    ''' has run it. On that thread, it acts only if the handle exists. This one calls the public
    ''' method named methodName on the control with no arguments and discards the result.
    ''' </summary>
    Public Sub GMapInvokeMethod(GMap As GMap.NET.WindowsForms.GMapControl, methodName As String)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapInvokeMethodInvoker(AddressOf modGMapGlobal.GMapInvokeMethod), GMap, methodName)
        Else
            If GMap.IsHandleCreated Then
                Dim result = CType(GMap, Object).GetType.GetMethod(methodName).Invoke(GMap, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' mapProvider arrives as Object and is assigned to MapProvider, so at run time it has to be a
    ''' GMap.NET provider, such as the fields at the top of the module.
    ''' </summary>
    Public Sub GMapSetMapProvider(GMap As GMap.NET.WindowsForms.GMapControl, mapProvider As Object)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapSetMapProviderInvoker(AddressOf modGMapGlobal.GMapSetMapProvider), GMap, mapProvider)
        Else
            If GMap.IsHandleCreated Then
                GMap.MapProvider = mapProvider
            End If
        End If
    End Sub
    Public Sub GMapSetDragButton(GMap As GMap.NET.WindowsForms.GMapControl, DragButton As Object)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapSetDragButtonInvoker(AddressOf modGMapGlobal.GMapSetDragButton), GMap, DragButton)
        Else
            If GMap.IsHandleCreated Then
                GMap.DragButton = DragButton
            End If
        End If
    End Sub
    ''' <summary>
    ''' Without a handle the function falls through and returns a default PointLatLng.
    ''' </summary>
    Public Function GMapGetPosition(GMap As GMap.NET.WindowsForms.GMapControl) As GMap.NET.PointLatLng
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapGetPositionInvoker(AddressOf modGMapGlobal.GMapGetPosition), GMap), GMap.NET.PointLatLng)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.Position
            End If
        End If
    End Function
    ''' <summary>
    ''' Setting Position recentres the map on pos; before the handle exists the call is dropped like
    ''' the other setters.
    ''' </summary>
    Public Sub GMapSetPosition(GMap As GMap.NET.WindowsForms.GMapControl, pos As GMap.NET.PointLatLng)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapSetPositionInvoker(AddressOf modGMapGlobal.GMapSetPosition), GMap, pos)
        Else
            If GMap.IsHandleCreated Then
                GMap.Position = pos
            End If
        End If
    End Sub
    Public Sub GMapSetMouseWheelZoomType(GMap As GMap.NET.WindowsForms.GMapControl, type As GMap.NET.MouseWheelZoomType)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapSetMouseWheelZoomTypeInvoker(AddressOf modGMapGlobal.GMapSetMouseWheelZoomType), GMap, type)
        Else
            If GMap.IsHandleCreated Then
                GMap.MouseWheelZoomType = type
            End If
        End If
    End Sub
    ''' <summary>
    ''' Steps the zoom one level up from the current Zoom; the decrement wrapper below does the
    ''' reverse.
    ''' </summary>
    Public Sub GMapIncrementZoom(GMap As GMap.NET.WindowsForms.GMapControl)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapIncrementZoomInvoker(AddressOf modGMapGlobal.GMapIncrementZoom), GMap)
        Else
            If GMap.IsHandleCreated Then
                GMap.Zoom += 1
            End If
        End If
    End Sub
    Public Sub GMapDecrementZoom(GMap As GMap.NET.WindowsForms.GMapControl)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapDecrementZoomInvoker(AddressOf modGMapGlobal.GMapDecrementZoom), GMap)
        Else
            If GMap.IsHandleCreated Then
                GMap.Zoom -= 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' zoomLevel is passed on as given; this wrapper does no range check.
    ''' </summary>
    Public Sub GMapSetZoom(GMap As GMap.NET.WindowsForms.GMapControl, zoomLevel As Integer)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapSetZoomInvoker(AddressOf modGMapGlobal.GMapSetZoom), GMap, zoomLevel)
        Else
            If GMap.IsHandleCreated Then
                GMap.Zoom = zoomLevel
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zoom is converted to Integer on return, so a fractional zoom is rounded with halves to even;
    ''' for example 12.5 gives 12. Without a handle, 0 is returned.
    ''' </summary>
    Public Function GMapGetZoom(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapGetZoomInvoker(AddressOf modGMapGlobal.GMapGetZoom), GMap), Integer)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.Zoom
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' The max/min zoom and size getters also return 0 when the handle does not exist yet.
    ''' </summary>
    Public Function GMapGetMaxZoom(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapGetMaxZoomInvoker(AddressOf modGMapGlobal.GMapGetMaxZoom), GMap), Integer)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.MaxZoom
            Else
                Return 0
            End If
        End If
    End Function
    Public Function GMapGetMinZoom(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapGetMinZoomInvoker(AddressOf modGMapGlobal.GMapGetMinZoom), GMap), Integer)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.MinZoom
            Else
                Return 0
            End If
        End If
    End Function
    Public Function GMapGetWidth(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapGetWidthInvoker(AddressOf modGMapGlobal.GMapGetWidth), GMap), Integer)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.Width
            Else
                Return 0
            End If
        End If
    End Function
    Public Function GMapGetHeight(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapGetHeightInvoker(AddressOf modGMapGlobal.GMapGetHeight), GMap), Integer)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.Height
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Nothing is returned when the control has no handle.
    ''' </summary>
    Public Function GMapGetFont(GMap As GMap.NET.WindowsForms.GMapControl) As Font
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapGetFontInvoker(AddressOf modGMapGlobal.GMapGetFont), GMap), Font)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.Font
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Refresh, Update and the two local-position updates lock on the control object, so they do
    ''' not overlap one another; the other wrappers take no lock.
    ''' </summary>
    Public Sub GMapRefresh(GMap As GMap.NET.WindowsForms.GMapControl)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapRefreshInvoker(AddressOf modGMapGlobal.GMapRefresh), GMap)
        Else
            If GMap.IsHandleCreated Then
                SyncLock GMap
                    GMap.Refresh()
                End SyncLock
            End If
        End If
    End Sub
    ''' <summary>
    ''' An overlay passed in before the handle exists is dropped, and nothing retries the add.
    ''' </summary>
    Public Sub GMapAddOverlay(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapAddOverlayInvoker(AddressOf modGMapGlobal.GMapAddOverlay), GMap, Overlay)
        Else
            If GMap.IsHandleCreated Then
                GMap.Overlays.Add(Overlay)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Empties the overlay as a whole; the two wrappers further down clear only its markers or only
    ''' its routes.
    ''' </summary>
    Public Sub GMapClearOverlay(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapClearOverlayInvoker(AddressOf modGMapGlobal.GMapClearOverlay), GMap, Overlay)
        Else
            If GMap.IsHandleCreated Then
                Overlay.Clear()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows or hides an overlay without removing anything on it.
    ''' </summary>
    Public Sub GMapSetOverlayVisible(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, isVisible As Boolean)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapSetOverlayVisibleInvoker(AddressOf modGMapGlobal.GMapSetOverlayVisible), GMap, Overlay, isVisible)
        Else
            If GMap.IsHandleCreated Then
                Overlay.IsVisibile = isVisible
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the control's context menu; passing Nothing removes it.
    ''' </summary>
    Public Sub GMapSetContextMenuStrip(GMap As GMap.NET.WindowsForms.GMapControl, cmStrip As ContextMenuStrip)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapSetContextMenuStripInvoker(AddressOf modGMapGlobal.GMapSetContextMenuStrip), GMap, cmStrip)
        Else
            If GMap.IsHandleCreated Then
                GMap.ContextMenuStrip = cmStrip
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears only the markers and leaves routes in place; GMapClearOverlayRoutes below does the
    ''' converse.
    ''' </summary>
    Public Sub GMapClearOverlayMarkers(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapClearOverlayMarkersInvoker(AddressOf modGMapGlobal.GMapClearOverlayMarkers), GMap, Overlay)
        Else
            If GMap.IsHandleCreated Then
                Overlay.Markers.Clear()
            End If
        End If
    End Sub
    Public Sub GMapClearOverlayRoutes(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapClearOverlayRoutesInvoker(AddressOf modGMapGlobal.GMapClearOverlayRoutes), GMap, Overlay)
        Else
            If GMap.IsHandleCreated Then
                Overlay.Routes.Clear()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each overlay stays in the control's Overlays collection; only its contents are removed.
    ''' </summary>
    Public Sub GMapClearAllOverlays(GMap As GMap.NET.WindowsForms.GMapControl)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapClearAllOverlaysInvoker(AddressOf modGMapGlobal.GMapClearAllOverlays), GMap)
        Else
            If GMap.IsHandleCreated Then
                For Each Overlay In GMap.Overlays
                    Overlay.Clear()
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The drawing routines above add markers through this call, so markers created before the
    ''' control has a handle are silently left out.
    ''' </summary>
    Public Sub GMapAddMarkerToOverlay(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Marker As GMap.NET.WindowsForms.GMapMarker)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapAddMarkerToOverlayInvoker(AddressOf modGMapGlobal.GMapAddMarkerToOverlay), GMap, Overlay, Marker)
        Else
            If GMap.IsHandleCreated Then
                Overlay.Markers.Add(Marker)
            End If
        End If
    End Sub
    Public Sub GMapRemoveMarkerFromOverlay(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Marker As GMap.NET.WindowsForms.GMapMarker)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapRemoveMarkerFromOverlayInvoker(AddressOf modGMapGlobal.GMapRemoveMarkerFromOverlay), GMap, Overlay, Marker)
        Else
            If GMap.IsHandleCreated Then
                Overlay.Markers.Remove(Marker)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Control.Update redraws the invalidated parts at once, under the same lock as GMapRefresh.
    ''' </summary>
    Public Sub GMapUpdate(GMap As GMap.NET.WindowsForms.GMapControl)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapUpdateInvoker(AddressOf modGMapGlobal.GMapUpdate), GMap)
        Else
            If GMap.IsHandleCreated Then
                SyncLock GMap
                    GMap.Update()
                End SyncLock
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the marker's pixel position from its latitude/longitude for the current view.
    ''' </summary>
    Public Sub GMapUpdateMarkerLocalPosition(GMap As GMap.NET.WindowsForms.GMapControl, Marker As GMap.NET.WindowsForms.GMapMarker)
        If (GMap.InvokeRequired) Then
            GMap.Invoke(New GMapUpdateMarkerLocalPositionInvoker(AddressOf modGMapGlobal.GMapUpdateMarkerLocalPosition), GMap, Marker)
        Else
            If GMap.IsHandleCreated Then
                SyncLock GMap
                    GMap.UpdateMarkerLocalPosition(Marker)
                End SyncLock
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as the marker version, for a route's points.
    ''' </summary>
    Public Sub GMapUpdateRouteLocalPosition(GMap As GMap.NET.WindowsForms.GMapControl, Route As GMap.NET.WindowsForms.GMapRoute)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapUpdateRouteLocalPositionInvoker(AddressOf modGMapGlobal.GMapUpdateRouteLocalPosition), GMap, Route)
        Else
            If GMap.IsHandleCreated Then
                SyncLock GMap
                    GMap.UpdateRouteLocalPosition(Route)
                End SyncLock
            End If
        End If
    End Sub
    Public Sub GMapAddRouteToOverlay(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Route As GMap.NET.WindowsForms.GMapRoute)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapAddRouteToOverlayInvoker(AddressOf modGMapGlobal.GMapAddRouteToOverlay), GMap, Overlay, Route)
        Else
            If GMap.IsHandleCreated Then
                Overlay.Routes.Add(Route)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes one route; a route that is not in the overlay leaves it unchanged.
    ''' </summary>
    Public Sub GMapRemoveRouteFromOverlay(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Route As GMap.NET.WindowsForms.GMapRoute)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapRemoveRouteFromOverlayInvoker(AddressOf modGMapGlobal.GMapRemoveRouteFromOverlay), GMap, Overlay, Route)
        Else
            If GMap.IsHandleCreated Then
                Overlay.Routes.Remove(Route)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zooms and centres on the routes of the overlay with the given id; the Boolean result is
    ''' dropped.
    ''' </summary>
    Public Sub GMapZoomAndCenterRoutes(GMap As GMap.NET.WindowsForms.GMapControl, RouteOverlayName As String)
        If (GMap.InvokeRequired) Then
            Dim result = GMap.Invoke(New GMapZoomAndCenterRoutesInvoker(AddressOf modGMapGlobal.GMapZoomAndCenterRoutes), GMap, RouteOverlayName)
        Else
            If GMap.IsHandleCreated Then
                Dim result = GMap.ZoomAndCenterRoutes(RouteOverlayName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts a point in control pixels to latitude/longitude. Without a handle the default
    ''' PointLatLng is returned, which cannot be told apart from a real point at latitude 0,
    ''' longitude 0.
    ''' </summary>
    Public Function GMapFromLocalXYToPtLatLng(GMap As GMap.NET.WindowsForms.GMapControl, x As Integer, y As Integer) As GMap.NET.PointLatLng
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapFromLocalXYToPtLatLngInvoker(AddressOf modGMapGlobal.GMapFromLocalXYToPtLatLng), GMap, x, y), GMap.NET.PointLatLng)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.FromLocalToLatLng(x, y)
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Reverse of the above, latitude/longitude to control pixels; without a handle a default
    ''' GPoint is returned.
    ''' </summary>
    Public Function GMapFromPtLatLonToLocalXY(GMap As GMap.NET.WindowsForms.GMapControl, PtLatLng As GMap.NET.PointLatLng) As GMap.NET.GPoint
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapFromPtLatLonToLocalXYInvoker(AddressOf modGMapGlobal.GMapFromPtLatLonToLocalXY), GMap, PtLatLng), GMap.NET.GPoint)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.FromLatLngToLocal(PtLatLng)
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Converts a screen point to the control's client coordinates; without a handle a default
    ''' Point is returned.
    ''' </summary>
    Public Function GMapPointToClient(GMap As GMap.NET.WindowsForms.GMapControl, Pt As Point) As Point
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapPointToClientInvoker(AddressOf modGMapGlobal.GMapPointToClient), GMap, Pt), Point)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.PointToClient(Pt)
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the latitude/longitude rectangle currently in view, or a default RectLatLng without
    ''' a handle.
    ''' </summary>
    Public Function GMapViewArea(GMap As GMap.NET.WindowsForms.GMapControl) As GMap.NET.RectLatLng
        If (GMap.InvokeRequired) Then
            Return CType(GMap.Invoke(New GMapViewAreaInvoker(AddressOf modGMapGlobal.GMapViewArea), GMap), GMap.NET.RectLatLng)
        Else
            If GMap.IsHandleCreated Then
                Return GMap.ViewArea
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Delegate types used with Control.Invoke. Each one must keep the same parameters as the
    ''' wrapper it points at, because Invoke passes the arguments through in order.
    ''' </summary>
    Public Delegate Sub GMapAddMarkerToOverlayInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Marker As GMap.NET.WindowsForms.GMapMarker)
    Public Delegate Sub GMapAddOverlayInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
    Public Delegate Sub GMapAddRouteToOverlayInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Route As GMap.NET.WindowsForms.GMapRoute)
    Public Delegate Sub GMapClearAllOverlaysInvoker(GMap As GMap.NET.WindowsForms.GMapControl)
    Public Delegate Sub GMapClearOverlayInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
    Public Delegate Sub GMapClearOverlayMarkersInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
    Public Delegate Sub GMapClearOverlayRoutesInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay)
    Public Delegate Sub GMapDecrementZoomInvoker(GMap As GMap.NET.WindowsForms.GMapControl)
    Public Delegate Function GMapFromLocalXYToPtLatLngInvoker(GMap As GMap.NET.WindowsForms.GMapControl, X As Integer, Y As Integer) As GMap.NET.PointLatLng
    Public Delegate Function GMapFromPtLatLonToLocalXYInvoker(GMap As GMap.NET.WindowsForms.GMapControl, PtLatLng As GMap.NET.PointLatLng) As GMap.NET.GPoint
    Public Delegate Function GMapGetFontInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As Font
    Public Delegate Function GMapGetHeightInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
    Public Delegate Function GMapGetMaxZoomInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
    Public Delegate Function GMapGetMinZoomInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
    Public Delegate Function GMapGetPositionInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As GMap.NET.PointLatLng
    Public Delegate Function GMapGetWidthInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
    Public Delegate Function GMapGetZoomInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As Integer
    Public Delegate Sub GMapIncrementZoomInvoker(GMap As GMap.NET.WindowsForms.GMapControl)
    Public Delegate Sub GMapInvokeMethodInvoker(GMap As GMap.NET.WindowsForms.GMapControl, methodName As String)
    Public Delegate Function GMapPointToClientInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Pt As Point) As Point
    Public Delegate Sub GMapRefreshInvoker(GMap As GMap.NET.WindowsForms.GMapControl)
    Public Delegate Sub GMapRemoveMarkerFromOverlayInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Marker As GMap.NET.WindowsForms.GMapMarker)
    Public Delegate Sub GMapRemoveRouteFromOverlayInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, Route As GMap.NET.WindowsForms.GMapRoute)
    Public Delegate Sub GMapSetContextMenuStripInvoker(GMap As GMap.NET.WindowsForms.GMapControl, cmStrip As ContextMenuStrip)
    Public Delegate Sub GMapSetDragButtonInvoker(GMap As GMap.NET.WindowsForms.GMapControl, DragButton As MouseButtons)
    Public Delegate Sub GMapSetMapProviderInvoker(GMap As GMap.NET.WindowsForms.GMapControl, mapProvider As Object)
    Public Delegate Sub GMapSetMouseWheelZoomTypeInvoker(GMap As GMap.NET.WindowsForms.GMapControl, type As GMap.NET.MouseWheelZoomType)
    Public Delegate Sub GMapSetOverlayVisibleInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Overlay As GMap.NET.WindowsForms.GMapOverlay, isVisible As Boolean)
    Public Delegate Sub GMapSetPositionInvoker(GMap As GMap.NET.WindowsForms.GMapControl, pos As GMap.NET.PointLatLng)
    Public Delegate Sub GMapSetZoomInvoker(GMap As GMap.NET.WindowsForms.GMapControl, zoomLevel As Integer)
    Public Delegate Sub GMapUpdateInvoker(GMap As GMap.NET.WindowsForms.GMapControl)
    Public Delegate Sub GMapUpdateMarkerLocalPositionInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Marker As GMap.NET.WindowsForms.GMapMarker)
    Public Delegate Sub GMapUpdateRouteLocalPositionInvoker(GMap As GMap.NET.WindowsForms.GMapControl, Route As GMap.NET.WindowsForms.GMapRoute)
    Public Delegate Function GMapViewAreaInvoker(GMap As GMap.NET.WindowsForms.GMapControl) As GMap.NET.RectLatLng
    Public Delegate Sub GMapZoomAndCenterRoutesInvoker(GMap As GMap.NET.WindowsForms.GMapControl, RouteOverlayName As String)

End Module
