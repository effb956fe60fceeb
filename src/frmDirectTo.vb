' Runs a direct-to dialog: the user picks a target from the flight plan, nearby airports, VORs,
' NDBs or fixes on a GMap.NET map, and the form builds a direct-to flight plan to it. Clicking a
' type label sets DirectToType and calls RefreshOverlays, which fills the identifier combo and the
' markers for that type (airports through a BackgroundWorker) and redraws the route. Marker
' clicks, combo picks and typed identifiers all pass through InspectTooltipMarker, then
' LoadDirectToAirports and ShowCoordinates. The Load button makes DirectFPL the global GPS plan.
' loadingFPL and ignoreEvents stop map events from re-entering RefreshOverlays.
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.WindowsForms.ToolTips

Public Class frmDirectTo
    Public Property SynchContext As WindowsFormsSynchronizationContext
    ''' <summary>
    ''' Runs the action on the thread that owns SynchContext and waits for it, because Send is
    ''' synchronous. SynchContext must be assigned before the first call.
    ''' </summary>
    Sub UIBindingSourceAction(Of T As BindingSource)(control As T, Action As Action(Of BindingSource))
        Me.SynchContext.Send(Sub() Action(control), Nothing)
    End Sub
    Public Property Result As System.Windows.Forms.DialogResult
    Private cbSelType As String
    Private aptIdentifiers As New List(Of Airport)
    ''' <summary>
    ''' The ids given to these three overlays do not follow the field names. DrawingLayerLines
    ''' carries the id "DirectTo", and the route is drawn into it. MapOverlayInnerMarker shares that
    ''' id, and "DirectTo" is the id handed to GMapZoomAndCenterRoutes.
    ''' </summary>
    Private DirectToOverlay As GMapOverlay = New GMapOverlay("Drawing")
    Private LayerOverlay As GMapOverlay = New GMapOverlay("DrawingLayerLines")
    Private DrawingLayerLines As GMapOverlay = New GMapOverlay("DirectTo")
#Region "DECLARATIONS"
    Public DirectFPL As FltPlan
    ''' <summary>
    ''' Set only while ShowDirectTo draws the route, so that position and zoom events raised
    ''' meanwhile do not start another RefreshOverlays.
    ''' </summary>
    Private ignoreEvents As Boolean = False
    Private DirectToType As DirectToType
    ''' <summary>
    ''' True for the whole Load handler, so map events fired while overlays and position are being
    ''' set up are ignored.
    ''' </summary>
    Private loadingFPL As Boolean
    Private acftMarker As GMapMarkerX
    Private imgAirplane As Bitmap
    Private imgVORTAC As Bitmap
    Private imgVOR As Bitmap
    Private imgNDB As Bitmap
    Private _IPActive As Bitmap
    Private imgCompassRose As Bitmap
    Private imgAptVFRSingle As Bitmap
    Private imgAptVFRMulti As Bitmap
    Private imgAptMultiLong As Bitmap
    Private imgAptLong As Bitmap
    Private MapOverlayVOR As GMapOverlay
    Private MapOverlayNDB As GMapOverlay
    Private MapOverlayWaypoints As GMapOverlay
    Private MapOverlayOuterMarker As GMapOverlay
    Private MapOverlayInnerMarker As GMapOverlay
    Private OvrAirports As GMapOverlay
    Private TmpOverlay As GMapOverlay
    Private mgrscenerymarker As GMapOverlay
    Private mgrOvrMarkAircraft As GMapOverlay
    Private mgrNavSignals As GMapOverlay
    Private mgrAirportSignsOverlay As GMapOverlay
    Private mgrOverlayLabels As GMapOverlay
    Private TooltipMarker As GMapMarker
    Private lastMarker As GMapMarker
    Private markerCount As Integer
#End Region

    Public Sub New()
        InitializeComponent()
        ' Images are loaded once here and reused for every marker built later. The overlays are
        ' created here but attached to the map in SetupPage and Load.
        Me.imgCompassRose = My.Resources.CompassRose120
        Me.imgVOR = My.Resources.VOR32
        Me.imgVORTAC = My.Resources.VORTACOutline32
        Me.imgAptVFRSingle = My.Resources.AirportVFRSingleRWMagenta
        Me.imgAptVFRMulti = My.Resources.AirportVFRMultiRWBlue
        Me.imgAptMultiLong = My.Resources.AirportMultiLongRWBlue
        Me.imgAptLong = My.Resources.AirportLongRWMagenta
        Me.imgNDB = My.Resources.NDBBlue32New
        Me._IPActive = My.Resources.UpArrow16Trans
        Me.imgAirplane = My.Resources.airplaneGold32
        Me.mgrOvrMarkAircraft = New GMapOverlay("Aircraft")
        Me.mgrOverlayLabels = New GMapOverlay("AircraftLabels")
        Me.MapOverlayNDB = New GMapOverlay("NDB")
        Me.MapOverlayWaypoints = New GMapOverlay("Fixes")
        Me.MapOverlayVOR = New GMapOverlay("VOR")
        Me.MapOverlayOuterMarker = New GMapOverlay("Fixes")
        Me.OvrAirports = New GMapOverlay("Airports")
        Me.MapOverlayInnerMarker = New GMapOverlay("DirectTo")
        Me.TmpOverlay = New GMapOverlay("TemporaryMarkers")
        Me.mgrscenerymarker = New GMapOverlay("Scenery")
        Me.mgrNavSignals = New GMapOverlay("NavSignals")
        Me.mgrAirportSignsOverlay = New GMapOverlay("AirportSigns")
    End Sub

    ''' <summary>
    ''' Resets every type label to white so the caller can colour only the chosen one aqua. The
    ''' airport-type combo is shown only in APT mode, the only mode whose list it filters.
    ''' </summary>
    Private Sub SetBoxState()
        Me.lblFPLN.ForeColor = Color.White
        Me.lblAPT.ForeColor = Color.White
        Me.lblINT.ForeColor = Color.White
        Me.lblNDB.ForeColor = Color.White
        Me.lblVOR.ForeColor = Color.White
        If Me.DirectToType = DirectToType.APT Then
            Me.cbAptType.Visible = True
        Else
            Me.cbAptType.Visible = False
        End If
    End Sub

    Private Sub SelectFPL(sender As Object, e As EventArgs) Handles lblFPLN.Click
        DirectToType = DirectToType.FPLN
        RefreshOverlays()
        SetBoxState()
        Me.lblFPLN.ForeColor = Color.Aqua
    End Sub

    ''' <summary>
    ''' The airport filter is reloaded from the saved "AirportTypes" setting. When nothing is saved,
    ''' the filter falls back to "WATER", and the combo is synced to it before the refresh reads
    ''' cbSelType.
    ''' </summary>
    Private Sub SelectAPT(sender As Object, e As EventArgs) Handles lblAPT.Click
        DirectToType = DirectToType.APT
        Dim aptType As String = gAppDataMgr.GetValue("AirportTypes", "")
        If String.IsNullOrEmpty(aptType) Then
            Me.cbSelType = "WATER"
        Else
            Me.cbSelType = aptType
        End If
        Me.cbAptType.SelectedItem = Me.cbSelType
        RefreshOverlays()
        SetBoxState()
        Me.lblAPT.ForeColor = Color.Aqua
    End Sub

    Private Sub SelectVOR(sender As Object, e As EventArgs) Handles lblVOR.Click
        DirectToType = DirectToType.VOR
        RefreshOverlays()
        SetBoxState()
        Me.lblVOR.ForeColor = Color.Aqua

    End Sub

    Private Sub SelectNDB(sender As Object, e As EventArgs) Handles lblNDB.Click
        DirectToType = DirectToType.NDB
        RefreshOverlays()
        SetBoxState()
        Me.lblNDB.ForeColor = Color.Aqua
    End Sub

    Private Sub SelectINT(sender As Object, e As EventArgs) Handles lblINT.Click
        DirectToType = DirectToType.INT
        RefreshOverlays()
        SetBoxState()
        Me.lblINT.ForeColor = Color.Aqua
    End Sub

    Private Sub SetupPage()


        ' The zoom and position handlers are attached here by AddHandler, not by Handles. Both are
        ' gated by loadingFPL and ignoreEvents.
        AddHandler GMap1.OnMapZoomChanged, AddressOf GMap1_OnMapZoomChanged
        AddHandler GMap1.OnPositionChanged, AddressOf GMap1_OnPositionChanged
        GMap1.Overlays.Add(MapOverlayOuterMarker)
        GMap1.Overlays.Add(MapOverlayVOR)
        GMap1.Overlays.Add(OvrAirports)
        GMap1.Overlays.Add(MapOverlayNDB)
        GMap1.Overlays.Add(MapOverlayWaypoints)
        GMap1.Overlays.Add(MapOverlayInnerMarker)
        GMap1.Overlays.Add(TmpOverlay)
        GMap1.Overlays.Add(mgrscenerymarker)
        GMap1.Overlays.Add(mgrNavSignals)
        GMap1.Overlays.Add(mgrAirportSignsOverlay)
    End Sub
    ''' <summary>
    ''' loadingFPL wraps the whole setup, so the map-provider change, the new overlays and the
    ''' position set in OnSimConnected do not each trigger a refresh. If no simulator or aircraft
    ''' exists yet, the map stays where it is until OnSimConnected is called.
    ''' </summary>
    Private Sub frmVORLoc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.loadingFPL = True
        Me.GMap1.MapProvider = modGMapGlobal.gTopoMapSource
        Me._IPActive = My.Resources.UpArrow16Trans
        GMap1.Overlays.Add(DirectToOverlay)
        GMap1.Overlays.Add(DrawingLayerLines)
        GMap1.Overlays.Add(LayerOverlay)
        Me.GMap1.DragButton = MouseButtons.Left
        SetupPage()
        If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
            OnSimConnected()
        End If
        Me.loadingFPL = False
    End Sub

    ''' <summary>
    ''' Each pan refreshes the overlays for the new view. Any exception is absorbed here, so a map
    ''' event never raises one.
    ''' </summary>
    Private Sub GMap1_OnPositionChanged(point As PointLatLng)
        Try
            If Not Me.loadingFPL AndAlso Not Me.ignoreEvents Then
                RefreshOverlays()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A new search starts only if the worker is idle. A request made while a load is running is
    ''' dropped, so that view is not searched until the next refresh.
    ''' </summary>
    Private Sub DisplayDirectToAirports()

        Dim rect As GMap.NET.RectLatLng = modGMapGlobal.GMapViewArea(GMap1)

        If Not Me.bgWkrDisplayAirports.IsBusy Then
            Me.bgWkrDisplayAirports.RunWorkerAsync(rect)
        End If

    End Sub
#Region "/// BW DISPLAY AIRPORTS ///"
    ''' <summary>
    ''' Runs on a worker thread, so LoadAirports must not touch controls. It reads only the view
    ''' rectangle passed in and the cbSelType string.
    ''' </summary>
    Private Sub bgWkrDisplayAirports_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgWkrDisplayAirports.DoWork

        Dim rect As GMap.NET.RectLatLng

        With e
            rect = .Argument
            .Result = LoadAirports(rect)
        End With

    End Sub

    ''' <summary>
    ''' Raised back on the UI thread, where it is safe to rebind the combo and change the map. If
    ''' the worker failed, nothing is changed and no sound plays.
    ''' </summary>
    Private Sub bgWkrDisplayAirports_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWkrDisplayAirports.RunWorkerCompleted

        If e.Error Is Nothing Then
            Me.aptIdentifiers = e.Result
            Me.cbIdentifiers.DataSource = Me.aptIdentifiers
            Me.cbIdentifiers.DisplayMember = "ICAO_Code"
            ' The first list entry feeds the nearest display. An empty result clears the airport
            ' markers and both display texts, so no stale airport is left showing.
            If Me.aptIdentifiers.Count > 0 Then
                Call DisplayAirportsOnMap(Me.aptIdentifiers)
                Me.dispFPL_NRST.LeftText = Me.aptIdentifiers.Item(0).ICAO_Code
                Me.dispFPL_NRST.RightText = Me.aptIdentifiers.Item(0).Name
            Else
                Me.OvrAirports.Clear()
                Me.dispFPL_NRST.LeftText = ""
                Me.dispFPL_NRST.RightText = ""
            End If
            modGMapGlobal.GMapRefresh(GMap1)
            PlaySystemSound("Ding", 1)
            Call ShowCoordinates()
        End If

    End Sub

    Private Sub FillNearbyAirportControl(apt As Airport)

        If apt IsNot Nothing Then
            Me.dispFPL_NRST.LeftText = apt.ICAO_Code
            Me.dispFPL_NRST.RightText = apt.Name
        Else
            Me.dispFPL_NRST.RightText = ""
            Me.dispFPL_NRST.LeftText = ""
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Derives a search range from the view size and filters the airports found by the selected
    ''' type. For example, a view 2° wide and 1.5° tall gives Max(2, 1.5) * 30 = 60 as the range
    ''' around the view centre.
    ''' </summary>
    Private Function LoadAirports(rect As RectLatLng) As List(Of Airport)

        Dim apts As List(Of Airport)
        Dim sapt As String
        Dim obs As Object
        Dim avgWidthHeight As Double

        avgWidthHeight = Math.Max(rect.WidthLng, rect.HeightLat) * 30.0

        apts = FlightData.GetAirportsWithinRange(New GeoPoint(rect.LocationMiddle.Lat, rect.LocationMiddle.Lng), avgWidthHeight, True)

        obs = Nothing

        sapt = Me.cbSelType

        ' "LAND" keeps airports with at least one ILS. "WATER" keeps asphalt or unknown-surface
        ' longest runways over 5000 ft, and "BOTH" keeps asphalt or concrete. "ALL" and "CLOSEST"
        ' keep everything, and any other value gives an empty list.
        Select Case sapt
            Case "LAND"
                obs = apts.Where(Function(apt) apt.ILSCount > 0).Select(Function(apt) apt).ToList
            Case "WATER"
                obs = apts.Where(Function(apt) (apt.LongestRunwaySurfaceType = SurfaceType.Asphalt OrElse apt.LongestRunwaySurfaceType = SurfaceType.Unknown) AndAlso
apt.LongestRunwayLengthFt > 5000).Select(Function(apt) apt).ToList
            Case "BOTH"
                obs = apts.Where(Function(apt) apt.LongestRunwaySurfaceType = SurfaceType.Asphalt OrElse apt.LongestRunwaySurfaceType = SurfaceType.Concrete).Select(Function(apt) apt).ToList
            Case "ALL", "CLOSEST"
                obs = apts.ToList
            Case Else
                obs = New List(Of Airport)
        End Select

        LoadAirports = obs

    End Function

    ''' <summary>
    ''' Picks one of four airport icons by runway length and count, and turns it to the longest
    ''' runway's heading minus the magnetic variation.
    ''' </summary>
    Private Sub DisplayAirportsOnMap(apts As List(Of Airport))

        Dim airportPosition As PointLatLng

        Try
            Me.OvrAirports.Clear()
            If apts IsNot Nothing Then
                For Each apt As Airport In apts
                    airportPosition = apt.PositionLatLon
                    Dim m As GMapMarkerX
                    ' A missing MagVar counts as 0. For example, a runway heading of 270 with a
                    ' MagVar of 10 draws the icon at 260.
                    Dim rotation As Object = IIf(apt.MagVar Is Nothing, 0, apt.MagVar)

                    ' A longest runway over 8069 ft selects the "long" icons. More than two
                    ' runways selects the multi-runway icons, so 9000 ft with three runways gives
                    ' imgAptMultiLong.
                    If apt.LongestRunwayLengthFt > 8069 Then
                        If apt.Runways.Count > 2 Then
                            m = New GMapMarkerX(airportPosition, imgAptMultiLong, GMapGetZoom(GMap1), apt.LongestRunwayHeading - rotation)
                        Else
                            m = New GMapMarkerX(airportPosition, imgAptLong, GMapGetZoom(GMap1), apt.LongestRunwayHeading - rotation)
                        End If
                    Else
                        If apt.Runways.Count > 2 Then
                            m = New GMapMarkerX(airportPosition, imgAptVFRMulti, GMapGetZoom(GMap1), apt.LongestRunwayHeading - rotation)
                        Else
                            m = New GMapMarkerX(airportPosition, imgAptVFRSingle, GMapGetZoom(GMap1), apt.LongestRunwayHeading - rotation)
                        End If
                    End If

                    ' The Airport is stored in Tag, so the hover tooltip and click selection can
                    ' recover it later through InspectTooltipMarker.
                    m.Tag = apt
                    OvrAirports.Markers.Add(m)
                Next
            End If
        Catch ex As Exception
            Dim msg = ex.Message
        End Try
    End Sub

    Private Sub GMap1_OnMapZoomChanged()
        Try
            If Not Me.loadingFPL Then
                If Not Me.ignoreEvents Then
                    RefreshOverlays()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while the form is hidden. Otherwise it clears the marker overlays and the route
    ''' layer, rebuilds the combo and the markers for the current DirectToType, and always finishes
    ''' by redrawing the route through ShowDirectTo.
    ''' </summary>
    Private Sub RefreshOverlays()
        Try
            If Me.Visible Then
                Dim RV As RectLatLng
                Dim PR As RectangleF
                RV = modGMapGlobal.GMapViewArea(Me.GMap1)

                ' The rectangle for the VOR, NDB and fix queries is anchored at the view's left
                ' and bottom edges, with the longitude span as its width and the latitude span as
                ' its height.
                PR = New RectangleF()
                PR.Location = New PointF(RV.Left, RV.Bottom)
                PR.Size = New SizeF(RV.WidthLng, RV.HeightLat)

                MapOverlayOuterMarker.Clear()
                MapOverlayVOR.Clear()
                MapOverlayNDB.Clear()
                MapOverlayWaypoints.Clear()

                Me.OvrAirports.Clear()
                Me.DrawingLayerLines.Clear()

                Select Case Me.DirectToType

                    Case DirectToType.APT
                        ' Airports load asynchronously. Their markers and list arrive later in
                        ' RunWorkerCompleted, after ShowDirectTo has already run.
                        DisplayDirectToAirports()


                    Case DirectToType.FPLN
                        ' The first FPLN view copies the global GPS plan, or starts an empty plan
                        ' if none exists. Later views reuse DirectFPL, so direct-to edits survive
                        ' switching modes.
                        If Me.DirectFPL Is Nothing Then
                            If gGPSFlightPlan IsNot Nothing Then
                                Me.DirectFPL = gGPSFlightPlan.Clone(False)
                            Else
                                Me.DirectFPL = New FltPlan()
                            End If
                        End If
                        ' "ToD" waypoints and those with Via "CR" are removed before binding, so
                        ' they never appear as selectable targets.
                        Dim r = Me.DirectFPL.Route.RemoveAll(Function(w) w.Identifier = "ToD" OrElse w.Via = "CR")
                        Me.cbIdentifiers.DataSource = Me.DirectFPL.Route
                        Me.cbIdentifiers.DisplayMember = "Identifier"
                        If gAcft IsNot Nothing Then
                            Dim wpt = Me.DirectFPL.FindNextWaypoint(gAcft.Position, 0)
                            If wpt IsNot Nothing Then
                                Me.dispFPL_NRST.RightText = wpt.Identifier
                                Me.dispFPL_NRST.LeftText = wpt.Name
                                ShowCoordinates()
                            End If
                        End If

                    Case DirectToType.VOR
                        ' Navaids are sorted by distance from startPosition, which
                        ' LoadDirectToAirports sets, so the nearest one is placed first in the
                        ' combo and the display.
                        Dim vOR_List = FlightData.GetVORsInRectangle(PR).OrderBy(Function(avor) Geo.GetDistanceNM(Me.startPosition, avor.Position)).ToList
                        Me.cbIdentifiers.DataSource = vOR_List
                        Me.cbIdentifiers.DisplayMember = "Identifier"
                        If vOR_List.Count > 0 Then
                            Me.dispFPL_NRST.LeftText = vOR_List.Item(0).Name
                            Me.dispFPL_NRST.RightText = vOR_List.Item(0).Identifier
                        End If
                        ShowCoordinates()
                        For Each avor As VOR In vOR_List
                            Dim P As New PointLatLng(avor.Position.Latitude.Value, avor.Position.Longitude.Value)
                            Dim m As GMapMarkerX

                            m = New GMapMarkerX(P, imgVORTAC, GMapGetZoom(GMap1))
                            m.Tag = avor
                            MapOverlayVOR.Markers.Add(m)
                            ' Each VOR also gets a compass rose turned by its MagVar. The rose is
                            ' not hit-testable, so hover and clicks reach only the VOR icon
                            ' beneath it.
                            m = New GMapMarkerX(P, imgCompassRose, GMapGetZoom(GMap1), avor.MagVar.Value)
                            m.IsHitTestVisible = False
                            m.Tag = avor
                            MapOverlayOuterMarker.Markers.Add(m)
                        Next

                    Case DirectToType.NDB
                        Dim nDB_List = FlightData.GetNDBsInRectangle(PR).OrderBy(Function(andb) Geo.GetDistanceNM(Me.startPosition, andb.Position)).ToList
                        Me.cbIdentifiers.DataSource = nDB_List
                        Me.cbIdentifiers.DisplayMember = "Identifier"
                        If nDB_List.Count > 0 Then
                            Me.dispFPL_NRST.LeftText = nDB_List.Item(0).Name
                            Me.dispFPL_NRST.RightText = nDB_List.Item(0).Identifier
                        End If
                        ShowCoordinates()
                        Dim m As GMapMarkerX

                        For Each andb As NDB In nDB_List
                            Dim P As New PointLatLng(andb.Position.Latitude.Value, andb.Position.Longitude.Value)

                            m = New GMapMarkerX(P, imgNDB, GMapGetZoom(GMap1))
                            m.Tag = andb
                            MapOverlayNDB.Markers.Add(m)
                        Next

                    Case DirectToType.INT
                        Dim NavigationFixes = FlightData.GetNavFixesInRectangle(PR).OrderBy(Function(awp) Geo.GetDistanceNM(Me.startPosition, awp.Position)).ToList
                        Me.cbIdentifiers.DataSource = NavigationFixes
                        Me.cbIdentifiers.DisplayMember = "Identifier"
                        If NavigationFixes.Count > 0 Then
                            Me.dispFPL_NRST.LeftText = NavigationFixes.Item(0).Identifier
                            Me.dispFPL_NRST.RightText = ""
                        End If
                        ShowCoordinates()
                        For Each navFix As NavFix In NavigationFixes
                            Dim P As New PointLatLng(navFix.Position.Latitude.Value, navFix.Position.Longitude.Value)
                            Dim m As GMapMarkerX
                            m = New GMapMarkerX(P, _IPActive, GMapGetZoom(GMap1))
                            m.Tag = navFix
                            MapOverlayWaypoints.Markers.Add(m)
                        Next

                End Select
                ' The route layer was cleared above, so it must be redrawn here in every mode,
                ' including None.
                Me.ShowDirectTo()
            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.MsgBoxSetForeground)
        End Try
    End Sub


    ''' <summary>
    ''' Uses the global GPS plan only when DirectFPL is still empty. It rebuilds the route, removes
    ''' the ToD and CR points that BuildFPRoute may add back, and draws it in fuchsia.
    ''' </summary>
    Private Sub ShowDirectTo()

        Me.ignoreEvents = True

        If Me.DirectFPL Is Nothing Then
            If gGPSFlightPlan IsNot Nothing Then
                Me.DirectFPL = gGPSFlightPlan.Clone(False)
            End If
        End If


        If Me.DirectFPL IsNot Nothing Then
            Me.DirectFPL.BuildFPRoute(False)

            Dim r As Integer = Me.DirectFPL.Route.RemoveAll(Function(w) w.Identifier = "ToD" OrElse w.Via = "CR")

            DisplayFlightPlanRoute(Me.DirectFPL, DrawingLayerLines, GMap1, Color.Fuchsia, 3, Brushes.Black)

        End If

        Me.ignoreEvents = False

    End Sub

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Saves the chosen airport type so SelectAPT restores it next time. It then searches again and
    ''' re-centres on the "DirectTo" overlays.
    ''' </summary>
    Private Sub cbAptType_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbAptType.SelectionChangeCommitted
#Enable Warning IDE1006 ' Naming Styles
        Me.cbSelType = CStr(Me.cbAptType.SelectedItem)
        gAppDataMgr.SetValue("AirportTypes", Me.cbSelType, True)
        RefreshOverlays()
        modGMapGlobal.GMapZoomAndCenterRoutes(GMap1, "DirectTo")
    End Sub

    Public Sub OnSimConnected()
        SetMapPosition()
    End Sub
    Public Sub OnSimDisconnected()
        ' With the type set to None, RefreshOverlays clears every marker overlay and matches no
        ' case, leaving only the route drawn.
        Me.DirectToType = DirectToType.None
        RefreshOverlays()
    End Sub
    ''' <summary>
    ''' Replaces any earlier aircraft marker instead of stacking a second one. The aircraft overlay
    ''' is added to the map only once.
    ''' </summary>
    Private Sub SetMapPosition()
        Dim P As PointLatLng
        If gSim IsNot Nothing Then
            If gAcft IsNot Nothing Then
                P = New PointLatLng(gAcft.Lat, gAcft.lng)
                If Me.acftMarker IsNot Nothing Then Me.mgrOvrMarkAircraft.Markers.Remove(Me.acftMarker)
                Me.acftMarker = New GMapMarkerX(P, imgAirplane, 18, gAcft.TrueHeading)
                Me.acftMarker.IsHitTestVisible = False
                Me.mgrOvrMarkAircraft.Markers.Add(acftMarker)
                If Not GMap1.Overlays.Contains(Me.mgrOvrMarkAircraft) Then GMapAddOverlay(GMap1, Me.mgrOvrMarkAircraft)

                GMapSetPosition(GMap1, P)
                ' Removing the handler before adding it keeps exactly one subscription, however
                ' many times the simulator connects.
                RemoveHandler gAcft.PositionChanged, AddressOf Me.acft_PositionChanged
                AddHandler gAcft.PositionChanged, AddressOf Me.acft_PositionChanged
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves and turns the existing aircraft marker in place on each aircraft update. It depends on
    ''' SetMapPosition having created acftMarker first.
    ''' </summary>
    Private Sub acft_PositionChanged(sender As Object, e As EventArgs)
        Me.acftMarker.Position = New PointLatLng(gAcft.Lat, gAcft.lng)
        Me.acftMarker.Bearing = gAcft.TrueHeading
    End Sub

    ''' <summary>
    ''' The text marker currently shown in TmpOverlay for the hovered marker. OnMarkerLeave clears
    ''' it.
    ''' </summary>
    Private MapOverlayTip As GMapMarkerText

    ''' <summary>
    ''' A click counts as a selection only when the pointer is over a tagged marker, because
    ''' OnMarkerEnter and OnMarkerLeave keep TooltipMarker set only while hovering.
    ''' </summary>
    Private Sub GMap1_MouseUp(sender As Object, e As MouseEventArgs) Handles GMap1.MouseUp

        If Me.TooltipMarker IsNot Nothing Then
            If Me.TooltipMarker.Tag IsNot Nothing Then
                Call InspectTooltipMarker(Me.TooltipMarker.Tag)
                Call LoadDirectToAirports()
                Call ShowCoordinates()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds hover text according to the type of the Tag. AI aircraft show altitude, distance,
    ''' bearing, heading and ground speed, adding callsign, frequency and route when AIInfo exists.
    ''' </summary>
    Private Sub GMap1_OnMarkerEnter(item As GMapMarker) Handles GMap1.OnMarkerEnter

        Me.TooltipMarker = item
        Dim tt As Object = item.Tag

        Dim tooltipText As String
        Dim tooltipColor As SolidBrush

        If tt IsNot Nothing Then

            If TypeOf tt Is simAIAcft Then
                Dim ac = DirectCast(tt, simAIAcft)
                If ac.AIInfo IsNot Nothing Then
                    tooltipText = ac.ATCIdentifier & " [" & Math.Round(ac.AltitudeFeet, 0) & "'] " & Math.Round(ac.Distance, 1).ToString & "NM  " & ac.Com1 & Chr(176) & Math.Round(ac.RelativeBearingTo, 0) & " Hdg-" & Math.Round(ac.HeadingMag, 0) & "° GS-" & Math.Round(ac.GroundSpeed, 0) & " FRM:" & ac.DepartureAirportICAO & " TO:" & ac.DestinationAirportICAO & " RWY:" & ac.RunwayAssigned
                Else
                    tooltipText = "ALT-" & Math.Round(ac.AltitudeFeet, 0) & "'] " & Math.Round(ac.Distance, 1).ToString & "NM  " & Chr(176) & Math.Round(ac.RelativeBearingTo, 0) & " Hdg-" & Math.Round(ac.HeadingMag, 0) & "° GS-" & Math.Round(ac.GroundSpeed, 0)
                End If

            ElseIf TypeOf tt Is Airport Then
                tooltipText = tt.Name & " [" & tt.ICAO_Code & "]"
            ElseIf TypeOf tt Is NavFix Then
                tooltipText = tt.Identifier
            Else
                ' Any other tag is read late-bound through Name and Identifier, which covers the
                ' VOR and NDB markers.
                tooltipText = tt.Name & "[" & tt.Identifier & "]"
            End If

            If Not String.IsNullOrEmpty(tooltipText) Then
                tooltipColor = Brushes.Blue
                Try
                    ' The text is placed at the hovered marker's own position in TmpOverlay, kept
                    ' apart from the navaid overlays that RefreshOverlays clears.
                    Me.MapOverlayTip = New GMapMarkerText(New PointLatLng(item.Position.Lat, item.Position.Lng), tooltipText, System.Drawing.SystemFonts.CaptionFont, tooltipColor)
                    GMapAddMarkerToOverlay(GMap1, Me.TmpOverlay, Me.MapOverlayTip)
                Catch ex As Exception
                    Dim msg = ex.Message
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Clears all of TmpOverlay, not just the one tip, and disposes the text marker. A new one is
    ''' built on the next hover.
    ''' </summary>
    Private Sub GMap1_OnMarkerLeave(item As GMapMarker) Handles GMap1.OnMarkerLeave
        Me.TooltipMarker = Nothing
        If Me.MapOverlayTip IsNot Nothing Then
            GMapClearOverlay(GMap1, TmpOverlay)
            Me.MapOverlayTip.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' The selected combo item may be an Airport, VOR, NDB, NavFix or FPWpt. InspectTooltipMarker
    ''' handles each of these, then the direct-to plan and the readout are rebuilt.
    ''' </summary>
    Private Sub cbIdentifiers_Click(sender As Object, e As EventArgs) Handles cbIdentifiers.SelectionChangeCommitted

        Call InspectTooltipMarker(Me.cbIdentifiers.SelectedItem)

        Call LoadDirectToAirports()

        Call ShowCoordinates()

        ' In FPLN mode the combo is bound again to DirectFPL.Route, which LoadDirectToAirports has
        ' just rebuilt.
        If Me.DirectToType = DirectToType.FPLN Then
            Me.cbIdentifiers.DataSource = Me.DirectFPL.Route
            Me.cbIdentifiers.DisplayMember = "Identifier"
        End If

    End Sub
    ''' <summary>
    ''' Shows the chosen target's identifier and name, or "FIX" for a NavFix. Bearing and distance
    ''' are shown only when an aircraft exists and the normalized bearing is not negative.
    ''' </summary>
    Private Sub ShowCoordinates()

        If objDirectToObject Is Nothing Then
            Me.lblFacility.Text = "Click the map or enter a valid identifier"
            Me.txtIdentifier.Text = ""
            Return
        End If

        Me.txtIdentifier.Text = objDirectToObject.Identifier
        If TypeOf objDirectToObject Is NavFix Then
            Me.lblFacility.Text = "FIX"
        Else
            Me.lblFacility.Text = objDirectToObject.Name
        End If

        If gAcft Is Nothing Then Return

        Dim norm As Single = gAcft.GetNormalizedBearingToFix(objDirectToObject.Position)

        If norm >= 0 Then
            Dim norm2 As Object = gAcft.GetDistanceToGeoPoint(objDirectToObject.Position)
            Me.dispBRG.RightText = norm.ToString & Chr(176)
            Me.dispDist.RightText = Math.Round(norm2, 1) & "NM"
        End If
    End Sub

    ''' <summary>
    ''' objDirectToObject is late-bound and may hold an Airport, VOR, NDB, NavFix or FPWpt.
    ''' objNextWaypoint is the FPWpt form handed to CreateDirectToFPL. startPosition is the origin
    ''' used for distance sorting and for the direct-to leg.
    ''' </summary>
    Private objDirectToObject As Object
    Private objNextWaypoint As FPWpt
    Private startPosition As GeoPoint

    ''' <summary>
    ''' Chooses where the direct-to leg starts. Without a simulator, it starts at the nearest land
    ''' airport within 50 of the map centre. Otherwise it starts at the aircraft position.
    ''' </summary>
    Private Sub LoadDirectToAirports()

        Dim nearestApt As Airport
        Dim dto As DirectToResult
        Dim rnge As Integer

        If gSim Is Nothing OrElse gAcft Is Nothing Then

            nearestApt = FlightData.GetNearestLandAirport(New GeoPoint(GMapGetPosition(GMap1).Lat, GMapGetPosition(GMap1).Lng), 50)
            Me.startPosition = nearestApt.Position
            rnge = nearestApt.Elevation

        Else
            Me.startPosition = gAcft.Position
            rnge = gAcft.IndicatedAltitudeMSL
        End If

        If Me.DirectFPL Is Nothing Then
            If gGPSFlightPlan Is Nothing Then
                Me.DirectFPL = New FltPlan()
            Else
                Me.DirectFPL = gGPSFlightPlan.Clone(False)
                Dim r As Integer = Me.DirectFPL.Route.RemoveAll(Function(w) w.Identifier = "ToD" OrElse w.Via = "CR")
            End If
        End If

        ' Rebuilds DirectFPL from the start position, the GPS's next waypoint and the chosen
        ' objNextWaypoint. It then removes ToD and CR points again and draws the result into the
        ' route layer.
        dto = CreateDirectToFPL(Me.DirectFPL, Me.startPosition, gGPS.NextWaypoint, objNextWaypoint, True)
        Me.DirectFPL.Route.RemoveAll(Function(w) w.Identifier = "ToD" OrElse w.Via = "CR")
        DisplayFlightPlanRoute(Me.DirectFPL, DrawingLayerLines, GMap1, Color.Fuchsia, 3, Brushes.Black)

    End Sub

    ''' <summary>
    ''' The dialog result hides the window, not Close, which keeps this instance and its DirectFPL
    ''' for the next show.
    ''' </summary>
    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click

        If Me.DirectFPL IsNot Nothing Then
            gGPSFlightPlan = Me.DirectFPL
            gOnGPSFlightPlanChanged(gGPSFlightPlan)
        End If
        Me.Result = DialogResult.OK
        ' Shown by ShowDialog: its result hides it and gives the main window back its input
        ' (hiding a modal window does not).
        Me.DialogResult = Me.Result

    End Sub

    ''' <summary>
    ''' The position handler is attached only while the form is visible, and RemoveHandler before
    ''' AddHandler keeps one subscription. Each showing refreshes the overlays and re-centres on the
    ''' "DirectTo" overlays.
    ''' </summary>
    Private Sub frmDirectTo_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            If Me.acftMarker IsNot Nothing AndAlso gAcft IsNot Nothing Then
                RemoveHandler gAcft.PositionChanged, AddressOf Me.acft_PositionChanged
                AddHandler gAcft.PositionChanged, AddressOf Me.acft_PositionChanged
            End If
            Call RefreshOverlays()
            modGMapGlobal.GMapZoomAndCenterRoutes(Me.GMap1, "DirectTo")
        ElseIf gAcft IsNot Nothing Then
            RemoveHandler gAcft.PositionChanged, AddressOf Me.acft_PositionChanged
        End If
    End Sub
    ''' <summary>
    ''' Resolves a selection into objDirectToObject and objNextWaypoint. Both are reset first, so a
    ''' failed lookup leaves no target and ShowCoordinates shows its prompt.
    ''' </summary>
    Private Sub InspectTooltipMarker(ttMarkerTag As Object)

        objDirectToObject = Nothing
        objNextWaypoint = Nothing

        If ttMarkerTag Is Nothing Then Return

        Select Case True
            ' A typed identifier is looked up according to the current mode. In FPLN mode the
            ' first route waypoint with that identifier becomes both target and next waypoint.
            Case TypeOf ttMarkerTag Is String
                Select Case Me.DirectToType

                    Case DirectToType.APT
                        objDirectToObject = FlightData.GetAirport(CStr(ttMarkerTag), True, True)
                    Case DirectToType.FPLN
                        objDirectToObject = Me.DirectFPL.Route.Where(Function(b) b.Identifier = ttMarkerTag).Select(Function(c) c).FirstOrDefault
                        objNextWaypoint = objDirectToObject

                    Case DirectToType.VOR
                        ' VOR, NDB and INT lookups by identifier use the aircraft position, or
                        ' the map centre when no aircraft is connected.
                        objDirectToObject = FlightData.GetNearestVOR(CStr(ttMarkerTag), LookupPosition())
                    Case DirectToType.NDB
                        objDirectToObject = FlightData.GetNearestNDB(ttMarkerTag, LookupPosition())
                    Case DirectToType.INT
                        objDirectToObject = FlightData.GetNearestNavFix(CStr(ttMarkerTag), LookupPosition())
                    Case Else

                End Select
            Case TypeOf ttMarkerTag Is FPWpt
                ' An FPWpt tag is both the target and the next waypoint.
                objDirectToObject = ttMarkerTag
                objNextWaypoint = ttMarkerTag
            ' A NavFix tag is resolved by its identifier in the current mode. Only INT mode uses
            ' the fix object itself.
            Case TypeOf ttMarkerTag Is NavFix
                Select Case Me.DirectToType

                    Case DirectToType.APT
                        objDirectToObject = FlightData.GetAirport(CStr(ttMarkerTag.Identifier), True, True)
                    Case DirectToType.FPLN
                        objDirectToObject = Me.DirectFPL.Route.Where(Function(b) b.Identifier = ttMarkerTag.Identifier).Select(Function(c) c).FirstOrDefault
                        objNextWaypoint = objDirectToObject

                    Case DirectToType.VOR
                        objDirectToObject = FlightData.GetNearestVOR(CStr(ttMarkerTag.Identifier), LookupPosition())
                    Case DirectToType.NDB
                        objDirectToObject = FlightData.GetNearestNDB(ttMarkerTag.Identifier, LookupPosition())
                    Case DirectToType.INT
                        objDirectToObject = ttMarkerTag
                    Case Else

                End Select
            Case TypeOf ttMarkerTag Is Airport
                objDirectToObject = ttMarkerTag
            Case TypeOf ttMarkerTag Is VOR
                objDirectToObject = ttMarkerTag
            Case TypeOf ttMarkerTag Is NDB
                objDirectToObject = ttMarkerTag
            Case Else

        End Select
        ' When no FPWpt came from the route, one is wrapped around the target for the current
        ' mode. FPLN and None modes leave objNextWaypoint empty.
        If objNextWaypoint Is Nothing Then
            Select Case Me.DirectToType
                Case DirectToType.APT
                    objNextWaypoint = New FPWpt(CType(objDirectToObject, Airport))
                Case DirectToType.VOR
                    objNextWaypoint = New FPWpt(CType(objDirectToObject, VOR))
                Case DirectToType.NDB
                    objNextWaypoint = New FPWpt(CType(objDirectToObject, NDB))
                Case DirectToType.INT
                    objNextWaypoint = New FPWpt(CType(objDirectToObject, NavFix))
                Case Else
                    Exit Sub
            End Select
        End If
    End Sub
    Private Function LookupPosition() As GeoPoint
        If gAcft IsNot Nothing Then Return gAcft.Position
        Return New GeoPoint(GMapGetPosition(GMap1).Lat, GMapGetPosition(GMap1).Lng)
    End Function
    ''' <summary>
    ''' Opens the shared alpha pad, which is cleared first. The direct-to plan and readout are
    ''' rebuilt only when the entered identifier resolves to a target.
    ''' </summary>
    Private Sub txtIdentifier_MouseClick(sender As Object, e As MouseEventArgs) Handles txtIdentifier.MouseClick
        gDlgAlphaPad.Text = "Enter Direct To Identifier"
        gDlgAlphaPad.Clear()

        If gDlgAlphaPad.ShowDialog = Windows.Forms.DialogResult.OK Then
            Call InspectTooltipMarker(gDlgAlphaPad.Value)
            If Me.objDirectToObject IsNot Nothing Then
                Call LoadDirectToAirports()
                Call ShowCoordinates()
                If Me.DirectToType = DirectToType.FPLN Then
                    Me.cbIdentifiers.DataSource = Me.DirectFPL.Route
                    Me.cbIdentifiers.DisplayMember = "Identifier"
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Only the Enter key commits the typed identifier. It then follows the same resolve, rebuild
    ''' and rebind steps as the keypad entry.
    ''' </summary>
    Private Sub txtIdentifier_TextChanged(sender As Object, e As KeyEventArgs) Handles txtIdentifier.KeyDown

        If e.KeyCode = Keys.Enter Then
            Call InspectTooltipMarker(Me.txtIdentifier.Text)
            If Me.objDirectToObject IsNot Nothing Then
                Call LoadDirectToAirports()
                Call ShowCoordinates()
                If Me.DirectToType = DirectToType.FPLN Then
                    Me.cbIdentifiers.DataSource = Me.DirectFPL.Route
                    Me.cbIdentifiers.DisplayMember = "Identifier"
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Clears the typed identifier. When the plan has at least two route entries, the second one
    ''' (Item(1)) becomes the target before the overlays refresh.
    ''' </summary>
    Sub ClearDTO()
        Me.txtIdentifier.Text = ""
        Me.objDirectToObject = Nothing
        If DirectFPL IsNot Nothing Then
            If DirectFPL.Route.Count > 1 Then
                Me.objDirectToObject = DirectFPL.Route.Item(1)
            End If
        End If
        Me.RefreshOverlays()
    End Sub

    ''' <summary>
    ''' Clear returns the dialog to the flight-plan view, the same as clicking the FPLN label.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Me.SelectFPL(Nothing, New EventArgs())
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog without touching the global GPS plan.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Result = DialogResult.Cancel
        Me.DialogResult = Me.Result
    End Sub
End Class
