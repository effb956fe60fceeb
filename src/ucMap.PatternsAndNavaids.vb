Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class ucMap
    Inherits UserControl

    Private ZOOM_THRSHLD_NAV As Integer
    Private VOR_ICON As Bitmap
    Private NDB_ICON As Bitmap
    Private FIX_ICON_night As Bitmap
    Private FIX_ICON As Bitmap
    Private VOR_RADIAL_ICON As Bitmap
    Private gDistScaleOverlay As GMapOverlay
    Private gVFR_PatternOverlay As GMapOverlay
    Private gNDBsOverlay As GMapOverlay
    Private gNavFixesOverlay As GMapOverlay
    Private gInfoTextOverlay As GMapOverlay
    Private gNavsOverlay As GMapOverlay
    Private gMagRadials_Overlay As GMapOverlay
    Private gShowNavsOverlay As Boolean
    Private gShowNDBsOverlay As Boolean
    Private gShowMagRadialsOverlay As Boolean
    Private gShowFixesOverlay As Boolean
    Private infoFont As Font
    Private infoBrush As Object
    Private infoText As String
    Private infoTextMarker As GMapMarkerText
    Private gShowDayMap As Boolean


    Private Sub CenterOnPattern(ByVal vp As TrafficPattern)
        Dim pt As PatternGeoPoint
        ' DNW_BEGIN is read without a ContainsKey check, so the pattern must contain that point.
        pt = vp.PatternPoints("DNW_BEGIN")
        ' Position and zoom change under the same lock the overlay updates use on GMap1.
        SyncLock GMap1
            GMapSetPosition(GMap1, pt.GeoPt.GMapPoint)
            ' Centering always uses zoom level 9, whatever the current zoom.
            GMapSetZoom(GMap1, 9)
        End SyncLock
    End Sub


    Private Sub DisplayVFRPattern(ByVal apt As Airport)
        SyncLock GMap1
            DisplayPattern(apt.ActiveVFRPattern, Me.gVFR_PatternOverlay, GMarkerGoogleType.red_pushpin, Color.Red, Brushes.AntiqueWhite)
        End SyncLock

    End Sub

    Private Sub DisplayLane(ByVal VFR_LANE As TrafficPattern, ByVal Overlay As GMap.NET.WindowsForms.GMapOverlay, ByVal iconType As GMarkerGoogleType, ByVal pColor As Color, ByVal bgColor As Brush, ByVal pt1Name As String, ByVal pt2Name As String)
        Dim ptX_A As GMapMarkerX
        Dim pt As PatternGeoPoint
        Dim txtA As GMapMarkerText
        Dim routePts As GMap.NET.WindowsForms.GMapRoute = Nothing
        Dim txtB As GMapMarkerText
        Dim ptX_B As GMapMarkerX
        Dim laneIcon As Image

        ' A lane is drawn only when both end points exist; otherwise nothing is added and no error
        ' is raised.
        If VFR_LANE.PatternPoints.ContainsKey(pt1Name) Then
            If VFR_LANE.PatternPoints.ContainsKey(pt2Name) Then
                If gShowDayMap Then laneIcon = FIX_ICON Else laneIcon = FIX_ICON_night

                pt = VFR_LANE.PatternPoints(pt1Name)
                ' The marker takes the zoom level current at creation time.
                ptX_A = New GMapMarkerX(pt.GeoPt.GMapPoint, laneIcon, GMapGetZoom(GMap1))
                ptX_A.Tag = pt
                txtA = New GMapMarkerText(pt.GeoPt.GMapPoint, pt1Name, GMapGetFont(GMap1), bgColor)
                ' Each lane adds markers for both of its ends, so a point shared by two lanes is
                ' marked once per lane.
                GMapAddMarkerToOverlay(GMap1, Overlay, ptX_A)
                GMapAddMarkerToOverlay(GMap1, Overlay, txtA)

                pt = VFR_LANE.PatternPoints(pt2Name)
                ptX_B = New GMapMarkerX(pt.GeoPt.GMapPoint, laneIcon, GMapGetZoom(GMap1))
                ptX_B.Tag = pt
                txtB = New GMapMarkerText(pt.GeoPt.GMapPoint, pt2Name, GMapGetFont(GMap1), bgColor)
                GMapAddMarkerToOverlay(GMap1, Overlay, ptX_B)
                GMapAddMarkerToOverlay(GMap1, Overlay, txtB)

                'Draw line connecting two legs: e.g. start of Upwind to beginning of Downwind
                routePts = New GMapRoute(New PointLatLng() {ptX_A.Position, ptX_B.Position}, "")
                routePts.Stroke.Color = pColor
                GMapAddRouteToOverlay(GMap1, Overlay, routePts)
            End If
        End If

    End Sub

    Private Sub DisplayPattern(ByVal VFR_LANE As TrafficPattern, ByVal Overlay As GMap.NET.WindowsForms.GMapOverlay, ByVal iconType As GMarkerGoogleType, ByVal pColor As Color, ByVal bgColor As Brush)
        'displays the circuit for either the Pattern Overlay or the Traffic Overlay using the parameters provided
        Dim pptsList As List(Of PatternGeoPoint)

        ' A UPW_BEGIN point selects the named circuit legs; without it, the points are drawn as a
        ' connected sequence.
        If VFR_LANE.PatternPoints.ContainsKey("UPW_BEGIN") Then
            If VFR_LANE.PatternType = "RECT" Then
                ' RECT patterns get a closing leg from DNW_BEGIN_RECT back to UPW_BEGIN.
                DisplayLane(VFR_LANE, Overlay, iconType, pColor, bgColor, "DNW_BEGIN_RECT", "UPW_BEGIN")
            End If
            DisplayLane(VFR_LANE, Overlay, iconType, pColor, bgColor, "UPW_BEGIN", "CROSSWIND_BEGIN")
            DisplayLane(VFR_LANE, Overlay, iconType, pColor, bgColor, "CROSSWIND_BEGIN", "DNW_BEGIN")
            DisplayLane(VFR_LANE, Overlay, iconType, pColor, bgColor, "DNW_BEGIN", "BASE_BEGIN")
            ' When both exist, DNW_BEGIN and DNW_END are each joined to BASE_BEGIN.
            DisplayLane(VFR_LANE, Overlay, iconType, pColor, bgColor, "DNW_END", "BASE_BEGIN")
            DisplayLane(VFR_LANE, Overlay, iconType, pColor, bgColor, "BASE_BEGIN", "FINAL_BEGIN")
        Else
            'use a new straight line pattern
            ' there is no 'common' point in this pattern, i.e. no upw. dnw. common starting point
            ' so, loop through the pts and draw lines between them
            pptsList = VFR_LANE.PatternPoints.Values.ToList
            For Each pt In pptsList
                Dim m As New Markers.GMarkerGoogle(pt.GeoPt.GMapPoint, GMarkerGoogleType.lightblue_pushpin)
                m.ToolTipText = pt.Name
                m.Tag = pt
                GMapAddMarkerToOverlay(GMap1, Overlay, m)

                'draw a route between this point and the previous
                If pptsList.IndexOf(pt) > 0 Then
                    Dim p1 As Object
                    If pt.Name.Contains("DNW_BEGIN") Then
                        ' A point whose name contains DNW_BEGIN is joined to the point two places
                        ' back in the value order, skipping the one just before it; every other
                        ' point is joined to its immediate predecessor.
                        p1 = VFR_LANE.PatternPoints.Values(pptsList.IndexOf(pt) - 2)
                    Else
                        p1 = VFR_LANE.PatternPoints.Values(pptsList.IndexOf(pt) - 1)
                    End If

                    Dim routePts As New GMapRoute(New PointLatLng() {pt.GeoPt.GMapPoint, p1.GeoPt.GMapPoint}, "") With {.IsHitTestVisible = True}
                    routePts.Stroke.Color = pColor
                    GMapAddRouteToOverlay(GMap1, Overlay, routePts)
                End If


            Next

        End If

    End Sub

    ''' <summary>
    ''' 'shows or hides the VORs  that are within the displayed portion of the map. Limited by zoom level
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowHideVORs()
        Dim vors As List(Of VOR)
        Dim navVor As VOR
        Dim vOrMarker As GMapMarkerX
        Dim radMarker As GMapMarkerX

        Dim viewArea As RectLatLng = GMapViewArea(GMap1)   'gets current viewarea
        Dim rectSel As RectangleF
        ' The selection rectangle is anchored at the lower-left corner in degrees, with height
        ' growing northward. For example, Left -1.5, Bottom 51.2, width 2 and height 1 give X
        ' -1.5, Y 51.2, W 2, H 1.
        rectSel.Location = New PointF(viewArea.Left, viewArea.Bottom)
        rectSel.Size = New SizeF(viewArea.WidthLng, viewArea.HeightLat)

        ' Both overlays are emptied before the zoom and visibility check, so zooming out or
        ' switching VORs off leaves no VORs and no radials.
        GMapClearOverlay(GMap1, gMagRadials_Overlay)
        GMapClearOverlay(GMap1, gNavsOverlay)

        ' For whole-number zoom levels this equals zoom >= ZOOM_THRSHLD_NAV.
        If GMapGetZoom(GMap1) > ZOOM_THRSHLD_NAV - 1 AndAlso gShowNavsOverlay Then
            SyncLock GMap1
                vors = FlightData.GetVORsInRectangle(rectSel)
                For Each navVor In vors
                    vOrMarker = New GMapMarkerX(navVor.Position.GMapPoint, VOR_ICON, GMapGetZoom(GMap1))
                    vOrMarker.Tag = navVor
                    GMapAddMarkerToOverlay(GMap1, gNavsOverlay, vOrMarker)

                    If gShowMagRadialsOverlay Then   'display the radial if required and magnetic radial overlay showing
                        ' The radial icon is drawn rotated by the VOR's magnetic variation.
                        radMarker = New GMapMarkerX(navVor.Position.GMapPoint, VOR_RADIAL_ICON, GMapGetZoom(GMap1), CDbl(navVor.MagVar.Value))
                        ' Clicks pass through the radial to the VOR marker under it.
                        radMarker.IsHitTestVisible = False
                        radMarker.Tag = navVor
                        GMapAddMarkerToOverlay(GMap1, gMagRadials_Overlay, radMarker)
                    End If
                Next
            End SyncLock
        End If

    End Sub


    Private Sub ShowHideNDBs()
        'shows or hides the NDBs  that are within the displayed portion of the map. Limited by zoom level

        Dim ndbs As List(Of NDB)
        Dim beacon As NDB
        Dim ndbMarker As GMapMarkerX

        Dim viewArea As RectLatLng = GMapViewArea(GMap1)
        Dim rectSel As RectangleF
        rectSel.Location = New PointF(viewArea.Left, viewArea.Bottom)
        rectSel.Size = New SizeF(viewArea.WidthLng, viewArea.HeightLat)

        GMapClearOverlay(GMap1, gNDBsOverlay)

        If GMapGetZoom(GMap1) > ZOOM_THRSHLD_NAV - 1 AndAlso gShowNDBsOverlay Then
            SyncLock GMap1
                ndbs = FlightData.GetNDBsInRectangle(rectSel)
                For Each beacon In ndbs
                    ndbMarker = New GMapMarkerX(beacon.Position.GMapPoint, NDB_ICON, GMapGetZoom(GMap1))
                    ndbMarker.Tag = beacon
                    GMapAddMarkerToOverlay(GMap1, gNDBsOverlay, ndbMarker)
                Next
            End SyncLock
        End If
    End Sub


    Private Sub ShowHideFixes()
        'shows or hides the FIXes  that are within the displayed portion of the map. Limited by zoom level

        Dim fixes As List(Of NavFix)
        Dim the_fix As NavFix
        Dim fixMarker As GMapMarkerX
        Dim fixSymbol As Image  'the symbol used for this fix type
        Dim fixPos As GMap.NET.PointLatLng


        Dim viewArea As RectLatLng = GMapViewArea(GMap1)
        Dim rectSel As RectangleF
        rectSel.Location = New PointF(viewArea.Left, viewArea.Bottom)
        rectSel.Size = New SizeF(viewArea.WidthLng, viewArea.HeightLat)

        GMapClearOverlay(GMap1, gNavFixesOverlay)


        If gShowDayMap Then fixSymbol = FIX_ICON Else fixSymbol = FIX_ICON_night

        ' Fixes need a zoom strictly above ZOOM_THRSHLD_NAV, one level later than VORs and NDBs.
        If GMapGetZoom(GMap1) > ZOOM_THRSHLD_NAV And gShowFixesOverlay Then
            SyncLock GMap1
                fixes = FlightData.GetNavFixesInRectangle(New RectangleF(rectSel.Left, rectSel.Bottom, rectSel.Width, -rectSel.Height)) ' anchored at the top, height negative, as it reads the rectangle
                For Each the_fix In fixes
                    fixPos = New PointLatLng(the_fix.Position.Latitude.Value, the_fix.Position.Longitude.Value)
                    fixMarker = New GMapMarkerX(fixPos, fixSymbol, GMapGetZoom(GMap1))
                    fixMarker.Tag = the_fix
                    GMapAddMarkerToOverlay(GMap1, gNavFixesOverlay, fixMarker)
                Next
            End SyncLock
        End If

    End Sub


    Private Sub ShowHideDistScaleOverlay(ByVal viewArea As RectLatLng)
        'display a distance scale bar on the lower left of the map control
        Dim dist_NM As Integer = 0

        GMapClearOverlay(GMap1, gDistScaleOverlay)

        Dim start_NM As GeoPoint
        Dim end_NM As GeoPoint

        ' The bar length is picked from the view width in degrees of longitude. For example, a
        ' 3-degree-wide view gives a 25 NM bar. A width of 180 degrees or more gives -1, and no
        ' bar is drawn.
        If viewArea.WidthLng < (1 / 4) Then
            dist_NM = 1
        ElseIf viewArea.WidthLng < 1 Then
            dist_NM = 5
        ElseIf viewArea.WidthLng < 2 Then
            dist_NM = 10
        ElseIf viewArea.WidthLng < 5 Then
            dist_NM = 25
        ElseIf viewArea.WidthLng < 20 Then
            dist_NM = 100
        ElseIf viewArea.WidthLng < 70 Then
            dist_NM = 250
        ElseIf viewArea.WidthLng < 120 Then
            dist_NM = 500
        ElseIf viewArea.WidthLng < 180 Then
            dist_NM = 1000
        Else
            dist_NM = -1
        End If

        If dist_NM > -1 Then

            ' The bar starts 5% in from the left and bottom edges. For example, Bottom 50 with a
            ' height of 2 gives latitude 50.1.
            start_NM = New GeoPoint(viewArea.Bottom + 0.05 * viewArea.HeightLat, viewArea.Left + 0.05 * viewArea.WidthLng)
            ' A bearing of 90 runs due east, so the bar is horizontal on screen.
            end_NM = Geo.GetLatLonOfRadialDistanceNM(start_NM, 90, dist_NM)  'as the screen is showing an area of X deg lat by y deg long, get the lat/long of the point x nm from start pt

            Dim rte As New GMapRoute(New PointLatLng() {start_NM.GMapPoint, end_NM.GMapPoint}, "")

            'set the color of the bar based on the mode of the map
            Dim textBrush As Brush = Brushes.Blue
            If MapMode = GMapMode.Satellite Then
                rte.Stroke.Color = Color.AliceBlue
                textBrush = Brushes.AliceBlue
            ElseIf MapMode = GMapMode.IFR_Hi Or MapMode = GMapMode.IFR_Lo Then
                rte.Stroke.Color = Color.Magenta
                textBrush = Brushes.Magenta
            Else
                rte.Stroke.Color = Color.Blue
            End If
            rte.Stroke.Width = 4

            GMapAddRouteToOverlay(GMap1, gDistScaleOverlay, rte)

            Dim txtA As GMapMarkerText
            ' The label sits 2% of the view height above the bar's start point.
            Dim txtPt As GeoPoint = New GeoPoint(start_NM.Latitude + 0.02 * viewArea.HeightLat, start_NM.Longitude)
            txtA = New GMapMarkerText(txtPt.GMapPoint, "" & dist_NM & " NM", SystemFonts.DefaultFont, textBrush)
            GMapAddMarkerToOverlay(GMap1, gDistScaleOverlay, txtA)

        End If


    End Sub

    Private Sub UpdateGMapOverlays()
        'Routine to configure the overlay maps on the GMap control. Executed after operations such as Panning and Zooming

        Try
            Dim viewArea As RectLatLng = GMapViewArea(GMap1)
            Dim rectSel As RectangleF
            rectSel.Location = New PointF(viewArea.Left, viewArea.Bottom)
            rectSel.Size = New SizeF(viewArea.WidthLng, viewArea.HeightLat)

            'dist scale ovwerlay is the only one that is not cleared here: it is cleared within the _map overlay_ function ShowHideDistScaleOverlay
            ShowHideDistScaleOverlay(viewArea)
            ' The button's back color is its on/off state: Blue marks runways as on, and
            ' DarkGoldenrod marks VORs and NDBs as on.
            If btnRwys.BackColor = Color.Blue Then
                Dim apt As Airport = TryCast(gInfoObject, Airport)
                If apt IsNot Nothing Then
                    DisplayAirportMap(apt)
                End If
            End If
            If btnVORs.BackColor = Color.DarkGoldenrod Then
                ShowHideVORs()  'only shows if within viewable area
            End If
            If btnNDBs.BackColor = Color.DarkGoldenrod Then
                ShowHideNDBs()  'only shows if within viewable area
            End If
            ' Fixes are rebuilt here when fixes are switched on or the fix overlay still holds
            ' markers to clear.
            If gShowFixesOverlay OrElse gNavFixesOverlay.Markers.Count > 0 Then
                GMapClearOverlay(GMap1, gNavFixesOverlay)
                Dim fixSymbol As Image  'the symbol used for this fix type
                If gShowDayMap Then fixSymbol = FIX_ICON Else fixSymbol = FIX_ICON_night
                If GMapGetZoom(GMap1) > ZOOM_THRSHLD_NAV And gShowFixesOverlay Then
                    Dim fixes As List(Of NavFix)
                    SyncLock GMap1
                        fixes = FlightData.GetNavFixesInRectangle(New RectangleF(rectSel.Left, rectSel.Bottom, rectSel.Width, -rectSel.Height)) ' anchored at the top, height negative, as it reads the rectangle
                        For Each the_fix In fixes
                            Dim fixPos = New PointLatLng(the_fix.Position.Latitude.Value, the_fix.Position.Longitude.Value)
                            Dim fixMarker = New GMapMarkerX(fixPos, fixSymbol, GMapGetZoom(GMap1))
                            fixMarker.Tag = the_fix
                            GMapAddMarkerToOverlay(GMap1, gNavFixesOverlay, fixMarker)
                        Next
                    End SyncLock
                End If
            End If
        Catch ex As Exception
            ' Any exception ends this pass and is only traced, so overlays after the failing step
            ' keep their old contents.
            System.Diagnostics.Trace.WriteLine("Updating map data")
            System.Diagnostics.Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    Private Sub ResetBtns()
        'removes the back color of buttons marking them as active
        btnCenterAcft.BackColor = Color.Black
        btnTaxi.BackColor = Color.Black
        btnShowAppr.BackColor = Color.Black
        btnCenterApt.BackColor = Color.Black
    End Sub


    Private Sub DisplayTaxiRouteAck(ByVal acrteDesc As TaxiRoute)
        'After an ATC Message is received accepting the taxi clearance, display the route for the appropriate hold point
        If btnTaxi.BackColor = Color.Blue Then SingleActiveTaxiRoute(acrteDesc)
    End Sub

    Private Sub ShowInfoText()
        'places the information text near the upper right corner of the map
        infoTextMarker = New GMapMarkerText(GMapFromLocalXYToPtLatLng(GMap1, GMapGetWidth(GMap1) - 150, 100), infoText, infoFont, infoBrush)
        ' The text does not intercept clicks meant for markers beneath it.
        infoTextMarker.IsHitTestVisible = False
        GMapAddMarkerToOverlay(GMap1, gInfoTextOverlay, infoTextMarker)
    End Sub

    Private Sub SingleActiveTaxiRoute(ByVal route As TaxiRoute)
        ' The paths are drawn together with the aircraft's upcoming hold points.
        DisplayTaxiRoute(route.Paths, gAcft.ComingHoldPoints)
    End Sub


End Class
