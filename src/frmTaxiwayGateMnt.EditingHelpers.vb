Imports System.IO
Imports System.Xml.Serialization
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

''' <summary>
''' Fields and helpers the other pieces of the taxiway and gate maintenance window use: the map
''' overlays InitGMap creates, the import state, the gate filters and the redraw routines.
''' </summary>
Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

#Region "Map overlays, images and hover state"

    ' Created in InitGMap beside TaxiwayOverlay and GateOverlay.
    Private overlayDefPlanes As GMapOverlay
    Private overlayOnlyOnePlane As GMapOverlay
    Private overlayRunways As GMapOverlay
    Private overlayImportedAreas As GMapOverlay
    Private overlayAdditional As GMapOverlay

    ' Aircraft icons, loaded in InitGMap from the resources.
    Private gPlaneIconGoldAirborne As Bitmap
    Private gPlaneIconGoldOnGround As Bitmap

    ''' <summary>
    ''' While True, entering or leaving a marker changes neither the hovered marker nor the
    ''' context menu.
    ''' </summary>
    Private blnReturnFromEditOnMap As Boolean

    ''' <summary>
    ''' The text marker showing the name of the hovered taxi path.
    ''' </summary>
    Private TaxiPathNameMarker As GMapMarker

    ''' <summary>
    ''' The paths whose points HighlightPointsForCurrentTaxiway has highlighted.
    ''' </summary>
    Private hCurrentTaxiPathsselected As New List(Of TaxiPath)

#End Region

#Region "Import state"

    Private Const IMPORT_GATES As Integer = 1
    Private Const IMPORT_TAXIWAYS As Integer = 2
    Private Const IMPORT_CENTERS As Integer = 3

    ''' <summary>
    ''' What StartImportWorkers, DoImportFromFile and DoExportTaxiways act on (one of the IMPORT_
    ''' constants; 0 when nothing is pending).
    ''' </summary>
    Private importMode As Integer

    ''' <summary>
    ''' The airport folder of a single-airport import or export; Nothing for all airports.
    ''' </summary>
    Private selectedAirportFolder As String

    ''' <summary>
    ''' Ask before reloading the gates of all airports.
    ''' </summary>
    Private showImportWarning As Boolean = True

    ''' <summary>
    ''' The simulator the scenery is imported from, as one of the SIM_ names below.
    ''' </summary>
    Private m_simulatorImportFolder As String

    ' The simulator names, as gSimVersion holds them.
    Private Const SIM_P3D As String = P2ASimVersions.P3D
    Private Const SIM_MSFS As String = P2ASimVersions.MSFS2020
    Private Const SIM_FSX As String = P2ASimVersions.FSX
    Private Const SIM_XPLANE As String = P2ASimVersions.XP

    ' The scenery files an import folder must hold ("flight1.cfg and flight1.bgl").
    Private Const CFGFileName As String = "\flight1.cfg"
    Private Const BGLFileName As String = "\flight1.bgl"

    ' Runway name labels use the same font as the taxiway name labels.
    Private Const P2A_FONT_GOOGLE As String = "Arial"

    ''' <summary>
    ''' Settings keys of this window.
    ''' </summary>
    Private NotInheritable Class P2AAPPREG
        Public Const PREFERRED_SIMULATOR As String = IAppDataMgr.KeyValues.Sim_To_Import_From
        Public Const ALWAYS_ON_TOP As String = gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "AlwaysOnTop"
        Public Const FILTER_GATE_BY_AIRLINE As String = gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "FilterGateByAirline"
        Public Const FILTER_GATE_BY_GATE_TYPE As String = gAppDataMgrSubKeyApp & gQSep & "TaxiwayGateMnt" & gQSep & "FilterGateByGateType"
    End Class

    ''' <summary>
    ''' Asks for the scenery folder to import from; Nothing when the user cancels.
    ''' </summary>
    Private Function SelectMaxFolder() As String
        ' X-Plane scenery is a folder (its airports are in an apt.dat), opened at X-Plane's folder;
        ' the other simulators' is a flight1.cfg and flight1.bgl pair in the folder chosen.
        CurFileType = If(m_simulatorImportFolder = SIM_XPLANE, "FOLDER", Nothing)
        If CurFileType = "FOLDER" AndAlso Not String.IsNullOrEmpty(txtXPlaneRootFolder.Text) Then dlgFolders.SelectedPath = txtXPlaneRootFolder.Text
        If dlgFolders.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(dlgFolders.SelectedPath) Then
            Return dlgFolders.SelectedPath
        End If
        Return Nothing
    End Function

#End Region

#Region "Airport"

    ''' <summary>
    ''' Empties the window when no airport is selected: the bindings fall back to an empty airport
    ''' list and the taxiways, gates and selections are cleared from the map.
    ''' </summary>
    Private Sub ResetAirportData()
        bsAirports.DataSource = GetType(Airport)
        mcurGate = Nothing
        _TaxiPath = Nothing
        If TaxiwayOverlay IsNot Nothing Then HideTaxiwayPoints()
        If GateOverlay IsNot Nothing Then HideGates()
        If GMap1MarkersOverlay IsNot Nothing Then GMapClearOverlay(GMap1, GMap1MarkersOverlay)
    End Sub

    Private Sub RefreshGMap()
        GMapRefresh(GMap1)
    End Sub

    ''' <summary>
    ''' Clears every drawing from the map and draws the current airport again.
    ''' </summary>
    Private Sub InitializeClearMap()
        For Each ov As GMapOverlay In {TaxiwayOverlay, GateOverlay, overlayRunways, overlayAdditional, GMap1MarkersOverlay}
            If ov IsNot Nothing Then GMapClearOverlay(GMap1, ov)
        Next
        RefreshMap()
    End Sub

    ''' <summary>
    ''' Removes the airport's gates (its parking points) from the context before an import adds
    ''' the new ones. Nothing is written until SaveChanges.
    ''' </summary>
    Private Sub RemoveExistingAircraftGroundPoints(sIcao As String)
        Dim oldGates = (From g In mBaseDb.Gates Where g.Airport.ICAO_Code = sIcao Select g).ToList
        mBaseDb.Gates.RemoveRange(oldGates)
    End Sub

#End Region

#Region "Undo"

    Private mUndoAirportIcao As String

    ''' <summary>
    ''' Makes the stored state of the airport the point UndoChanges returns to: pending edits are
    ''' saved first, so only what follows can be undone.
    ''' </summary>
    Private Sub SetUndoPoint(sIcao As String)
        mUndoAirportIcao = sIcao
        If mBaseDb.ChangeTracker.HasChanges() Then
            mBaseDb.SaveChanges()
        End If
    End Sub

    Private Sub SetGateUndoPoint(sIcao As String)
        SetUndoPoint(sIcao)
    End Sub

    ''' <summary>
    ''' Discards every change not yet saved and shows the airport as stored.
    ''' </summary>
    Private Sub UndoChanges()
        FlightData.RollBackChanges(mBaseDb)
        Dim sIcao As String = mUndoAirportIcao
        If String.IsNullOrEmpty(sIcao) AndAlso CurAirport IsNot Nothing Then sIcao = CurAirport.ICAO_Code
        If Not String.IsNullOrEmpty(sIcao) Then
            CurAirport = FetchAptFromSQL(sIcao)
        End If
        bsTaxiPaths.ResetBindings(False)
        bsTaxiPoints.ResetBindings(False)
        bsGates.ResetBindings(False)
        InitializeClearMap()
    End Sub

#End Region

#Region "Backup files"

    ''' <summary>
    ''' Writes the airport's taxi paths (with their points) to an XML file, the format
    ''' LoadTaxiwayPaths reads. False when the file cannot be written.
    ''' </summary>
    Private Function SaveTaxiwayPaths(sIcao As String, ImportFile As String) As Boolean
        If String.IsNullOrEmpty(ImportFile) Then Return False
        Try
            Dim lPaths As List(Of TaxiPath) = (From p As TaxiPath In mBaseDb.TaxiPaths.Include("TaxiPoints")
                                               Where p.Airport.ICAO_Code = sIcao Select p).ToList
            Dim lSerializablePaths As New List(Of SerializablePath)
            For Each lPath As TaxiPath In lPaths
                lSerializablePaths.Add(New SerializablePath(lPath))
            Next
            Dim pathSerializer As New XmlSerializer(GetType(List(Of SerializablePath)))
            Using lPathDataFile As New StreamWriter(ImportFile, False)
                pathSerializer.Serialize(lPathDataFile, lSerializablePaths)
            End Using
            Return True
        Catch ex As Exception
            Trace.WriteLine("Error saving taxi paths to file " & ImportFile)
            Trace.WriteLine(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the airport's gates as the gates CSV the gate import reads: 0 ICAO, 1 gate name,
    ''' 3 latitude, 4 longitude, 7 parking type, 8 and later airline codes.
    ''' </summary>
    Private Function ExportAllGatesCSV(sIcao As String, ExportFile As String) As Boolean
        If String.IsNullOrEmpty(ExportFile) Then Return False
        Try
            Dim lGates As List(Of Gate) = (From g As Gate In mBaseDb.Gates Where g.Airport.ICAO_Code = sIcao Select g).ToList
            Dim lLines As New List(Of String)
            For Each lGate As Gate In lGates
                Dim fields As New List(Of String) From {
                    sIcao, lGate.GateName, "",
                    lGate.Position_Latitude.ToString, lGate.Position_Longitude.ToString,
                    "", "", CInt(lGate.AreaType).ToString}
                fields.AddRange(lGate.AirlineCodes)
                lLines.Add(String.Join(",", fields))
            Next
            File.WriteAllLines(ExportFile, lLines)
            Return True
        Catch ex As Exception
            Trace.WriteLine("Error exporting gates to file " & ExportFile)
            Trace.WriteLine(ex.ToString)
            Return False
        End Try
    End Function

#End Region

#Region "Drawing taxi paths and points"

    ''' <summary>
    ''' Draws every taxi path of the airport as a route on TaxiwayOverlay, tagged with its path:
    ''' runway paths red, the others green.
    ''' </summary>
    Private Sub MakeAllPaths()
        If CurAirport Is Nothing OrElse TaxiwayOverlay Is Nothing Then Exit Sub
        GMapClearOverlayRoutes(GMap1, TaxiwayOverlay)
        For Each tp As TaxiPath In CurAirport.TaxiPaths.ToList
            Dim pts As List(Of PointLatLng) = (From p In tp.TaxiPoints
                                               Where p.PositionLatLon.HasValue
                                               Select p.PositionLatLon.Value).ToList
            If pts.Count < 2 Then Continue For
            Dim route As New GMapRoute(pts, If(tp.Name, ""))
            route.IsHitTestVisible = True
            route.Tag = tp
            Dim pn As Pen = CType(If(tp.Type = TaxiPathType.Runway, Pens.Red, Pens.Green).Clone, Pen)
            pn.Width = 3
            route.Stroke = pn
            GMapAddRouteToOverlay(GMap1, TaxiwayOverlay, route)
        Next
        GMapRefresh(GMap1)
    End Sub

    ''' <summary>
    ''' Draws a marker for every taxi point of the airport on TaxiwayOverlay, tagged with its point.
    ''' </summary>
    Private Sub MakeAllPoints()
        If CurAirport Is Nothing OrElse TaxiwayOverlay Is Nothing Then Exit Sub
        GMapClearOverlayMarkers(GMap1, TaxiwayOverlay)
        For Each pt As TaxiPoint In CurAirport.TaxiPoints.ToList
            If pt.PositionLatLon.HasValue Then GMapUpdateTaxiwayPoint(pt)
        Next
        GMapRefresh(GMap1)
    End Sub

    ''' <summary>
    ''' Marks in yellow the points of RPath that also belong to the current taxi path, and records
    ''' RPath for UnHighlightCurrentTaxiwayPoints.
    ''' </summary>
    Private Sub HighlightPointsForCurrentTaxiway(RPath As TaxiPath)
        If RPath Is Nothing OrElse _TaxiPath Is Nothing Then Exit Sub
        For Each pt As TaxiPoint In RPath.TaxiPoints.Where(Function(p) _TaxiPath.TaxiPoints.Contains(p)).ToList
            AddTaxiPointToGMap(pt)
        Next
        If Not hCurrentTaxiPathsselected.Contains(RPath) Then hCurrentTaxiPathsselected.Add(RPath)
    End Sub

    ''' <summary>
    ''' Draws the points of RPath again in their own colours.
    ''' </summary>
    Private Sub UnHighlightPointsForCurrentTaxiway(RPath As TaxiPath)
        If RPath Is Nothing Then Exit Sub
        For Each pt As TaxiPoint In RPath.TaxiPoints.ToList
            If pt.PositionLatLon.HasValue Then GMapUpdateTaxiwayPoint(pt)
        Next
    End Sub

    ''' <summary>
    ''' Shows a route found by the airport's taxi routing: its points are drawn yellow on the next
    ''' redraw, and its paths are drawn on the route overlay.
    ''' </summary>
    Private Sub DisplayGateSearchRoute(paths As List(Of TaxiPath))
        If paths Is Nothing Then Exit Sub
        gateSearchList = paths.SelectMany(Function(p) p.TaxiPoints).Distinct.ToList
        DrawTaxiPathsOnMap(paths)
        GMapRefresh(GMap1)
    End Sub

#End Region

#Region "Gates"

    ''' <summary>
    ''' Draws the gate's marker back in the normal gate colour and clears the selected gate.
    ''' </summary>
    Private Sub UnselectGate(oGate As Gate)
        If oGate Is Nothing Then Exit Sub
        RemoveGateMarker(oGate)
        AddGateMarker(oGate)
        If mcurGate Is oGate Then mcurGate = Nothing
    End Sub

    ''' <summary>
    ''' Takes the gate's markers off the map.
    ''' </summary>
    Private Sub RemoveGateMarker(oGate As Gate)
        If oGate Is Nothing OrElse GateOverlay Is Nothing Then Exit Sub
        For Each mrk As GMapMarker In (From m In GateOverlay.Markers Where m.Tag Is oGate Select m).ToList
            GMapRemoveMarkerFromOverlay(GMap1, GateOverlay, mrk)
        Next
    End Sub

    ''' <summary>
    ''' The gate's type is one of the types chosen in comboGateTypes.
    ''' </summary>
    Private Function IsGateOfSelectedType(oGate As Gate) As Boolean
        Return mListOfParkingAreas IsNot Nothing AndAlso mListOfParkingAreas.Contains(oGate.AreaType)
    End Function

    ''' <summary>
    ''' The gate serves the airline chosen in comboAirlines.
    ''' </summary>
    Private Function IsGateOfSelectedAirline(oGate As Gate) As Boolean
        Dim al As Airline = TryCast(comboAirlines.SelectedItem, Airline)
        Return al IsNot Nothing AndAlso oGate.AirlineCodes.Contains(al.ICAO_Code)
    End Function

    Private Function IsGateOfSelectedAirlineAndType(oGate As Gate) As Boolean
        Return IsGateOfSelectedAirline(oGate) AndAlso IsGateOfSelectedType(oGate)
    End Function

    ''' <summary>
    ''' The gate has at least one airline and is of a chosen type.
    ''' </summary>
    Private Function IsAssignedGateOfSelectedType(oGate As Gate) As Boolean
        Return oGate.AirlineCodes.Count > 0 AndAlso IsGateOfSelectedType(oGate)
    End Function

#End Region

#Region "Selection and dragging on the map"

    ''' <summary>
    ''' Makes the point the current one, adds it to the selected points and draws it as a yellow
    ''' dot.
    ''' </summary>
    Private Sub AddTaxiPntToSelection(ByVal curpnt As TaxiPoint)
        If curpnt Is Nothing Then Exit Sub
        CurPnt = curpnt
        If Not CurRoutes.Contains(curpnt) Then CurRoutes.Add(curpnt)
        bsTaxiPoints.Position = bsTaxiPoints.IndexOf(curpnt)
        AddTaxiPointToGMap(curpnt)
    End Sub

    ''' <summary>
    ''' Adds the gate to the selected gates and draws it as a pink dot.
    ''' </summary>
    Private Sub AddGateToSelection(ByVal oGate As Gate)
        If oGate Is Nothing Then Exit Sub
        If Not CurGates.Contains(oGate) Then CurGates.Add(oGate)
        AddGateToGMap(oGate)
    End Sub

    ''' <summary>
    ''' The gate's marker on the map, Nothing when it is not drawn.
    ''' </summary>
    Private Function GetGateMarker(ByVal oGate As Gate) As GMapMarker
        If oGate Is Nothing OrElse GateOverlay Is Nothing Then Return Nothing
        Return (From m In GateOverlay.Markers Where m.Tag Is oGate Select m).FirstOrDefault
    End Function

    ''' <summary>
    ''' Makes the clicked gate marker's gate the current gate (see LinkGateData).
    ''' </summary>
    Private Function GetGateMarker(ByVal moMarker As GMarkerGoogle) As GMarkerGoogle
        Return LinkGateData(moMarker)
    End Function

    ''' <summary>
    ''' A dragged taxi point keeps its new position: it is marked as changed by the user and the
    ''' binding takes the edit. The database is written when the changes are saved.
    ''' </summary>
    Private Sub SaveTaxiPoint()
        Dim pt As TaxiPoint = If(_curtooltip Is Nothing, Nothing, TryCast(_curtooltip.Tag, TaxiPoint))
        If pt Is Nothing Then Exit Sub
        pt.UserModified = True
        bsTaxiPoints.EndEdit()
        bsTaxiPoints.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' The paths of a dragged taxi point are marked as changed and drawn again to the moved point.
    ''' </summary>
    Private Sub SaveTaxiPath()
        Dim pt As TaxiPoint = If(_curtooltip Is Nothing, Nothing, TryCast(_curtooltip.Tag, TaxiPoint))
        If pt Is Nothing Then Exit Sub
        For Each tp As TaxiPath In pt.TaxiPaths
            tp.UserModified = True
        Next
        bsTaxiPaths.EndEdit()
        MakeAllPaths()
    End Sub

    ''' <summary>
    ''' A dragged gate keeps its new position; the binding takes the edit.
    ''' </summary>
    Private Sub SaveGate()
        bsGates.EndEdit()
        bsGates.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' After a gate is moved the taxi paths are committed and drawn again.
    ''' </summary>
    Private Sub SaveOtherTaxiWays()
        bsTaxiPaths.EndEdit()
        MakeAllPaths()
    End Sub

#End Region

#Region "Airline search"

    ''' <summary>
    ''' An empty term matches every airline; otherwise the term must occur in the ICAO code or
    ''' the name, in any letter case.
    ''' </summary>
    Private Function AirlineMatchesSearchTerm(al As Airline, sSearchTerm As String) As Boolean
        If al Is Nothing Then Return False
        If String.IsNullOrEmpty(sSearchTerm) Then Return True
        Dim term As String = sSearchTerm.Trim.ToUpper
        Return (al.ICAO_Code IsNot Nothing AndAlso al.ICAO_Code.ToUpper.Contains(term)) OrElse
               (al.Name IsNot Nothing AndAlso al.Name.ToUpper.Contains(term))
    End Function

    ''' <summary>
    ''' The airline entry of the global airline list with the same ICAO code, so the checklist holds
    ''' the same objects the gates are compared with; the airline itself when there is none.
    ''' </summary>
    Private Function SelectAirline(al As Airline) As Airline
        Dim found As Airline = modP2ADataGlobal.Airlines.FirstOrDefault(Function(a) a.ICAO_Code = al.ICAO_Code)
        Return If(found, al)
    End Function

    Private Function FavoriteAirlineSortKey(al As Airline) As String
        Return If(al.ICAO_Code, "")
    End Function

    ''' <summary>
    ''' Airlines are listed by name (the checklist shows the name).
    ''' </summary>
    Private Function AirlineSortKey(al As Airline) As String
        Return If(al.Name, "")
    End Function

#End Region

End Class
