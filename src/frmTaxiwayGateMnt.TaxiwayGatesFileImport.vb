' Imports a comma-separated taxiway file on a background worker. Each line becomes a chain of taxi
' paths, and each path's end coordinates become taxi points that are shared between paths. The
' paths, points and path-to-point links are collected in memory, with ids that carry on from the
' highest ids already in the database, and are then bulk-inserted in one pass. Worker handlers
' show the progress and, on completion, clear the shared import-in-progress flag and rebind the
' current airport's data. A helper splits lines into comma fields up to their first double space.
Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Data.Entity.Spatial
Imports System.Data.SqlClient
Imports System.IO
Imports P2A2021.clsExtensionMethods
Imports BeatlesBlog.SimConnect.Helpers

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The worker must expose ReportProgress, because it is called late-bound on an Object. Ids
    ''' come from the members mLastTaxiPathId and mLastTaxiPointId, so a later run in the same form
    ''' continues numbering from where the last one stopped.
    ''' </summary>
    Private Sub ProcessTaxiwayFile(worker As Object)
        Dim icaoCode = CurAirport.ICAO_Code
        Dim newPaths As New List(Of TaxiPath)
        Dim newPoints As New List(Of TaxiPoint)
        Dim pathPointLinks As New List(Of TaxiPathTaxiPoint)
        Try
            ' The name is joined by plain concatenation, so mImportFolder must already end with a
            ' path separator. If the file is missing, nothing is imported and no progress is
            ' reported.
            Dim fileName As String = mImportFolder + "TaxiwayGates.txt"
            If File.Exists(fileName) Then
                worker.ReportProgress(0)
                mImportingRunways = False

                taxiwaysProcessed = 0
                ' Any line containing the word Taxiway is dropped before counting, so those lines
                ' do not count toward the progress total.
                Dim lines As List(Of String) = File.ReadAllLines(fileName) _
        .Where(Function(line) Not line.Contains("Taxiway")).Select(Function(line) line).ToList()
                mTotalLines = lines.Count
                ' Progress is reported once per hundredth of the lines. For 250 lines, 2.5 rounds
                ' to 2. For 40 lines, 0.4 rounds to 0, so the interval becomes the whole count and
                ' only the first line reports.
                Dim reportInterval As Integer = CInt(mTotalLines / 100R)
                If reportInterval = 0 Then reportInterval = mTotalLines
                Dim connectionString = mBaseDb.Database.Connection _
        .ConnectionString
                Dim newLinks As New List(Of TaxiPathTaxiPoint)
                ' The database is read for the highest ids only while the path counter is still
                ' zero. An empty table gives 0 through LastOrDefault.
                If (mLastTaxiPathId = 0) Then
                    mLastTaxiPathId =
            mBaseDb.TaxiPaths.OrderBy(Function(x) x.Id).Select(Function(x) x.Id).ToList().LastOrDefault
                    mLastTaxiPointId =
            mBaseDb.TaxiPoints.OrderBy(Function(x) x.Id).Select(Function(x) x.Id).ToList().LastOrDefault
                End If
                ' With a database maximum of 10, this gives 11, and the first new path then gets
                ' 12 because of the pre-increment inside the loop.
                mLastTaxiPathId += 1 'dont want 0 (zero) value in DB
                mLastTaxiPointId += 1 'dont want 0 (zero) value in DB
                Dim addedPoints As New List(Of TaxiPoint)
                Dim knownPoints As New List(Of TaxiPoint)
                For lineIndex As Integer = 0 To lines.Count - 1
                    If lineIndex Mod reportInterval = 0 Then
                        taxiwaysProcessed = lineIndex
                        worker.ReportProgress((CInt(lineIndex) / CInt(
                mTotalLines)))
                    End If
                    Dim fields() As String =
                lines.Item(lineIndex).
                Split(","c)
                    ' Field 1 names every path and point built from this line. Segments start at
                    ' field 2.
                    Dim pathName As String = fields(1)
                    Dim secondField As String = fields(2)
                    Dim fieldIndex = 2
                    Dim newPath As TaxiPath = Nothing
                    ' Each segment needs seven fields after its width. With 10 fields, index 2
                    ' passes (2 < 3) and index 6 stops, which gives one segment. An empty width
                    ' field also ends the line.
                    While fieldIndex < fields.Count - 7 AndAlso
              Not String.IsNullOrEmpty(fields(fieldIndex))
                        Dim segmentStart = fieldIndex
                        mLastTaxiPathId += 1
                        newPath =
                    New TaxiPath With {.Id = mLastTaxiPathId, .Airport_Id = CurAirport.Id, .Name = pathName, .Type = TaxiPathType.Taxi}
                        ' A width that is not numeric falls back to 50.
                        If IsNumeric(fields(fieldIndex)) Then
                            newPath.Width = Single.Parse(fields(fieldIndex))
                        Else
                            newPath.Width = 50
                        End If
                        newPaths.Add(newPath)

                        Dim startLatitude As Single = 0
                        Dim startLongitude As Single = 0
                        ' A coordinate that fails to parse is left at 0 rather than stopping the
                        ' import.
                        Dim startLatParsed = Single.TryParse(fields(segmentStart + 1), startLatitude)
                        Dim startLonParsed = Single.TryParse(fields(segmentStart + 2), startLongitude)
                        Dim startPosition As New GeoPoint(startLatitude, startLongitude)
                        ' Only points created earlier in this run are searched. Points already
                        ' stored in the database are never matched here.
                        Dim existingStart As TaxiPoint = knownPoints _
                    .Where(Function(point) _
                    point.Matches(startPosition)).FirstOrDefault
                        Dim startPoint As TaxiPoint
                        If (existingStart IsNot Nothing) Then
                            startPoint = existingStart
                        Else
                            mLastTaxiPointId += 1
                            startPoint = New TaxiPoint With
                        {
                            .Id = mLastTaxiPointId,
                            .Airport_Id = CurAirport.Id,
                            .Position = startPosition,
                            .Name = pathName,
                            .Type = Integer.Parse(fields(segmentStart + 3))
                        }
                            newPoints.Add(startPoint)
                            knownPoints.Add(startPoint)
                            addedPoints.Add(startPoint)
                        End If
                        ' mLastTaxiPathId equals newPath.Id at this point, so the link names the
                        ' path just created.
                        Dim startLink As New TaxiPathTaxiPoint With
                    {
                        .TaxiPaths_Id = mLastTaxiPathId,
                        .TaxiPoints_Id = startPoint.Id
                    }
                        newLinks.Add(startLink)
                        Dim endLatitude As Single = 0
                        Dim endLongitude As Single = 0
                        Dim endLatParsed = Single.TryParse(fields(segmentStart + 5), endLatitude)
                        Dim endLonParsed = Single.TryParse(fields(segmentStart + 6), endLongitude)
                        Dim endPosition As New GeoPoint(endLatitude, endLongitude)
                        Dim existingEnd As TaxiPoint = knownPoints.Where(Function(point) point.Matches(endPosition)).FirstOrDefault
                        Dim endPoint As TaxiPoint
                        If (existingEnd IsNot Nothing) Then
                            endPoint = existingEnd
                        Else
                            mLastTaxiPointId += 1
                            endPoint = New TaxiPoint With
                        {
                            .Id = mLastTaxiPointId,
                            .Airport_Id = CurAirport.Id,
                            .Position = endPosition,
                            .Name = pathName,
                            .Type = Integer.Parse(fields(segmentStart + 7))
                        }
                            newPoints.Add(endPoint)
                            knownPoints.Add(endPoint)
                            addedPoints.Add(endPoint)
                        End If
                        ' When both ends resolve to the same point, only one link is written, so
                        ' the pair is never repeated.
                        If (endPoint.Id <> startPoint.Id) Then
                            Dim endLink As New TaxiPathTaxiPoint With
                        {
                            .TaxiPaths_Id = mLastTaxiPathId,
                            .TaxiPoints_Id = endPoint.Id
                        }
                            newLinks.Add(endLink)
                        End If
                        ' Advancing by four makes the next segment's start fields (offsets 5–7)
                        ' the same as this segment's end fields. Consecutive segments therefore
                        ' share a point through the knownPoints lookup.
                        fieldIndex += 4
                    End While
                Next
                taxiwaysProcessed = mTotalLines
                worker.ReportProgress(99)
                ' Paths and points are inserted before the link table, so every link row is
                ' written after both of the rows it names.
                Me.BulkInsert(Of TaxiPath)(connectionString, "TaxiPaths", newPaths)
                Me.BulkInsert(Of TaxiPoint)(connectionString, "TaxiPoints", newPoints)
                BulkInsertManyToManyTable(connectionString, "TaxiPathTaxiPoint", "TaxiPaths_Id",
                                          "TaxiPoints_Id", newLinks)
                newPaths.Clear()
                newPaths = Nothing
                newPoints.Clear()
                newPoints = Nothing
                newLinks.Clear()
                newLinks = Nothing
                worker.ReportProgress(100)
            End If
        Catch ex As Exception
            ' Errors are traced, shown to the user and passed on to the worker's completion, which
            ' then does not commit the removal of the old paths and points.
            Trace.WriteLine("Process Taxiway file error: " + ex.ToString())
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Taxiway Import")
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' taxiwaysProcessed is a field written by the worker and read here, so the label shows the
    ''' last line index at which progress was reported.
    ''' </summary>
    Private Sub bkgwkrReadAptTaxiways_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgwkrReadAptTaxiways.ProgressChanged
        SetText("ProcessedPercent:" & CInt(e.ProgressPercentage), lblTaxiwayPercentDone)
        SetText("Taxiways processed:" & CInt(taxiwaysProcessed), lblTaxiwaysProcessed)
    End Sub

    ''' <summary>
    ''' Clears the flag and shows the completion message whatever the outcome held in e.
    ''' </summary>
    Private Sub bkgwkrReadAllTaxiways_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bkgwkrReadAllTaxiways.RunWorkerCompleted
        gTaxiMntImportInProgress = False
        MsgBox("Import of All Taxiways has completed.", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.OkOnly Or CType(&H40000, MsgBoxStyle), "Taxiway Import")
    End Sub

    ''' <summary>The import's work is done (called from DoWork); the message comes once, from the worker's completion above.</summary>
    Private Sub bkgwkrReadAllTaxiways_RunWorkerCompleted()
        gTaxiMntImportInProgress = False
    End Sub


    Private Sub bkgwkrReadAptGates_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles bkgwkrReadAptGates.RunWorkerCompleted
        gTaxiMntImportInProgress = False
        ' A failed read was shown to the user by the worker; it is not reported as completed.
        If e.Error IsNot Nothing Then Exit Sub
        ' The index is made by the first completed import only; a later import finds it and goes on.
        mBaseDb.Database.ExecuteSqlCommand("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE name = @IndexName AND object_id = OBJECT_ID(@TableName)) create index iAPTAirport_File_ICAO on APTAirport_File(ICAO);",
                                           New SqlParameter("@IndexName", "iAPTAirport_File_ICAO"), New SqlParameter("@TableName", "APTAirport_File"))
        ' Commits any changes still tracked by mBaseDb before the view is refreshed.
        Dim savedCount As Integer = mBaseDb.SaveChanges()
        Dim result As MsgBoxResult = MsgBox("Import of All Taxiways has completed.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))
        ' The gates are hidden before the airport is fetched again and shown after, so the map
        ' draws from the reloaded record. With no current airport, nothing is refreshed.
        HideGates()
        If CurAirport IsNot Nothing Then
            CurAirport = FetchAptFromSQL(CurAirport.ICAO_Code)
            txtICAO.Text = CurAirport.ICAO_Code
            bsTaxiPaths.ResetBindings(False)
            bsTaxiPoints.ResetBindings(False)
            bsGates.ResetBindings(False)
            ShowGates()
            tabsMain.SelectedTab = tabMap
        End If
    End Sub

    ''' <summary>
    ''' Every line must contain a double space, because IndexOf returns -1 otherwise and Substring
    ''' then throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Function SplitNameLines(lines As List(Of String)) _
        As List(Of String())
        Dim lineList As List(Of String) = lines
        ' Only the text before the first double space is used. "A,B  rest" yields {"A","B"}, while
        ' "A B,C  x" is dropped because its prefix contains a single space.
        Return (From line In lineList
                Let fields = line.Substring(0, line.IndexOf("  ")).Split(","c)
                Where Not line.Substring(0, line.IndexOf("  ")).Trim.Contains(" "c)
                Select fields).ToList().ToList()
    End Function


End Class
