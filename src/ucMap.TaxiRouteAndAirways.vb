' This partial control draws taxi routes, hold points, gate and runway labels and jet and victor
' airway overlays on GMap1, and moves the aircraft marker with gAcft. FindAndDisplayRoute gets a
' route from the airport and passes it to DisplayTaxiRoute, which clears and refills the taxi
' overlay and then rebuilds the map. The two airway methods share depMapZoom and
' ZoomLevelTresholdA, and each keeps its own cached area, to decide whether a pan or zoom needs a
' new airway query.
Imports GMap.NET
Imports GMap.NET.WindowsForms

Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl

    Private ZoomLevelTresholdA As Integer
    Private GMapAirwaysJet As GMap.NET.WindowsForms.GMapOverlay
    Private GMapAirwaysVictor As GMap.NET.WindowsForms.GMapOverlay
    Private GMapRunways As GMap.NET.WindowsForms.GMapOverlay
    Private GMapTaxiRoutes As GMap.NET.WindowsForms.GMapOverlay

    Private AcftMarker As GMapMarkerX

    Private DonotFollowAcft As Boolean

    Private airwaysJetMapArea As RectLatLng
    ''' <summary>
    ''' Declared as Object, so the zoom comparisons below are late-bound; before the first store it
    ''' is Nothing, which compares as zero.
    ''' </summary>
    Private depMapZoom As Object
    Private airwaysVictorMapArea As RectLatLng

    Public Sub DisplayTaxiRoute(Route As List(Of TaxiPath),
                                Optional HoldPoints As List(Of TaxiHoldPoint) = Nothing)

        ' The overlay is cleared before the input checks, so passing Nothing or an empty list
        ' erases the previous route.
        GMapClearOverlay(GMap1, GMapTaxiRoutes)

        If Route Is Nothing Then Exit Sub
        If Route.Count = 0 Then Exit Sub

        ' Pens.Blue is a shared system pen, so a clone is widened instead.
        Dim TaxiWayPen As Pen = Pens.Blue.Clone
        TaxiWayPen.Width = 3

        For Each tp As TaxiPath In Route
            ' Only the first two points of each path form its segment; paths with fewer points are
            ' skipped and any further points are ignored.
            If tp.TaxiPoints.Count > 1 Then
                Dim p1 As PointLatLng? = tp.TaxiPoints(0).PositionLatLon
                Dim p2 As PointLatLng? = tp.TaxiPoints(1).PositionLatLon
                If p1.HasValue AndAlso p2.HasValue Then
                    Dim seg As New GMapRoute({p1.Value, p2.Value}, "")
                    ' The tag links each drawn segment back to its TaxiPath.
                    seg.Tag = tp
                    seg.Stroke = TaxiWayPen
                    GMapAddRouteToOverlay(GMap1, GMapTaxiRoutes, seg)
                End If
            End If
        Next
        If HoldPoints IsNot Nothing Then

            For Each hp As TaxiHoldPoint In HoldPoints
                If hp.Position IsNot Nothing Then
                    If Not hp.Position.IsEmpty Then
                        Dim m As New GMapMarkerX(hp.Position.GMapPoint, My.Resources.UpArrow16Trans, GMapGetZoom(GMap1))
                        GMapAddMarkerToOverlay(GMap1, GMapTaxiRoutes, m)
                    End If
                End If
            Next
        End If

        ' The gate label comes from gAcft.TaxiRoute, not from the Route argument, and
        ' gSelectedGate is set as a side effect.
        If {AircraftLocationType.Gate, AircraftLocationType.GateWaitList, AircraftLocationType.GSE}.Contains(gAcft.TaxiRoute.ToLocationType) Then
            gSelectedGate = gAcft.TaxiRoute.ToLocationObj
            Dim fnt = New Font("Arial", 18, FontStyle.Bold)
            Dim mar As GMapMarkerText
            mar = New GMapMarkerText(gSelectedGate.Position.GMapPoint, gSelectedGate.GateName, fnt, Brushes.Black)
            mar.DrawTextRectangle = True
            GMapAddMarkerToOverlay(GMap1, GMapTaxiRoutes, mar)
        End If
        ReBuildMap()

    End Sub

    Private Sub PlotAirportRunways(Airport As Airport)

        If Airport Is Nothing Then Exit Sub
        If Airport.Runways.Count = 0 Then Exit Sub

        Dim fnt = New Font("Arial", 12, FontStyle.Bold)
        Dim brsh = Brushes.Gold
        Dim bcolor = Color.DarkBlue


        For Each rwy In Airport.Runways
            Dim ts = rwy.Name
            If rwy.ILS IsNot Nothing Then ts &= "-" & rwy.ILS.Frequency
            ' Label text is the runway name, plus "-" and the ILS frequency when the runway has an
            ' ILS.
            Dim mar = New GMapMarkerText(rwy.PositionLatLon, ts, fnt, brsh, True, bcolor)
            GMapAddMarkerToOverlay(GMap1, GMapRunways, mar)
        Next


        ReBuildMap()

    End Sub

    ''' <summary>
    '''     This method finds and displays the requested taxi route
    ''' </summary>
    ''' <param name="Apt">The Airport</param>
    ''' <param name="TaxiToPos">Destination position</param>
    Public Function FindAndDisplayRoute(Apt As Airport, TaxiToPos As GeoPoint,
                                       allowRunwayUsage As Boolean) As Boolean

        ' The first search honours allowRunwayUsage; FindRoute takes the destination first and the
        ' aircraft position second.
        Dim rt As List(Of TaxiPath) = Apt.FindRoute(TaxiToPos, gAcft.Position, allowRunwayUsage)
        If rt Is Nothing Then
            ' When runways were barred and no route was found, the search is retried with runways
            ' allowed, so False means no route exists even over runways.
            If Not allowRunwayUsage Then
                rt = Apt.FindRoute(TaxiToPos, gAcft.Position, True)
            End If
        End If
        If rt IsNot Nothing Then
            DisplayTaxiRoute(rt)
            Return True
        End If

        Return False

    End Function

    Private Sub MapCenter()

        If GMap1 Is Nothing Then Exit Sub
        If gAcft Is Nothing Then Exit Sub
        If gAcft.Position Is Nothing Then Exit Sub

        GMapSetPosition(GMap1, gAcft.Position.GMapPoint)

        ' The map is recentred in every case, but it is only rebuilt while following is not
        ' disabled.
        If Not DonotFollowAcft Then
            ReBuildMap()
        End If
    End Sub

    Private Sub UpdateAcftPosition(sender As Object, e As EventArgs)
        ' Static, so the countdown persists across calls.
        Static updateinfo As Integer

        AcftMarker.Position = New PointLatLng(gAcft.Lat, gAcft.lng)
        AcftMarker.Bearing = gAcft.TrueHeading

        ' Button colours serve as the toggle states for centring and for the info panel.
        If btnCenterAcft.BackColor = Color.DarkGoldenrod Then
            GMapSetPosition(GMap1, gAcft.Position.GMapPoint)
        End If

        If btnInfo.BackColor = Color.Blue Then
            ' The count runs 10 down to 1 between refreshes, so while info is on the distance and
            ' bearing refresh on every eleventh call.
            If updateinfo = 0 Then
                updateinfo = 10
                UcMapInfo1.UpdateDistanceAndBearing(gInfoObject)
            Else
                updateinfo -= 1
            End If
        End If

    End Sub

    Private Sub DisplayJetWays()
        'The maparea is larger than the airport area
        Dim mapArea = GMapViewArea(GMap1)

        'First check if zoom level is about to change
        Dim zoomincrease As Boolean = False
        ' Above the threshold, redrawing is skipped when the view lies inside the cached area and
        ' the previous zoom was also above the threshold, because those airways are already drawn.
        If GMapGetZoom(GMap1) > ZoomLevelTresholdA Then
            'Zooming in - check if zoomin was from lower layer
            'countersweep - because those objects do exist
            zoomincrease = True
            If airwaysJetMapArea.Contains(mapArea) Then
                If depMapZoom > ZoomLevelTresholdA Then Exit Sub
            End If
            depMapZoom = GMapGetZoom(GMap1)
        ElseIf GMapGetZoom(GMap1) >= ZoomLevelTresholdA Then
            'zooming out - check if zoomout was from lower layer
            'countersweep - because objects maynot have beendrawn yet.
            zoomincrease = False
            If airwaysJetMapArea.Contains(mapArea) AndAlso depMapZoom < 9 Then
                If depMapZoom > 6 Then Exit Sub
            End If
            depMapZoom = GMapGetZoom(GMap1)
        ElseIf GMapGetZoom(GMap1) < ZoomLevelTresholdA Then
            'clear all elements in thisoverlay- zoomed out too much
            GMapClearOverlay(GMap1, GMapAirwaysJet)
            ReBuildMap()
            depMapZoom = GMapGetZoom(GMap1)
            Exit Sub
        End If
        ' The queried area is grown by 2 in latitude and longitude on each side, so small pans
        ' stay inside the cached rectangle and skip a new query.
        mapArea.Inflate(2, 2)
        airwaysJetMapArea = mapArea

        Dim nawys = FindAirwaysWithinMapView(mapArea, AirwayType.Jet)
        ' The overlay is cleared after the query, so when nothing is found it is left empty.
        GMapClearOverlay(GMap1, GMapAirwaysJet)
        If nawys IsNot Nothing Then
            If nawys.Count > 0 Then
                DisplayAirways(nawys, GMapAirwaysJet, zoomincrease)
            End If
        End If
    End Sub
    Private Sub DisplayVictorWays()
        'The maparea is larger than the airport area
        Dim mapArea = GMapViewArea(GMap1)

        'First check if zoom level is about to change
        Dim zoomincrease As Boolean = False
        ' Victor airways follow the same cached-area and zoom rules as jet airways, but use their
        ' own overlay and cached area while sharing depMapZoom.
        If GMapGetZoom(GMap1) > ZoomLevelTresholdA Then
            'Zooming in - check if zoomin was from lower layer
            'countersweep - because those objects do exist
            zoomincrease = True
            If airwaysVictorMapArea.Contains(mapArea) Then
                If depMapZoom > ZoomLevelTresholdA Then Exit Sub
            End If
            depMapZoom = GMapGetZoom(GMap1)
        ElseIf GMapGetZoom(GMap1) >= ZoomLevelTresholdA Then
            'zooming out - check if zoomout was from lower layer
            'countersweep - because objects maynot have beendrawn yet.
            zoomincrease = False
            ' This is the same single-zoom test as in DisplayJetWays; here the 7-or-8 zoom check
            ' is folded into one condition.
            If airwaysVictorMapArea.Contains(mapArea) AndAlso
                    depMapZoom < 9 AndAlso depMapZoom > 6 Then
                Exit Sub
            End If
            depMapZoom = GMapGetZoom(GMap1)
        ElseIf GMapGetZoom(GMap1) < ZoomLevelTresholdA Then
            'clear all elements in thisoverlay- zoomed out too much
            GMapClearOverlay(GMap1, GMapAirwaysVictor)
            ' Storing the zoom before the rebuild instead of after has the same effect as the jet
            ' version.
            depMapZoom = GMapGetZoom(GMap1)
            ReBuildMap()
            Exit Sub
        End If
        mapArea.Inflate(2, 2)
        airwaysVictorMapArea = mapArea

        Dim nawys = FindAirwaysWithinMapView(mapArea, AirwayType.Victor)
        GMapClearOverlay(GMap1, GMapAirwaysVictor)
        If nawys IsNot Nothing Then
            If nawys.Count > 0 Then
                DisplayAirways(nawys, GMapAirwaysVictor, zoomincrease)
            End If
        End If

    End Sub

End Class
