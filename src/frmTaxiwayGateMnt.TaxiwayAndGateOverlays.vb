' Draws an airport's taxiway network and gates on GMap1 and lets the user add or remove gates from
' the map's context menu. ShowTaxiwayPoints clears TaxiwayOverlay and draws two-point paths in red
' through AddTaxiPath. It draws longer paths in green through AddTaxiRoute, then marks their
' points by type with AddTaxiPoints. ShowGates rebuilds GateOverlay from CurAirport.GateList, and
' gate edits update bsGates and CurAirport.Gates and then redraw through HideGates followed by
' ShowGates. Both FindAndDisplayRoute overloads search from currentPosition and hand any route
' found to DisplayGateSearchRoute.
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports System.Drawing.Drawing2D
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports P2A2021.DBUtils
Imports System.Math

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start point of every route search; both FindAndDisplayRoute overloads return False while it
    ''' is Nothing or lacks a coordinate.
    ''' </summary>
    Private currentPosition As GeoPoint
    ''' <summary>
    ''' True between ShowTaxiwayPoints and HideTaxiwayPoints; it is not set when ShowTaxiwayPoints
    ''' exits early.
    ''' </summary>
    Private _taxiwaysDisplayed As Boolean
    ''' <summary>
    ''' Points found here by Contains get yellow markers, taking precedence over the red default in
    ''' AddTaxiPath and over every type colour in AddTaxiPoints.
    ''' </summary>
    Private gateSearchList As New List(Of TaxiPoint)
    Private _GatesDisplayed As Boolean

    Private Sub ShowTaxiwayPoints()
        ' With no airport or no taxi paths, the flag, overlay and button text are left unchanged.
        If CurAirport Is Nothing OrElse CurAirport.TaxiPaths Is Nothing Then
            Exit Sub
        End If
        _taxiwaysDisplayed = True
        ' Clearing first keeps repeated calls from stacking duplicate markers and routes.
        GMapClearOverlay(GMap1, TaxiwayOverlay)

        ' Two-point paths come from the bsTaxiPaths binding list, while longer paths below come
        ' from CurAirport.TaxiPaths.
        Dim lstPaths = (From c In bsTaxiPaths Where CType(c, TaxiPath).TaxiPoints.Count = 2 Select c).ToList
        ' The shared system pens cannot be changed, so a clone is widened instead.
        Dim runwayTaxiPen = Pens.Red.Clone
        runwayTaxiPen.Width = 3
        For Each p As TaxiPath In lstPaths
            AddTaxiPath(p, runwayTaxiPen, False)
        Next

        ' Paths of zero or one point match neither this filter nor the two-point one and are not
        ' drawn.
        Dim lstTaxi = CurAirport.TaxiPaths.Where(Function(a)
                                                     Return a.TaxiPoints.Count > 2
                                                 End Function).Select(Function(a)
                                                                          Return a
                                                                      End Function).ToList
        ' Points are collected per path, so a point shared by three paths gets three stacked
        ' markers from AddTaxiPoints.
        Dim lstTaxiPts = (From t In lstTaxi Select t.TaxiPoints).ToList
        Dim lstTaxiPath As New List(Of TaxiPoint)
        For Each p In lstTaxiPts
            lstTaxiPath.AddRange(p)
        Next
        Dim taxiPen = Pens.Green.Clone
        taxiPen.Width = 3
        For Each p In lstTaxi
            AddTaxiRoute(p, taxiPen, False)
        Next

        ' Only points of longer paths get type colours; endpoints of two-point paths were already
        ' marked red or yellow by AddTaxiPath.
        AddTaxiPoints(lstTaxiPath)
        ' One refresh after all markers and routes are added.
        GMapRefresh(GMap1)
        btnShowHideTaxiways.Text = "Hide Taxiways"
    End Sub
    Private Sub HideTaxiwayPoints()
        _taxiwaysDisplayed = False
        GMapClearOverlay(GMap1, TaxiwayOverlay)
        ' Hiding also clears overlayRunways, which ShowTaxiwayPoints never draws into.
        GMapClearOverlay(GMap1, overlayRunways)
        btnShowHideTaxiways.Text = "Show Taxiways"
    End Sub
    Private Sub ShowGates()
        If CurAirport Is Nothing OrElse CurAirport.GateList Is Nothing Then
            Exit Sub
        End If
        _GatesDisplayed = True
        ' Cleared first, as for the taxiways, so repeated Show calls draw each gate once; the gates
        ' drawn are the displayed ones that the gate filters replace.
        GMapClearOverlay(GMap1, GateOverlay)

        ' Each call resets the displayed list to every gate of the airport.
        mDisplayedGateList = CurAirport.GateList
        For Each g In mDisplayedGateList
            Dim mkrM = AddGateMarker(g, GMarkerGoogleType.purple_dot)
        Next
        MakeAllPoints()
        ' After the redraw, the current gate, if any, is passed to LinkGateData again.
        If mcurGate IsNot Nothing Then
            LinkGateData(mcurGate)
        End If

        GMapRefresh(GMap1)
        btnShowHideGates.Text = "Hide Gates"
    End Sub
    Private Sub HideGates()
        _GatesDisplayed = False
        ClearDisplayedGates()
        GMapClearOverlay(GMap1, GateOverlay)
        btnShowHideGates.Text = "Show Gates"
    End Sub
    ''' <summary>
    ''' Adds a route between TaxiPoints forming the supplied TaxiPath. 
    ''' Also labels each point in the route with the taxiway point Id
    ''' </summary>
    ''' <param name="txp"></param>
    ''' <remarks></remarks>
    Private Sub AddTaxiPath(txp As TaxiPath, pn As Pen, takeHead As Boolean)

        ' With exactly two points the loop below runs once with i = 1, so indices 1 and i name the
        ' same point.
        If txp.TaxiPoints.Count <> 2 Then
            Exit Sub
        End If

        Dim lastPoint As System.Nullable(Of PointLatLng) = txp.TaxiPoints(0).PositionLatLon

        Dim mrkr As GMarkerGoogle
        If gateSearchList.Contains(txp.TaxiPoints(0)) Then
            mrkr = New GMarkerGoogle(lastPoint.Value, GMarkerGoogleType.yellow_dot)
        Else
            mrkr = New GMarkerGoogle(lastPoint.Value, GMarkerGoogleType.red_dot)
        End If

        GMapAddMarkerToOverlay(GMap1, TaxiwayOverlay, mrkr)
        mrkr.ToolTipText = txp.TaxiPoints(0).Id
        mrkr.Tag = txp.TaxiPoints(0)
        Dim waytoPt As PointLatLng
        For i As Integer = 1 To txp.TaxiPoints.Count - 1
            waytoPt = txp.TaxiPoints(i).PositionLatLon.Value

            If gateSearchList.Contains(txp.TaxiPoints(i)) Then
                mrkr = New GMarkerGoogle(waytoPt, GMarkerGoogleType.yellow_dot)
            Else
                mrkr = New GMarkerGoogle(waytoPt, GMarkerGoogleType.red_dot)
            End If

            mrkr.ToolTipText = txp.TaxiPoints(1).Id
            mrkr.Tag = txp.TaxiPoints(1)
            GMapAddMarkerToOverlay(GMap1, TaxiwayOverlay, mrkr)
            ' Each segment is its own route, tagged with its TaxiPath so a hit test on the line
            ' yields the path.
            Dim route = New GMapRoute({lastPoint.Value, waytoPt}, txp.Name)
            route.IsHitTestVisible = True
            route.Tag = txp
            route.Stroke = pn
            GMapAddRouteToOverlay(GMap1, TaxiwayOverlay, route)
            lastPoint = waytoPt
        Next
    End Sub
    ''' <summary>
    ''' The first matching branch wins. For example, a RUNWAY_START_POSITION point in gateSearchList
    ''' is yellow, not light blue. TAXI_PARKING_AREA_BEGIN and BOARDING_RAMP_GA_SMALL share pink,
    ''' and unlisted types fall to red.
    ''' </summary>
    Private Sub AddTaxiPoints(lst As List(Of TaxiPoint))
        Dim mkr As GMarkerGoogle
        Try
            For Each p As TaxiPoint In lst
                If gateSearchList.Contains(p) Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.yellow_dot)
                ElseIf p.Type = TaxiPointType.RUNWAY_START_POSITION OrElse p.Type = TaxiPointType.RUNWAY_END_POSITION Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.lightblue_dot)
                ElseIf p.Type = TaxiPointType.PARKING_HANGAR Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.orange_dot)
                ElseIf p.Type = TaxiPointType.TAXI_HOTSPOT_INBOUND Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.blue_dot)
                ElseIf p.Type = TaxiPointType.TAXI_HOTSPOT_OUTBOUND Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.green_dot)
                ElseIf p.Type = TaxiPointType.RUNWAY_DESTINATION Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.purple_dot)
                ElseIf p.Type = TaxiPointType.TAXI_PARKING_AREA_BEGIN Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.pink_dot)
                ElseIf p.Type = TaxiPointType.BOARDING_RAMP_GA_SMALL Then
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.pink_dot)
                Else
                    mkr = New GMarkerGoogle(p.PositionLatLon.Value, GMarkerGoogleType.red_dot)
                End If
                mkr.ToolTipText = p.Id
                mkr.Tag = p
                GMapAddMarkerToOverlay(GMap1, TaxiwayOverlay, mkr)
            Next
        Catch e As Exception
            Dim e1 = e.Message
        End Try
    End Sub
    Private Sub AddTaxiRoute(txp As TaxiPath, pn As Pen, takeHead As Boolean)

        ' A path of two or more points is drawn as one route through all its points.
        If txp Is Nothing OrElse txp.TaxiPoints Is Nothing OrElse txp.TaxiPoints.Count < 2 Then
            Exit Sub
        End If
        Try
            ' One route passes through all points in their stored order; if any point lacks a
            ' position, no route is drawn for that path.
            Dim route = New GMapRoute(txp.TaxiPoints.Select(Function(t) t.PositionLatLon.Value).ToList, txp.Name)
            route.IsHitTestVisible = True
            route.Tag = txp
            route.Stroke = pn
            GMapAddRouteToOverlay(GMap1, TaxiwayOverlay, route)

        Catch e As Exception
            Dim e1 = e.Message
        End Try
    End Sub
    Private Function AddGateMarker(cGate As Gate, Optional gm As GMarkerGoogleType = GMarkerGoogleType.purple_dot) As GMarkerGoogle
        Dim pnt = cGate.PositionLatLon
        Dim mkr = New GMarkerGoogle(pnt.Value, gm)
        mkr.ToolTipText = cGate.GateName
        ' The gate in Tag is how RemoveGateMenuItem_Click recovers the gate from the marker under
        ' the mouse.
        mkr.Tag = cGate
        GMapAddMarkerToOverlay(GMap1, GateOverlay, mkr)
        Return mkr
    End Function
    Private Sub AddMyGateMenuItem_Click(sender As Object, e As EventArgs) Handles AddGateToolStripMenuItem.Click
        ' The new gate is placed at the map position held in GMap1PosPrev.
        Dim gP As New GeoPoint With {.GMapPoint = GMap1PosPrev}
        Dim mg = AddMyGate(gP)
        ' Moving the binding position selects the new gate.
        bsGates.Position = bsGates.IndexOf(mg)
    End Sub
    Private Function AddMyGate(gP As GeoPoint) As Gate
        ' Created by the context, as its gates in bsGates are.
        Dim newGate As Gate = mBaseDb.Gates.Create()
        With newGate
            .GateName = "New Gate"
            .Position = gP
            .Type = ParkingAreaType.Gate_Medium
        End With
        ' The gate goes into both bsGates and CurAirport.Gates; EndEdit commits it before the
        ' redraw shows its marker.
        Dim idx = bsGates.Add(newGate)
        CurAirport.Gates.Add(newGate)
        bsGates.EndEdit()
        HideGates()
        ShowGates()
        Return newGate
    End Function
    Private Sub RemoveGateMenuItem_Click(sender As Object, e As EventArgs)
        If MouseHasEnteredAMarker Is Nothing Then
            Exit Sub
        End If
        Try
            ' A marker tagged with a TaxiPoint fails this conversion, which lands in the Catch and
            ' is traced.
            Dim g As Gate = MouseHasEnteredAMarker.Tag
            If g IsNot Nothing Then
                bsGates.Remove(g)

                CurAirport.Gates.Remove(g)
            End If
            ' Commit and redraw run even when the marker carried no gate.
            bsGates.EndEdit()
            HideGates()
            ShowGates()

        Catch ex As Exception
            Trace.WriteLine("Error in RemoveGateMenuItem_Click = " & ex.ToString)
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Private Sub EditGateMenuItem_Click(sender As Object, e As EventArgs)

    End Sub
    Public Function FindAndDisplayRoute(Apt As Airport, Rwy As Runway, allowRunwayUsage As Boolean) As Boolean
        If currentPosition Is Nothing OrElse
            currentPosition.Longitude Is Nothing OrElse
            currentPosition.Latitude Is Nothing Then
            Return False
        End If
        If Rwy Is Nothing Then
            ' Only the missing-runway case shows a message; the other failures return False
            ' silently.
            MsgBox("Cannot find a route without having a runway in use", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Missing runway")
            Return False
        End If
        Dim lst = CurAirport.FindRoute(Rwy, currentPosition, allowRunwayUsage)
        ' FindRoute returning Nothing means no route, reported as False.
        If lst Is Nothing Then
            Return False
        End If
        DisplayGateSearchRoute(lst)
        Return True
    End Function
    Public Function FindAndDisplayRoute(Apt As Airport, toPosition As GeoPoint, allowRunwayUsage As Boolean) As Boolean
        If currentPosition Is Nothing OrElse currentPosition.IsEmpty OrElse toPosition Is Nothing OrElse toPosition.IsEmpty Then
            Return False
        End If

        ' A route that avoids runways is tried first, and runway use is allowed only if that
        ' search finds nothing.
        Dim lst = CurAirport.FindRoute(toPosition, currentPosition, False)
        If lst Is Nothing Then
            lst = CurAirport.FindRoute(toPosition, currentPosition, True)
        End If

        If lst Is Nothing Then
            Return False
        End If

        DisplayGateSearchRoute(lst)
        Return True
    End Function

End Class
