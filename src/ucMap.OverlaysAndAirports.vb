Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms

''' <summary>
''' Members of the map control that its other pieces call: the map mode, overlay set-up, the
''' info and weather panels, airport and approach display, airways and the global event handlers.
''' </summary>
Partial Public Class ucMap
    Inherits UserControl

    ''' <summary>
    ''' Identifier of the lead-in point put in front of an approach when the map centres on it.
    ''' </summary>
    Private Const APPRWAYPOINTCENTEREDID As String = "APPRCTR"

    Private Const sMsgAcftPositionNotInitialized As String = "The aircraft position is not initialized yet."
    Private Const sCAP_ACFT_POSITION As String = "Aircraft Position"
    Private Const sRouteName As String = "Route: "
    Private Const sDistTC As String = "Distance (NM): "
    Private Const sAt As String = "  True course: "
    ''' <summary>
    ''' AppData key under which the splitter position of the frequency panel is kept.
    ''' </summary>
    Private Const sddefaultMapSplitVal As String = "DefaultMapSplitVal"

    ''' <summary>
    ''' Upper limit of AI traffic markers shown at once (read from AppData, never below 400).
    ''' </summary>
    Private mDisplayLimit As Integer
    ''' <summary>
    ''' True while the frequency panel is open; it is the same state btnFreq_Click keeps.
    ''' </summary>
    Private ReadOnly Property mShowingFreqs As Boolean
        Get
            Return bFrqDispShow
        End Get
    End Property

    ''' <summary>
    ''' The main window that holds this map; its top and bottom panels follow the map header.
    ''' </summary>
    Private ReadOnly Property formNavDB As frmP2AMain
        Get
            Return TryCast(Me.ParentForm, frmP2AMain)
        End Get
    End Property

#Region "Map mode"

    ''' <summary>
    ''' The base map shown. Setting it switches the tile provider of GMap1.
    ''' </summary>
    Public Property MapMode As GMapMode
        Get
            Return _gMapMode
        End Get
        Set(value As GMapMode)
            _gMapMode = value
            Dim provider As Object
            Select Case value
                Case GMapMode.Satellite
                    provider = gSatelliteMapSource
                Case GMapMode.Street
                    provider = gStreetMapSource
                Case GMapMode.Relief
                    provider = gReliefMapSource
                Case GMapMode.IFR_Hi, GMapMode.IFR_Lo
                    provider = gIFRMapBaseSource
                Case GMapMode.Chart
                    provider = SectionalMapProvider.Instance
                Case Else
                    provider = gTopoMapSource
            End Select
            If GMap1 IsNot Nothing AndAlso provider IsNot Nothing Then
                GMapSetMapProvider(GMap1, provider)
                GMapRefresh(GMap1)
            End If
        End Set
    End Property

#End Region

#Region "Overlays"

    ''' <summary>
    ''' Removes every overlay from the map.
    ''' </summary>
    Private Sub ClearAllMapOverlays()
        GMapClearAllOverlays(GMap1)
    End Sub

    ''' <summary>
    ''' Sets up the map sources and creates the overlays used by this control, adding each to the
    ''' map once.
    ''' </summary>
    Private Sub DefineAllMapOverlays()
        InitMapSources()
        SetupSupportOverlays()

        AirportOverlay = AddMapOverlay("airport")
        ApproachOverlay = AddMapOverlay("approach")
        AircraftOverlay = AddMapOverlay("aircraft")
        ' The ids are the names the centre buttons zoom to (GMapZoomAndCenterRoutes).
        TaxiRouteOverlay = AddMapOverlay("Center Taxi")
        gGPSRouteOverlay = AddMapOverlay("gpsroute")
        gAirportFAFOverlay = AddMapOverlay("airportfaf")
        gDistScaleOverlay = AddMapOverlay("distscale")
        gVFR_PatternOverlay = AddMapOverlay("vfrpattern")
        gNDBsOverlay = AddMapOverlay("ndbsview")
        gNavFixesOverlay = AddMapOverlay("fixesview")
        gInfoTextOverlay = AddMapOverlay("infotext")
        gNavsOverlay = AddMapOverlay("vorsview")
        gMagRadials_Overlay = AddMapOverlay("magradials")
        GMapAirwaysJet = AddMapOverlay("airwaysjet")
        GMapAirwaysVictor = AddMapOverlay("airwaysvictor")
        GMapRunways = AddMapOverlay("runways")
        GMapTaxiRoutes = AddMapOverlay("taxiroutes")
        MapOverlay = AddMapOverlay("hover")
        gOverlayAiAcft = AddMapOverlay("aiairborne")
        gOverlayAiGndAcft = AddMapOverlay("aiground")
        MapOverlayControlColl = AddMapOverlay("controlcoll")
        DefineFlightPlanOverlays()
    End Sub

    ''' <summary>
    ''' Creates the flight plan overlays (written in ucMap.FlightPlanTrafficEvents.vb); ucMap.ContextMenuAndFlightPlan.vb draws the plan into them.
    ''' </summary>
    Partial Private Sub DefineFlightPlanOverlays()
    End Sub

    Private Function AddMapOverlay(Id As String) As GMapOverlay
        Dim ovl As New GMapOverlay(Id)
        GMapAddOverlay(GMap1, ovl)
        Return ovl
    End Function

#End Region

#Region "Map events"

    Private Sub gmap_MapZoomChanged()
        UpdateGMapOverlays()
    End Sub

    Private Sub gmap_OnPositionChanged(point As PointLatLng)
        UpdateGMapOverlays()
    End Sub

    ''' <summary>
    ''' Redraws the map after its overlays changed.
    ''' </summary>
    Private Sub ReBuildMap()
        RefreshMap()
    End Sub

#End Region

#Region "Info and weather panels"

    Private Sub ShowInfoPanel()
        UIAction(UcMapInfo1, Sub() UcMapInfo1.Show())
    End Sub

    ''' <summary>
    ''' Shows the weather of the airport held in gInfoObject, or of the aircraft's nearest airport
    ''' when no airport is chosen.
    ''' </summary>
    Private Sub ShowWxPanel()
        Dim apt As Airport = TryCast(gInfoObject, Airport)
        If apt Is Nothing AndAlso gAcft IsNot Nothing Then apt = gAcft.NearestLandAirport
        If apt Is Nothing Then Exit Sub
        UcMapInfo1.DisplayWeather(apt)
        UIAction(UcMapInfo1, Sub() UcMapInfo1.Show())
        btnWx.BackColor = Color.Blue
    End Sub

    Private Sub btnShowWxDlg_Click()
        ShowWxPanel()
    End Sub

    Private Sub ResetInfoButtons()
        btnInfo.BackColor = Color.Black
        btnWx.BackColor = Color.Black
    End Sub

#End Region

#Region "Airports and approaches"

    ''' <summary>
    ''' Centres the map on the airport with the given identifier.
    ''' </summary>
    Private Sub LocateAirport(AirportId As String)
        If String.IsNullOrEmpty(AirportId) Then Exit Sub
        Dim apt As Airport = FlightData.GetAirport(AirportId, False, True)
        If apt Is Nothing Then Exit Sub
        GMapSetPosition(GMap1, apt.PositionLatLon)
    End Sub

    ''' <summary>
    ''' Shows the runways of the airport on the map, zoomed in on the airport.
    ''' </summary>
    Private Sub DisplayAirportDiagram(apt As Airport)
        If apt Is Nothing Then Exit Sub
        GMapSetPosition(GMap1, apt.PositionLatLon)
        GMapSetZoom(GMap1, 14)
        DisplayAirportMap(apt)
    End Sub

    Private Sub DisplayAirportMap(apt As Airport)
        GMapClearOverlay(GMap1, MapOverlayControlColl)
        GMapAddLstAirportRunway(apt)
    End Sub

    ''' <summary>
    ''' Labels every runway of the airport (name and ILS frequency) on the control overlay.
    ''' </summary>
    Private Sub GMapAddLstAirportRunway(apt As Airport)
        If apt Is Nothing OrElse apt.Runways Is Nothing Then Exit Sub
        Dim fnt = New Font("Arial", 12, FontStyle.Bold)
        For Each rwy In apt.Runways
            Dim ts = rwy.Name
            If rwy.ILS IsNot Nothing Then ts &= "-" & rwy.ILS.Frequency
            Dim mar = New GMapMarkerText(rwy.PositionLatLon, ts, fnt, Brushes.Gold, True, Color.DarkBlue)
            mar.Tag = rwy
            GMapAddMarkerToOverlay(GMap1, MapOverlayControlColl, mar)
        Next
        ReBuildMap()
    End Sub

    Private Sub HideGPSApproach()
        GMapClearOverlay(GMap1, ApproachOverlay)
        GMapClearOverlay(GMap1, gAirportFAFOverlay)
    End Sub

    ''' <summary>
    ''' Draws an approach: the route line in RouteColor and the waypoint symbols in WptColor.
    ''' </summary>
    Private Sub DisplayRoute(Route As List(Of FPWpt), Overlay As GMapOverlay, RouteColor As Color, WptColor As Color, RouteWidth As Integer, TextBrush As Brush)
        GMapClearOverlay(GMap1, Overlay)
        modGMapGlobal.DisplayRoute(Route, Overlay, GMap1, RouteColor, RouteWidth, TextBrush)
        For Each mk In Overlay.Markers.OfType(Of GMapMarkerX)()
            mk.Brush = New SolidBrush(WptColor)
        Next
        GMapUpdate(GMap1)
    End Sub

    Private Sub DrawGMapNETApproach(Route As List(Of FPWpt), Overlay As GMapOverlay, RouteColor As Color, WptColor As Color, RouteWidth As Integer, TextBrush As Brush)
        DisplayRoute(Route, Overlay, RouteColor, WptColor, RouteWidth, TextBrush)
    End Sub

    ''' <summary>
    ''' Centres the map on the selected info airport, or else the destination or departure of the
    ''' GPS flight plan, and draws that airport's runways.
    ''' </summary>
    Private Sub GMapCenterDrawRoutes()
        Dim apt As Airport = TryCast(gInfoObject, Airport)
        If apt Is Nothing AndAlso gGPSFlightPlan IsNot Nothing Then
            apt = If(gGPSFlightPlan.DestinationAirport, gGPSFlightPlan.DepartureAirport)
        End If
        If apt Is Nothing AndAlso gAcft IsNot Nothing Then apt = gAcft.NearestLandAirport
        If apt Is Nothing Then Exit Sub
        GMapSetPosition(GMap1, apt.PositionLatLon)
        GMapAddLstAirportRunway(apt)
    End Sub

    ''' <summary>
    ''' Centres the map on the aircraft.
    ''' </summary>
    Private Sub GMapCenterDrawAircraft()
        If gAcft Is Nothing OrElse gAcft.Position Is Nothing OrElse gAcft.Position.IsEmpty Then Exit Sub
        GMapSetPosition(GMap1, gAcft.Position.GMapPoint)
        ReBuildMap()
    End Sub

    ''' <summary>
    ''' Left click on a map object: it becomes the info object, which the info panel then shows.
    ''' </summary>
    Private Sub DoAirportClicked(Obj As Object)
        If Obj Is Nothing Then Exit Sub
        RaiseInfoObjectChangedEvent(Obj)
    End Sub

    ''' <summary>
    ''' Draws the boundary of the centre (ARTCC) airspace around the aircraft, or around the map
    ''' centre without an aircraft. A second click removes it.
    ''' </summary>
    Private Sub ShowCurrentARTCCAirspaceBoundary()
        GMapClearOverlay(GMap1, gSUAOverlay)
        If btnShowAirspace.BackColor = Color.DarkGoldenrod Then
            btnShowAirspace.BackColor = Color.Black
            Exit Sub
        End If
        Dim pos As GeoPoint
        If gAcft IsNot Nothing AndAlso gAcft.Position IsNot Nothing AndAlso Not gAcft.Position.IsEmpty Then
            pos = gAcft.Position
        Else
            Dim c = GMapGetPosition(GMap1)
            pos = New GeoPoint(c.Lat, c.Lng)
        End If
        Dim latLon As New PointF(pos.Latitude, pos.Longitude)
        Dim spaces = FlightData.ARTCCControllerAirspaces.Where(Function(x) x.PolyShape.Contains(latLon)).ToList
        If spaces.Count = 0 Then Exit Sub
        For Each asp In spaces
            gSUAOverlay.Polygons.Add(asp.GMap_Polygon)
        Next
        btnShowAirspace.BackColor = Color.DarkGoldenrod
        GMapUpdate(GMap1)
    End Sub

#End Region

#Region "Airways"

    ''' <summary>
    ''' Airway segments of the given type with at least one end inside the map area.
    ''' </summary>
    Private Function FindAirwaysWithinMapView(MapArea As RectLatLng, AWType As AirwayType) As List(Of AirwaySegment)
        Dim inArea = Function(p As GeoPoint) p IsNot Nothing AndAlso Not p.IsEmpty AndAlso
                         p.Latitude <= MapArea.Top AndAlso p.Latitude >= MapArea.Bottom AndAlso
                         p.Longitude >= MapArea.Left AndAlso p.Longitude <= MapArea.Right
        Return FlightData.GetAllAirwaySegments(AWType).Where(Function(s) inArea(s.Fix1_Position) OrElse inArea(s.Fix2_Position)).ToList
    End Function

    ''' <summary>
    ''' Draws each segment as a line named after its airway; on zooming in the airway names are
    ''' written at the middle of each segment too.
    ''' </summary>
    Private Sub DisplayAirways(Segments As List(Of AirwaySegment), Overlay As GMapOverlay, ShowNames As Boolean)
        Dim awyPen As New Pen(If(Object.ReferenceEquals(Overlay, GMapAirwaysJet), Color.DarkCyan, Color.SteelBlue), 1)
        For Each seg In Segments
            If seg.Fix1_Position Is Nothing OrElse seg.Fix2_Position Is Nothing Then Continue For
            If seg.Fix1_Position.IsEmpty OrElse seg.Fix2_Position.IsEmpty Then Continue For
            Dim awyName As String = If(seg.Airway IsNot Nothing, seg.Airway.Identifier, "")
            Dim rte As New GMapRoute({seg.Fix1_Position.GMapPoint, seg.Fix2_Position.GMapPoint}, awyName)
            rte.Stroke = awyPen
            rte.Tag = seg
            rte.IsHitTestVisible = True
            GMapAddRouteToOverlay(GMap1, Overlay, rte)
            If ShowNames AndAlso Not String.IsNullOrEmpty(awyName) Then
                Dim mid = Geo.GetMidPoint(seg.Fix1_Position, seg.Fix2_Position)
                Dim txt As New GMapMarkerText(mid.GMapPoint, awyName, SystemFonts.DefaultFont, New SolidBrush(awyPen.Color))
                txt.IsHitTestVisible = False
                GMapAddMarkerToOverlay(GMap1, Overlay, txt)
            End If
        Next
        ReBuildMap()
    End Sub

#End Region

#Region "Global events"

    ''' <summary>
    ''' An ATC flight plan change can change the approach drawn, so a shown approach is redrawn.
    ''' </summary>
    Private Sub ATCFlightPlanChanged(NewFltPln As FltPlan)
        If btnShowAppr.BackColor = Color.Gold Then
            HideGPSApproach()
            DisplayGPSApproach()
        End If
    End Sub

    ''' <summary>
    ''' Passes a change of the global info object on to whoever listens to this control.
    ''' </summary>
    Private Sub RaiseInfoObjectChanged(Obj As Object)
        RaiseEvent InfoObjectChanged(Obj)
    End Sub

    Private Sub HandleTaxiRouteChanged(NewTaxiRoute As TaxiRoute)
        If NewTaxiRoute Is Nothing Then
            DisplayTaxiRoute(Nothing)
        Else
            DisplayTaxiRouteAck(NewTaxiRoute)
        End If
    End Sub

    ''' <summary>
    ''' Joins the simulator events: the own aircraft marker follows the aircraft.
    ''' </summary>
    Public Sub OnSimConnected()
        If gAcft Is Nothing Then Exit Sub
        If AcftMarker Is Nothing AndAlso gAcft.Position IsNot Nothing AndAlso AircraftOverlay IsNot Nothing Then
            AcftMarker = New GMapMarkerX(gAcft.Position.GMapPoint, gairplane_Gold32, 14, gAcft.TrueHeading)
            AcftMarker.IsHitTestVisible = False
            GMapAddMarkerToOverlay(GMap1, AircraftOverlay, AcftMarker)
        End If
        RemoveHandler gAcft.PositionChanged, AddressOf UpdateAcftPosition
        If AcftMarker IsNot Nothing Then AddHandler gAcft.PositionChanged, AddressOf UpdateAcftPosition
    End Sub

    Public Sub OnSimDisconnected()
        If gAcft IsNot Nothing Then RemoveHandler gAcft.PositionChanged, AddressOf UpdateAcftPosition
        If AcftMarker IsNot Nothing AndAlso AircraftOverlay IsNot Nothing Then
            GMapRemoveMarkerFromOverlay(GMap1, AircraftOverlay, AcftMarker)
        End If
        AcftMarker = Nothing
    End Sub

    ''' <summary>
    ''' Follows the runways ATC assigns or the pilot requests, so the runway display is redrawn.
    ''' </summary>
    Private Sub InitRunwaysInUseEvents()
        If gATC Is Nothing Then Exit Sub
        RemoveHandler gATC.AssignedRunwayChanged, AddressOf RunwaysInUseChanged
        RemoveHandler gATC.RequestedRunwayChanged, AddressOf RunwaysInUseChanged
        AddHandler gATC.AssignedRunwayChanged, AddressOf RunwaysInUseChanged
        AddHandler gATC.RequestedRunwayChanged, AddressOf RunwaysInUseChanged
    End Sub

    Private Sub RunwaysInUseChanged(sender As Object, e As EventArgs)
        UpdateGMapOverlays()
    End Sub

    ''' <summary>
    ''' Joins the new-airborne-traffic event once (ucMap_Load may already have joined it).
    ''' </summary>
    Private Sub InitNewAirborneTrafficEvent()
        RemoveHandler gAIAirborneTrafficAdded, AddressOf HandleAIAirborneTrafficAdded
        AddHandler gAIAirborneTrafficAdded, AddressOf HandleAIAirborneTrafficAdded
    End Sub

#End Region

End Class

''' <summary>
''' Kinds of place a taxi route may lead to, as held in TaxiRoute.ToLocationType.
''' </summary>
Public NotInheritable Class AircraftLocationType
    Public Const Gate As String = "Gate"
    Public Const GateWaitList As String = "GateWaitList"
    Public Const GSE As String = "GSE"

    Private Sub New()
    End Sub
End Class
