Imports System.ComponentModel
Imports GMap.NET

Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms

Imports P2A2021.modGMapGlobal

Partial Public Class ucMap
    Inherits UserControl

    Private AirborneIcon As Bitmap
    Private gOverlayAiAcft As GMapOverlay
    Private gOverlayAiGndAcft As GMapOverlay

#Region "Map Event Handlers"

    ''' <summary>
    ''' The button text holds the toggle state: "Hide" means the headers are showing now. The click
    ''' flips this control's header and both formNavDB panels together, so all three stay in step.
    ''' </summary>
    Private Sub btnHideShowHeader_Click(sender As Object, e As EventArgs) Handles btnHideShowHeader.Click
        If btnHideShowHeader.Text = "Hide" Then
            btnHideShowHeader.Text = "Show"
            btnHideShowHeader.Image = My.Resources.delete
            Me.panelTopHeader.Visible = False

            formNavDB.panelBtm.Visible = False
            formNavDB.PanelTop.Visible = False
        Else
            btnHideShowHeader.Text = "Hide"
            btnHideShowHeader.Image = My.Resources.add
            Me.panelTopHeader.Visible = True

            formNavDB.panelBtm.Visible = True
            formNavDB.PanelTop.Visible = True
        End If
    End Sub

    Private Sub btnShowAirspace_Click(sender As Object, e As EventArgs) Handles btnShowAirspace.Click
        ShowCurrentARTCCAirspaceBoundary()
    End Sub

#End Region

#Region "AI Acft Updates"

    ' Note: Adding an AI Acft marker to a GMapOverlay base in a Task (not on UI thread) will not show...
    ' Note: ... therefore add the marker on the main UI thread!

    Private Sub RemoveAIGroundMarkers()
        ' ToList builds the list once up front, so markers can be taken off the overlay in the
        ' loop below. Markers are matched by Callsign, not by object, and each ground marker's Tag
        ' must be a simAIAcft or the cast throws.
        Dim _RemoveList As List(Of GMapMarker) = gOverlayAiGndAcft.Markers.Where(
            Function(a) gRemovedGroundTraffic.Any(
            Function(b) b.Callsign = CType(a.Tag, simAIAcft).Callsign)).ToList

        UIAction(GMap1, Sub() GMap1.Refresh())
        For Each _item As GMapMarker In _RemoveList
            GMapRemoveMarkerFromOverlay(GMap1, gOverlayAiGndAcft, _item)
            ' Handlers come off before Tag is cleared, because the Tag is the only way to reach
            ' the aircraft here. Left in place, they would keep calling into this control for a
            ' marker that is no longer on the map.
            RemoveHandler CType(_item.Tag, simAIAcft).AITrafficPositionChanged, AddressOf UpdateAITrafficMarkerPosition
            RemoveHandler CType(_item.Tag, simAIAcft).AITrafficAirborneChanged, AddressOf UpdateMarkerWithBestBmp
            _item.Tag = Nothing
        Next
        ' An empty removal list removes nothing, but the map is still refreshed and updated.
        _RemoveList = Nothing

        UIAction(GMap1, Sub() GMap1.Refresh())
        ' Update the Map
        GMapUpdate(GMap1)

        ' Must clear the flag now that we have processed it all
        gRemovedGroundTraffic.Clear()

    End Sub

    Private Sub AddAIAirborneMarkers()
        UIAction(GMap1, Sub() GMap1.Refresh())
        ' Each new aircraft gets its own marker. The aircraft holds the marker and the marker's
        ' Tag holds the aircraft, so later updates and the removal code can reach one from the
        ' other. A callsign listed twice would get two markers and two subscriptions.
        For Each _AiAcft As simAIAcft In gNewAirborneTraffic
            ' Create a new marker for the AI Acft and add it to the overlay
            Dim _Marker As New GMapMarkerX(_AiAcft.Position.GMapPoint, AirborneIcon, 14, _AiAcft.HeadingTrue)
            _AiAcft.Marker = _Marker
            ' Tag is set before the marker goes on the overlay, because the removal code casts Tag
            ' to simAIAcft.
            _Marker.Tag = _AiAcft
            GMapAddMarkerToOverlay(GMap1, gOverlayAiAcft, _Marker)

            ' Subscribe to all events that would require a marker update
            AddHandler _AiAcft.AITrafficPositionChanged, AddressOf UpdateAITrafficMarkerPosition
            AddHandler _AiAcft.AITrafficAirborneChanged, AddressOf UpdateMarkerWithBestBmp

        Next
        UIAction(GMap1, Sub() GMap1.Refresh())

        ' Update the Map
        GMapUpdate(GMap1)

        ' Must clear the flag now that we have processed it all
        gNewAirborneTraffic.Clear()
    End Sub

    Private Sub RemoveAIAirborneMarkers()
        Dim _RemoveList As List(Of GMapMarker)

        ' Skips the refreshes and the map update when there is nothing to remove.
        If gRemovedAirborneTraffic.Count <> 0 Then
            _RemoveList = gOverlayAiAcft.Markers.Where(
                Function(a) gRemovedAirborneTraffic.Any(
                Function(b) b.Callsign = CType(a.Tag, simAIAcft).Callsign)).ToList

            UIAction(GMap1, Sub() GMap1.Refresh())
            For Each _item As GMapMarker In _RemoveList
                GMapRemoveMarkerFromOverlay(GMap1, gOverlayAiAcft, _item)
                RemoveHandler CType(_item.Tag, simAIAcft).AITrafficPositionChanged, AddressOf UpdateAITrafficMarkerPosition
                RemoveHandler CType(_item.Tag, simAIAcft).AITrafficAirborneChanged, AddressOf UpdateMarkerWithBestBmp
                _item.Tag = Nothing
            Next
            _RemoveList = Nothing

            UIAction(GMap1, Sub() GMap1.Refresh())
            ' Update the Map
            GMapUpdate(GMap1)

            ' Must clear the flag now that we have processed it all
            gRemovedAirborneTraffic.Clear()
        End If
    End Sub

#End Region

#Region "Form Load Methods"


    ''' <summary>
    ''' Runs on a background worker thread, which is why marker and control changes go through
    ''' UIAction. Overlays are cleared before they are defined again, so a reload starts from empty
    ''' overlays.
    ''' </summary>
    Private Sub bgWkrLoadForm_DoWork(ByVal sender As System.Object,
                                     ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWkrLoadForm.DoWork
        ClearAllMapOverlays()

        DefineAllMapOverlays()

        ' Initialize All Event Handlers that have same Asynchronous lifetime as th form
        AddHandler gInfoObjectChanged, AddressOf RaiseInfoObjectChanged

        ' FP Events
        AddHandler gGPSTODPositionChanged, AddressOf GPSTODPositionChanged
        AddHandler gGPSFlightPlanChanged, AddressOf GPSFlightPlanChanged
        AddHandler gATCFlightPlanChanged, AddressOf ATCFlightPlanChanged

        ' Initialize things if the Form was loaded with a Flight Plan already present
        If gGPSFlightPlan IsNot Nothing Then
            ' Covers a flight plan that is already loaded with no aircraft yet. When an aircraft
            ' is present, the call comes from the block below instead.
            If gAcft Is Nothing Then
                ' This will init the Map Title Info
                gOnGPSFlightPlanChanged(gGPSFlightPlan) ' This should be called after Sim Load but may not be if a FP is already in place
            End If
        End If

        ' The flight plan may be Nothing here, and it is passed on as Nothing. With an aircraft
        ' but no sim, neither call is made.
        If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
            ' Runway Events
            InitRunwaysInUseEvents()

            ' AI Acft
            InitNewAirborneTrafficEvent()

            gOnGPSFlightPlanChanged(gGPSFlightPlan) ' This should be called after Sim Load but may not be if a FP is already in place
        End If
    End Sub

    Private Sub bgWkrLoadForm_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bgWkrLoadForm.RunWorkerCompleted

    End Sub

#End Region

#Region "Map Mode Buttons"

    Private Sub ClearAllModeButtons()
        ' Black is the unselected colour and DarkGreen marks the active mode.
        Me.btnChtMap.BackColor = Color.Black
        Me.btnSatMap.BackColor = Color.Black
        Me.btnStrMap.BackColor = Color.Black
        Me.btnTerMap.BackColor = Color.Black
        btnRlfMap.BackColor = Color.Black
        Me.btnHiIFRMap.BackColor = Color.Black
        btnLOIFRMap.BackColor = Color.Black

    End Sub

    Private Sub btnChtMap_Click(sender As Object, e As EventArgs) Handles btnChtMap.Click
        Me.MapMode = GMapMode.Chart

        ClearAllModeButtons()

        ' Highlight this button
        btnChtMap.BackColor = Color.DarkGreen
        myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")
    End Sub

    Private Sub btnSatMap_Click(sender As Object, e As EventArgs) Handles btnSatMap.Click
        ' A second click on the active satellite mode switches between the Bing and Google
        ' providers instead of changing mode.
        If Me.MapMode <> GMapMode.Satellite Then
            Me.MapMode = GMapMode.Satellite

            ClearAllModeButtons()

            ' Highlight this button
            btnSatMap.BackColor = Color.DarkGreen

            ' The tooltip names whichever satellite provider is current.
            If gSatelliteMapSource.Equals(BingSatelliteMapProvider.Instance) Then
                myToolTips.SetToolTip(btnSatMap, "Bing Satellite Map")
            Else
                myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")
            End If
        Else
            ' Toggle the map source between Bing and Google
            If gSatelliteMapSource.Equals(BingSatelliteMapProvider.Instance) Then
                gSatelliteMapSource = GoogleSatelliteMapProvider.Instance
                gAppDataMgr.SetValue("ucMap", "SatMapSource", True)
                myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")

            Else
                gSatelliteMapSource = BingSatelliteMapProvider.Instance
                gAppDataMgr.SetValue("ucMap", "SatMapSource", True)
                myToolTips.SetToolTip(btnSatMap, "Bing Satellite Map")
            End If
            ' Now refresh the map
            GMapSetMapProvider(GMap1, gSatelliteMapSource)
            GMapRefresh(GMap1)
        End If
    End Sub

    Private Sub btnTerMap_Click(sender As Object, e As EventArgs) Handles btnTerMap.Click
        Me.MapMode = GMapMode.Ter

        ClearAllModeButtons()

        ' Highlight this button
        btnTerMap.BackColor = Color.DarkGreen
        myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")
    End Sub

    Private Sub btnStrMap_Click(sender As Object, e As EventArgs) Handles btnStrMap.Click
        Me.MapMode = GMapMode.Street

        ClearAllModeButtons()

        ' Highlight this button
        btnStrMap.BackColor = Color.DarkGreen
        myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")
    End Sub

    Private Sub btnRlfMap_Click(sender As Object, e As EventArgs) Handles btnRlfMap.Click
        Me.MapMode = GMapMode.Relief

        ClearAllModeButtons()

        ' Highlight this button
        btnRlfMap.BackColor = Color.DarkGreen
        myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")
    End Sub

    Private Sub btnHiIFRMap_Click(sender As Object, e As EventArgs) Handles btnHiIFRMap.Click
        Me.MapMode = GMapMode.IFR_Hi

        ClearAllModeButtons()

        ' Highlight this button
        btnHiIFRMap.BackColor = Color.DarkGreen
        myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")
    End Sub

    Private Sub btnLOIFRMap_Click(sender As Object, e As EventArgs) Handles btnLOIFRMap.Click
        Me.MapMode = GMapMode.IFR_Lo

        ClearAllModeButtons()

        ' Highlight this button
        btnLOIFRMap.BackColor = Color.DarkGreen
        myToolTips.SetToolTip(btnSatMap, "Google Satellite Map")
    End Sub

#End Region

#Region "Map UI Controls"

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
        ' BackColor is the toggle state: Black means released, Blue means the info box is showing.
        If Me.btnInfo.BackColor = Color.Black Then
            ' Display
            DisplayInfo()
            ' The panel now shows info rather than weather, so the Wx button goes back to
            ' released.
            btnWx.BackColor = Color.Black
        Else
            ' Clear
            ClearInfo()
        End If
    End Sub

    ' Info Button Action
    Private Sub DisplayInfo()

        ' An existing gInfoObject is reused as it is. A new one is picked only when none is set
        ' and an aircraft exists. On the ground the nearest land airport wins. Otherwise the
        ' flight plan gives the departure airport on the ground and the destination when airborne.
        ' Airborne with no flight plan, nothing is picked.
        If gInfoObject Is Nothing AndAlso gAcft IsNot Nothing Then
            If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                If gAcft.OnGround Then
                    ' Sim is On Ground so use Nearest Land Airport
                    gInfoObject = gAcft.NearestLandAirport
                    GoTo end_of_sub
                End If
            End If

            If gGPSFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing Then
                If gAcft.OnGround Then
                    'FP is loaded, Acft is on ground, display at departure airport
                    gInfoObject = gGPSFlightPlan.DepartureAirport
                Else
                    'FP is loaded and Acft is not on ground, display the destination Airport
                    gInfoObject = gGPSFlightPlan.DestinationAirport
                End If
            End If
        End If
end_of_sub:

        ' If no object was found, the button stays released and the box stays hidden.
        If gInfoObject IsNot Nothing Then
            ' Set the visibility of the info box
            btnInfo.BackColor = Color.Blue                      ' Set button to pushed state
            UcMapInfo1.InfoObject = gInfoObject
            UcMapInfo1.UpdateInfoObject(True)           ' True to force generation of all info fields
            UIAction(UcMapInfo1, Sub() UcMapInfo1.Show())
        End If

    End Sub

    ' Info Button Action
    Private Sub ClearInfo()
        btnInfo.BackColor = Color.Black                      ' Set button to released state
        btnWx.BackColor = Color.Black
        UcMapInfo1.InfoObject = Nothing
        UIAction(UcMapInfo1, Sub() UcMapInfo1.Hide())

    End Sub

    ' Weather Button Action on Map UC
    Private Sub DisplayWeather()
        Dim a As Airport = Nothing

        ' Same choice of object as DisplayInfo, and it also writes the shared gInfoObject, so a
        ' later Info click shows this same object.
        If gInfoObject Is Nothing Then
            If gAcft IsNot Nothing Then
                If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
                    If gAcft.OnGround Then
                        ' Sim is On Ground so use Nearest Land Airport
                        gInfoObject = gAcft.NearestLandAirport
                        GoTo end_of_sub
                    End If
                End If

                If gGPSFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing Then
                    If gAcft.OnGround Then
                        'FP is loaded, Acft is on ground, display at departure airport
                        gInfoObject = gGPSFlightPlan.DepartureAirport
                    Else
                        'FP is loaded and Acft is not on ground, display the destination Airport
                        gInfoObject = gGPSFlightPlan.DestinationAirport
                    End If
                End If
            End If
        End If

end_of_sub:

        If gInfoObject IsNot Nothing Then
            ' Weather needs an Airport. A waypoint is turned into its airport, or for a runway its
            ' parent airport, and looked up by WaypointID when no airport object is attached.
            ' Other waypoint types leave a as Nothing.
            If TypeOf gInfoObject Is Airport Then
                a = CType(gInfoObject, Airport)
            ElseIf TypeOf gInfoObject Is FPWpt Then
                If gInfoObject.WaypointTypeID = FPWaypointType.Airport Then
                    If gInfoObject.GetAirport IsNot Nothing Then
                        a = CType(gInfoObject.GetAirport, Airport)
                    Else
                        a = FlightData.GetAirport(CStr(gInfoObject.WaypointID), False, True)
                    End If
                ElseIf gInfoObject.WaypointTypeID = FPWaypointType.Runway Then
                    If gInfoObject.GetAirport IsNot Nothing AndAlso TypeOf gInfoObject.GetAirport Is Runway Then
                        If gInfoObject.GetAirport.GetRunway IsNot Nothing Then
                            a = CType(gInfoObject.GetAirport.Airport, Airport)
                        Else
                            a = FlightData.GetAirport(CStr(gInfoObject.WaypointID), False, True)
                        End If
                    Else
                        a = FlightData.GetAirport(CStr(gInfoObject.WaypointID), False, True)
                    End If
                End If
            End If

            ' When no airport is found, nothing is shown and the Wx button stays released.
            If a IsNot Nothing Then
                UcMapInfo1.DisplayWeather(a)
                UcMapInfo1.Show()
                btnWx.BackColor = Color.Blue
            End If
        End If

    End Sub

#End Region

End Class
