' Draws taxi paths as coloured markers and line segments, lets the user drag a chosen marker to a
' new spot, and tracks the selected taxi point, gate or controller. A marker click stores that
' marker in _curtooltip. A later left press records the pixel offset between the cursor and the
' marker, and MouseMove keeps the marker at that offset. On release, the final position is written
' into the TaxiPoint or Gate in the marker's Tag and saved. The IsMouseDown, MouseDragging and
' IsMouseDragging flags carry the drag state between the handlers, so a drag needs a click, a
' press, a move and a release.
Imports P2A2021
#Region "Imports"

Imports System.Data.Entity
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.WindowsForms.ToolTips

#End Region

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form


#Region "Declarations"

    ''' <summary>
    ''' Overlay that DrawTaxiPathsOnMap clears and refills with path markers and segments.
    ''' </summary>
    Dim GMap1MarkersOverlay As GMapOverlay

    Friend GMAPdb As P2ADataModelContainer
    ''' <summary>
    ''' Geographic position under the cursor at the most recent button press.
    ''' </summary>
    Private GMap1PosPrev As PointLatLng
    ''' <summary>
    ''' Marker chosen by the last click and the one a drag moves; a completed drag sets it back to
    ''' Nothing.
    ''' </summary>
    Private _curtooltip As GMapMarker
    ''' <summary>
    ''' Pixel offset from the cursor to the marker at the press. For example, with the marker at
    ''' (200,150) and a press at (205,160), the offset is (-5,-10), so a cursor at (300,200) puts
    ''' the marker at (295,190) rather than snapping it under the cursor.
    ''' </summary>
    Private MouseDownPnt As GPoint
    ''' <summary>
    ''' MouseDragging and IsMouseDragging are always set and cleared together in this code.
    ''' </summary>
    Private MouseDragging As Boolean
    Private IsMouseDown As Boolean
    Private IsMouseDragging As Boolean
    Private CurPnt As TaxiPoint
    ''' <summary>
    ''' Taxi points currently selected; RemoveTaxiPntFromSelection takes points out of it.
    ''' </summary>
    Private CurRoutes As New List(Of TaxiPoint)
    Private CurATCC As ATCController
    Private CurGMapTextRectangle As GMapTextRectangle
    Private CurGates As New List(Of Gate)

#End Region

#Region "GMap Manipulation"

    ''' <summary>
    ''' An empty list returns at once and leaves the overlay as it was. Each path needs at least two
    ''' TaxiPoints with positions, because .Value throws when a position is missing.
    ''' </summary>
    Private Sub DrawTaxiPathsOnMap(ByVal paths As List(Of TaxiPath))
        If paths.Count > 0 Then
            GMapClearOverlay(GMap1, GMap1MarkersOverlay)
            ' This route is built only so its HoldPoints can be searched when colouring hold-short
            ' endpoints.
            Dim CurRoute As New TaxiRoute(CurAirport) With {.Paths = paths, .ToLocationType = "Gate"}
            For Each p In paths
                Dim pos = p.TaxiPoints(0).PositionLatLon
                Dim marker = New GMarkerGoogle(pos.Value, GMarkerGoogleType.green_small)
                ' Endpoints default to green. A hold-short endpoint turns red when the route has a
                ' matching hold point; otherwise it turns orange for type 2 or blue for type 4.
                ' Endpoints that are not hold-short stay green.
                If {TaxiPointType.Hold_Short, TaxiPointType.ILS_Hold_Short, TaxiPointType.Hold_Short_No_Draw, TaxiPointType.ILS_Hold_Short_No_Draw}.Contains(p.TaxiPoints(0).Type.Value) Then
                    Dim ht = CurRoute.HoldPoints.Where(Function(h) h.TaxiPt.Id = p.Id).FirstOrDefault
                    If ht IsNot Nothing Then
                        marker = New GMarkerGoogle(pos.Value, GMarkerGoogleType.red_small)
                    Else

                        If p.TaxiPoints(0).Type = 2 Then
                            marker = New GMarkerGoogle(pos.Value, GMarkerGoogleType.orange_small)
                        ElseIf p.TaxiPoints(0).Type = 4 Then
                            marker = New GMarkerGoogle(pos.Value, GMarkerGoogleType.blue_small)
                        End If

                    End If

                End If
                marker.Tag = p

                ' The second endpoint is coloured by the same rules as the first.
                Dim pos2 = p.TaxiPoints(1).PositionLatLon
                Dim marker2 = New GMarkerGoogle(pos2.Value, GMarkerGoogleType.green_small)
                If {TaxiPointType.Hold_Short, TaxiPointType.ILS_Hold_Short, TaxiPointType.Hold_Short_No_Draw, TaxiPointType.ILS_Hold_Short_No_Draw}.Contains(p.TaxiPoints(1).Type.Value) Then
                    Dim ht = CurRoute.HoldPoints.Where(Function(h) h.TaxiPt.Id = p.Id).FirstOrDefault
                    If ht IsNot Nothing Then
                        marker2 = New GMarkerGoogle(pos2.Value, GMarkerGoogleType.red_small)
                    Else

                        If p.TaxiPoints(1).Type = 2 Then
                            marker2 = New GMarkerGoogle(pos2.Value, GMarkerGoogleType.orange_small)
                        ElseIf p.TaxiPoints(1).Type = 4 Then
                            marker2 = New GMarkerGoogle(pos2.Value, GMarkerGoogleType.blue_small)
                        End If

                    End If

                End If
                marker2.Tag = p
                ' Segment colour comes from the path type: 2 is red, 1 is green and any other
                ' value is blue.
                Dim r = New GMapRoute(New PointLatLng() {pos.Value, pos2.Value}, "")
                If p.Type = 2 Then
                    r.Stroke = Pens.Red
                ElseIf p.Type = 1 Then
                    r.Stroke = Pens.Green

                Else
                    r.Stroke = Pens.Blue
                End If

                r.Tag = p
                GMapAddMarkerToOverlay(GMap1, GMap1MarkersOverlay, marker)
                GMapAddMarkerToOverlay(GMap1, GMap1MarkersOverlay, marker2)
                GMapAddRouteToOverlay(GMap1, GMap1MarkersOverlay, r)
                ' The map is refreshed once per path, inside the loop.
                GMapRefresh(GMap1)
            Next

        End If

    End Sub

    ''' <summary>
    ''' The marker moves only while the left button is held after a press on a previously clicked
    ''' marker.
    ''' </summary>
    Private Sub GMap1_MouseMove(sender As Object, e As MouseEventArgs) Handles GMap1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso IsMouseDown AndAlso _curtooltip IsNot Nothing Then
            MouseDragging = True
            IsMouseDragging = True
            _curtooltip.Position = GMapFromLocalXYToPtLatLng(GMap1, CInt(e.X + MouseDownPnt.X), CInt(e.Y + MouseDownPnt.Y))
            GMapUpdateMarkerLocalPosition(GMap1, _curtooltip)

        End If

    End Sub

    ''' <summary>
    ''' A drag can only start here if a marker was already chosen by a click.
    ''' </summary>
    Private Sub GMap1_MouseDown(sender As Object, e As MouseEventArgs) Handles GMap1.MouseDown
        GMap1PosPrev = GMapFromLocalXYToPtLatLng(GMap1, e.X, e.Y)
        If _curtooltip IsNot Nothing Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                IsMouseDown = True
                Dim val = GMapFromPtLatLonToLocalXY(GMap1, _curtooltip.Position)
                MouseDownPnt = val - CType(New GPoint(e.X, e.Y), GSize)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A press and release without movement leaves _curtooltip set, so the next press can still
    ''' drag that marker. MouseDownPnt is reset on every release.
    ''' </summary>
    Private Sub GMap1_MouseUp(sender As Object, e As MouseEventArgs) Handles GMap1.MouseUp
        If IsMouseDown Then
            If MouseDragging Then

                If e.Button = Windows.Forms.MouseButtons.Left AndAlso IsMouseDragging AndAlso _curtooltip IsNot Nothing Then
                    MouseDragging = False
                    IsMouseDragging = False
                    IsMouseDown = False

                    _curtooltip.Position = GMapFromLocalXYToPtLatLng(GMap1, CInt(e.X + MouseDownPnt.X), CInt(e.Y + MouseDownPnt.Y))
                    GMapUpdateMarkerLocalPosition(GMap1, _curtooltip)
                    ' A TaxiPoint saves both the point and its path, and a Gate saves the gate and
                    ' the other taxiways. Any other tag type is moved on the map but nothing is
                    ' stored.
                    If TypeOf _curtooltip.Tag Is TaxiPoint Then
                        DirectCast(_curtooltip.Tag, TaxiPoint).PositionLatLon = CType(_curtooltip.Position, GMap.NET.PointLatLng?)
                        SaveTaxiPoint()
                        SaveTaxiPath()
                    ElseIf TypeOf _curtooltip.Tag Is Gate Then
                        DirectCast(_curtooltip.Tag, Gate).PositionLatLon = CType(_curtooltip.Position, GMap.NET.PointLatLng?)
                        SaveGate()
                        SaveOtherTaxiWays()
                    End If
                    ' Clearing the marker means the next drag needs a fresh click.
                    _curtooltip = Nothing

                End If
            End If
        End If
        MouseDownPnt = Nothing
    End Sub

    Private Sub GMap1_OnMarkerClick(item As GMapMarker, e As MouseEventArgs) Handles GMap1.OnMarkerClick
        _curtooltip = item
        If TypeOf item.Tag Is TaxiPoint Then
            ' Clicking the current point again while its marker is a yellow dot does nothing.
            ' Otherwise the old point is deselected first, so this path leaves one newly selected
            ' point.
            If (CurPnt IsNot Nothing AndAlso Not ReferenceEquals(item.Tag, CurPnt)) OrElse DirectCast(item, GMarkerGoogle).Type <> GMarkerGoogleType.yellow_dot Then
                If CurRoutes.Contains(CurPnt) Then RemoveTaxiPntFromSelection(CurPnt)
                AddTaxiPntToSelection(DirectCast(item.Tag, TaxiPoint))
            End If
        ElseIf TypeOf item.Tag Is Gate Then
            ' The gate held in mcurGate is added to CurGates if it is not there yet.
            If mcurGate IsNot Nothing Then
                If Not CurGates.Contains(mcurGate) Then
                    AddGateToSelection(mcurGate)
                Else
                    Dim m = GetGateMarker(mcurGate)
                End If
            End If
            Dim m1 = GetGateMarker(DirectCast(item, GMarkerGoogle))
        ElseIf TypeOf item.Tag Is ATCController Then
            Dim a = DirectCast(item.Tag, ATCController)
            ' The grid is rebound to the controllers that share this controller's first airspace.
            If a.Airspaces IsNot Nothing Then
                Dim asp = a.Airspaces(0)
                ' ToList loads all controllers, and the Where then runs in memory against the first
                ' airspace.
                bsARTCCtlrs.DataSource = (From b In mBaseDb.ATCControllers.ToList
                                         Where b.Airspaces.Contains(asp)).Select(Function(f) f).ToList
                dgvARTCCCtlrs.DataSource = bsARTCCtlrs
                bsARTCCtlrs.ResetBindings(False)
            End If

            SelectATCC(DirectCast(item.Tag, ATCController))
            ' Controller markers are expected to be GMapTextRectangle instances, and the cast
            ' throws for any other marker type.
            CurGMapTextRectangle = CType(item, GMapTextRectangle)
        End If

    End Sub

    ''' <summary>
    ''' Selects the controller's row by finding its index in the binding source's list.
    ''' </summary>
    Private Sub SelectATCC(ByVal ATCCtlr As ATCController)
        CurATCC = ATCCtlr
        bsARTCCtlrs.Position = bsARTCCtlrs.IndexOf(ATCCtlr)
    End Sub

    ''' <summary>
    ''' Swaps the point's marker for a plain dot showing its state and drops the point from
    ''' CurRoutes. Errors are traced and swallowed. A missing position throws before CurRoutes or
    ''' the overlay change, so both stay untouched.
    ''' </summary>
    Private Sub RemoveTaxiPntFromSelection(ByVal curpnt As TaxiPoint)
        Try
            Dim marker As GMarkerGoogle
            Dim routemarker As GMapMarker
            ' The dot is red if any attached path has type 2, where a null type counts as 0.
            ' Otherwise it is orange for point type 2, blue for type 4 and green for anything
            ' else.
            If (From t In curpnt.TaxiPaths Where CInt(t.Type.GetValueOrDefault()) = 2 Select t).FirstOrDefault Is Nothing Then
                If curpnt.Type = 2 Then
                    marker = New GMarkerGoogle(curpnt.PositionLatLon.Value, GMarkerGoogleType.orange_dot) With {.ToolTipText = CStr(curpnt.Id), .Tag = curpnt}
                ElseIf curpnt.Type = 4 Then
                    marker = New GMarkerGoogle(curpnt.PositionLatLon.Value, GMarkerGoogleType.blue_dot) With {.ToolTipText = CStr(curpnt.Id), .Tag = curpnt}
                Else
                    marker = New GMarkerGoogle(curpnt.PositionLatLon.Value, GMarkerGoogleType.green_dot) With {.ToolTipText = CStr(curpnt.Id), .Tag = curpnt}
                End If
            Else
                marker = New GMarkerGoogle(curpnt.PositionLatLon.Value, GMarkerGoogleType.red_dot) With {.ToolTipText = CStr(curpnt.Id), .Tag = curpnt}
            End If

            If CurRoutes.Contains(curpnt) Then
                CurRoutes.Remove(curpnt)
            End If

            ' The old marker is found by reference equality on its Tag, so only a marker tagged
            ' with this exact object is replaced.
            routemarker = (From g In TaxiwayOverlay.Markers Where ReferenceEquals(g.Tag, curpnt) Select g).FirstOrDefault
            If routemarker IsNot Nothing Then
                GMapRemoveMarkerFromOverlay(GMap1, TaxiwayOverlay, routemarker)
            End If
            GMapAddMarkerToOverlay(GMap1, TaxiwayOverlay, marker)
        Catch ex As Exception
            Trace.WriteLine("RemoveTaxiPntFromSelection error: " & ex.ToString)
        End Try
    End Sub

#End Region

End Class
