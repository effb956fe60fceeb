' Hosts the moving map and its side info panel, and keeps both in step with application-wide
' events. On load it captures the UI synchronization context, starts the background form loader,
' subscribes to the shared events, and connects the info panel before hiding it. Button back
' colours act as toggle state: Black means off and Blue means that panel is active. Setup stores
' icons, overlays and map providers in shared globals, reading earlier choices from the
' application settings store. Incoming GPS messages replace the global flight plan or the
' aircraft's taxi route.
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents btnShowAppr As System.Windows.Forms.Button
    Friend WithEvents myToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents btnLOIFRMap As System.Windows.Forms.Button
    Friend WithEvents btnShowAirborneTraffic As System.Windows.Forms.Button
    Friend WithEvents bkgndRefreshAITrafficDisplay As System.ComponentModel.BackgroundWorker
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents btnShowGndTraffic As System.Windows.Forms.Button
    Friend WithEvents btnHideShowHeader As System.Windows.Forms.Button
    Friend WithEvents UcMapInfo1 As ucMapInfo
    Friend WithEvents btnShowAirspace As System.Windows.Forms.Button

    Public Event InfoObjectChanged As InfoObjectChangedEventHandler

    Public Property FlightPlan() As FltPlan

    ''' <summary>
    ''' Mouse zoom settings are applied again each time the map gets focus.
    ''' </summary>
    Private Sub Control_GotFocus(sender As Object, e As System.EventArgs) Handles GMap1.GotFocus

        SetMouseZoomType()

    End Sub

    Private Sub ucMap_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' The context is captured on the UI thread before the worker starts, so the worker and
        ' later handlers find it already set.
        SynchContext = CType(System.Threading.SynchronizationContext.Current, WindowsFormsSynchronizationContext)
        bgWkrLoadForm.RunWorkerAsync()
        AddHandler gTaxiRouteChanged, AddressOf HandleTaxiRouteChanged
        AddHandler gMapCenterRequest, AddressOf HandleMapCenterRequest
        AddHandler gInfoObjectChanged, AddressOf HandleInfoObjectChanged
        AddHandler gAptCtlrFrequenciesChanged, AddressOf HandleAptCtlrFrequenciesChanged
        ' The display limit has a floor of 400. Val returns 0 for non-numeric text, so that case
        ' gives 400. A stored 250 also gives 400, and 600 stays 600.
        mDisplayLimit = CInt(Math.Max(Val(gAppDataMgr.GetValue("", "")), 400))
        AddHandler gAIGroundTrafficAdded, AddressOf HandleAIGroundTrafficAdded
        AddHandler gAIGroundTrafficRemoved, AddressOf HandleAIGroundTrafficRemoved
        AddHandler gAIAirborneTrafficAdded, AddressOf HandleAIAirborneTrafficAdded
        AddHandler gAIAirborneTrafficRemoved, AddressOf HandleAIAirborneTrafficRemoved
        ' The info panel is connected first and then hidden, so the control opens with no panel
        ' showing.
        UcMapInfo1.Connect()
        HideMapInfo()

    End Sub

    ''' <summary>
    ''' The approach display is toggled only on entering a vectored arrival from a state that is not
    ''' one. A change from VFRVectoredArrival to IFRVectoredArrival does nothing. The click is
    ''' simulated only while the button is Black (off), so an open display is never closed.
    ''' </summary>
    Public Sub OnFlightStateChanged(OldState As FlightState, NewState As FlightState)

        Select Case NewState
            Case FlightState.IFRVectoredArrival, FlightState.VectoredVisualApproach, FlightState.VFRVectoredArrival
                If Not {FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival, FlightState.VFRVectoredArrival}.Contains(OldState) Then
                    If btnShowAppr.BackColor = Color.Black Then
                        btnShowAppr_Click(Me, New EventArgs())
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' The airport argument is ignored. The display is refreshed only while frequencies are shown.
    ''' </summary>
    Private Sub HandleAptCtlrFrequenciesChanged(apt As Airport)

        If mShowingFreqs Then
            RefreshFreqDisplay()
        End If

    End Sub

    ''' <summary>
    ''' Clearing the global and then running the change handler with Nothing hides the panel and
    ''' resets the buttons, as a cleared event would.
    ''' </summary>
    Public Sub ClearInfoObject()

        gInfoObject = Nothing
        HandleInfoObjectChanged(Nothing)

    End Sub

    ''' <summary>
    ''' The panel's object is always updated first. The Info panel takes priority over Weather.
    ''' Weather shows only for airports; for any other object it is closed and its button set back
    ''' to Black. If neither button is Blue, the object is stored but the panel stays as it is.
    ''' </summary>
    Private Sub HandleInfoObjectChanged(NewInfoObject As Object)

        If NewInfoObject IsNot Nothing Then
            UcMapInfo1.InfoObject = NewInfoObject
            UcMapInfo1.UpdateInfoObject(False)
            If btnInfo.BackColor = Color.Blue Then
                ShowInfoPanel()
                Exit Sub
            End If
            If btnWx.BackColor = Color.Blue AndAlso TypeOf NewInfoObject Is Airport Then
                ShowWxPanel()
                Exit Sub
            End If
            If btnWx.BackColor = Color.Blue AndAlso Not TypeOf NewInfoObject Is Airport Then
                UcMapInfo1.Hide()
                btnWx.BackColor = Color.Black
                Exit Sub
            End If
        Else
            HideMapInfo()
            ResetInfoButtons()
        End If

    End Sub

    ''' <summary>
    ''' A null point, an empty point or a missing map control leaves the map where it is.
    ''' </summary>
    Private Sub HandleMapCenterRequest(Point As GeoPoint)

        If Point IsNot Nothing Then
            If Not Point.IsEmpty Then
                If GMap1 IsNot Nothing Then
                    GMapSetPosition(GMap1, Point.GMapPoint)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each message builds a fresh object, fills it from XML, and only then assigns it, so the
    ''' global never holds a half-restored plan or route. Other message types are ignored.
    ''' </summary>
    Private Sub HandleGPSMsg(Sender As String, MsgType As String, MsgData As String)

        Select Case MsgType
            Case "fltplan"
                Dim newPlan As New FltPlan
                newPlan.RestoreFromXMLString(MsgData, True)
                gGPSFlightPlan = newPlan
            Case "taxiroute"
                Dim newRoute As New TaxiRoute
                newRoute.RestoreFromXMLString(MsgData)
                gAcft.TaxiRoute = newRoute
        End Select

    End Sub

    ''' <summary>
    ''' Icons are cached in globals first, then the overlays are created, the zoom and position
    ''' handlers are hooked, and the overlays are added. The order of adding sets each overlay's
    ''' position in the map's overlay collection.
    ''' </summary>
    Private Sub SetupSupportOverlays()

        gCompassRoseIcon = My.Resources.CompassRose120
        gVORIcon = My.Resources.VOR32
        gVORTACOutlineIcon = My.Resources.VORTACOutline32
        gAirportVFRSingleRWMagenta = My.Resources.AirportVFRSingleRWMagenta
        gAirportVFRMultiRWBlue = My.Resources.AirportVFRMultiRWBlue
        gAirportMultiLongRWBlue = My.Resources.AirportMultiLongRWBlue
        gAirportLongRWMagenta = My.Resources.AirportLongRWMagenta
        gNDBIcon = My.Resources.NDBBlue32New
        gUpArrow_Gps_LightBlue = My.Resources.UpArrow16TransLtBlue
        gUpArrow_Gps_Black = My.Resources.UpArrow16Trans
        gairplane_Gold32 = My.Resources.airplaneGold32
        gairplane_Red32 = My.Resources.airplaneRed32
        gairplane_Blue32 = My.Resources.airplaneBlue32
        gairplane_Gold16 = My.Resources.airplaneGold16

        gAPTOverlay = New GMapOverlay("apts")
        gVORStaticOverlay = New GMapOverlay("vorsobs")
        gVORTACStaticOverlay = New GMapOverlay("vortacsobs")
        gFixOverlay = New GMapOverlay("fixes")
        gAirwayOverlay = New GMapOverlay("airways")
        gNDBStaticOverlay = New GMapOverlay("ndbs")
        gCompassRoseObsOverlay = New GMapOverlay("compassros")
        gVORStaticObsOverlay = New GMapOverlay("vorsobs")
        gVORTACStaticObsOverlay = New GMapOverlay("vortacsobs")
        gNDBStaticObsOverlay = New GMapOverlay("ndbsobs")
        gPointerPlaneOverlay = New GMapOverlay("pointer")
        gAPTSatTraffic = New GMapOverlay("")
        gAcftMapOverlay = New GMapOverlay("")
        gSUAOverlay = New GMapOverlay("")
        gCOMLineOverlay = New GMapOverlay("")
        gLOIOverlay = New GMapOverlay("")
        gOffRouteLineOverlay = New GMapOverlay("")
        gRouteOverlay = New GMapOverlay("")
        ' The rectangle and circle overlays start hidden and must be made visible elsewhere.
        gRectanglesOverlay = New GMapOverlay("rectangles") With {.IsVisibile = False}
        gCirclesOverlay = New GMapOverlay("circles") With {.IsVisibile = False}

        AddHandler GMap1.OnMapZoomChanged, AddressOf gmap_MapZoomChanged
        AddHandler GMap1.OnPositionChanged, AddressOf gmap_OnPositionChanged

        GMapAddOverlay(GMap1, gNDBStaticObsOverlay)
        GMapAddOverlay(GMap1, gPointerPlaneOverlay)
        GMapAddOverlay(GMap1, gVORStaticOverlay)
        GMapAddOverlay(GMap1, gVORTACStaticOverlay)
        GMapAddOverlay(GMap1, gVORStaticObsOverlay)
        GMapAddOverlay(GMap1, gCompassRoseObsOverlay)
        GMapAddOverlay(GMap1, gFixOverlay)
        GMapAddOverlay(GMap1, gVORTACStaticObsOverlay)
        GMapAddOverlay(GMap1, gAirwayOverlay)
        GMapAddOverlay(GMap1, gNDBStaticOverlay)
        GMapAddOverlay(GMap1, gAPTSatTraffic)
        GMapAddOverlay(GMap1, gAcftMapOverlay)
        GMapAddOverlay(GMap1, gSUAOverlay)
        GMapAddOverlay(GMap1, gCOMLineOverlay)
        GMapAddOverlay(GMap1, gLOIOverlay)
        GMapAddOverlay(GMap1, gOffRouteLineOverlay)
        GMapAddOverlay(GMap1, gRouteOverlay)
        GMapAddOverlay(GMap1, gRectanglesOverlay)
        GMapAddOverlay(GMap1, gCirclesOverlay)


    End Sub

    ''' <summary>
    ''' With no stored choice, the street map falls back to OpenStreetMap with the tile cache
    ''' disabled and zoom capped at 16, and the satellite map falls back to Bing.
    ''' </summary>
    Private Sub InitMapSources()

        Dim StreetMapProvider As String
        StreetMapProvider = gAppDataMgr.GetValue("gStreetMapProvider", "")
        If String.IsNullOrEmpty(StreetMapProvider) Then
            gStreetMapSource = GMap.NET.MapProviders.OpenStreetMapProvider.Instance
            gStreetMapSource.DisableTileCache = "True"
            gStreetMapSource.MaxZoom = "16"
        Else
            SetMapProviderForType(StreetMapProvider)
        End If


        Dim SatMapProvider As String
        SatMapProvider = gAppDataMgr.GetValue("gSatMapProvider", "")
        If String.IsNullOrEmpty(SatMapProvider) Then
            gSatelliteMapSource = GMap.NET.MapProviders.BingSatelliteMapProvider.Instance
        Else
            SetMapProviderForType(SatMapProvider)
        End If

        Dim sMapMode As String
        sMapMode = gAppDataMgr.GetValue("MapMode", "")
        If String.IsNullOrEmpty(sMapMode) Then
            MapMode = GMapMode.Ter
        Else
            ' CType converts numeric text to the enum. A stored mode name rather than its number
            ' would throw here.
            MapMode = CType(sMapMode, GMapMode)
        End If
        ' ServerOnly makes GMap fetch tiles from the server rather than its local cache.
        Singleton(Of GMaps).Instance.Mode = AccessMode.ServerOnly
        SetMouseZoomType()
        ' Left-button dragging pans the map, so the cursor mode is set to Pan to match.
        GMapSetDragButton(GMap1, MouseButtons.Left)
        gGMapCursorMode = GCursorMode.Pan


    End Sub

    ''' <summary>
    ''' Each matched type replaces either the street or the satellite source. The satellite cases
    ''' also persist the satellite choice immediately. A type matching no case leaves both sources
    ''' unchanged.
    ''' </summary>
    Private Sub SetMapProviderForType(ProviderType As String)

        Select Case ProviderType
            Case ""
                gStreetMapSource = GMap.NET.MapProviders.BingMapProvider.Instance
            Case ""
                gSatelliteMapSource = GMap.NET.MapProviders.BingSatelliteMapProvider.Instance
                gAppDataMgr.SetValue("gSatMapProvider", "", True)
            Case ""
                gStreetMapSource = GMap.NET.MapProviders.GoogleMapProvider.Instance
            Case ""
                gSatelliteMapSource = GMap.NET.MapProviders.GoogleSatelliteMapProvider.Instance
                gAppDataMgr.SetValue("gSatMapProvider", "", True)
            Case ""
                gStreetMapSource = GMap.NET.MapProviders.OpenStreetMapProvider.Instance
                gStreetMapSource.DisableTileCache = "True"
                gStreetMapSource.MaxZoom = "16"
        End Select

    End Sub

End Class
