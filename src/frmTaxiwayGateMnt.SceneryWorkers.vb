' Members of the scenery imports; this piece stays out of the build:
' - bkgwkrReadAptTaxiways' DoWork and RunWorkerCompleted call cb8b6cbe…(icao, file) and
'   cba97596…(), obfuscated names declared nowhere that map to no declared member with certainty.
'   BackGroundTaxiways, called only by that DoWork, reads msCurrentAirport &
'   P2ACsvCompleteName, names set and declared nowhere.
' - FindMatchingFilePath is called by nothing. It calls IsEntryLine, GetEntryText,
'   EntryMatchesName and CleanEntry, declared nowhere, on a list file and entries whose names are
'   empty strings, so what they read can't be told.
' - bkgwkrReadXPAptGates' DoWork and GetActiveGatesForAirport read an MSFS layout
'   through GetMSFSLayoutPath, GetGatesFromMSFSLayout, GenerateXODRFileMSFS, P2A_MSDATA_DEFLT_PATH,
'   P2A_MSDATA_DEFLT_PATH2/3 and XODR_FILE_EXT, declared nowhere: where the layout lies
'   (msMSFSLayoutPath is set nowhere), what its files are named and how the simulator makes one,
'   the code does not say.
Imports System.ComponentModel
Imports GMap.NET.WindowsForms
Imports Microsoft.Win32
Imports System.Data.Entity
Imports System.IO

Partial Public Class frmTaxiwayGateMnt

    ''' <summary>
    ''' Import the lines corresponding to the taxiway
    ''' </summary>
    ''' <remarks>This code has to be considered as a template to be adapted for individual airports and files formats </remarks>
    Private Sub BackGroundTaxiways(bw As ComponentModel.BackgroundWorker, myCurrentAirport As Airport)

        ' The three lists hold every new path, point and path-to-point link in memory. Nothing is
        ' written while the lines are parsed; the lists are bulk-inserted together after the loop.
        Dim myListOfPaths As New List(Of TaxiPath)
        Dim myListOfPoint As New List(Of TaxiPoint)
        Dim myListOfMnToMany As New List(Of TaxiPathTaxiPoint)

        ' THIS CODE IS ONLY A TEMPLATE AND HAS TO BE ADAPTED FOR DIFFERENT AIRPORTS AND INPUT FILES
        ' INTENDED FOR AIRPORTS PROCESSED WITH AIR CHART SYSTEMS SOFTWARE
        bBackgroundRunWithoutErrors = True

        Try
            Dim FileCSV As String

            ' CSV files with gates from Air Chart Systems
            FileCSV = msCurrentAirport & P2ACsvCompleteName

            ' If the CSV file does not exist, the whole import is skipped and no rows are added.
            If File.Exists(FileCSV) Then
                If FileInUse(FileCSV) Then
                    Dim ri = MsgBox("File used by other program. Close the file and continue", CType(327680, MsgBoxStyle), "Import error")
                    ' Returning here raises no exception, so the completion handler finds no error
                    ' and carries on as it does after a successful run.
                    Return
                End If


                miRecsProcessed = 0

                ' Only lines that contain the text "path" are kept, each trimmed, and their count
                ' is the total used for progress.
                Dim intLines As List(Of String) = File.ReadAllLines(FileCSV).Where(Function(s) s.Contains("path")).Select(Function(s) s.Trim()).ToList
                miRecsScanned = intLines.Count
                Dim iModulo As Integer

                iModulo = miRecsScanned / 100
                If iModulo = 0 Then iModulo = miRecsScanned

                ' The connection string is taken here for the bulk inserts at the end, which are
                ' given the string rather than the context.
                Dim connectionString As String = mBaseDb.Database.Connection.ConnectionString

                miRecsProcessed = 0
                bw.ReportProgress(0)

                Dim iPercIndex As Integer = 0

                Dim myListOfAddedPoints As New List(Of TaxiPoint)
                Dim iAirportId As Integer = myCurrentAirport.Id

                Dim myTaxiPath As TaxiPath
                Dim myTaxiPointStart As TaxiPoint
                Dim myTaxiPointEnd As TaxiPoint

                For iLine As Integer = 0 To intLines.Count - 1
                    Dim Words As String() = intLines(iLine).Split(","c)
                    'Calculate percentage of progress
                    If iLine Mod iModulo = 0 Then iPercIndex = iLine / iModulo
                    If iPercIndex < 99 Then
                        miRecsProcessed = iLine
                        bw.ReportProgress(iPercIndex)
                    End If

                    'Proceed with the import if the airport is present in the db. 
                    If myCurrentAirport IsNot Nothing Then

                        ' ID KPHL RW18-C7 39.883587 -75.244992 1 0 1 1 24 2
                        Dim sIdPath As String = Words(1)
                        Dim fltLong, FltLat As Single
                        Dim bResultVal As Boolean

                        ' A four-character id starting with "K" loses the K, so "K271" becomes
                        ' "271" before the runway test reads its first two characters.
                        If sIdPath.Length = 4 Then
                            If sIdPath.First() = "K" Then
                                sIdPath = sIdPath.Substring(1)
                            End If
                        End If

                        '  if path is less than 37 it is a runway
                        If Val(sIdPath.Substring(0, 2)) < 37 Then

                            ' This branch runs when the first two characters give a value below
                            ' 37; Val returns 0 for non-digits, so ids that start with letters
                            ' also land here. The last digit becomes a suffix, so "271" becomes
                            ' "27L" and "090" becomes "09". Any other last character is kept.
                            Select Case sIdPath.Last()
                                Case "1"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "L"
                                Case "2"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "R"
                                Case "3"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "C"
                                Case "4"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1) & "B"
                                Case "0"c
                                    sIdPath = sIdPath.Substring(0, sIdPath.Length - 1)
                                Case Else
                            End Select

                            'KPHL RW27R TEXT refers to parallel
                            If sIdPath.Length = 2 Then
                                ' A two-character id ending in a non-digit gets a "K" prefix, so
                                ' "9L" becomes "K9L".
                                If Not IsNumeric(sIdPath.Last()) Then
                                    sIdPath = "K" & sIdPath
                                End If
                            End If

                        Else
                            ' Values 37 to 52 replace the whole id with a fixed name. Any other
                            ' value leaves the id as it is.
                            Select Case Val(sIdPath.Substring(0, 2))
                                Case 37
                                    sIdPath = "KHO_A1"
                                Case 38
                                    sIdPath = "KHO_A2"
                                Case 39
                                    sIdPath = "KHO_A3"
                                Case 40
                                    sIdPath = "KHO_A4"
                                Case 41
                                    sIdPath = "KHO_A5"
                                Case 42
                                    sIdPath = "KHO_B4"
                                Case 43
                                    sIdPath = "KHO_C1"
                                Case 44
                                    sIdPath = "KHO_C2"
                                Case 45
                                    sIdPath = "KHO_D1"
                                Case 46
                                    sIdPath = "B"
                                Case 47
                                    sIdPath = "KHO_D3"
                                Case 48
                                    sIdPath = "KHO_D4"
                                Case 49
                                    sIdPath = "KHO_E3"
                                Case 50
                                    sIdPath = "KHO_G1"
                                Case 51
                                    sIdPath = "KHO_G2"
                                Case 52
                                    sIdPath = "KHO_G3"
                                Case Else
                            End Select
                        End If


                        ' Ids come from the shared counters, incremented before use, rather than
                        ' from the database. The link rows built below must refer to path and
                        ' point Ids before anything is inserted.
                        iLastKeyTaxiPath += 1

                        ' Every kept line becomes a path of type Runway, including those renamed
                        ' in the Else branch above.
                        myTaxiPath = New TaxiPath With {
                             .Id = iLastKeyTaxiPath,
                             .Airport_Id = iAirportId,
                             .Name = sIdPath,
                            .Type = TaxiPathType.Runway
                        }

                        ' Field 8 gives the width. A non-numeric value falls back to 50.
                        If IsNumeric(Words(8)) Then
                            myTaxiPath.Width = Single.Parse(Words(8))
                        Else
                            myTaxiPath.Width = 50
                        End If

                        myListOfPaths.Add(myTaxiPath)

                        fltLong = 0.0
                        FltLat = 0.0
                        ' Single.TryParse sets the value to 0 when it fails, so an unreadable
                        ' coordinate becomes 0 rather than raising an error. Fields 2 and 3 are
                        ' the start point.
                        bResultVal = Single.TryParse(Words(2), fltLong)
                        bResultVal = Single.TryParse(Words(3), FltLat)

                        Dim myPoint1 As New GeoPoint(fltLong, FltLat)

                        iLastKeyTaxiPoint += 1
                        ' The start point is always created new and never matched against earlier
                        ' points. Only end points are checked for duplicates.
                        myTaxiPointStart = New TaxiPoint With {
                            .Id = iLastKeyTaxiPoint,
                            .Airport_Id = iAirportId,
                            .Position = myPoint1,
                            .Name = sIdPath,
                           .Type = TaxiPointType.Normal
                        }

                        myListOfPoint.Add(myTaxiPointStart)
                        myListOfAddedPoints.Add(myTaxiPointStart)

                        Dim myTaxiPathTaxiPoint As TaxiPathTaxiPoint

                        myTaxiPathTaxiPoint = New TaxiPathTaxiPoint With {
                            .TaxiPaths_Id = iLastKeyTaxiPath,
                            .TaxiPoints_Id = myTaxiPointStart.Id
                        }
                        myListOfMnToMany.Add(myTaxiPathTaxiPoint)

                        ' Fields 10 and 11 give the end point. They go through the same TryParse
                        ' rule as the start.
                        bResultVal = Single.TryParse(Words(10), fltLong)
                        bResultVal = Single.TryParse(Words(11), FltLat)

                        myPoint1 = New GeoPoint(fltLong, FltLat)

                        'Check if the point already exists. In that case no need to add it again to the table
                        myTaxiPointEnd = myListOfAddedPoints.Where(Function(p) p.Position.Equals(myPoint1)).FirstOrDefault

                        ' The lookup compares positions with GeoPoint.Equals against every point
                        ' added so far, including this line's start. A match reuses that point's
                        ' Id, so two paths ending at the same spot share one point row.
                        If myTaxiPointEnd Is Nothing Then
                            iLastKeyTaxiPoint += 1
                            myTaxiPointEnd = New TaxiPoint With {
                                .Id = iLastKeyTaxiPoint,
                                .Airport_Id = iAirportId,
                                .Position = myPoint1,
                                .Name = sIdPath,
                               .Type = TaxiPointType.Normal
                            }

                            myListOfPoint.Add(myTaxiPointEnd)
                            myListOfAddedPoints.Add(myTaxiPointEnd)
                        End If

                        'Check if the start and endo points are not the same
                        If myTaxiPointStart.Id <> myTaxiPointEnd.Id Then
                            ' When the end resolves to the start point itself, because both have
                            ' the same position, no second link is added and the path has a single
                            ' point.
                            myTaxiPathTaxiPoint = New TaxiPathTaxiPoint With {
                                .TaxiPaths_Id = iLastKeyTaxiPath,
                                .TaxiPoints_Id = myTaxiPointEnd.Id
                            }
                            myListOfMnToMany.Add(myTaxiPathTaxiPoint)
                        End If

                        'Check if a corresponfing runway exists and add the info about the permitted operations
                        Dim myrunway As Runway = myCurrentAirport.GetRunway(myTaxiPath.Name)
                        ' The runway is found by the normalised path name. Both flags are reset to
                        ' True on every matching line, and are cleared only when the line has more
                        ' than 12 fields and one field equals the exact text. A later line with
                        ' the same name overrides an earlier one.
                        If myrunway IsNot Nothing Then
                            myrunway.Takeoff = True
                            myrunway.Landing = True
                            If Words.Count > 12 Then
                                If Words.Contains("NO-TAKEOFFS") Then myrunway.Takeoff = False
                                If Words.Contains("NO-LANDINGS") Then myrunway.Landing = False
                            End If
                        End If
                    End If

                Next

                ' Reporting 99 here covers the case where the loop stopped reporting early. 100
                ' follows only after the inserts.
                miRecsProcessed = miRecsScanned
                bw.ReportProgress(99)

                'ADD ALL THE PATH AND POINTS
                Me.BulkInsert(connectionString, "TaxiPath", myListOfPaths)
                ' Paths and points are inserted before the link table, whose rows refer to both
                ' sets of Ids.
                Me.BulkInsert(connectionString, "TaxiPoint", myListOfPoint)
                BulkInsertManyToManyTable(connectionString, "TaxiPathTaxiPoint", "TaxiPaths_Id", "TaxiPoints_Id", myListOfMnToMany)

                ' Clearing and releasing the lists frees the parsed rows once they are stored.
                myListOfPaths.Clear()
                myListOfPaths = Nothing

                myListOfPoint.Clear()
                myListOfPoint = Nothing

                myListOfMnToMany.Clear()
                myListOfMnToMany = Nothing

                bw.ReportProgress(100)

            End If

        Catch ex As Exception
            ' Errors are traced, shown to the user and passed on to the worker's completion.
            ' Parsing failures happen before any insert, so they add no rows.
            Trace.WriteLine("CSV - import aiport with taxiways/gates: " + ex.ToString)
            MsgBox(ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Taxiway Import")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The in-progress flag is cleared first, so it is reset on both the error path and the normal
    ''' path.
    ''' </summary>
    Private Sub c9a240472a174f4de7f5fd4411c896902(sender As Object, e As RunWorkerCompletedEventArgs) Handles bkgwkrReadAptTaxiways.RunWorkerCompleted
        gTaxiMntImportInProgress = False
        ' A failed import was shown to the user by the worker; the removal of the old rows is not
        ' committed.
        If e.Error IsNot Nothing Then
            SetCursor(Cursors.Default, Me)
            Exit Sub
        End If
        ' This deletes the old rows, now that the new ones are inserted.
        mBaseDb.SaveChanges()
        MsgBox("TaxiWay Import Complete.  You will need to review the data.  Specifically, zooming in or out within the MAP tab will reposition the taxiways.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle))
        ' These steps run only after SaveChanges has committed the removals queued in DoWork, so
        ' the rebuilt paths reflect the new data.
        MakeAllPaths()
        cba97596e57f25e06bc0b1db54d5b544d()
        If CurAirport IsNot Nothing Then
            ' The airport is fetched again by its ICAO code, so the form works with a freshly
            ' loaded record rather than the instance the worker used. The binding sources are then
            ' reset to pick it up.
            CurAirport = FetchAptFromSQL(CurAirport.ICAO_Code)
            txtICAO.Text = CurAirport.ICAO_Code
            bsTaxiPaths.ResetBindings(False)
            bsTaxiPoints.ResetBindings(False)
            bsGates.ResetBindings(False)
            MakeAllPoints()
            tabsMain.SelectedTab = tabMap
        End If
        SetCursor(Cursors.Default, Me)

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It checks the source file, queues removal of the airport's
    ''' existing taxi points and paths, then runs ProcessTaxiwayFile and BackGroundTaxiways with the
    ''' same worker. Those removals are committed only by SaveChanges in the completion handler.
    ''' </summary>
    Private Sub c446123eec3733e7aa8eae29af83c9ee5(sender As Object, e As DoWorkEventArgs) Handles bkgwkrReadAptTaxiways.DoWork
        gTaxiMntImportInProgress = True
        Dim connectionOpened As Boolean = False
        ' The connection is opened only if it was closed, and connectionOpened records this so
        ' that only a connection opened here is closed again.
        If mBaseDb.Database.Connection.State <> ConnectionState.Open Then
            mBaseDb.Database.Connection.Open()
            connectionOpened = True
        End If

        If String.IsNullOrEmpty(gDataDirectory) Then
            gDataDirectory = Path.GetDirectoryName(Application.ExecutablePath) &
            "\MSFS_Topdown\Data"
        End If

        ' For ICAO code ABCD this gives <data directory>\TaxiMnt\ABCD\TaxiMnt.txt. The folder is
        ' created if it is missing.
        Dim outputFile As String = gDataDirectory &
        "\TaxiMnt\" & CurAirport.ICAO_Code & "\TaxiMnt.txt"
        If Not Directory.Exists(Path.GetDirectoryName(outputFile)) Then
            Dim createdDirectory As DirectoryInfo = Directory.CreateDirectory(
            Path.GetDirectoryName(outputFile))
        End If
        ' An existing file is not overwritten. GetNewFileName is given the folder, base name and
        ' extension to build another name.
        If File.Exists(outputFile) Then
            outputFile = GetNewFileName(Path.GetDirectoryName(outputFile),
                                                        Path.GetFileNameWithoutExtension(outputFile),
                                                        Path.GetExtension(outputFile))
        End If
        ' A False result asks the user whether to continue. Answering No clears the flag, requests
        ' cancellation and leaves before anything is queued for removal. Answering Yes carries on
        ' with the import.
        If Not cb8b6cbe8141153b4537cd21e1de03005(CurAirport.ICAO_Code, outputFile) Then
            If MsgBox("Apt_Taxiway.x file is missing or invalid - continue", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), _
        vbNullString) = MsgBoxResult.No Then
                gTaxiMntImportInProgress = False
                bkgwkrReadAptTaxiways.CancelAsync()
                Exit Sub
            End If
        End If

        ' RemoveRange loads the matching rows into the context and marks them deleted; points are
        ' queued before paths. Nothing leaves the database until SaveChanges.
        Dim oldPoints As IQueryable(Of TaxiPoint) = From pointRow In _
        mBaseDb.TaxiPoints
                                                                           Where (pointRow.Airport.ICAO_Code _
        = CurAirport.ICAO_Code)
                                                                           Select pointRow
        Dim removedPoints = mBaseDb.TaxiPoints.RemoveRange(oldPoints)

        Dim oldPaths As IQueryable(Of TaxiPath) = From pathRow In _
        mBaseDb.TaxiPaths
                                                                           Where (pathRow.Airport.ICAO_Code _
        = CurAirport.ICAO_Code)
                                                                           Select pathRow
        Dim removedPaths = mBaseDb.TaxiPaths.RemoveRange(oldPaths)

        If connectionOpened Then
            mBaseDb.Database.Connection.Close()
        End If
        Dim worker =
            DirectCast(sender, BackgroundWorker)
        ' ProcessTaxiwayFile runs before BackGroundTaxiways, and both report progress through the
        ' same worker.
        ProcessTaxiwayFile(worker)
        BackGroundTaxiways(worker, CurAirport)
        gTaxiMntImportInProgress = False
    End Sub

    ''' <summary>
    ''' Builds a path from the current airport code. If the list file exists, it filters its lines
    ''' to matching entries and returns the first candidate path that exists. An empty string is
    ''' returned when the list file is absent, nothing matches, or no candidate file exists.
    ''' </summary>
    Private Function FindMatchingFilePath(ByVal sName As String) As String
        Dim sFolder As String = sCurAirportCode
        Dim sListFile As String = sFolder & ""
        Dim sBaseFolder As String = sFolder & ""
        If File.Exists(sListFile) Then
            Dim lstLines As List(Of String) = File.ReadAllLines(sListFile).ToList()
            ' Lines pass four steps in order: keep entry lines, extract their text, keep those
            ' that match sName, then clean them.
            Dim lstMatches As List(Of String) = lstLines.Where(Function(s) IsEntryLine(s)).Select(Function(s) GetEntryText(s)).ToList().Where(Function(s) EntryMatchesName(s, sName)).Select(Function(s) CleanEntry(s)).ToList()
            If lstMatches.Count = 0 Then
                Return ""
            Else
                For Each sLine As String In lstMatches
                    If Not sLine.EndsWith("") Then
                        sLine &= ""
                    End If
                    ' The file part of each entry is taken from character 28 onward and trimmed,
                    ' so each cleaned entry must be at least 28 characters long.
                    Dim sPath As String = sBaseFolder & sLine.Substring(28).Trim() & ""
                    If File.Exists(sPath) Then
                        Return sPath
                    End If
                Next
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Imports gates from a layout file for the selected airport on the worker thread. It asks
    ''' before discarding user changes, generates a data file, parses the gates, removes the
    ''' existing ground points, and queues the new gates in the context.
    ''' </summary>
    Private Sub bkgwkrReadXPAptGates_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bkgwkrReadXPAptGates.DoWork
        gTaxiMntImportInProgress = True
        Dim actv_BWObj As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        ' Without a selected airport nothing runs. The flag is cleared here because this exit
        ' comes before the Try whose Finally would clear it.
        If CurAirport Is Nothing Then
            gTaxiMntImportInProgress = False
            MsgBox("There is no airport selected.  Please select an airport and then try again.", 0 + 65536 + 262144, "No Airport Selected")
            Exit Sub
        End If

        Dim actv_cApt As Airport = CurAirport
        With actv_cApt
            ' Declining the prompt leaves the airport and its gates unchanged.
            If .UserModified Then
                If MsgBox("You have made changes to this airport's gate data.  Existing information will be lost if you continue." & vbCr &
                            "Do you wish to continue?", 4 + 65536 + 262144, "Existing User Changes Exist") = MsgBoxResult.No Then
                    gTaxiMntImportInProgress = False
                    MsgBox("Import canceled.", MsgBoxStyle.MsgBoxRight + MsgBoxStyle.MsgBoxSetForeground, "Import Canceled")
                    Exit Sub
                End If
            End If
            ' UserModified is cleared only when mfTaxiwayPointShown is set.
            If mfTaxiwayPointShown Then .UserModified = False

            Dim actv_sICAO As String = .ICAO_Code
            mCurGate = Nothing
            ' When no path is found for the ICAO code, the three default locations are tried in
            ' order. If none exists, the last candidate stays and the existence check below
            ' reports the file as missing.
            Dim sLayoutPath As String = GetMSFSLayoutPath(actv_sICAO)
            If String.IsNullOrEmpty(sLayoutPath) Then
                sLayoutPath = msMSFSLayoutPath & P2A_MSDATA_DEFLT_PATH
                If Not IO.File.Exists(sLayoutPath) Then sLayoutPath = msMSFSLayoutPath & P2A_MSDATA_DEFLT_PATH2
                If Not IO.File.Exists(sLayoutPath) Then sLayoutPath = msMSFSLayoutPath & P2A_MSDATA_DEFLT_PATH3
            End If
            Try
                If IO.File.Exists(sLayoutPath) Then
                    'We have a layout file so proceed
                    If String.IsNullOrEmpty(gDataDirectory) Then gDataDirectory = IO.Path.GetDirectoryName(Application.ExecutablePath) & My.Resources.strDefaultDataDir
                    ' An existing data file is not overwritten; GetNewFileName supplies another
                    ' name.
                    Dim sTmpDataPath As String = gDataDirectory & "\" & .ICAO_Code & XODR_FILE_EXT
                    If Not IO.Directory.Exists(IO.Path.GetDirectoryName(sTmpDataPath)) Then IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTmpDataPath))
                    If IO.File.Exists(sTmpDataPath) Then sTmpDataPath = GetNewFileName(IO.Path.GetDirectoryName(sTmpDataPath), IO.Path.GetFileNameWithoutExtension(sTmpDataPath), IO.Path.GetExtension(sTmpDataPath))
                    ' Generation failing is not fatal: the user may continue, and parsing reads
                    ' sLayoutPath regardless of whether a new data file was written.
                    If Not GenerateXODRFileMSFS(.ICAO_Code, sTmpDataPath) Then
                        If MsgBox("Error encountered creating file." & vbCr &
                                    "Do you wish to continue processing existing file instead?", 4 + 262144, "Error Creating File") = MsgBoxResult.No Then
                            gTaxiMntImportInProgress = False
                            Exit Sub
                        End If
                    End If
                    Dim lstGates As List(Of Gate) = GetActiveGatesForAirport(actv_cApt, sLayoutPath, actv_BWObj)
                    ' With no gates found, the import stops before
                    ' RemoveExistingAircraftGroundPoints, so the existing ground points are kept.
                    If lstGates.Count = 0 Then
                        mnGatesProcessed = 0
                        gTaxiMntImportInProgress = False
                        MsgBox("No gates were identified in the selected data file.  Import canceled.", 0 + 65536 + 262144, "No Gates Found for Import")
                        Exit Sub
                    End If

                    mnGatesProcessed = lstGates.Count
                    actv_BWObj.ReportProgress(90)
                    ' The existing ground points for the airport are removed before the new gates
                    ' are added to the context.
                    RemoveExistingAircraftGroundPoints(actv_sICAO)
                    For Each tmpGate As Gate In lstGates
                        mBaseDb.Gates.Add(tmpGate)
                    Next
                    mnGatesProcessed = lstGates.Count
                    actv_BWObj.ReportProgress(100)
                Else
                    actv_BWObj.ReportProgress(0)
                    MsgBox("The required data file does not exist." & vbCr &
                            "If you are using a different sim, simply disregard this message.", 0 + 65536 + 262144, "Data File Not Found")
                End If
            Catch ex As Exception
                ' Exceptions are only traced and not rethrown, so the worker's completion sees no
                ' error.
                Trace.WriteLine("Error importing gates: " & ex.ToString & vbTab & Now.ToString)
                Trace.WriteLine(ex.ToString)
            Finally
                ' The Exit Sub statements inside the Try also pass through this Finally, so the
                ' flag is cleared on every path from here on.
                gTaxiMntImportInProgress = False
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Parses the lines returned by GetGatesFromMSFSLayout. A "Name" record starts a new gate, and
    ''' each following record refines the most recent gate, so the first kept line must be a "Name"
    ''' record.
    ''' </summary>
    Private Function GetActiveGatesForAirport(actv_cApt As Airport, actv_sLayoutPath As String, actv_bwLayout As System.ComponentModel.BackgroundWorker) As List(Of Gate)
        Dim actv_curGate As Gate
        Dim lstRetGates As New List(Of Gate)
        Dim fileSim As List(Of String) = GetGatesFromMSFSLayout(actv_sLayoutPath, actv_cApt.ICAO_Code)
        Dim lstTaxiways = (From lt In fileSim
                           Where lt.Contains("Position")
                           Select lt).ToList()
        mnGatesProcessed = 0
        ' An empty list is returned when no line contains "Position".
        If lstTaxiways.Count = 0 Then Return lstRetGates
        ' The step size is a Double. With 250 lines it is 2.5, so at count 5 the remainder is 0
        ' and progress reports 5 / 2.5 = 2. With fewer than 100 lines the remainder is always
        ' below 1, so every line saves and reports.
        Dim taxiwayProgress = lstTaxiways.Count / 100
        actv_bwLayout.ReportProgress(0)
        For actv_Idx = 0 To lstTaxiways.Count - 1                                       'Loop thru entries
            mnGatesProcessed += 1
            If (mnGatesProcessed Mod taxiwayProgress) < 1 Then
                ' SaveChanges commits whatever the context has pending at each step.
                Dim gtsSaved = mBaseDb.SaveChanges()
                actv_bwLayout.ReportProgress(mnGatesProcessed / taxiwayProgress)
            End If
            ' Splitting on tabs with empty entries removed means consecutive tabs do not shift the
            ' field indexes.
            Dim actv_taxiwayfields = lstTaxiways(actv_Idx).Split(New String() {vbTab}, StringSplitOptions.RemoveEmptyEntries)    'Parse into fields
            If actv_taxiwayfields(0) = "Name" Then                                      'If first field equals "Name"
                ' Fields 1 and 2 are passed to GeoPoint in that order. Field 4 equal to "medium",
                ' ignoring case, gives Gate_Medium; anything else gives Ramp_GA.
                actv_curGate = New Gate With {
                    .Position = New GeoPoint(Single.Parse(actv_taxiwayfields(1)), Single.Parse(actv_taxiwayfields(2))),
                    .Airport = actv_cApt,
                    .Type = IIf(actv_taxiwayfields(4).ToLower = "medium", ParkingAreaType.Gate_Medium, ParkingAreaType.Ramp_GA)
                }
                lstRetGates.Add(actv_curGate)
                ' When field 5 contains the literal tested here, the gate is marked A380, which
                ' later forces Gate_Heavy for Category records.
                If actv_taxiwayfields.Count > 5 Then
                    If actv_taxiwayfields(5).ToLower.Contains("fsdreamteam") Then
                        actv_curGate.AircraftType = "A380"
                    End If
                End If
                ' Fields 6 onward are joined, each followed by a tab, so fields "Gate" and "12"
                ' give "Gate<tab>12<tab>", with a trailing tab.
                If actv_taxiwayfields.Count > 6 Then
                    Dim sName As New Text.StringBuilder
                    For nCntr = 6 To actv_taxiwayfields.Count - 1
                        sName.Append(actv_taxiwayfields(nCntr) + vbTab)
                    Next
                    actv_curGate.Name = sName.ToString
                Else
                    actv_curGate.Name = "NONAME"
                End If
            Else
                ' Non-"Name" records are keyed on field 2, with the value in field 1. They change
                ' the gate created by the last "Name" record.
                Select Case actv_taxiwayfields(2)
                    Case "standType"
                        ' The integer value 9 selects the first mapping and any other value the
                        ' second; values outside the listed cases leave the type unchanged.
                        If CType(actv_curGate.Type, Integer?) = 9 Then
                            Select Case actv_taxiwayfields(1)
                                Case "Small", "Light"
                                    actv_curGate.Type = ParkingAreaType.Gate_Small
                                Case "Medium", "Standard"
                                    actv_curGate.Type = ParkingAreaType.Gate_Medium
                                Case "Large", "Heavy"
                                    actv_curGate.Type = ParkingAreaType.Gate_Heavy
                            End Select
                        Else
                            'GA gates
                            Select Case actv_taxiwayfields(1)
                                ' In this branch the sizes shift up one step: "Light" gives
                                ' Ramp_GA_Medium and "Medium" gives Ramp_GA_Large.
                                Case "Small"
                                    actv_curGate.Type = ParkingAreaType.Ramp_GA_Small
                                Case "Light"
                                    actv_curGate.Type = ParkingAreaType.Ramp_GA_Medium
                                Case "Medium"
                                    actv_curGate.Type = ParkingAreaType.Ramp_GA_Large
                            End Select
                        End If
                    Case "Category"
                        ' A gate already marked A380 becomes Gate_Heavy whatever field 1 says.
                        ' Non-9 types always become Ramp_GA_Large.
                        If CType(actv_curGate.Type, Integer?) = 9 Then
                            'gate
                            If actv_curGate.AircraftType = "A380" Then
                                actv_curGate.Type = ParkingAreaType.Gate_Heavy
                            Else
                                Select Case actv_taxiwayfields(1)
                                    Case "Small", "Light"
                                        actv_curGate.Type = ParkingAreaType.Gate_Small
                                    Case "Medium", "Standard"
                                        actv_curGate.Type = ParkingAreaType.Gate_Medium
                                    Case "Large", "Heavy"
                                        actv_curGate.Type = ParkingAreaType.Gate_Heavy
                                End Select
                            End If
                        Else
                            actv_curGate.Type = ParkingAreaType.Ramp_GA_Large
                        End If
                        ' The first three fields are dropped and the rest become airline codes, so
                        ' fields x, Medium, Category, AAL, UAL give AAL and UAL.
                        If actv_taxiwayfields.Count > 3 Then
                            Dim gateAirlines As List(Of String) = actv_taxiwayfields.ToList
                            gateAirlines.RemoveRange(0, 3)
                            actv_curGate.AirlineCodes = gateAirlines
                        End If
                    Case "GroundEquipment"
                        ' Only a type with integer value 1 is changed by this record.
                        If CType(actv_curGate.Type, Integer?) = 1 Then
                            'Military cargo ramp
                            actv_curGate.Type = ParkingAreaType.Ramp_Mil_Cargo
                        End If
                    Case "TerminalNodeNames"
                        If CType(actv_curGate.Type, Integer?) = 1 Then
                            'Cargo ramp
                            actv_curGate.Type = ParkingAreaType.Ramp_Cargo
                        End If
                        ' A TerminalNodeNames record also replaces any airline codes set by an
                        ' earlier Category record for the same gate.
                        If actv_taxiwayfields.Count > 3 Then
                            Dim gateAirlines As List(Of String) = actv_taxiwayfields.ToList
                            gateAirlines.RemoveRange(0, 3)
                            actv_curGate.AirlineCodes = gateAirlines
                        End If
                End Select
            End If
        Next
        Return lstRetGates
    End Function

End Class
