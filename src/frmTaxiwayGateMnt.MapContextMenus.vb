' Draws an airspace boundary on the map and handles the map's context-menu actions for taxi
' points, taxi paths and gates. The menu handlers act on whatever MouseHasEnteredAMarker or
' MouseHasEnteredARoute holds and read the entity from that map object's Tag. Deletions remove an
' entity from its binding source, from CurAirport and, for points and paths, from mBaseDb, and
' then redraw. Building a path takes two calls in order: the first-point handler creates
' mcurrentTaxiPath and enables the second-point items, and the second-point handler completes the
' path and adds it to the airport.
Imports System.Data.Entity
Imports GMap.NET

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form


    Private Sub DrawAirspaceArcs(airspace As Airspace, overlay As GMap.NET.WindowsForms.GMapOverlay)
        Dim ProcSegs As List(Of BoundaryPoint) = airspace.BoundaryPoints.ToList
        If ProcSegs IsNot Nothing Then
            Dim gmpts As New List(Of PointLatLng)
            Dim iZoom As Integer = GMapGetZoom(GMap1)
            For Each tpt As BoundaryPoint In ProcSegs
                Select Case tpt.BoundaryVia
                    ' CCA and RHM points add just their own position, and CCO adds nothing.
                    Case BoundaryCodeType.CCA
                        gmpts.Add(tpt.Position.GMapPoint)
                    Case BoundaryCodeType.CCO
                        'do nothing
                    Case BoundaryCodeType.CCW
                        ' A CCW or CW arc runs from this point to the next point in the list
                        ' around the stored centre, turning left for CCW and right for CW. IndexOf
                        ' returns the first match, so the next point is taken after the first
                        ' occurrence of tpt.
                        Dim CenterPoint As New GeoPoint(tpt.CenterPosition_Latitude, tpt.CenterPosition_Longitude)
                        Dim idx As Integer = ProcSegs.IndexOf(tpt) + 1
                        ' On the last point there is no next point, so no arc is added: with 4
                        ' points, index 3 gives idx 4, which is not below Count 4.
                        If idx < ProcSegs.Count Then
                            Dim NextPoint As GeoPoint = ProcSegs(idx).Position
                            Dim pts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CenterPoint, tpt.Position, NextPoint, tpt.ArcDistance, TurnDirection.TurnLeft, 5)
                            For Each npt As GeoPoint In pts
                                gmpts.Add(npt.GMapPoint)
                            Next
                        End If
                    Case BoundaryCodeType.CW
                        Dim CenterPoint As New GeoPoint(tpt.CenterPosition_Latitude, tpt.CenterPosition_Longitude)
                        Dim idx As Integer = ProcSegs.IndexOf(tpt) + 1
                        If idx < ProcSegs.Count Then
                            Dim NextPoint As GeoPoint = ProcSegs(idx).Position
                            Dim pts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CenterPoint, tpt.Position, NextPoint, tpt.ArcDistance, TurnDirection.TurnRight, 5)
                            For Each npt As GeoPoint In pts
                                gmpts.Add(npt.GMapPoint)
                            Next
                        End If
                    Case BoundaryCodeType.GRC
                        Dim CenterPoint As New GeoPoint(tpt.CenterPosition_Latitude, tpt.CenterPosition_Longitude)
                        ' A full circle is built by arcing right from radial 360 to radial 359 at
                        ' the arc distance, which sweeps 359 of 360 degrees.
                        Dim Pt1 As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(CenterPoint, 360, tpt.ArcDistance)
                        Dim Pt1a As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(CenterPoint, 359, tpt.ArcDistance)
                        Dim pts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CenterPoint, Pt1, Pt1a, tpt.ArcDistance, TurnDirection.TurnRight, 5)
                        For Each npt As GeoPoint In pts
                            gmpts.Add(npt.GMapPoint)
                        Next
                    Case BoundaryCodeType.RHM
                        gmpts.Add(tpt.Position.GMapPoint)
                    Case BoundaryCodeType.RMI
                        ' RMI and RPI arc back to the first boundary point, ProcSegs(0), which
                        ' closes the outline; RMI turns left and RPI turns right.
                        Dim CenterPoint As New GeoPoint(tpt.CenterPosition_Latitude, tpt.CenterPosition_Longitude)
                        Dim pts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CenterPoint, tpt.Position, ProcSegs(0).Position, tpt.ArcDistance, TurnDirection.TurnLeft, 5)
                        For Each npt As GeoPoint In pts
                            gmpts.Add(npt.GMapPoint)
                        Next
                    Case BoundaryCodeType.RPI
                        Dim CenterPoint As New GeoPoint(tpt.CenterPosition_Latitude, tpt.CenterPosition_Longitude)
                        Dim pts As List(Of GeoPoint) = Geo.GetDMEArcRoute(CenterPoint, tpt.Position, ProcSegs(0).Position, tpt.ArcDistance, TurnDirection.TurnRight, 5)
                        For Each npt As GeoPoint In pts
                            gmpts.Add(npt.GMapPoint)
                        Next
                End Select
            Next
            Dim gr As GMap.NET.WindowsForms.GMapRoute = Nothing
            If gmpts.Count > 1 Then
                Dim pOutline As New Pen(Color.Blue, 5)
                gr = New GMap.NET.WindowsForms.GMapRoute(gmpts, "")
                gr.Stroke = pOutline
                GMapAddRouteToOverlay(GMap1, overlay, gr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Map marker under the mouse. The point and gate handlers read it, and the delete and
    ''' first-point handlers clear it.
    ''' </summary>
    Private MouseHasEnteredAMarker As GMap.NET.WindowsForms.GMapMarker
    ''' <summary>
    ''' Map route under the mouse. The path handlers read it, and deleting a path clears it.
    ''' </summary>
    Private MouseHasEnteredARoute As GMap.NET.WindowsForms.GMapRoute
    Private ce70a851d766b9a9ef6a80468c56c05b6 As Boolean
    Private StartTaxiPath As Boolean
    ''' <summary>
    ''' Path being built between the first-point and second-point steps; the second step adds to it
    ''' without a null check.
    ''' </summary>
    Private mcurrentTaxiPath As TaxiPath
    Private c759f841ca1ec7163929a01c530af9a74 As TaxiPoint
    ''' <summary>
    ''' Path the last add-point or first-point action started from.
    ''' </summary>
    Private mSelectedTaxiPath As TaxiPath

    Private Sub tsmiAddNewTaxiPoint_Click(sender As Object, e As EventArgs) Handles tsmiAddNewTaxiPoint.Click
        If MouseHasEnteredARoute IsNot Nothing Then
            ' The new point's path is made current in bsTaxiPaths before it is created. The point
            ' has type Normal and sits at the position stored in
            ' GMap1PosPrev.
            mSelectedTaxiPath = CType(MouseHasEnteredARoute.Tag, TaxiPath)
            bsTaxiPaths.Position = bsTaxiPaths.IndexOf(mSelectedTaxiPath)
            Dim gpt As New GeoPoint With {.GMapPoint = GMap1PosPrev}
            ' AddNewTaxiPoint receives the path from the route's Tag again, which is the same
            ' object as mSelectedTaxiPath.
            Dim newPoint As TaxiPoint = AddNewTaxiPoint(CType(MouseHasEnteredARoute.Tag, TaxiPath), gpt, TaxiPointType.Normal)
        End If
    End Sub

    Private Sub tsmiDeleteTaxiPath_Click(sender As Object, e As EventArgs) Handles tsmiDeleteTaxiPath.Click
        If MouseHasEnteredARoute IsNot Nothing Then
            Try
                Dim path As TaxiPath = CType(MouseHasEnteredARoute.Tag, TaxiPath)
                If path Is Nothing Then
                    Exit Sub
                End If
                ' The loop runs backwards by index, so entries that drop out of the collection
                ' while it runs do not shift the ones still to be visited.
                For i As Integer = path.TaxiPoints.Count - 1 To 0 Step -1
                    Dim tpt As TaxiPoint = path.TaxiPoints.ElementAtOrDefault(i)
                    ' A point used only by this path is deleted outright, while a point shared
                    ' with other paths only loses its link to this one.
                    If tpt.TaxiPaths.Count < 2 Then
                        bsTaxiPoints.Remove(tpt)
                        CurAirport.TaxiPoints.Remove(tpt)
                        mBaseDb.TaxiPoints.Remove(tpt)
                    Else
                        tpt.TaxiPaths.Remove(path)
                    End If
                Next
                bsTaxiPaths.Remove(path)
                CurAirport.TaxiPaths.Remove(path)
                mBaseDb.TaxiPaths.Remove(path)
                bsTaxiPoints.EndEdit()
                bsTaxiPaths.EndEdit()
                ' The route no longer exists, so the hover reference is cleared before the redraw
                ' builds new routes.
                MouseHasEnteredARoute = Nothing
                MakeAllPaths()
                MakeAllPoints()
            Catch ex As Exception
                ' Any failure in the deletion is only logged to the trace output, and the handler
                ' carries on normally.
                Trace.WriteLine("" & ex.ToString())
                Trace.WriteLine(ex.ToString())
            End Try
        End If
    End Sub

    Private Sub tsmiDeleteTaxiPoint_Click(sender As Object, e As EventArgs) Handles tsmiDeleteTaxiPoint.Click
        If MouseHasEnteredAMarker IsNot Nothing Then
            Try
                Dim tpt As TaxiPoint = CType(MouseHasEnteredAMarker.Tag, TaxiPoint)
                ' Points on fewer than two paths skip the deletion, yet the commits, save and
                ' redraw below still run.
                If tpt.TaxiPaths.Count > 1 Then
                    Dim otherPoint As TaxiPoint
                    ' The point is merged away: every path but the first is reconnected to the
                    ' first path's other endpoint, and the first path is then deleted. Example: B
                    ' on A-B (first) and B-C leaves C-A, because A is appended after B is removed.
                    Dim firstPath As TaxiPath = tpt.TaxiPaths.ElementAtOrDefault(0)
                    If firstPath IsNot Nothing Then
                        If firstPath.TaxiPoints.ElementAtOrDefault(0) Is tpt Then
                            otherPoint = firstPath.TaxiPoints.ElementAtOrDefault(1)
                        Else
                            otherPoint = firstPath.TaxiPoints.ElementAtOrDefault(0)
                        End If
                        For i As Integer = 1 To tpt.TaxiPaths.Count - 1
                            Dim path As TaxiPath = tpt.TaxiPaths.ElementAtOrDefault(i)
                            If path Is Nothing Then
                                Exit For
                            End If
                            path.TaxiPoints.Remove(tpt)
                            path.TaxiPoints.Add(otherPoint)
                        Next
                        bsTaxiPaths.Remove(firstPath)
                        CurAirport.TaxiPaths.Remove(firstPath)
                        mBaseDb.TaxiPaths.Remove(firstPath)
                    End If
                    bsTaxiPoints.Remove(tpt)
                    CurAirport.TaxiPoints.Remove(tpt)
                    mBaseDb.TaxiPoints.Remove(tpt)
                    ' If this field holds the deleted point, matched by Id, it is cleared.
                    If c759f841ca1ec7163929a01c530af9a74 IsNot Nothing Then
                        If tpt.Id = c759f841ca1ec7163929a01c530af9a74.Id Then
                            c759f841ca1ec7163929a01c530af9a74 = Nothing
                        End If
                    End If
                End If
                bsTaxiPoints.EndEdit()
                bsTaxiPaths.EndEdit()
                ' Unlike the other handlers here, this one saves the context right away.
                mBaseDb.SaveChanges()
                MouseHasEnteredAMarker = Nothing
                StartTaxiPath = False
                ce70a851d766b9a9ef6a80468c56c05b6 = False
                ' The wait cursor is shown only while all paths and points are rebuilt.
                SetCursor(Cursors.WaitCursor, Me)
                MakeAllPaths()
                MakeAllPoints()
                SetCursor(Cursors.Default, Me)
            Catch ex As Exception
                Trace.WriteLine("" & ex.ToString())
                Trace.WriteLine(ex.ToString())
            End Try
        End If
    End Sub

    Private Sub tsmiHoldShortPtType_Click(sender As Object, e As EventArgs) Handles tsmiHoldShortPtType.Click
        If MouseHasEnteredAMarker IsNot Nothing Then
            If TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
                ' The combo index and the entity's Type are set together, and each handler pairs
                ' them: 1 Normal, 2 Hold_Short, 4 ILS_Hold_Short, 5 Parking.
                cbTaxiPointType.SelectedIndex = 2
                bsTaxiPoints.EndEdit()
                CType(MouseHasEnteredAMarker.Tag, TaxiPoint).Type = TaxiPointType.Hold_Short
            End If
        End If
    End Sub

    Private Sub tsmiILSHoldShortPtType_Click(sender As Object, e As EventArgs) Handles tsmiILSHoldShortPtType.Click
        If MouseHasEnteredAMarker IsNot Nothing AndAlso TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
            cbTaxiPointType.SelectedIndex = 4
            bsTaxiPoints.EndEdit()
            CType(MouseHasEnteredAMarker.Tag, TaxiPoint).Type = TaxiPointType.ILS_Hold_Short
        End If
    End Sub

    Private Sub tsmiNormalPtType_Click(sender As Object, e As EventArgs) Handles tsmiNormalPtType.Click
        If MouseHasEnteredAMarker IsNot Nothing Then
            If TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
                cbTaxiPointType.SelectedIndex = 1
                bsTaxiPoints.EndEdit()
                CType(MouseHasEnteredAMarker.Tag, TaxiPoint).Type = TaxiPointType.Normal
            End If
        End If
    End Sub

    Private Sub tsmiParkingPtType_Click(sender As Object, e As EventArgs) Handles tsmiParkingPtType.Click
        If MouseHasEnteredAMarker IsNot Nothing Then
            If TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
                cbTaxiPointType.SelectedIndex = 5
                bsTaxiPoints.EndEdit()
                CType(MouseHasEnteredAMarker.Tag, TaxiPoint).Type = TaxiPointType.Parking
            End If
        End If
    End Sub

    Private Sub tsmiDeleteGate_Click(sender As Object, e As EventArgs) Handles tsmiDeleteGate.Click
        If MouseHasEnteredAMarker IsNot Nothing Then
            Try
                ' A Tag that is not a Gate makes CType throw, and the Catch only logs it. The gate
                ' is taken out of bsGates and CurAirport only.
                Dim gt As Gate = CType(MouseHasEnteredAMarker.Tag, Gate)
                If gt IsNot Nothing Then
                    bsGates.Remove(gt)
                    CurAirport.Gates.Remove(gt)
                End If
                bsGates.EndEdit()
                ' Gates are redrawn by hiding and then showing them all.
                HideGates()
                ShowGates()
            Catch ex As Exception
                Trace.WriteLine("" & ex.ToString())
                Trace.WriteLine(ex.ToString())
            End Try
        End If
    End Sub

    Private Sub tsmiAddPathFirstTaxiPt_Click(sender As Object, e As EventArgs) Handles tsmiAddPathFirstTaxiPt.Click
        ' StartTaxiPath is reset even when no point is under the mouse.
        StartTaxiPath = False
        If MouseHasEnteredAMarker IsNot Nothing AndAlso TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
            Dim tpt As TaxiPoint = CType(MouseHasEnteredAMarker.Tag, TaxiPoint)
            ' The new path copies its attributes from a Taxi-type path through this point if there
            ' is one, otherwise from the point's first path. A point with no paths leaves the new
            ' path's attributes unset.
            Dim basePath As TaxiPath = (From tp In tpt.TaxiPaths Where tp.Type = TaxiPathType.Taxi Select tp).FirstOrDefault
            If basePath Is Nothing Then
                basePath = tpt.TaxiPaths.ElementAtOrDefault(0)
            End If
            mSelectedTaxiPath = basePath
            bsTaxiPaths.Position = bsTaxiPaths.IndexOf(basePath)
            ' AddNew creates the path in the binding source only; it joins CurAirport when the
            ' second point is chosen.
            mcurrentTaxiPath = CType(bsTaxiPaths.AddNew(), TaxiPath)
            mcurrentTaxiPath.Airport = CurAirport
            If basePath IsNot Nothing Then
                mcurrentTaxiPath.Name = basePath.Name
                mcurrentTaxiPath.SurfaceType = basePath.SurfaceType
                mcurrentTaxiPath.Type = basePath.Type
                mcurrentTaxiPath.WeightLimit = basePath.WeightLimit
                mcurrentTaxiPath.Width = basePath.Width
            End If
            ' The point and the path are linked on both sides, so each collection stays in step
            ' with the other.
            mcurrentTaxiPath.TaxiPoints.Add(tpt)
            tpt.TaxiPaths.Add(mcurrentTaxiPath)
            MouseHasEnteredAMarker = Nothing
            ' The menu items switch to the second-point step only when a point was taken above.
            tsmiAddPathFirstTaxiPt.Enabled = False
            tsmiAddTaxiPathSecondTaxiPt.Enabled = True
            AddTaxiPath_SelectFirstPoint.Enabled = False
            AddTaxiPath_SelectSecondPoint.Enabled = True
        End If
    End Sub

    Private Sub tsmiAddTaxiPathSecondTaxiPt_Click(sender As Object, e As EventArgs) Handles tsmiAddTaxiPathSecondTaxiPt.Click
        StartTaxiPath = False
        If MouseHasEnteredAMarker IsNot Nothing Then
            If TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
                Dim tpt As TaxiPoint = CType(MouseHasEnteredAMarker.Tag, TaxiPoint)
                ' This step depends on mcurrentTaxiPath from the first-point handler; called first
                ' it would dereference Nothing.
                mcurrentTaxiPath.TaxiPoints.Add(tpt)
                tpt.TaxiPaths.Add(mcurrentTaxiPath)
                ' The menu items are reset so the next path again starts with its first point.
                tsmiAddPathFirstTaxiPt.Enabled = True
                tsmiAddTaxiPathSecondTaxiPt.Enabled = False
                AddTaxiPath_SelectFirstPoint.Enabled = True
                AddTaxiPath_SelectSecondPoint.Enabled = False
                CurAirport.TaxiPaths.Add(mcurrentTaxiPath)
                MakeAllPaths()
                MakeAllPoints()
                bsTaxiPaths.EndEdit()
                bsTaxiPoints.EndEdit()
                ' Once the list is refreshed, the new path is made current, so its details show in
                ' the bound controls.
                bsTaxiPaths.ResetBindings(False)
                bsTaxiPaths.Position = bsTaxiPaths.IndexOf(mcurrentTaxiPath)
            End If
        End If
    End Sub

    Private Sub tsmiRenamePath_Click(sender As Object, e As EventArgs) Handles tsmiRenamePath.Click
        If MouseHasEnteredARoute IsNot Nothing Then
            Try
                Dim path As TaxiPath = CType(MouseHasEnteredARoute.Tag, TaxiPath)
                If path Is Nothing Then
                    Exit Sub
                End If
                ' InputBox returns an empty string on Cancel, so the length check treats Cancel as
                ' no change.
                Dim newName As String = InputBox("", "")
                If newName.Length > 0 Then
                    ' Names are stored in upper case. The route's own Name is updated so the map
                    ' label matches without a redraw.
                    path.Name = newName.ToUpper()
                    MouseHasEnteredARoute.Name = path.Name
                    bsTaxiPaths.EndEdit()
                    bsTaxiPaths.ResetBindings(False)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' After the name box is edited, the map route whose Tag is the same path object takes the new
    ''' name.
    ''' </summary>
    Private Sub txtTaxiPathName_Validated(sender As Object, e As EventArgs) Handles txtTaxiPathName.Validated
        Dim curPath As TaxiPath = CType(bsTaxiPaths.Current, TaxiPath)
        If curPath IsNot Nothing AndAlso TaxiwayOverlay IsNot Nothing Then
            Dim rt As GMap.NET.WindowsForms.GMapRoute = TaxiwayOverlay.Routes.Where(Function(r) r.Tag Is curPath).FirstOrDefault
            If rt IsNot Nothing Then
                rt.Name = curPath.Name
            End If
        End If
    End Sub

    Private Sub tsmiSetPathTypeToTaxi_Click(sender As Object, e As EventArgs) Handles tsmiSetPathTypeToTaxi.Click
        If MouseHasEnteredARoute IsNot Nothing AndAlso TypeOf MouseHasEnteredARoute.Tag Is TaxiPath Then
            ' The path type handlers pair combo index 0 with Taxi, 1 with Runway and 2 with
            ' Parking, then set the entity's Type to match.
            cbTaxiPathType.SelectedIndex = 0
            bsTaxiPaths.EndEdit()
            CType(MouseHasEnteredARoute.Tag, TaxiPath).Type = TaxiPathType.Taxi
        End If
    End Sub

    Private Sub tsmiSetPathTypeToRunway_Click(sender As Object, e As EventArgs) Handles tsmiSetPathTypeToRunway.Click
        If MouseHasEnteredARoute IsNot Nothing Then
            If TypeOf MouseHasEnteredARoute.Tag Is TaxiPath Then
                cbTaxiPathType.SelectedIndex = 1
                bsTaxiPaths.EndEdit()
                CType(MouseHasEnteredARoute.Tag, TaxiPath).Type = TaxiPathType.Runway
            End If
        End If
    End Sub

    Private Sub ParkingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ParkingToolStripMenuItem.Click
        If MouseHasEnteredARoute IsNot Nothing Then
            If TypeOf MouseHasEnteredARoute.Tag Is TaxiPath Then
                cbTaxiPathType.SelectedIndex = 2
                bsTaxiPaths.EndEdit()
                CType(MouseHasEnteredARoute.Tag, TaxiPath).Type = TaxiPathType.Parking
            End If
        End If
    End Sub

End Class
