' Imports a delimited runway file as runway taxi paths, their end points and the links between
' them, collecting everything in lists and bulk-writing it once the file is read. The progress
' handler turns the worker's reports into label text. ImportRunwayPaths runs on a BackgroundWorker
' and shares mImportingRunways and taxiwaysProcessed with bkgwkrReadAllTaxiways_ProgressChanged.
' Rows are grouped by their first field. Each time it changes, the airport is looked up among
' stored airports or, when mImportMkRWNewAirports is set, built from an XML airport list.
' mImportFolder must be set before the worker starts, and new path and point ids continue by
' increment from mLastTaxiPathId and mLastTaxiPointId.
Imports System.ComponentModel
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Folder prefix joined by plain string concatenation to each file name read here, both the
    ''' runway file and the XML airport list.
    ''' </summary>
    Dim mImportFolder As String

    ''' <summary>
    ''' Physical line count of the runway file, taken before parsing; it sizes the progress step and
    ''' is published as the final processed count.
    ''' </summary>
    Dim mTotalLines As Integer

    ''' <summary>
    ''' Read by the progress handler to choose the runway label text; set true when this import
    ''' starts and not cleared in this file.
    ''' </summary>
    Dim mImportingRunways As Boolean

    ''' <summary>
    ''' This runs on the background worker and reads one runway per line into paths, points and
    ''' links, saving everything at the end. Errors outside single rows are written to the
    ''' trace, and a failed save is also shown to the user.
    ''' </summary>
    Private Sub ImportRunwayPaths(ByVal worker As BackgroundWorker)

        ' Set before the first ReportProgress so the very first progress event already shows the
        ' runway wording.
        mImportingRunways = True

        taxiwaysProcessed = 0

        worker.ReportProgress(0)

        Dim lstTaxiPaths As New List(Of TaxiPath)
        Dim lstTaxiPoints As New List(Of TaxiPoint)
        Dim lstPathPoints As New List(Of TaxiPathTaxiPoint)
        ' Stored airports sorted by Id, so Last gives the highest Id in use when numbering new
        ' airports.
        Dim lstAirports As List(Of Airport) = mBaseDb.Airports.OrderBy(Function(ap) ap.Id).ToList()

        ' New airports, runways and ILSs gathered here are written only in the save step at the
        ' end.
        Dim lstNewAirports As New List(Of Airport)
        Dim lstNewRunways As New List(Of Runway)
        Dim lstNewILSs As New List(Of ILS)

        ' The XML airport list, loaded only when the first unknown airport appears and then reused
        ' for the rest of the file.
        Dim xAirports As XElement = Nothing

        Try
            Dim strFile As String = mImportFolder & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(159957)

            If File.Exists(strFile) Then

                ' A locked file is reported and the import ends before anything is read or saved.
                If FileInUse(strFile) Then
                    MsgBox(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(161356), MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(161321))
                    Exit Sub
                End If

                taxiwaysProcessed = 0
                ' The whole file is read once just to count lines; TextFieldParser then reads it
                ' again row by row.
                mTotalLines = File.ReadAllLines(strFile).Count

                ' VB "/" yields a Double that is rounded to Integer with banker's rounding: 1000
                ' lines give a step of 10, 250 lines give 2 (2.5 rounds to even), and 50 or fewer
                ' lines give 0.
                Dim iStep As Integer = mTotalLines / 100

                If iStep = 0 Then
                    iStep = mTotalLines
                End If

                ' Taken from the context before parsing and passed to every bulk insert at the
                ' end.
                Dim strConnection = mBaseDb.Database.Connection.ConnectionString

                taxiwaysProcessed = 0
                worker.ReportProgress(0)

                Using parser As New TextFieldParser(strFile)
                parser.TextFieldType = FieldType.Delimited
                parser.Delimiters = New String() {A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(8729)}

                Dim strLastIcao As String
                strLastIcao = ""

                Dim currentAirport As Airport = Nothing

                Dim iPercent As Integer = 0

                ' All points created in this run, and the subset for the current airport that end
                ' points are matched against.
                Dim lstAllPoints As List(Of TaxiPoint) = New List(Of TaxiPoint)
                Dim lstAirportPoints As List(Of TaxiPoint) = New List(Of TaxiPoint)

                Dim iAirportId As Integer = 0
                Dim iNextRunway As Integer = 0

                Dim iNextILS As Integer = 0


                While Not parser.EndOfData

                    Dim fields As String() = parser.ReadFields()

                    ' Lookups happen only when the first field changes, so rows of one airport are
                    ' read as one block; an identifier that reappears later is looked up again.
                    If strLastIcao <> fields(0) Then
                        strLastIcao = fields(0)

                        currentAirport = (From ap In lstAirports Where ap.Identification = strLastIcao Select ap).FirstOrDefault
                        If currentAirport IsNot Nothing Then
                            iAirportId = currentAirport.Id
                            ' For a stored airport the match list is rebuilt from points created
                            ' earlier in this run, so points from an earlier block of the same
                            ' airport can be reused.
                            lstAirportPoints = (From tp In lstAllPoints Where tp.Airport_Id = currentAirport.Id Select tp).ToList()
                        Else

                            ' With the flag off, an unknown airport leaves currentAirport Nothing
                            ' and every row for it is skipped.
                            If mImportMkRWNewAirports Then

                                ' New ids continue after the highest stored Id, counting airports
                                ' already built in this run: highest 500 with two new so far gives
                                ' 503.
                                iAirportId = lstAirports.Last.Id + lstNewAirports.Count + 1

                                If xAirports Is Nothing Then

                                    ' Only for the first unknown airport: load the XML list and
                                    ' take the next free runway and ILS ids, each one above the
                                    ' highest stored Id.
                                    xAirports = XElement.Load(mImportFolder & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(160357))

                                    Dim lstRunways As List(Of Runway) = mBaseDb.Runways.OrderBy(Function(r) r.Id).ToList()
                                    iNextRunway = lstRunways.Last.Id + 1
                                    lstRunways.Clear()

                                    Dim lstILSs As List(Of ILS) = mBaseDb.ILSs.OrderBy(Function(il) il.Id).ToList()
                                    iNextILS = lstILSs.Last.Id + 1
                                    lstILSs.Clear()

                                End If

                                If xAirports IsNot Nothing Then

                                    ' Compares the element's id text exactly with the row's
                                    ' identifier; only the first match is used.
                                    Dim airportNodes = From el In xAirports.Elements(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(31307)) Where el.<id>.Value = strLastIcao Select el

                                    Dim airportNode As XElement = airportNodes.FirstOrDefault

                                    ' No XML entry leaves currentAirport Nothing, so the rows for
                                    ' that identifier are skipped.
                                    If airportNode IsNot Nothing Then

                                        Dim newAirport As Airport = ScrapeAirportFromAIP(strLastIcao, iAirportId, iNextRunway, iNextILS, airportNode)
                                        currentAirport = newAirport

                                        lstNewAirports.Add(newAirport)
                                        ' Runways and ILSs of the built airport are queued with it
                                        ' so they are saved in the same batch.
                                        lstNewRunways.AddRange(newAirport.Runways)

                                        For Each rw In newAirport.Runways

                                            If rw.ILSs.Count > 0 Then
                                                lstNewILSs.AddRange(rw.ILSs)
                                            End If

                                        Next

                                        ' lstAllPoints starts afresh when a new airport is built.
                                        lstAllPoints = New List(Of TaxiPoint)

                                    End If

                                End If

                            End If

                        End If

                    End If

                    ' With a step of 10 the percent becomes 50 when LineNumber reaches 500 and
                    ' holds there until 510.
                    If parser.LineNumber Mod iStep = 0 Then
                        iPercent = parser.LineNumber / iStep
                    End If

                    ' Row-level reports stay below 99; 99 and 100 are sent only around the save,
                    ' so the display never reaches the end before the data is written.
                    If iPercent < 99 Then
                        taxiwaysProcessed = parser.LineNumber
                        worker.ReportProgress(iPercent)
                    End If

                    If currentAirport IsNot Nothing Then

                        ' Counts taken before the row so that a failing row can be cut back to
                        ' exactly these lengths.
                        Dim iPathCount As Integer = lstTaxiPaths.Count
                        Dim iPointCount As Integer = lstTaxiPoints.Count
                        Dim iLinkCount As Integer = lstPathPoints.Count
                        Dim iAllCount As Integer = lstAllPoints.Count
                        Dim iAirportCount As Integer = lstAirportPoints.Count

                        Try


                            ' Airports flagged UserModified are skipped unless the flag in
                            ' mOverwriteTaxiwaysAtModifiedAirports is set. A null UserModified counts
                            ' as not modified.
                            If Not currentAirport.UserModified.HasValue OrElse Not currentAirport.UserModified OrElse mOverwriteTaxiwaysAtModifiedAirports Then

                                ' Fields used: 0 airport identifier, 1 runway name, 2 and 3 start
                                ' latitude and longitude, 8 width, 10 and 11 end latitude and
                                ' longitude, and from index 12 on, flags.
                                Dim strRunway As String = fields(1)

                                ' A four-character name whose first character equals that fixed
                                ' string loses it, leaving three characters for the checks below.
                                If strRunway.Length = 4 Then

                                    If strRunway.First = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(32450) Then
                                        strRunway = strRunway.Substring(1)
                                    End If

                                End If

                                ' Val reads the leading number of the first two characters, and
                                ' text not starting with a digit gives 0, so it takes this branch.
                                ' A name under two characters makes Substring throw, which the row
                                ' handler catches.
                                If Val(strRunway.Substring(0, 2)) < 37 Then

                                    ' A trailing 1 to 4 is replaced by a fixed suffix string, a
                                    ' trailing 0 is dropped, and any other last character leaves
                                    ' the name unchanged.
                                    Select Case strRunway.Last

                                        Case "1"c
                                            strRunway = strRunway.Substring(0, strRunway.Length - 1) & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(29984)

                                        Case "2"c
                                            strRunway = strRunway.Substring(0, strRunway.Length - 1) & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(29981)

                                        Case "3"c
                                            strRunway = strRunway.Substring(0, strRunway.Length - 1) & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(32565)

                                        Case "4"c
                                            strRunway = strRunway.Substring(0, strRunway.Length - 1) & A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(19386)

                                        Case "0"c
                                            strRunway = strRunway.Substring(0, strRunway.Length - 1)

                                    End Select

                                    ' A two-character result ending in a non-digit gets the same
                                    ' fixed prefix that is stripped from four-character names.
                                    If strRunway.Length = 2 Then
                                        If Not IsNumeric(strRunway.Last) Then
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(32450) & strRunway
                                        End If
                                    End If

                                Else

                                    ' Leading values 37 to 52 each map to a fixed name; any other
                                    ' value leaves the name as read.
                                    Select Case Val(strRunway.Substring(0, 2))
                                        Case 37
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169042)

                                        Case 38
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169049)

                                        Case 39
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169056)

                                        Case 40
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169067)

                                        Case 41
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169078)

                                        Case 42
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169085)

                                        Case 43
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169092)

                                        Case 44
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169103)

                                        Case 45
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(19377)

                                        Case 46
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(19386)

                                        Case 47
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169114)

                                        Case 48
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169119)

                                        Case 49
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(19380)

                                        Case 50
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(19383)

                                        Case 51
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169124)

                                        Case 52
                                            strRunway = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169129)

                                    End Select

                                End If

                                ' Ids come from form-level counters that a failed row does not
                                ' give back, so ids can skip after a rollback.
                                mLastTaxiPathId += 1

                                Dim newPath As New TaxiPath With {
                                    .Id = mLastTaxiPathId,
                                    .Airport_Id = iAirportId,
                                    .Name = strRunway,
                                    .Type = TaxiPathType.Runway
                        }

                                ' A non-numeric width field gives a default width of 50.
                                If IsNumeric(fields(8)) Then
                                    newPath.Width = Single.Parse(fields(8))
                                Else
                                    newPath.Width = 50
                                End If

                                lstTaxiPaths.Add(newPath)

                                Dim sngLatitude As Single = 0

                                Dim sngLongitude As Single = 0

                                ' TryParse sets the value to 0 when parsing fails, so a bad
                                ' coordinate gives 0 rather than an error.
                                Single.TryParse(fields(2), sngLatitude)
                                Single.TryParse(fields(3), sngLongitude)

                                Dim geoPosition As New GeoPoint(sngLatitude, sngLongitude)

                                mLastTaxiPointId += 1

                                ' The start point is always new; only the end point may reuse an
                                ' existing one.
                                Dim startPoint As New TaxiPoint With {
                                    .Id = mLastTaxiPointId,
                                    .Airport_Id = iAirportId,
                                    .Position = geoPosition,
                                    .Name = strRunway,
                                    .Type = TaxiPointType.Normal
                        }

                                lstTaxiPoints.Add(startPoint)

                                lstAllPoints.Add(startPoint)
                                lstAirportPoints.Add(startPoint)

                                Dim startLink As New TaxiPathTaxiPoint With {
                                    .TaxiPaths_Id = mLastTaxiPathId,
                                    .TaxiPoints_Id = startPoint.Id
                        }

                                lstPathPoints.Add(startLink)


                                ' The same variables are overwritten, so a failed end parse gives
                                ' 0, not the start value.
                                Single.TryParse(fields(10), sngLatitude)
                                Single.TryParse(fields(11), sngLongitude)

                                geoPosition = New GeoPoint(sngLatitude, sngLongitude)

                                ' Any point of this airport within distance 10 of the end is
                                ' reused, including this row's own start point and points from
                                ' earlier rows.
                                Dim foundPoint = (From pt In lstAirportPoints Where pt.Position.GetDistanceTo(geoPosition) < 10).FirstOrDefault

                                Dim endPoint As TaxiPoint

                                If foundPoint IsNot Nothing Then
                                    endPoint = foundPoint
                                Else
                                    mLastTaxiPointId += 1

                                    endPoint = New TaxiPoint With {
                                    .Id = mLastTaxiPointId,
                                    .Airport_Id = iAirportId,
                                    .Position = geoPosition,
                                    .Name = strRunway,
                                    .Type = TaxiPointType.Normal
                        }

                                    lstTaxiPoints.Add(endPoint)

                                    lstAllPoints.Add(endPoint)
                                    lstAirportPoints.Add(endPoint)

                                End If
                                ' --------------------------------------------------
                                ' Ignore the creation of a path record from the 
                                '   entry node to itself.
                                ' --------------------------------------------------
                                If startPoint.Id <> endPoint.Id Then
                                    Dim endLink As New TaxiPathTaxiPoint With {
                                    .TaxiPaths_Id = mLastTaxiPathId,
                                    .TaxiPoints_Id = endPoint.Id
                                }

                                    lstPathPoints.Add(endLink)
                                End If

                                ' ------------------------------------------
                                ' Now find the runway in the airport object
                                ' ------------------------------------------
                                Dim foundRunway As Runway = currentAirport.GetRunway(newPath.Name)

                                ' The runway is matched by the normalised name; no match leaves
                                ' runway flags untouched but keeps the path and points.
                                If foundRunway IsNot Nothing Then

                                    ' Both uses default to allowed; a field anywhere in the row
                                    ' equal to either marker string clears one of them.
                                    foundRunway.Takeoff = True
                                    foundRunway.Landing = True

                                    ' fields.Contains compares whole fields, so the first twelve
                                    ' fields are checked as well.
                                    If fields.Count > 12 Then

                                        If fields.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169134)) Then
                                            foundRunway.Takeoff = False
                                        End If
                                        If fields.Contains(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169139)) Then
                                            foundRunway.Landing = False
                                        End If
                                    End If

                                End If
                            End If

                        Catch ex As Exception

                            ' Any exception in a row drops the rest of that row, and its text is
                            ' written to the trace. Paths, points and links already added for the
                            ' row are removed from the lists.
                            Dim s = ex.ToString
                            Trace.WriteLine(s)

                            ' Trims each list back to its length before the row, so no half-built
                            ' path, point or link is saved.
                            lstTaxiPaths.RemoveRange(iPathCount, lstTaxiPaths.Count - iPathCount)
                            lstTaxiPoints.RemoveRange(iPointCount, lstTaxiPoints.Count - iPointCount)
                            lstPathPoints.RemoveRange(iLinkCount, lstPathPoints.Count - iLinkCount)
                            lstAllPoints.RemoveRange(iAllCount, lstAllPoints.Count - iAllCount)
                            lstAirportPoints.RemoveRange(iAirportCount, lstAirportPoints.Count - iAirportCount)

                        End Try

                    End If

                End While

                End Using

                Try

                    ' Set to the full line count before the 99 report, so the label shows every
                    ' line as processed.
                    taxiwaysProcessed = mTotalLines
                    worker.ReportProgress(99)

                    ' Runways and ILSs are gathered only when airports are built from the XML
                    ' list, so they are written only alongside new airports.
                    If lstNewAirports.Count > 0 Then

                        BulkInsert(Of Airport)(strConnection, A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(37745), lstNewAirports)

                        If lstNewRunways.Count > 0 Then
                            BulkInsert(Of Runway)(strConnection, A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(32453), lstNewRunways)
                        End If

                        If lstNewILSs.Count > 0 Then
                            BulkInsert(Of ILS)(strConnection, A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(37762), lstNewILSs)
                        End If


                    End If

                    ' Paths and points are saved before the link table, whose rows carry their
                    ' ids.
                    BulkInsert(Of TaxiPath)(strConnection, A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(32375), lstTaxiPaths)

                    BulkInsert(Of TaxiPoint)(strConnection, A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(32394), lstTaxiPoints)


                    BulkInsertManyToManyTable(strConnection, A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(32415), A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(62115), A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(62140), lstPathPoints)

                    ' Lists are cleared and released once written.
                    lstTaxiPaths.Clear()
                    lstTaxiPaths = Nothing
                    lstTaxiPoints.Clear()
                    lstTaxiPoints = Nothing
                    lstPathPoints.Clear()
                    lstPathPoints = Nothing

                    ' Reached only after every insert succeeded; a failed save leaves the last
                    ' report at 99.
                    worker.ReportProgress(100)

                Catch ex As Exception

                    Dim s = ex.ToString
                    Trace.WriteLine(s)
                    ' A failed save is shown to the user as well as traced.
                    MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))

                End Try

            End If

        Catch ex As Exception
            ' Catches errors outside single rows, such as file access or the XML load; these are
            ' only traced.
            Trace.WriteLine(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(169926) & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the percent and taxiwaysProcessed, a field the worker writes before each report rather
    ''' than passing it in the event.
    ''' </summary>
    Private Sub bkgwkrReadAllTaxiways_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles bkgwkrReadAllTaxiways.ProgressChanged

        SetText(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(164021) & e.ProgressPercentage, lblTaxiwayPercentDone)

        ' The wording depends on whether the runway import set the flag.
        If mImportingRunways Then
            SetText(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(170023) & taxiwaysProcessed, lblTaxiwaysProcessed)
        Else
            SetText(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(170042) & taxiwaysProcessed, lblTaxiwaysProcessed)
        End If

    End Sub

End Class
