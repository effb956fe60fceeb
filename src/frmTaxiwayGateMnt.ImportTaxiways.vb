' Reads a comma-style delimited taxiway file that sits beside the chosen import file and turns
' each row into taxi paths, taxi points and path-to-point link rows for the airport named in its
' first field, writing them in batches with bulk inserts while a BackgroundWorker reports
' progress. Rows are grouped by airport: on each change of name the airport is fetched once, and
' points already created for it this run are reused so that equal coordinates become a single
' shared point. Airports flagged as user-modified are not rebuilt from the file unless the
' override flag is set; their stored paths from _airportList are copied once instead. The Id
' counters live in form fields, are seeded from the database on first use and carry over to later
' runs. GetNextElement keeps a static XML reader open across calls.
Imports P2A2021.A
Imports System.ComponentModel
Imports System.Data.Entity
Imports System.Xml
Imports fsuipc
Imports P2A2021.ProgressBarEx

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, rows are imported even for airports whose UserModified flag is set.
    ''' </summary>
    Dim _overrideUserSelection As Boolean
    ''' <summary>
    ''' When True, importing an airport clears UserModified on the fetched Airport object.
    ''' </summary>
    Dim _updateUserAirportsaveonly As Boolean
    Friend _context As P2ADataModelContainer
    ''' <summary>
    ''' Base path of the chosen import file; the taxiway file read here is this path plus a fixed
    ''' suffix.
    ''' </summary>
    Dim _importBGlFileName As String
    ''' <summary>
    ''' Physical line count of the taxiway file, used to size progress steps and set as the final
    ''' processed count.
    ''' </summary>
    Dim _totalRecordsInFile As Integer
    Dim _recordsProcessed As Integer
    ''' <summary>
    ''' Last Id handed out for a taxi path; zero means not yet seeded, so the next import reads the
    ''' highest stored Id from the database.
    ''' </summary>
    Dim _intTaxiwayNextId As Integer
    ''' <summary>
    ''' Same as the path counter but for taxi points; both are seeded together only while the path
    ''' counter is zero.
    ''' </summary>
    Dim _intTaxiPointNextId As Integer
    ''' <summary>
    ''' Airports searched by ICAO code when a user-modified airport's existing paths are copied.
    ''' </summary>
    Dim _airportList As List(Of Airport)
    Private _firstTimeActivated As Boolean

    ''' <summary>
    ''' Runs on the worker thread and reports 0 at start, 0 to 98 while reading, 99 before the last
    ''' write and 100 when done; if the file does not exist nothing is read or reported.
    ''' </summary>
    Private Sub ImportTaxiways(ByVal worker As BackgroundWorker)
        Dim taxiPaths As New List(Of TaxiPath)
        Dim taxiPoints As New List(Of TaxiPoint)
        Dim taxiPathTaxiPoints As New List(Of TaxiPathTaxiPoint)
        Try
            Dim fileName As String = _importBGlFileName & StringDecoder.GetString(159942)
            If System.IO.File.Exists(fileName) Then
                _firstTimeActivated = False
                worker.ReportProgress(0)
                _recordsProcessed = 0
                ' The whole file is read once just to count lines, so progress can be expressed as
                ' a share of the total before parsing starts.
                _totalRecordsInFile = System.IO.File.ReadAllLines(fileName).Count

                Dim fieldList As New List(Of String)
                ' With 2,000 lines the chunk is 20, one progress step per 20 lines; below 50 lines
                ' CInt rounds to 0, so the whole file becomes one chunk and the Mod below never
                ' divides by zero, while an empty file never enters the loop.
                Dim chunkSize As Integer = CInt(_totalRecordsInFile / 100)
                If chunkSize = 0 Then
                    chunkSize = _totalRecordsInFile
                End If

                ' One connection string is taken from mBaseDb and reused for every batch insert in
                ' this run.
                Dim importConnectionString As String = mBaseDb.Database.Connection.ConnectionString

                ' Create a VB.Net TextFieldParser from the sample file
                Dim TextReader As New FileIO.TextFieldParser(fileName)

                ' Indicate that its delimeted (no fixed column widths)
                TextReader.TextFieldType = FileIO.FieldType.Delimited

                TextReader.Delimiters = {StringDecoder.GetString(8729)}

                Dim readerApname As String = ""
                Dim i As Integer
                Dim airportDef As Airport
                airportDef = Nothing
                ' FirstOrDefault gives 0 on an empty table, so numbering then starts from the
                ' increments below; with a highest stored path Id of 40 the counter reaches 41
                ' here and the first new path, incremented again before use, gets 42.
                If _intTaxiwayNextId = 0 Then
                    _intTaxiwayNextId = (From p In mBaseDb.TaxiPaths Order By p.Id Descending Select p.Id).FirstOrDefault
                    _intTaxiPointNextId = (From p In mBaseDb.TaxiPoints Order By p.Id Descending Select p.Id).FirstOrDefault
                End If
                _intTaxiwayNextId += 1
                _intTaxiPointNextId += 1
                Dim progressCounter As Integer = 0
                ' Holds every point created this run for all airports and is never cleared, unlike
                ' taxiPoints which empties at each flush; siftedPoints is the current airport's
                ' slice used for duplicate lookups.
                Dim taxiPointsInNetwork As New List(Of TaxiPoint)
                Dim taxiArray() As String
                Dim siftedPoints As New List(Of TaxiPoint)
                Dim aiportId As Integer = 0
                Dim firstQuarterReported As Boolean
                Dim firstHalfReported As Boolean
                Dim thirdQuarterReported As Boolean
                While Not TextReader.EndOfData
                    taxiArray = TextReader.ReadFields()
                    ' Field 0 names the airport; if FetchAptFromSQL returns Nothing, airportDef
                    ' stays Nothing and every row up to the next name change is skipped.
                    If readerApname <> taxiArray(0) Then
                        readerApname = taxiArray(0)
                        airportDef = FetchAptFromSQL(taxiArray(0))
                        If airportDef IsNot Nothing Then
                            siftedPoints = (From p In taxiPointsInNetwork
                                            Where p.Airport_Id = airportDef.Id
                                            Select p).ToList
                            aiportId = airportDef.Id
                        End If
                        ' Batches are flushed only when the airport changes, so the lists hold
                        ' whole airports; each quarter flushes once, and if one change crosses
                        ' several thresholds the later blocks insert the just-cleared empty lists.
                        If progressCounter > 25 AndAlso (Not firstQuarterReported) Then
                            firstQuarterReported = True
                            ' Paths and points are written before the link rows that carry their
                            ' Ids.
                            BulkInsert(importConnectionString, StringDecoder.GetString(32375), taxiPaths)
                            BulkInsert(importConnectionString, StringDecoder.GetString(32394), taxiPoints)
                            BulkInsertManyToManyTable(importConnectionString, StringDecoder.GetString(32415), StringDecoder.GetString(62115), StringDecoder.GetString(62140), taxiPathTaxiPoints)
                            ' Clearing bounds memory, while taxiPointsInNetwork still keeps the
                            ' flushed points so later segments can link to them by Id.
                            taxiPaths.Clear()
                            taxiPoints.Clear()
                            taxiPathTaxiPoints.Clear()
                        End If
                        If progressCounter > 50 AndAlso (Not firstHalfReported) Then
                            firstHalfReported = True
                            BulkInsert(importConnectionString, StringDecoder.GetString(32375), taxiPaths)
                            BulkInsert(importConnectionString, StringDecoder.GetString(32394), taxiPoints)
                            BulkInsertManyToManyTable(importConnectionString, StringDecoder.GetString(32415), StringDecoder.GetString(62115), StringDecoder.GetString(62140), taxiPathTaxiPoints)
                            taxiPaths.Clear()
                            taxiPoints.Clear()
                            taxiPathTaxiPoints.Clear()
                        End If
                        If progressCounter > 75 AndAlso (Not thirdQuarterReported) Then
                            thirdQuarterReported = True
                            BulkInsert(importConnectionString, StringDecoder.GetString(32375), taxiPaths)
                            BulkInsert(importConnectionString, StringDecoder.GetString(32394), taxiPoints)
                            BulkInsertManyToManyTable(importConnectionString, StringDecoder.GetString(32415), StringDecoder.GetString(62115), StringDecoder.GetString(62140), taxiPathTaxiPoints)
                            taxiPaths.Clear()
                            taxiPoints.Clear()
                            taxiPathTaxiPoints.Clear()
                        End If
                    End If
                    If TextReader.LineNumber Mod chunkSize = 0 Then
                        progressCounter = CInt(TextReader.LineNumber / chunkSize)
                    End If
                    ' Values from 99 up are left for the end of the run, so 99 and 100 are only
                    ' reported after the last write.
                    If progressCounter < 99 Then
                        _recordsProcessed = CInt(TextReader.LineNumber)
                        worker.ReportProgress(progressCounter)
                    End If
                    If airportDef IsNot Nothing Then
                        ' A user-modified airport is rebuilt from the file only when the override
                        ' flag is set; otherwise the ElseIf branch copies its stored paths.
                        If Not airportDef.UserModified.GetValueOrDefault() OrElse _overrideUserSelection Then
                            If _updateUserAirportsaveonly Then
                                airportDef.UserModified = False
                            End If
                            Dim startPoint As TaxiPoint
                            Dim taxiName = taxiArray(1)
                            Dim surfaceType = taxiArray(2)
                            ' Each segment uses eight fields from i: width, start X, start Y,
                            ' start type, then next width, end X, end Y, end type; stepping by
                            ' four makes each end point the next segment's start.
                            i = 2
                            Dim newTaxiPath As TaxiPath = Nothing

                            ' With 14 fields the loop runs for i = 2 and i = 6 and stops at 10, so
                            ' two segments; an empty width field also ends the row early.
                            Do While i < taxiArray.Count - 7 AndAlso Not String.IsNullOrEmpty(taxiArray(i))
                                _intTaxiwayNextId += 1
                                ' The link rows below reuse _intTaxiwayNextId as this path's Id,
                                ' so the counter must not move until the segment is finished.
                                newTaxiPath = New TaxiPath With {
                                    .Id = _intTaxiwayNextId,
                                    .Airport_Id = aiportId,
                                    .Name = taxiName,
                                    .Type = TaxiPathType.Taxi
                                }
                                ' A non-numeric width falls back to 50.
                                If IsNumeric(taxiArray(i)) Then
                                    newTaxiPath.Width = Single.Parse(taxiArray(i))
                                Else
                                    newTaxiPath.Width = 50
                                End If
                                taxiPaths.Add(newTaxiPath)

                                Dim sX As Single = 0
                                Dim sY As Single = 0
                                ' Single.TryParse leaves 0 on failure, so an unreadable coordinate
                                ' becomes 0 and can match other such points.
                                Dim lOk = Single.TryParse(taxiArray(i + 1), sX)
                                Single.TryParse(taxiArray(i + 2), sY)
                                Dim startPointGeoLocation As New GeoPoint(sX, sY)
                                ' Points are shared only on exact GeoPoint equality within the
                                ' current airport.
                                startPoint = (From p In siftedPoints Where p.Position = startPointGeoLocation).FirstOrDefault
                                If startPoint IsNot Nothing Then
                                    ' Done set
                                Else
                                    _intTaxiPointNextId += 1
                                    ' Integer.Parse throws on a non-integer type field, which
                                    ' reaches the outer Catch and ends the import before the final
                                    ' write.
                                    startPoint = New TaxiPoint With {
                                        .Id = _intTaxiPointNextId,
                                        .Airport_Id = aiportId,
                                        .Position = startPointGeoLocation,
                                        .Name = taxiName,
                                        .Type = CType(Integer.Parse(taxiArray(i + 3)), TaxiPointType)
                                    }
                                    taxiPoints.Add(startPoint)
                                    ' Adding to siftedPoints lets later segments of this airport
                                    ' find the point; taxiPointsInNetwork keeps it for a later
                                    ' return to the same airport.
                                    siftedPoints.Add(startPoint)
                                    taxiPointsInNetwork.Add(startPoint)
                                End If
                                Dim startPathPoint = New TaxiPathTaxiPoint With {
                                    .TaxiPaths_Id = _intTaxiwayNextId,
                                    .TaxiPoints_Id = startPoint.Id
                                }
                                taxiPathTaxiPoints.Add(startPathPoint)
                                ' End Point
                                lOk = Single.TryParse(taxiArray(i + 5), sX)
                                Single.TryParse(taxiArray(i + 6), sY)
                                Dim endPointGeoLocation As New GeoPoint(sX, sY)
                                Dim taxiPoint2 = (From p In siftedPoints Where p.Position = endPointGeoLocation).FirstOrDefault
                                If taxiPoint2 IsNot Nothing Then
                                    ' Done set
                                Else
                                    _intTaxiPointNextId += 1
                                    taxiPoint2 = New TaxiPoint With {
                                        .Id = _intTaxiPointNextId,
                                        .Airport_Id = aiportId,
                                        .Position = endPointGeoLocation,
                                        .Name = taxiName,
                                        .Type = CType(Integer.Parse(taxiArray(i + 7)), TaxiPointType)
                                    }
                                    taxiPoints.Add(taxiPoint2)
                                    siftedPoints.Add(taxiPoint2)
                                    taxiPointsInNetwork.Add(taxiPoint2)
                                End If
                                ' When both ends resolve to the same point only one link row is
                                ' written, avoiding a duplicate pair.
                                If Not taxiPoint2.Id = startPoint.Id Then
                                    Dim taxiPathTaxiPoint2 = New TaxiPathTaxiPoint With {
                                        .TaxiPaths_Id = _intTaxiwayNextId,
                                        .TaxiPoints_Id = taxiPoint2.Id
                                    }
                                    taxiPathTaxiPoints.Add(taxiPathTaxiPoint2)
                                End If
                                i += 4
                            Loop
                        ElseIf Not fieldList.Contains(airportDef.ICAO_Code) Then
                            Try
                                ' fieldList makes each skipped airport's paths be copied at most
                                ' once per run, however many rows it has, and its codes are traced
                                ' at the end.
                                fieldList.Add(airportDef.ICAO_Code)
                                ' If no airport in _airportList has this ICAO code, nothing is
                                ' copied.
                                Dim existingAirport As Airport = _airportList.Find(Function(ap) ap.ICAO_Code = airportDef.ICAO_Code)
                                If existingAirport IsNot Nothing Then
                                    For Each existingPath As TaxiPath In existingAirport.TaxiPathList
                                        Try
                                            _intTaxiwayNextId += 1
                                            ' Each copy gets a fresh Id and the fetched airport's
                                            ' Id while keeping the stored path's name, width,
                                            ' weight limit, surface and type.
                                            Dim copiedPath = New TaxiPath With {
                                                .Id = _intTaxiwayNextId,
                                                .Airport_Id = aiportId,
                                                .Name = existingPath.Name,
                                                .Width = existingPath.Width,
                                                .WeightLimit = existingPath.WeightLimit,
                                                .SurfaceType = existingPath.SurfaceType,
                                                .Type = existingPath.Type
                                            }
                                            taxiPaths.Add(copiedPath)
                                            ' Only the first two stored points of a path are used;
                                            ' if one is missing, ElementAtOrDefault returns
                                            ' Nothing, reading Position throws, and the inner
                                            ' Catch logs it and moves to the next path.
                                            Dim pointGeoLocation As GeoPoint = existingPath.TaxiPoints.ElementAtOrDefault(0).Position
                                            Dim foundPoint As TaxiPoint = (From p In siftedPoints Where p.Position = pointGeoLocation).FirstOrDefault
                                            Dim firstPoint As TaxiPoint
                                            If foundPoint IsNot Nothing Then
                                                firstPoint = foundPoint
                                            Else
                                                _intTaxiPointNextId += 1
                                                firstPoint = New TaxiPoint With {
                                                    .Id = _intTaxiPointNextId,
                                                    .Airport_Id = aiportId,
                                                    .Position = pointGeoLocation,
                                                    .Name = existingPath.TaxiPoints.ElementAtOrDefault(0).Name,
                                                    .Type = existingPath.TaxiPoints.ElementAtOrDefault(0).Type
                                                }
                                                taxiPoints.Add(firstPoint)
                                                siftedPoints.Add(firstPoint)
                                                taxiPointsInNetwork.Add(firstPoint)
                                            End If
                                            Dim firstPathPoint = New TaxiPathTaxiPoint With {
                                                .TaxiPaths_Id = _intTaxiwayNextId,
                                                .TaxiPoints_Id = firstPoint.Id
                                            }
                                            taxiPathTaxiPoints.Add(firstPathPoint)
                                            pointGeoLocation = existingPath.TaxiPoints.ElementAtOrDefault(1).Position
                                            foundPoint = (From p In siftedPoints Where p.Position = pointGeoLocation).FirstOrDefault
                                            Dim secondPoint As TaxiPoint
                                            If foundPoint IsNot Nothing Then
                                                secondPoint = foundPoint
                                            Else
                                                _intTaxiPointNextId += 1
                                                secondPoint = New TaxiPoint With {
                                                    .Id = _intTaxiPointNextId,
                                                    .Airport_Id = aiportId,
                                                    .Position = pointGeoLocation,
                                                    .Name = existingPath.TaxiPoints.ElementAtOrDefault(1).Name,
                                                    .Type = existingPath.TaxiPoints.ElementAtOrDefault(1).Type
                                                }
                                                taxiPoints.Add(secondPoint)
                                                siftedPoints.Add(secondPoint)
                                                taxiPointsInNetwork.Add(secondPoint)
                                            End If
                                            ' As with file rows, a path whose two points coincide
                                            ' gets a single link row.
                                            If secondPoint.Id <> firstPoint.Id Then
                                                Dim secondPathPoint = New TaxiPathTaxiPoint With {
                                                    .TaxiPaths_Id = _intTaxiwayNextId,
                                                    .TaxiPoints_Id = secondPoint.Id
                                                }
                                                taxiPathTaxiPoints.Add(secondPathPoint)
                                            End If
                                        Catch ex As Exception
                                            Trace.WriteLine(StringDecoder.GetString(169246) & ex.ToString)
                                        End Try
                                    Next
                                End If
                            Catch ex As Exception
                                Trace.WriteLine(StringDecoder.GetString(169246) & ex.ToString)
                            End Try
                        End If
                    End If
                End While

                ' Processed count is set to the full total, since the last line may not fall on a
                ' chunk boundary.
                _recordsProcessed = _totalRecordsInFile
                worker.ReportProgress(99)
                ' Writes whatever accumulated since the last quarter flush, in the same path,
                ' point, link order.
                BulkInsert(importConnectionString, StringDecoder.GetString(32375), taxiPaths)
                BulkInsert(importConnectionString, StringDecoder.GetString(32394), taxiPoints)
                BulkInsertManyToManyTable(importConnectionString, StringDecoder.GetString(32415), StringDecoder.GetString(62115), StringDecoder.GetString(62140), taxiPathTaxiPoints)

                taxiPaths.Clear()
                ' Lists are cleared and released because the method may run again and the form
                ' holds nothing else that refers to them.
                taxiPaths = Nothing
                taxiPoints.Clear()
                taxiPoints = Nothing
                taxiPathTaxiPoints.Clear()
                taxiPathTaxiPoints = Nothing
                ' A header line is traced, followed by the ICAO code of each user-modified airport
                ' handled by copying.
                Trace.WriteLine(StringDecoder.GetString(169355))
                For Each name As String In fieldList
                    Trace.WriteLine(name)
                Next
                worker.ReportProgress(100)
            End If
        Catch ex As Exception
            ' Any failure is logged, and the remaining inserts and the final 100 report are
            ' skipped; batches already flushed at quarter marks stay written.
            Trace.WriteLine(StringDecoder.GetString(169246) & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Function with no Return statement, so the caller receives Nothing.
    ''' </summary>
    Private Function GetNextElement(xmlFileName As String, nodeName As String) As XElement
        ' Static locals keep their values across calls on this instance, so the reader opened by
        ' the first call is reused by every later one.
        Static index As Integer = 0
        Static elementReader As XmlReader
        ' Only the first call opens the file, so a different file name passed later has no effect.
        If elementReader Is Nothing Then
            elementReader = XmlReader.Create(xmlFileName)
            Dim foundStartOfAirportData As Boolean
            ' The reader is moved to a first named descendant and then to a further descendant
            ' inside it; the second move runs whatever the first returns.
            foundStartOfAirportData = elementReader.ReadToDescendant(StringDecoder.GetString(169519))
            elementReader.ReadToDescendant(StringDecoder.GetString(31307))
        End If
    End Function


End Class
