Imports GMap.NET.MapProviders
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class frmTaxiwayGateMnt
    Inherits Form

#Region "Handling the mouse"

    Private Sub GMap1_OnMarkerEnter(item As GMapMarker) Handles GMap1.OnMarkerEnter
        ' While blnReturnFromEditOnMap is set, hovering changes neither the tracked marker nor the
        ' context menu.
        If blnReturnFromEditOnMap Then Exit Sub
        MouseHasEnteredAMarker = item
        ' A tag that is neither TaxiPoint nor Gate still records the marker but leaves the current
        ' menu.
        If TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
            ' Set the context menu strip to a taxi point menu
            GMapSetContextMenuStrip(GMap1, cmTaxiPt)
        ElseIf TypeOf MouseHasEnteredAMarker.Tag Is Gate Then
            ' Set the context menu strip to a Gate menu
            GMapSetContextMenuStrip(GMap1, cmGate)
        End If
    End Sub

    Private Sub GMap1_OnMarkerLeave(item As GMapMarker) Handles GMap1.OnMarkerLeave
        ' Like OnMarkerEnter, leaving a marker is ignored during a return from map editing.
        If blnReturnFromEditOnMap Then Exit Sub
        ' mouse has left a marker
        MouseHasEnteredAMarker = Nothing
        ' Set the context menu strip to a map menu
        GMapSetContextMenuStrip(GMap1, cmMap)
    End Sub

    Private Sub GMap1_OnRouteEnter(item As GMapRoute) Handles GMap1.OnRouteEnter
        ' mouse has entered a route
        MouseHasEnteredARoute = item
        ' show the route name near the mouse position
        ' Get the mouse position in Screen reference frame
        Dim mPosition As Point = GMap1.PointToClient(MousePosition)
        ' Convert it to the GMap1 internal reference frame and put it a bit lower and shifted on the left ...
        Dim mNamePosition As New PointLatLng(GMapFromLocalXYToPtLatLng(GMap1, CInt(mPosition.X - item.Name.Length * 12 / 2 - 12), mPosition.Y + 15).Lat, GMapFromLocalXYToPtLatLng(GMap1, CInt(mPosition.X - (item.Name.Length * 12) / 2 - 12), mPosition.Y + 15).Lng)
        ' ... create the marker for the Taxiway Name ...
        TaxiPathNameMarker = New GMapMarkerText(mNamePosition, item.Name, New Font("Arial", 12, FontStyle.Bold), Brushes.Black, True, Color.White)
        ' ... and add it
        GMapAddMarkerToOverlay(GMap1, overlayAdditional, TaxiPathNameMarker)
        ' Refresh the map
        GMap1.Refresh()
        ' Set the context menu strip
        GMapSetContextMenuStrip(GMap1, cmTaxiPath)
    End Sub

    Private Sub GMap1_OnRouteLeave(item As GMapRoute) Handles GMap1.OnRouteLeave
        ' mouse has left a route
        MouseHasEnteredARoute = Nothing
        ' Delete the temporary marker used to display the Taxiway Name
        GMapClearOverlayMarkers(GMap1, overlayAdditional)
        ' Set the context menu strip
        GMapSetContextMenuStrip(GMap1, cmMap)

    End Sub

    ''' <summary>
    ''' The previous path is unhighlighted before GMapSelectPath, while _TaxiPath
    ''' still refers to it.
    ''' </summary>
    Private Sub GMap1_OnRouteClick(item As GMapRoute, e As MouseEventArgs) Handles GMap1.OnRouteClick
        ' Disable the highlight of the previous item
        If _TaxiPath IsNot Nothing Then
            If chkHightlightTaxiway.Checked Then UnHighlightCurrentTaxiwayPoints()
            GMapSelectSinglePath(_TaxiPath)
        End If
        ' Set the current edited TaxiPath
        GMapSelectPath(CType(item.Tag, TaxiPath))
        ' Highlight the Taxiway
        If chkHightlightTaxiway.Checked Then HighlightCurrentTaxiwayPoints()
    End Sub

#End Region

#Region "To UN/HighLight Taxiways Points of the current TaxiPath"

    Private Sub HighlightCurrentTaxiwayPoints()
        ' highlight the current TaxiPath if there is a current selected path
        If _TaxiPath IsNot Nothing Then
            ' Takes the tags of every route except the current one's. ToList gives a snapshot, so
            ' the loop does not enumerate the live Routes collection.
            Dim lsroutes = (From r In TaxiwayOverlay.Routes Where r.Tag IsNot _TaxiPath Select r.Tag).ToList
            For Each RPath As Object In lsroutes
                ' Skips the current path a second time, by tag equality rather than by route
                ' reference.
                If Not RPath.Equals(_TaxiPath) Then
                    HighlightPointsForCurrentTaxiway(CType(RPath, TaxiPath))
                End If
            Next
            GMapRefresh(GMap1)
        End If
    End Sub

    ''' <summary>
    ''' Only paths listed in hCurrentTaxiPathsselected are restored. The list is then emptied, so a
    ''' second call only refreshes the map.
    ''' </summary>
    Private Sub UnHighlightCurrentTaxiwayPoints()
        ' unhighlight the current TaxiPath if there is a current selected path
        For Each RPath As TaxiPath In hCurrentTaxiPathsselected
            UnHighlightPointsForCurrentTaxiway(RPath)
        Next
        hCurrentTaxiPathsselected.Clear()
        GMapRefresh(GMap1)
    End Sub

#End Region

#Region "To add to a TaxiPath, a TaxiPoint (normal point or end point) or a Gate"

#Region "To add to an existing TaxiPath a TaxiPoint (normal point or end point) Or a Gate "
    ''' <summary>
    ''' Replaces the marker with a yellow dot that keeps the same position, tooltip and tag. The old
    ''' marker is removed from the overlay, so callers must keep the returned one.
    ''' </summary>
    Private Function AddTaxiPointToGMap(ByVal moMarker As GMarkerGoogle) As GMarkerGoogle
        ' To add a TaxiPoint to an existing taxipath know by its marker on the map
        ' ----------------------------------------------------------------
        ' Create a yellow dot marker to replace the old one
        Dim newMarker = New GMarkerGoogle(moMarker.Position, GMarkerGoogleType.yellow_dot) With {.ToolTipText = moMarker.ToolTipText}
        newMarker.Tag = moMarker.Tag
        Dim myMarker = newMarker
        ' Get rid of the old marker
        GMapRemoveMarkerFromOverlay(GMap1, TaxiwayOverlay, moMarker)
        ' Add the new marker
        GMapAddMarkerToOverlay(GMap1, TaxiwayOverlay, myMarker)
        ' Return the new marker
        Return myMarker
    End Function

    Private Function AddTaxiPointToGMap(MyTPt As TaxiPoint) As GMarkerGoogle
        ' To add a TaxiPoint to an existing taxipath not yet displayed in the map
        ' let's find the marker in the overlay
        Dim mrk = (From m In TaxiwayOverlay.Markers Where m.Tag Is MyTPt Select m).FirstOrDefault
        If mrk IsNot Nothing Then Return AddTaxiPointToGMap(CType(mrk, GMarkerGoogle))
        Return Nothing
    End Function

    Private Function AddGateToGMap(ByVal moMarker As GMarkerGoogle) As GMarkerGoogle
        ' To add a gate to an existing taxipath know by its marker on the map
        ' ----------------------------------------------------------------
        ' Create a pink dot marker to replace the old one
        Dim newMarker = New GMarkerGoogle(moMarker.Position, GMarkerGoogleType.pink_dot) With {.ToolTipText = moMarker.ToolTipText}
        newMarker.Tag = moMarker.Tag
        Dim myMarker = newMarker
        ' Get rid of the old marker
        GMapRemoveMarkerFromOverlay(GMap1, GateOverlay, moMarker)
        ' Add the new marker
        GMapAddMarkerToOverlay(GMap1, GateOverlay, myMarker)
        ' Return the new marker
        Return myMarker
    End Function

    Private Function AddGateToGMap(MyGate As Gate) As GMarkerGoogle
        ' To add a Gate to an existing taxipath not yet displayed in the map
        ' let's find the marker in the overlay
        Dim mrk = (From m In GateOverlay.Markers Where m.Tag Is MyGate Select m).FirstOrDefault
        If mrk IsNot Nothing Then Return AddGateToGMap(CType(mrk, GMarkerGoogle))
        Return Nothing
    End Function

#End Region
#End Region

#Region "To Link an Object to a GMap Marker"

    ''' <summary>
    ''' Selects the gate's row and swaps its marker for a blue dot. The returned marker replaces the
    ''' one passed in.
    ''' </summary>
    Private Function LinkGateData(ByVal moMarker As GMarkerGoogle) As GMarkerGoogle
        ' To Link a Marker to a Gate and bind the Gate table by setting the position to the corresponding row
        ' -------------------------------------
        bsGates.Position = bsGates.IndexOf(moMarker.Tag)
        ' create a new marker as a blue dot
        Dim newMarker = New GMarkerGoogle(moMarker.Position, GMarkerGoogleType.blue_dot) With {.ToolTipText = moMarker.ToolTipText}
        newMarker.Tag = moMarker.Tag
        Dim myMarker = newMarker
        ' Replace the marker in the gate overlay
        GMapRemoveMarkerFromOverlay(GMap1, GateOverlay, moMarker)
        GMapAddMarkerToOverlay(GMap1, GateOverlay, myMarker)
        ' Set the current gate
        mcurGate = CType(moMarker.Tag, Gate)
        Return myMarker
    End Function

    Private Function LinkGateData(ByVal MyGate As Gate) As GMarkerGoogle
        ' To Link a Marker to a Gate just by giving the Gate object as parameter
        ' -------------------------------------
        Dim mrk = (From m In GateOverlay.Markers Where m.Tag Is MyGate Select m).FirstOrDefault
        If mrk IsNot Nothing Then Return LinkGateData(CType(mrk, GMarkerGoogle))
        Return Nothing
    End Function

#End Region

#Region "To handle the taxipoint and path creation or modification"

    Private Sub tsmiAddTaxiPoint_Click(sender As Object, e As EventArgs) Handles MoveAircraftToHereToolStripMenuItem.Click
        ' Move the aircraft to the clicked position with a random heading
        GeoPtAC.GMapPoint = GMap1PosPrev
        ' Next has an exclusive upper bound, so the heading is 0 to 358.
        mAzimuth = mRandom.Next(0, 359)
        ' Call the function to set the aircraft position on the map
        SetTaxiwayPointLocation()
    End Sub

    Private Sub SetTaxiwayPointLocation()
        ' Create the aircraft marker if it does not exist yet
        If gmapMarkerAC Is Nothing Then
            gmapMarkerAC = New GMapMarkerX(GeoPtAC.GMapPoint, gPlaneIconGoldOnGround, 18, mAzimuth)
            GMapAddMarkerToOverlay(GMap1, overlayDefPlanes, gmapMarkerAC)
            GMapAddOverlay(GMap1, overlayDefPlanes)
        End If
        ' Update the aircraft position and heading
        gmapMarkerAC.Position = GeoPtAC.GMapPoint
        gmapMarkerAC.Bearing = mAzimuth
        ' Recomputes the marker's on-screen position after Position and Bearing change.
        GMapUpdateMarkerLocalPosition(GMap1, gmapMarkerAC)
    End Sub

    Private Sub tsmiSetCurrentTaxiingPositionFromHere_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetTaxiToPosition_ToolStripMenuItem.Click

        Dim newGeoPos As New GeoPoint
        newGeoPos.SetFromGMAPPointLatLon(GMap1PosPrev)
        currentPosition = newGeoPos

    End Sub

    Private Sub tsmiSetCurrentTakeoffRunwayFromHere_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetActiveRunwayToolStripMenuItem.Click

        Dim newGeoPos As New GeoPoint
        newGeoPos.SetFromGMAPPointLatLon(GMap1PosPrev)
        FromRwy = CurAirport.GetNearestRunway(newGeoPos)
        ' Choosing a runway discards any selected taxi position. Choosing a position does not
        ' clear the runway.
        currentPosition = Nothing

    End Sub

    ''' <summary>
    ''' There are three cases: start on a hovered marker, split a hovered route, or start on empty
    ''' map.
    ''' </summary>
    Private Sub AddTaxiPath_SelectFirstPoint_Click(sender As Object, e As EventArgs) Handles AddTaxiPath_SelectFirstPoint.Click
        StartTaxiPath = False
        ' if on a point, set the first final end point
        If MouseHasEnteredAMarker IsNot Nothing AndAlso TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
            ' get the TaxiPoint from the marker
            Dim tp As TaxiPoint = CType(MouseHasEnteredAMarker.Tag, TaxiPoint)
            ' Retrieve first coming taxipath
            Dim newPath = (From tppaths As TaxiPath In tp.TaxiPaths Where tppaths.Airport IsNot Nothing Select tppaths).FirstOrDefault
            ' if no path found, get the first existing path
            If newPath Is Nothing Then newPath = tp.TaxiPaths.ElementAtOrDefault(0)
            ' Add a new path
            mcurrentTaxiPath = CType(bsTaxiPaths.AddNew, TaxiPath)
            mcurrentTaxiPath.Airport = CurAirport
            If newPath IsNot Nothing Then
                mcurrentTaxiPath.Name = newPath.Name
                mcurrentTaxiPath.SurfaceType = newPath.SurfaceType
                mcurrentTaxiPath.Type = newPath.Type
                mcurrentTaxiPath.WeightLimit = newPath.WeightLimit
                mcurrentTaxiPath.Width = newPath.Width
            End If
            ' Add a taxiPoint
            mcurrentTaxiPath.TaxiPoints.Add(tp)
            ' Both sides of the link are kept in step: the path lists the point and the point
            ' lists the path.
            tp.TaxiPaths.Add(mcurrentTaxiPath)
            ' Reset selected marker
            MouseHasEnteredAMarker = Nothing
            ' Handling a click to start a new path from a point of an existing path
        ElseIf MouseHasEnteredARoute IsNot Nothing Then
            ' Get the click position as Geopoint
            Dim newGeoPos As New GeoPoint With {.GMapPoint = GMap1PosPrev}
            ' Create a New taxiPoint with this position
            Dim tp As TaxiPoint = AddNewTaxiPoint(CType(MouseHasEnteredARoute.Tag, TaxiPath), newGeoPos, TaxiPointType.Normal)
            ' Add to Airport
            CurAirport.TaxiPoints.Add(tp)
            ' Get the existing path
            Dim thisPath = CType(MouseHasEnteredARoute.Tag, TaxiPath)
            ' Add a new path
            mcurrentTaxiPath = CType(bsTaxiPaths.AddNew, TaxiPath)
            mcurrentTaxiPath.Airport = CurAirport
            mcurrentTaxiPath.Name = thisPath.Name
            mcurrentTaxiPath.SurfaceType = thisPath.SurfaceType
            mcurrentTaxiPath.Type = thisPath.Type
            mcurrentTaxiPath.WeightLimit = thisPath.WeightLimit
            mcurrentTaxiPath.Width = thisPath.Width
            ' add a point
            mcurrentTaxiPath.TaxiPoints.Add(tp)
            tp.TaxiPaths.Add(mcurrentTaxiPath)
            ' Reset Mouse has entered A Route
            MouseHasEnteredARoute = Nothing
        Else
            ' create a new taxiPoint
            Dim tp As TaxiPoint = CType(bsTaxiPoints.AddNew, TaxiPoint)
            tp.Airport = CurAirport
            tp.Position = New GeoPoint() With {.GMapPoint = GMap1PosPrev}
            tp.Reverse = False
            tp.Type = TaxiPointType.Normal
            CurAirport.TaxiPoints.Add(tp)
            ' Create a new path
            mcurrentTaxiPath = CType(bsTaxiPaths.AddNew, TaxiPath)
            mcurrentTaxiPath.Airport = CurAirport
            mcurrentTaxiPath.Name = "New Taxipath"
            mcurrentTaxiPath.SurfaceType = SurfaceType.Concrete
            mcurrentTaxiPath.Type = TaxiPathType.Taxi
            mcurrentTaxiPath.WeightLimit = 500000
            mcurrentTaxiPath.Width = 25
            ' add a point to the path
            mcurrentTaxiPath.TaxiPoints.Add(tp)
            tp.TaxiPaths.Add(mcurrentTaxiPath)
        End If
        ' Enable the menu item to set the second point
        tsmiAddPathFirstTaxiPt.Enabled = False
        tsmiAddTaxiPathSecondTaxiPt.Enabled = True
        AddTaxiPath_SelectFirstPoint.Enabled = False
        AddTaxiPath_SelectSecondPoint.Enabled = True
    End Sub

    ''' <summary>
    ''' mcurrentTaxiPath comes from AddTaxiPath_SelectFirstPoint_Click. Each branch appends the end
    ''' point to it.
    ''' </summary>
    Private Sub AddTaxiPath_SelectSecondPoint_Click(sender As Object, e As EventArgs) Handles AddTaxiPath_SelectSecondPoint.Click
        StartTaxiPath = False
        ' if on a point, set the final end point
        If MouseHasEnteredAMarker IsNot Nothing AndAlso TypeOf MouseHasEnteredAMarker.Tag Is TaxiPoint Then
            ' get the TaxiPoint from the marker
            Dim tp As TaxiPoint = CType(MouseHasEnteredAMarker.Tag, TaxiPoint)
            ' Add the taxipoint to the path
            mcurrentTaxiPath.TaxiPoints.Add(tp)
            tp.TaxiPaths.Add(mcurrentTaxiPath)
            ' Handling a click to end a new path on a point of an existing path
        ElseIf MouseHasEnteredARoute IsNot Nothing Then
            ' Get the click position as Geopoint
            Dim newGeoPos As New GeoPoint With {.GMapPoint = GMap1PosPrev}
            ' Create a New taxiPoint with this position
            Dim tp As TaxiPoint = AddNewTaxiPoint(CType(MouseHasEnteredARoute.Tag, TaxiPath), newGeoPos, TaxiPointType.Normal)
            ' Add to Airport
            CurAirport.TaxiPoints.Add(tp)
            ' Add the taxipoint to the path
            mcurrentTaxiPath.TaxiPoints.Add(tp)
            tp.TaxiPaths.Add(mcurrentTaxiPath)
        Else
            ' create a new taxiPoint
            Dim tp As TaxiPoint = mBaseDb.TaxiPoints.Create()
            With tp
                .Airport = CurAirport
                .Position = New GeoPoint() With {.GMapPoint = GMap1PosPrev}
                .Reverse = False
                .Type = TaxiPointType.Normal
            End With
            ' This point is created by the context, as the listed ones are, and then added, unlike the
            ' AddNew call in the first step.
            Dim newrow = bsTaxiPoints.Add(tp)
            CurAirport.TaxiPoints.Add(tp)
            ' Add the taxipoint to the new path
            mcurrentTaxiPath.TaxiPoints.Add(tp)
            tp.TaxiPaths.Add(mcurrentTaxiPath)
        End If
        ' Enable the menu item to set the first point
        tsmiAddPathFirstTaxiPt.Enabled = True
        tsmiAddTaxiPathSecondTaxiPt.Enabled = False
        AddTaxiPath_SelectFirstPoint.Enabled = True
        AddTaxiPath_SelectSecondPoint.Enabled = False
        ' Add the path to the Airport
        CurAirport.TaxiPaths.Add(mcurrentTaxiPath)
        ' Save the new taxipath data into the database
        bsTaxiPaths.EndEdit()
        bsTaxiPoints.EndEdit()
        ' Add the new point on the map
        MakeAllPoints()
        ' Display routes for all points in the overlay marked with a TaxiPoint tag
        MakeAllPaths()
        ' Refresh the binding to sync its data in the controls
        bsTaxiPaths.ResetBindings(False)
        ' Set the binding position to the object
        bsTaxiPaths.Position = bsTaxiPaths.IndexOf(mcurrentTaxiPath)
    End Sub

    Private Sub tsmiAsFirstPointOfTaxipath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Does nothing unless the mouse is over a route.
        If MouseHasEnteredARoute IsNot Nothing Then
            AddNewTaxiPoint(CType(MouseHasEnteredARoute.Tag, TaxiPath), New GeoPoint() With {.GMapPoint = GMap1PosPrev}, TaxiPointType.Normal)
        End If

    End Sub

#End Region

End Class
