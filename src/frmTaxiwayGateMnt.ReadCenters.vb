' Imports center airspaces from an XML file on a background worker. Each qualifying child of the
' first PolygonParent element becomes an airspace of type 13 with its boundary points, and each
' ATCAirportName child becomes a center controller linked to that airspace and placed at the
' center of its boundary points. All records are first built in lists, with Ids continued from the
' highest stored ones. Old links, emptied type 13 airspaces and orphaned boundary points are then
' deleted by SQL, and the lists are bulk inserted. Progress reaches the labels through the shared
' centersLoaded field, and gTaxiMntImportInProgress stays set while the work runs.
Imports Organizer
Imports System.Xml
Imports System.ComponentModel
Imports System.Data.Entity
Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the XML file the worker reads. It must be set before bkgwkrReadCenters starts, since
    ''' DoWork ends at once when no file exists there.
    ''' </summary>
    Dim airportFileName As String
    ''' <summary>
    ''' Count shown by the bkgwkrReadMakeRwysXMLAirports progress handler at the end of this class.
    ''' </summary>
    Dim taxiwaysProcessed As Integer
    ''' <summary>
    ''' Airspaces read so far, written by the worker and shown by the progress handler. A value of 0
    ''' together with progress 0 makes that handler clear its labels.
    ''' </summary>
    Dim centersLoaded As Integer
    Dim userModifiedAirports As List(Of Airport)

    ''' <summary>
    ''' Every exception is caught at the end and shown in a message box rather than passed on, so
    ''' the RunWorkerCompleted handler always gets no error.
    ''' </summary>
    Private Sub bkgwkrReadCenters_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bkgwkrReadCenters.DoWork
        gTaxiMntImportInProgress = True
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' A missing file ends the work with no message. The flag set above is then cleared only by
        ' bkgwkrReadCenters_RunWorkerCompleted.
        If Not IO.File.Exists(airportFileName) Then Exit Sub
        Try
            worker.ReportProgress(0)
            centersLoaded = 0
            Dim airspaceList As New List(Of Airspace)
            Dim boundaryPointList As New List(Of BoundaryPoint)
            Dim airspaceControllerList As New List(Of AirspaceATCController)
            Dim highestControllerId As Integer = 0
            ' New airspaces and boundary points continue from the highest stored Ids, as the
            ' controllers do below: the bulk insert keeps the Ids it is given.
            Dim highestAirspaceId As Integer = mBaseDb.Airspaces.Select(Function(a) a.Id).OrderByDescending(Function(i) i).FirstOrDefault
            ' On an empty table FirstOrDefault gives 0, so the first new Id is 1. Controllers get
            ' the same result below through the Nothing check.
            Dim highestBoundaryPointId As Integer = mBaseDb.BoundaryPoints.Select(Function(b) b.Id).OrderByDescending(Function(i) i).FirstOrDefault
            ' Controllers linked to any airspace are removed here but committed only once the file
            ' is read, so a file that fails to read leaves them stored. The highest-Id lookup below
            ' still sees them, and new controller Ids continue from there.
            Dim deleteControllers = (From c In mBaseDb.ATCControllers Where c.Airspaces.Count > 0).ToList
            mBaseDb.ATCControllers.RemoveRange(deleteControllers)
            Dim userControllers = (From c In Me.mBaseDb.ATCControllers Where c.Type = ATCControllerType.Center AndAlso c.UserModified = True).ToList
            Dim lastRecord = mBaseDb.ATCControllers.OrderBy(Function(c) c.Id).ToList.LastOrDefault
            If lastRecord IsNot Nothing Then
                highestControllerId = lastRecord.Id
            End If
            Dim controllerList As New List(Of ATCController)
            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.Load(airportFileName)
            If xmlDoc IsNot Nothing Then
                ' Only children of the first PolygonParent element with more than one attribute
                ' become airspaces. Without a PolygonParent this throws, and the outer Catch shows
                ' the error instead of the completion message.
                Dim airspaces = (From a As XmlNode In xmlDoc.GetElementsByTagName("PolygonParent")(0).ChildNodes Where a.Attributes.Count > 1).ToList
                With airspaces
                    ' Chunk is about one hundredth of the airspaces. For example, 1000 airspaces
                    ' give chunk 10, with reports 1 to 100 at every tenth airspace. CInt rounds
                    ' halves to even, so 250 airspaces give chunk 2 and reports up to 125.
                    Dim chunk As Integer = CInt(.Count / 100)
                    ' Up to 50 airspaces round to 0, so chunk becomes the count and one report of
                    ' 1 is made after the last airspace. With no airspaces chunk stays 0, but the
                    ' loop never runs, so no Mod by zero happens.
                    If chunk = 0 Then chunk = .Count
                    Dim airspacesProcessed As Integer = 0
                    For Each p As XmlNode In .ToList
                        highestAirspaceId += 1
                        ' Every imported airspace gets type 13, which the cleanup SQL below uses
                        ' to pick this import's airspaces. A node without a Name attribute throws
                        ' and ends the import through the outer Catch.
                        Dim airspace = New Airspace With {.Id = highestAirspaceId, .Type = 13, .Name = p.Attributes("Name").Value}
                        airspaceList.Add(airspace)
                        Dim airspaceBoundaryPoints As New List(Of BoundaryPoint)
                        For Each c As XmlNode In p.ChildNodes
                            Select Case c.Name
                                Case "Polygon"
                                    Dim sLat As String = c.Attributes("Latitude").Value
                                    Dim sLon As String = c.Attributes("Longitude").Value
                                    ' Only the latitude is tested. When it is numeric, the
                                    ' longitude is also read with Val, which takes leading digits
                                    ' and gives 0 for text.
                                    If IsNumeric(sLat) Then
                                        airspace.CenterPoint = New GeoPoint(CSng(Val(sLat)), CSng(Val(sLon)))
                                    Else
                                        airspace.CenterPoint = New GeoPoint(CSng(Geo.DegLatToDec(sLat)), CSng(Geo.DegLonToDec(sLon)))
                                    End If
                                Case "ATCAirportName"
                                    Dim atts = c.Attributes
                                    highestControllerId += 1
                                    ' Attributes are read by position: the first is the frequency
                                    ' and the third the name, and the second is not read.
                                    Dim controller = New ATCController() With {.Id = highestControllerId,
                                                                                .Frequency = Val(atts(0).Value),
                                                                                .Type = ATCControllerType.Center,
                                                                                .Name = atts(2).Value, .UserModified = True}
                                    ' set the position after building the polygon list, see Dim center below
                                    controllerList.Add(controller)
                                    ' The link records this airspace's Id, which the check after
                                    ' the child loop uses to find controllers added for this
                                    ' airspace.
                                    Dim airspaceController = New AirspaceATCController With {.Airspace_Id = highestAirspaceId, .ATCController_Id = controller.Id}
                                    airspaceControllerList.Add(airspaceController)
                                Case "BoundaryPoint"
                                    Dim sLat As String = c.Attributes("Latitude").Value
                                    Dim sLon As String = c.Attributes("Longitude").Value
                                    Dim Lat As Double
                                    Dim Lon As Double
                                    If IsNumeric(sLat) Then
                                        ' Both paths pass the values through CSng, so coordinates
                                        ' keep only single precision though held in Doubles.
                                        Lat = CSng(Val(sLat))
                                        Lon = CSng(Val(sLon))
                                    Else
                                        Lat = CSng(Geo.DegLatToDec(sLat))
                                        Lon = CSng(Geo.DegLonToDec(sLon))
                                    End If
                                    highestBoundaryPointId += 1
                                    ' The polygon's points are joined by straight lines (the map draws a
                                    ' boundary point by its BoundaryVia).
                                    Dim boundaryPoint As New BoundaryPoint() With {.Id = highestBoundaryPointId, .Position_Latitude = Lat,
                                    .Position_Longitude = Lon, .AirspaceId = highestAirspaceId, .BoundaryVia = BoundaryCodeType.RHM}
                                    boundaryPointList.Add(boundaryPoint)
                                    airspaceBoundaryPoints.Add(boundaryPoint)
                            End Select

                        Next
                        airspacesProcessed += 1
                        ' Reports are made only on exact multiples of chunk. The value is the
                        ' number of chunks done, not a true percentage.
                        If airspacesProcessed Mod chunk = 0 Then
                            centersLoaded = airspacesProcessed
                            worker.ReportProgress(CInt(airspacesProcessed / chunk))
                        End If
                        ' The controller this airspace added (the last link is this airspace's)
                        ' is placed at the center of the airspace's boundary points.
                        If airspaceControllerList.Count > 0 AndAlso airspaceControllerList.Last.Airspace_Id = airspace.Id Then
                            ' set position for the controller
                            Dim center = GetBoundaryCenterPoint(airspaceBoundaryPoints)
                            ' update the last controller's setting, which relates to the airspace
                            controllerList.Last.Position = center

                            ' is there already an airspace centered at this location?
                            Dim dups = (From a In airspaceList Where a.CenterPoint.Latitude = center.Latitude AndAlso a.CenterPoint.Longitude = center.Longitude).ToList
                            ' An airspace with the same center already exists. The last link is
                            ' moved to it and the new airspace and its boundary points are dropped
                            ' from the insert lists.
                            If dups.Count > 0 Then
                                ' The match needs exact equality of both coordinates. When an
                                ' airspace has several ATCAirportName children, only the last
                                ' controller is positioned and relinked.
                                airspaceControllerList.Last.Airspace_Id = dups(0).Id
                                airspaceList.Remove(airspace)
                                boundaryPointList.RemoveAll(Function(b) b.AirspaceId = airspace.Id)
                            Else
                                ' With no duplicate, the airspace's center becomes the boundary
                                ' center, replacing any Polygon center read above. Airspaces
                                ' without a controller keep their Polygon center.
                                airspace.CenterPoint = center
                            End If
                        End If

                    Next
                    ' Sets the final count, since the last airspaces are not reported when the
                    ' count is not a multiple of chunk. For example, 1005 airspaces with chunk 10
                    ' report last at 1000.
                    centersLoaded = airspacesProcessed
                End With
                Try
                    worker.ReportProgress(99)
                    ' Commits the controller removals tracked at the start. The SQL and bulk
                    ' inserts below then work outside the context's change tracking.
                    Dim iRet As Integer = mBaseDb.SaveChanges
                    If mBaseDb.Database.Connection.State <> ConnectionState.Open Then
                        ' Opening the context's connection here keeps it open across the three SQL
                        ' commands that follow.
                        mBaseDb.Database.Connection.Open()
                    End If
                    ' Every link row is deleted, including links of airspaces that are not of type
                    ' 13, before the new links are inserted.
                    Dim commandText As String = "DELETE FROM AirspaceATCController;"
                    Dim r1 = mBaseDb.Database.ExecuteSqlCommand(commandText)
                    ' Type 13 airspaces with no boundary points left are removed. Those that still
                    ' have points stay stored beside the new ones.
                    commandText = "Delete From Airspaces where Airspaces.Type = 13 AND (SELECT count(*) from BoundaryPoints where BoundaryPoints.AirspaceId = Airspaces.Id) = 0"
                    Dim r2 = mBaseDb.Database.ExecuteSqlCommand(commandText)
                    ' Removes boundary points whose airspace no longer exists, including points of
                    ' airspaces deleted by the statement above.
                    commandText = "delete From dbo.BoundaryPoints where AirspaceId NOT in (select Id from Airspaces)"
                    Dim r3 = mBaseDb.Database.ExecuteSqlCommand(commandText)
                    Dim cs = mBaseDb.Database.Connection.ConnectionString
                    ' The insert order puts controllers and airspaces before the links that name
                    ' their Ids, and airspaces before their boundary points.
                    Me.BulkInsert(Of ATCController)(cs, "ATCControllers", controllerList)
                    Me.BulkInsert(Of Airspace)(cs, "Airspaces", airspaceList)
                    Me.BulkInsert(Of BoundaryPoint)(cs, "BoundaryPoints", boundaryPointList)
                    Me.BulkInsert(Of AirspaceATCController)(cs, "AirspaceATCController", airspaceControllerList)
                    worker.ReportProgress(100)
                    ' Called directly with no arguments inside this Try, so an error there is
                    ' traced and rethrown like the database steps.
                    bkgwkrReadAllTaxiways_RunWorkerCompleted()
                Catch ex As Exception
                    Trace.WriteLine("frmAirspaceMaintenance.bkgwkrReadAirspaces_DoWork: " & ex.ToString)
                    ' Rethrowing sends the error to the outer Catch, which shows it in place of
                    ' the completion message.
                    Throw
                End Try

            End If
            ' With a nonzero centersLoaded, progress 0 does not clear the labels. They show the
            ' final count with a zero step.
            worker.ReportProgress(0)
            gTaxiMntImportInProgress = False
            MsgBox("Center import completed.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Center Import")
        Catch ex As Exception
            Trace.WriteLine("frmTaxiwayGateMnt.bkgwkrReadCenters_DoWork: " & ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Center Import")
        End Try
    End Sub
    ''' <summary>
    ''' Runs for each ReportProgress call and reads centersLoaded directly, so the count shown is
    ''' whatever the worker has stored by then.
    ''' </summary>
    Private Sub Me_bkgwkrReadCentersProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bkgwkrReadCenters.ProgressChanged
        If e.ProgressPercentage = 0 Then
            If centersLoaded = 0 Then
                SetText("Taxiways: ", lblCentersPercentDone)
                SetText("Loaded: ", lblCentersDone)
                Exit Sub
            End If
        End If
        SetText("Taxiways: " & e.ProgressPercentage, lblCentersPercentDone)
        SetText("Loaded: " & centersLoaded, lblCentersDone)
    End Sub

    ''' <summary>
    ''' Runs after DoWork in every case, including the early return for a missing file, so the flag
    ''' and cursor are reset even when nothing was imported.
    ''' </summary>
    Private Sub bkgwkrReadCenters_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bkgwkrReadCenters.RunWorkerCompleted
        gTaxiMntImportInProgress = False
        SetCursor(Cursors.Default, Me)
    End Sub


    ''' <summary>
    ''' Shows the taxiwaysProcessed count. The reported percentage is not used, so the percent label
    ''' keeps only its prefix.
    ''' </summary>
    Private Sub bkgwkrReadMakeRwysXMLAirports_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bkgwkrReadMakeRwysXMLAirports.ProgressChanged
        SetText("Taxiways: ", lblTaxiwayPercentDone)
        SetText("Processed: " & taxiwaysProcessed, lblTaxiwaysProcessed)
    End Sub
    Private Sub bkgwkrReadMakeRwysXMLAirports_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bkgwkrReadMakeRwysXMLAirports.RunWorkerCompleted
        ' Clears the import flag once the taxiway worker finishes, whatever its result.
        gTaxiMntImportInProgress = False
        MsgBox("Taxiway import completed.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))
    End Sub

End Class
