' Loads one airport into the taxiway and gate editor and saves the user's edits to it. Pressing
' Enter in the ICAO box first saves or rolls back any pending changes in mBaseDb. It then fetches
' the airport from that database, or builds and stores a copy from the base tracking data if none
' exists. RefreshCurAirport then rebinds the lists and brings in runways that exist only in the
' tracking data. RefreshMap centres the map and aircraft marker on CurAirport, and SaveTaxiChanges
' saves, copies runway flags back into the tracking data and rebuilds the modified-airports list.
Imports System.Data.Entity
Imports System.Linq.Expressions
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Equin.ApplicationFramework

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created on the first RefreshMap call while overlayDefPlanes has no markers; later calls only
    ''' move it to the new airport.
    ''' </summary>
    Private gmapMarkerAC As GMapMarkerX
    ''' <summary>
    ''' Replaced on every RefreshMap call and holds the current airport's position as a map point.
    ''' </summary>
    Private GeoPtAC As GeoPoint
    ''' <summary>
    ''' Random heading from 0 to 358, because the upper bound of Random.Next is exclusive. It is
    ''' passed to the marker only when the marker is constructed.
    ''' </summary>
    Private mAzimuth As Integer

    Friend dataset As P2ADataModelContainer

    ''' <summary>
    ''' Disables second-point selection for a new taxi path, then redraws the map around CurAirport.
    ''' With no airport, only the taxiway points are hidden and the map stays where it was.
    ''' </summary>
    Private Sub RefreshMap()
        Me.AddTaxiPath_SelectSecondPoint.Enabled = False
        If (Me.CurAirport IsNot Nothing) Then

            Dim gPt As PointLatLng = New PointLatLng(
                Me.CurAirport.Position.Latitude, Me.CurAirport.Position.Longitude)
            GMapSetPosition(Me.GMap1, gPt)

            Me.GeoPtAC = New GeoPoint()
            Me.GeoPtAC.GMapPoint = gPt

            mAzimuth = mRandom.Next(0, 359)

            ' The marker and overlay are added only once; on later calls overlayDefPlanes already
            ' holds the marker, so only its position is updated.
            If Me.overlayDefPlanes.Markers.Count = 0 Then
                Me.gmapMarkerAC = New GMapMarkerX(Me.GeoPtAC.GMapPoint,
                                                  Me.gPlaneIconGoldOnGround,
                                                  18, Me.mAzimuth)

                GMapAddMarkerToOverlay(Me.GMap1, Me.overlayDefPlanes, Me.gmapMarkerAC)
                GMapAddOverlay(Me.GMap1, Me.overlayDefPlanes)

            Else
                Me.gmapMarkerAC.Position = Me.GeoPtAC.GMapPoint
            End If

            GMapSetZoom(Me.GMap1, 14)
            GMapRefresh(Me.GMap1)

            ' The button captions record the current state. A taxiway caption other than "Show
            ' Taxiways" means taxiways are showing, so they are redrawn for the new airport. A
            ' gate caption of "Hide Gates" means gates are showing.
            If Not Me.btnShowHideTaxiways.Text = "Show Taxiways" Then
                ShowTaxiwayPoints()
            Else
                HideTaxiwayPoints()
            End If
            If Me.btnShowHideGates.Text = "Hide Gates" Then
                ShowGates
            Else
                HideGates()
            End If

        Else
            HideTaxiwayPoints()
        End If

    End Sub

    ''' <summary>
    ''' Rebinds every list on the form to CurAirport, then looks up the same airport in the tracking
    ''' data to mark stored runways and add missing ones.
    ''' </summary>
    Sub RefreshCurAirport()
        If Me.CurAirport IsNot Nothing Then

            bsAirports.ResetBindings(False)

            chklbGateAirlines.Items.Clear()
            chklbGateAirlines.Items.AddRange(GetFavoriteAirlines.ToArray)
            chklbGateAirlines.DisplayMember = "Name"

            ' The airport's assigned airlines are sorted by name before being wrapped in a
            ' BindingListView for the gate airline list.
            Dim gA =
                (From gal In Me.CurAirport.AssignedAirlines Order By gal.Name
                 Select gal).ToList

            bsGateAirlines.DataSource = New BindingListView(Of Airline)(gA)

            comboAirlines.DisplayMember = "Name"

            bsGateAirlines.ResetBindings(False)

            bsGates.ResetBindings(False)
            ' Jumping to the last gate and back to 0 forces a position change, so current-item
            ' handlers fire for the first gate even if the position was already 0. This only works
            ' when there are at least two gates.
            bsGates.Position = bsGates.Count - 1
            bsGates.Position = 0
            bsTaxiPaths.ResetBindings(False)
            bsTaxiPoints.ResetBindings(False)

            ' If the tracking lookup by ICAO code finds nothing, the airport is matched by Id
            ' among the bound airports instead.
            Dim ap = FlightData.GetAirport(Me.CurAirport.ICAO_Code, False, True)
            If ap Is Nothing Then
                ap = (From aprt In bsAirports
                      Where aprt.Id = Me.CurAirport.Id).FirstOrDefault
            End If
            If ap Is Nothing Then
                MsgBox("Airport could not be found in tracked airport data. Is tracking data loaded?", CType(&H40000, MsgBoxStyle), "Airport not found")
                Exit Sub
            End If
            ' This only applies to a window airport outside the base context (the one the window
            ' saves, whose names would be stored with the star). Runways already stored get a
            ' trailing "*". The EndsWith check keeps repeated refreshes from adding a second star.
            If Not Me.CurAirport.baseDBContext Then
                ' Runways with Id 0 have not been stored yet, so only stored runways get a star.
                Dim ownRwys = (From rw In Me.CurAirport.Runways
                               Where Not rw.Id = 0).ToList
                For Each rw In ownRwys
                    Dim theOriginal As Runway = (From rwo In bsRunways
                                                 Where rwo.Id = rw.Id).FirstOrDefault
                    If theOriginal IsNot Nothing Then
                        If Not String.IsNullOrEmpty(theOriginal.Name) Then
                            If Not theOriginal.Name.EndsWith("*") Then theOriginal.Name &= "*"
                        End If
                    End If
                Next

                ' Runways with Id 0 in the tracking data are copied into CurAirport with both
                ' Landing and Takeoff set to True, and are written on the next SaveChanges.
                ' PatternAltitudeFt maps to PatternAltitude.
                For Each a As Runway In (From rw In ap.Runways
                               Where rw.Id = 0).ToList
                    Dim rwC As Runway = New Runway With {
                        .Airport_Id = Me.CurAirport.Id,
                        .Elevation = a.Elevation,
                        .Heading = a.Heading,
                        .Length = a.Length,
                        .MidPosition = a.MidPosition,
                        .Width = a.Width,
                        .PatternAltitude = a.PatternAltitudeFt,
                        .PatternDirection = a.PatternDirection,
                        .Position = a.Position,
                        .Name = a.Name,
                        .Landing = True,
                        .Takeoff = True,
                        .SurfaceType = a.SurfaceType,
                        .Type = a.Type
                    }
                    Me.CurAirport.Runways.Add(rwC)
                Next
                bsAirports.ResetBindings(False)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Enter switches the editor to the airport typed in txtICAO, first settling any pending
    ''' changes so they are not carried into the next airport.
    ''' </summary>
    Private Sub KeyDownICAO(sender As Object, e As KeyEventArgs) Handles txtICAO.KeyDown
        If e.KeyCode = Keys.Enter Then
            '- save changes first
            Try
                ' Yes saves and No rolls back. If either fails, the exception only goes to the
                ' trace log and the cursor is reset, and the new airport is still loaded.
                If mBaseDb.ChangeTracker.HasChanges() Then
                    SetCursor(Cursors.WaitCursor, Me)
                    If MsgBox("Have changes - save first?", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Unsaved Changes") = vbYes Then
                        mBaseDb.SaveChanges()
                    Else
                        FlightData.RollBackChanges(mBaseDb)
                    End If
                    SetCursor(Cursors.Default, Me)
                End If
            Catch ex As Exception
                SetCursor(Cursors.Default, Me)
                Diagnostics.Trace.WriteLine("Save by Enter: " & ex.ToString)
            End Try

            ' The form's database comes first; the tracking data is copied only when it has no
            ' airport with this code.
            Me.CurAirport = FetchAptFromSQL(Me.txtICAO.Text)
            If CurAirport Is Nothing Then

                ' Get base tracking db
                Dim prt = FlightData.GetAirportWithRwysTaxiwysGates(Me.txtICAO.Text)

                If prt IsNot Nothing Then
                    ' Collects the taxi points created so far, keyed by exact latitude and
                    ' longitude, so paths sharing a point refer to one TaxiPoint. For example, if
                    ' path A ends and path B starts at the same coordinates, one point is added to
                    ' the airport and both paths reference it.
                    Dim newTaxiPts As List(Of TaxiPoint) = New List(Of TaxiPoint)

                    Dim newAp As Airport = New Airport With {
                        .City = prt.City,
                        .Country = prt.Country,
                        .CountryCode = prt.CountryCode,
                        .Elevation = prt.Elevation,
                        .ICAO_Code = prt.ICAO_Code,
                        .MagVar = prt.MagVar,
                        .Name = prt.Name,
                        .Position = prt.Position,
                        .State = prt.State,
                        .TransitionAltitude = prt.TransitionAltitude
                    }

                    ' add the paths
                    For Each tp In prt.TaxiPaths
                        Dim newTp As TaxiPath = New TaxiPath With {
                            .Name = tp.Name,
                            .RwyName = tp.RwyName,
                            .SurfaceType = tp.SurfaceType,
                            .Type = tp.Type,
                            .WeightLimit = tp.WeightLimit,
                            .Width = tp.Width
                        }
                        For Each tpp In tp.TaxiPoints

                            Dim theTp = (From ntp In newTaxiPts
                                         Where ntp.Position.Latitude = tpp.Position.Latitude AndAlso
                                            ntp.Position.Longitude = tpp.Position.Longitude).FirstOrDefault

                            If theTp Is Nothing Then
                                theTp = New TaxiPoint With {
                                    .Heading = tpp.Heading,
                                    .Name = tpp.Name,
                                    .ParkType = tpp.ParkType,
                                    .Position = tpp.Position,
                                    .PushbackType = tpp.PushbackType,
                                    .Radius = tpp.Radius,
                                    .Reverse = tpp.Reverse,
                                    .Type = tpp.Type
                                }
                                newTaxiPts.Add(theTp)
                                newAp.TaxiPoints.Add(theTp)
                            End If

                            ' The point is added to the path whether it was just created or found
                            ' in newTaxiPts, which keeps each path's point order.
                            newTp.TaxiPoints.Add(theTp)
                        Next

                        newAp.TaxiPaths.Add(newTp)
                    Next

                    ' add the runways
                    For Each rw In prt.Runways
                        Dim newRw As Runway = New Runway With {
                            .Elevation = rw.Elevation,
                            .Heading = rw.Heading,
                            .Landing = rw.Landing,
                            .Length = rw.Length,
                            .MidPosition = rw.MidPosition,
                            .Name = rw.Name,
                            .PatternAltitude = rw.PatternAltitudeFt,
                            .PatternDirection = rw.PatternDirection,
                            .Position = rw.Position,
                            .SurfaceType = rw.SurfaceType,
                            .Takeoff = rw.Takeoff,
                            .Type = rw.Type,
                            .Width = rw.Width
                        }
                        newAp.Runways.Add(newRw)
                    Next

                    ' add the gates

                    For Each gt In prt.Gates
                        Dim newGt As Gate = New Gate With {
                            .AircraftType = gt.AircraftType,
                            .GateName = gt.GateName,
                            .Name = gt.Name,
                            .Position = gt.Position,
                            .Type = gt.Type
                        }
                        ' Null airline entries are skipped, and StoreAirlineCodes runs only when
                        ' at least one airline remains.
                        For Each al In gt.AssignedAirlines
                            If Not al Is Nothing Then
                                newGt.AssignedAirlines.Add(al)
                            End If
                        Next
                        If newGt.AssignedAirlines.Count > 0 Then
                            newGt.StoreAirlineCodes()
                        End If
                        newAp.Gates.Add(newGt)
                    Next

                    Me.mBaseDb.Airports.Add(newAp)
                    mBaseDb.SaveChanges()
                    ' Refetching after the save makes CurAirport the stored entity with its
                    ' generated Ids, rather than the in-memory object built above.
                    Me.CurAirport = FetchAptFromSQL(Me.txtICAO.Text)
                End If

            End If

            ' When the code matches neither source, CurAirport stays Nothing and the form is not
            ' rebound.
            If (Me.CurAirport IsNot Nothing) Then
                RefreshCurAirport()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Text updates from other threads are marshalled to the label's thread by invoking this same
    ''' method through a SetTextCallback delegate, which then takes the direct branch.
    ''' </summary>
    Private Sub SetText(ByVal [text] As String, ld As Label)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If ld.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetText)
            ld.Invoke(d, New Object() {[text], ld})
        Else
            ld.Text = [text]
        End If
    End Sub


    ''' <summary>
    ''' Toggles on _taxiwaysDisplayed rather than on the caption. Hiding also clears TaxiwayOverlay,
    ''' and showing switches to the wait cursor while the points are drawn.
    ''' </summary>
    Private Sub btnShowTaxiways_Click_1(sender As Object, e As EventArgs) Handles btnShowHideTaxiways.Click
        If Me._taxiwaysDisplayed Then
            Me.HideTaxiwayPoints()
            GMapClearOverlay(GMap1, Me.TaxiwayOverlay)
        Else
            SetCursor(Cursors.WaitCursor, Me)
            ShowTaxiwayPoints()
            SetCursor(Cursors.Default, Me)
        End If
    End Sub

    ''' <summary>
    '''     Save changes to the taxiway/gates database. 
    '''     Executed by pressing the btnSaveTaxiway button.
    ''' </summary>
    Private Sub SaveTaxiChanges(sender As Object, e As EventArgs) Handles btnSaveTaxiway.Click
        ' Committing the gate list's pending edit first lets ChangeTracker see it before
        ' HasChanges is checked below.
        bsGates.EndEdit()

        If CurAirport Is Nothing Then
            Dim result As MsgBoxResult =
                MsgBox("No airport is selected to save to; use the 'ICAO Code' text box to enter a four-character ICAO code for an airport.",
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle),
                       "No Airport Selected")
            Exit Sub
        Else
            If CurAirport IsNot Nothing Then
                ' Saving is refused while either the landing or the takeoff runway list is empty,
                ' so unsaved edits stay pending until a runway is flagged.
                If CurAirport.LandingRunways.Count = 0 OrElse CurAirport.TakeoffRunways.Count = 0 Then
                    Dim result As MsgBoxResult =
                        MsgBox("There are no run ways flagged for landing or takeoff. Landings and takeoffs are disallowed at this airport." &
                                   vbCrLf & "Add a runway to continue.",
                                   MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle),
                                   "No Runways Available")
                    Exit Sub
                End If
            End If
        End If

        ' With no pending changes, nothing is saved and the modified list is left as is; the three
        ' lists are still rebound.
        If mBaseDb.ChangeTracker.HasChanges() Then
            ' The airport is marked modified in the same save, so it is listed below.
            If CurAirport IsNot Nothing Then CurAirport.UserModified = True
            mBaseDb.SaveChanges()

            If CurAirport IsNot Nothing Then
                ' After the save, each runway's Landing, Takeoff and UserModified values are
                ' copied to the tracking airport's runway with the same Id. This keeps the
                ' tracking data in step without a reload.
                Dim a = FlightData.GetAirport(CurAirport.ICAO_Code)
                For Each rw In CurAirport.Runways
                    Dim ownRw = (From arw In a.Runways
                                 Where arw.Id = rw.Id).FirstOrDefault
                    If ownRw IsNot Nothing Then
                        ownRw.Landing = rw.Landing
                        ownRw.Takeoff = rw.Takeoff
                        ownRw.UserModified = rw.UserModified

                    End If
                Next
            End If

            ' Clearing DataSource first makes the binding source drop the old list before the new
            ' query result, which lists only airports flagged UserModified, sorted by ICAO code.
            Me.bsModifiedAirports.DataSource = Nothing
            Me.bsModifiedAirports.DataSource =
                (From ap In mBaseDb.Airports
                 Order By ap.ICAO_Code
                 Where ap.UserModified = True
                 Select ap).ToList
            lbModifiedAirports.DisplayMember = "ICAO_Code"

            bsModifiedAirports.ResetBindings(False)

        End If
        ' Rebinding after a save lets the lists show the Ids and values written by SaveChanges.
        bsTaxiPaths.ResetBindings(False)
        bsTaxiPoints.ResetBindings(False)
        bsGates.ResetBindings(False)
    End Sub

End Class
