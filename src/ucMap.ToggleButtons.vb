Imports GMap.NET
Imports GMap.NET.WindowsForms

''' <summary>
''' The map's toggle buttons: VORs, NDBs, intersections, airports, AI traffic (airborne and on the
''' ground) and the map-type button. A toggle's back colour is its state, as UpdateGMapOverlays
''' reads it: DarkGoldenrod is on, Black is off.
''' </summary>
Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl

    ''' <summary>Switches a toggle button and returns its new state.</summary>
    Private Shared Function ToggleButton(btn As Control) As Boolean
        Dim turnOn As Boolean = btn.BackColor <> Color.DarkGoldenrod
        btn.BackColor = If(turnOn, Color.DarkGoldenrod, Color.Black)
        Return turnOn
    End Function

    Private Sub btnVORs_Click(sender As Object, e As EventArgs) Handles btnVORs.Click
        gShowNavsOverlay = ToggleButton(btnVORs)
        ShowHideVORs()
    End Sub

    Private Sub btnNDBs_Click(sender As Object, e As EventArgs) Handles btnNDBs.Click
        gShowNDBsOverlay = ToggleButton(btnNDBs)
        ShowHideNDBs()
    End Sub

    Private Sub btnIntersection_Click(sender As Object, e As EventArgs) Handles btnIntersection.Click
        gShowFixesOverlay = ToggleButton(btnIntersection)
        ShowHideFixes()
    End Sub

    ''' <summary>
    ''' Airports: labels of the airports in the map view (a click on one acts as on any airport
    ''' marker).
    ''' </summary>
    Private Sub btnApts_Click(sender As Object, e As EventArgs) Handles btnApts.Click
        GMapClearOverlay(GMap1, AirportOverlay)
        If ToggleButton(btnApts) Then
            Dim viewArea As RectLatLng = GMapViewArea(GMap1)
            Dim center As New GeoPoint(viewArea.Lat - viewArea.HeightLat / 2, viewArea.Lng + viewArea.WidthLng / 2)
            ' Half the view's height, in nautical miles (60 to a degree of latitude).
            Dim rangeNM As Integer = CInt(Math.Max(10, viewArea.HeightLat * 30))
            For Each apt As Airport In FlightData.GetAirportsWithinRange(center, rangeNM, False)
                Dim lbl As New GMapTextRectangle(apt.Position.GMapPoint, apt.ICAO_Code, GMapGetFont(GMap1), Brushes.White) With {.Tag = apt}
                GMapAddMarkerToOverlay(GMap1, AirportOverlay, lbl)
            Next
        End If
        GMapRefresh(GMap1)
    End Sub

    Private Sub btnShowAirborneTraffic_Click(sender As Object, e As EventArgs) Handles btnShowAirborneTraffic.Click
        GMapSetOverlayVisible(GMap1, gOverlayAiAcft, ToggleButton(btnShowAirborneTraffic))
    End Sub

    Private Sub btnShowGndTraffic_Click(sender As Object, e As EventArgs) Handles btnShowGndTraffic.Click
        Dim turnOn As Boolean = ToggleButton(btnShowGndTraffic)
        GMapSetOverlayVisible(GMap1, gOverlayAiGndAcft, turnOn)
        If AISurfaceTrafficOverlay IsNot Nothing Then GMapSetOverlayVisible(GMap1, AISurfaceTrafficOverlay, turnOn)
    End Sub

    ''' <summary>Map: the next map type, as its own button would choose it.</summary>
    Private Sub btnMapMode_Click(sender As Object, e As EventArgs) Handles btnMapMode.Click
        Select Case CType((CInt(MapMode) + 1) Mod 7, GMapMode)
            Case GMapMode.Chart : btnChtMap_Click(btnChtMap, e)
            Case GMapMode.Satellite : btnSatMap_Click(btnSatMap, e)
            Case GMapMode.Ter : btnTerMap_Click(btnTerMap, e)
            Case GMapMode.Street : btnStrMap_Click(btnStrMap, e)
            Case GMapMode.Relief : btnRlfMap_Click(btnRlfMap, e)
            Case GMapMode.IFR_Hi : btnHiIFRMap_Click(btnHiIFRMap, e)
            Case GMapMode.IFR_Lo : btnLOIFRMap_Click(btnLOIFRMap, e)
        End Select
        btnMapMode.BotText = MapMode.ToString
    End Sub

End Class
