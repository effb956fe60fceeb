' The scenery and MakeRwys imports of the taxiway window: their buttons and workers
' and the routines they call. The X-Plane workers are in
' frmTaxiwayGateMnt.XPlaneImport.vb; members that stay out of the build are in frmTaxiwayGateMnt.SceneryWorkers.vb.
Imports System.ComponentModel
Imports GMap.NET.WindowsForms
Imports Microsoft.Win32
Imports System.Data.Entity
Imports System.IO

Partial Public Class frmTaxiwayGateMnt

    ' The MakeRwys files of the chosen folder: its gates list, which the import needs, and its
    ' airports with their runways.
    Private Const GateNamefileName As String = "\g5.csv"
    ''' <summary>
    ''' Both names start with a backslash because they are appended straight onto MaxFolder, as in
    ''' MaxFolder &amp; "\runways.xml", with no separator added in between.
    ''' </summary>
    Private Const MakeRwysXMLFileName As String = "\runways.xml"

    ''' <summary>
    ''' A folder holding flight1.cfg and flight1.bgl (P3D, FSX, MSFS): the taxiway import workers
    ''' start on it (MaxFolder), for the airport in ICAO_Folder or, without one, for all airports.
    ''' </summary>
    Private Sub ImportSceneryData()
        ' The two shared fields are set before StartImportWorkers so they are already in place
        ' when the workers run on their own thread; a Nothing ICAO_Folder carries through
        ' unchanged as selectedAirportFolder.
        importMode = IMPORT_TAXIWAYS
        selectedAirportFolder = ICAO_Folder
        StartImportWorkers()
    End Sub

    ''' <summary>
    ''' A scenery folder (CurFileType "FOLDER": X-Plane's, with its airports in an apt.dat): the
    ''' X-Plane workers read the taxi network and gates of the airport in ICAO_Folder or, without
    ''' one, of all airports from the folder (gAppPath).
    ''' </summary>
    Private Sub ReadAndModifyAirportTaxiways()
        ' All three assignments must come before StartXPImportWorkers, so the workers start with
        ' this folder and the current ICAO_Folder rather than values left over from an earlier
        ' run.
        gAppPath = MaxFolder
        importMode = IMPORT_TAXIWAYS
        selectedAirportFolder = ICAO_Folder
        StartXPImportWorkers()
    End Sub

    ''' <summary>
    ''' The MakeRwys output in the chosen folder (MaxFolder): with "import MakeRwys new airports"
    ''' ticked, the airports of its runways.xml that the database lacks are added with their
    ''' runways, and their gates from its gates list (P2AMakeRwysReader). The XML's elements are the
    ''' fields of MakeRwy_ICAO and MakeRwy_Rwy: ICAO (id), ICAOName, Country, State, City, Latitude,
    ''' Longitude, Altitude, MagVar, and its Runway elements (id), Len, Hdg, Lat, Lon.
    ''' </summary>
    Private Sub loadTaxiDatabase(worker As BackgroundWorker)
        ' The counter reset and the 0% report come first, so the progress display starts from zero
        ' even when the next check ends the method early.
        taxiwaysProcessed = 0
        worker.ReportProgress(0)
        Dim xmlFile As String = MaxFolder & MakeRwysXMLFileName
        ' With the option unticked or no runways.xml, nothing is written and no 100% report is
        ' made; bkgwkrReadAllTaxiways_DoWork still goes on to its next step.
        If Not mImportMkRWNewAirports OrElse Not File.Exists(xmlFile) Then Exit Sub
        ' A context of its own, as the X-Plane imports have (frmTaxiwayGateMnt.XPlaneImport.vb).
        Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
            ' Filled once from every ICAO code already in the database, then grown with each added
            ' airport, so an ICAO listed twice in the XML is added only once; HashSet comparison
            ' is case-sensitive, so "egll" and "EGLL" count as different.
            Dim known As New HashSet(Of String)(db.Airports.Select(Function(a) a.ICAO_Code).ToList)
            Dim newAirports As New List(Of String)
            For Each x As XElement In XElement.Load(xmlFile).Elements("ICAO")
                ' CStr of a missing attribute gives Nothing, which the IsNullOrEmpty test below
                ' skips, so an ICAO element without an id is ignored.
                Dim icao As String = CStr(x.Attribute("id"))
                If String.IsNullOrEmpty(icao) OrElse known.Contains(icao) Then Continue For
                ' The Single? conversions give Nothing when Altitude or MagVar is absent, whereas
                ' CSng on Latitude and Longitude needs both elements present; XElement parses
                ' numbers culture-independently, so <MagVar>-3.5</MagVar> gives -3.5 under any
                ' regional settings.
                Dim apt As New Airport With {.ICAO_Code = icao, .Name = CStr(x.Element("ICAOName")), .Country = CStr(x.Element("Country")),
                    .State = CStr(x.Element("State")), .City = CStr(x.Element("City")), .Elevation = CType(x.Element("Altitude"), Single?),
                    .MagVar = CType(x.Element("MagVar"), Single?), .UserModified = False,
                    .Position = New GeoPoint(CSng(x.Element("Latitude")), CSng(x.Element("Longitude")))}
                ' Every runway is marked for both landing and takeoff, because the XML has no such
                ' flags to read.
                For Each r As XElement In x.Elements("Runway")
                    apt.Runways.Add(New Runway With {.Name = CStr(r.Attribute("id")), .Length = CType(r.Element("Len"), Single?),
                        .Heading = CType(r.Element("Hdg"), Single?), .Landing = True, .Takeoff = True,
                        .Position = New GeoPoint(CSng(r.Element("Lat")), CSng(r.Element("Lon")))})
                Next
                ' The airport is only added to the context here; nothing reaches the database
                ' until the single SaveChanges after the loop.
                db.Airports.Add(apt)
                known.Add(icao)
                newAirports.Add(icao)
                ' The percentage stays at 50 for each airport while taxiwaysProcessed carries the
                ' running count, so after the third new airport it is 3.
                taxiwaysProcessed = newAirports.Count
                worker.ReportProgress(50)
            Next
            ' Saving before the gates loop means the new airports and runways are already stored
            ' even if reading the gates fails afterwards.
            db.SaveChanges()
            Dim gatesReader As New P2AMakeRwysReader(db)
            ' Only airports added in this run get gates read; airports already in the database are
            ' not passed to UpdateGatesDB.
            For Each icao As String In newAirports
                gatesReader.UpdateGatesDB(MaxFolder & GateNamefileName, icao)
            Next
        End Using
        worker.ReportProgress(100)
    End Sub

    ''' <summary>
    ''' The airports of the chosen folder's Airports.xml that the database lacks, with their runways
    ''' (ImportGMDFile).
    ''' </summary>
    Private Sub loadAirportsInDatabase(worker As BackgroundWorker)
        ' gFileDir must point at the chosen folder before ImportGMDFile runs, since the call
        ' itself passes only the worker.
        gFileDir = MaxFolder
        ImportGMDFile(worker)
    End Sub

    Private Sub btnImportAptGates_Click(sender As Object, e As EventArgs) Handles btnImportAptGates.Click
        ' With no airport loaded, ICAO_Folder is cleared so that no earlier airport's code stays
        ' set for a later import.
        If CurAirport Is Nothing Then
            Dim msgRet As MsgBoxResult = MsgBox("No airport selected. Irrelevant to update any taxiways from a XML file", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "No airport")
            ICAO_Folder = Nothing
            Return
        End If
        ICAO_Folder = CurAirport.ICAO_Code
        IFRFolder = "\IFR GPS Data"
        Dim dlgres As MsgBoxResult = MsgBox("Do you want to Import Airport Gates data from a folder ?" & vbCrLf & vbCrLf &
                                            "You need to select a folder containing flight1.cfg and flight1.bgl. in the folder" & vbCrLf &
                                            "...getting all Airport Gates data to update every entry without any name.", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Import from a folder ?")
        If dlgres = MsgBoxResult.Yes Then
            ' Nothing means the folder choice was cancelled and nothing happens; otherwise
            ' CurFileType decides between the X-Plane folder path ("FOLDER") and the flight1
            ' folder path.
            MaxFolder = SelectMaxFolder()
            If Not MaxFolder Is Nothing Then
                If CurFileType = "FOLDER" Then
                    If Directory.Exists(MaxFolder) Then
                        ReadAndModifyAirportTaxiways()
                    Else
                        MsgBox("Sorry, No Selected FTW File found of Airport", CType(&H40000, MsgBoxStyle), Nothing)
                    End If
                Else
                    ' This button requires only the cfg file, while the two taxiway import buttons
                    ' require both the cfg and the bgl file.
                    If Not File.Exists(MaxFolder & CFGFileName) Then
                        Dim dlgRet As MsgBoxResult = MsgBox("Sorry, No Airport Gates data found in folder : " & vbCrLf & "Please check there are both flight1.cfg and flight1.bgl files in the same folder as the scenery.cfg file. Aborting.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "No Taxiways data found in file")
                    Else
                        ImportSceneryData()
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub btnImportTaxiwaysFromAllAirports_Click(sender As Object, e As EventArgs) Handles btnImportTaxiwaysFromAllAirports.Click
        ' Nothing here means all airports, for both ImportSceneryData and
        ' ReadAndModifyAirportTaxiways.
        ICAO_Folder = Nothing
        IFRFolder = "\IFR GPS data"
        Dim dlgres As MsgBoxResult

        ' The confirmation is asked only when showAllTaxiways is set; otherwise the folder dialog
        ' opens straight away.
        If showAllTaxiways Then
            dlgres = MsgBox("Do you want to Import taxiways from a folder ?", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Import from a folder ?")
        Else
            dlgres = MsgBoxResult.Yes
        End If
        If dlgres = MsgBoxResult.Yes Then
            MaxFolder = SelectMaxFolder()
            If Not MaxFolder Is Nothing Then
                ' A scenery folder is read as a directory, as the single-airport imports read it.
                If CurFileType = "FOLDER" Then
                    ' A scenery folder returns here whether or not it exists, so the flight1 file
                    ' checks below never apply to it.
                    If Directory.Exists(MaxFolder) Then ReadAndModifyAirportTaxiways()
                    Return
                End If
                Dim cfgFile As String = MaxFolder & CFGFileName
                If Not File.Exists(MaxFolder & CFGFileName) OrElse Not File.Exists(MaxFolder & BGLFileName) Then
                    Dim dlgRet As MsgBoxResult = MsgBox("Sorry, No Airport Taxiways data found in folder : " & vbCrLf & "Please check there are both flight1.cfg and flight1.bgl files in the same folder as the scenery.cfg file. Aborting.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "No Taxiways data found in file")
                    Return
                End If
                ' The in-use checks come after the existence checks, so a missing file is reported
                ' as missing rather than as in use.
                If FileInUse(cfgFile) Then
                    Dim inUseRet As MsgBoxResult = MsgBox("The scenery configuration file is in use by another program. Aborting.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "File in use")
                    Return
                End If
                If FileInUse(MaxFolder & BGLFileName) Then
                    MsgBox("The scenery data file is in use by another program. Aborting.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "File in use")
                    Return
                End If
                ImportSceneryData()
            End If
        End If
    End Sub

    Private Sub btnImportNewMakeRwysAirports_Click(sender As Object, e As EventArgs) Handles btnImportNewMakeRwysAirports.Click

        MaxFolder = SelectMaxFolder()

        If Not MaxFolder Is Nothing Then
            ' Only g5.csv decides whether the worker starts; runways.xml is checked later inside
            ' loadTaxiDatabase, where its absence ends the work without a message.
            If Not File.Exists(MaxFolder & GateNamefileName) Then
                MsgBox("Sorry, No Airport Gates data found in folder : " & vbCrLf & "Please check there are both flight1.cfg and flight1.bgl files in the same folder as the scenery.cfg file. Aborting.", CType(&H40000, MsgBoxStyle), "No Gate names data found in file")
            Else
                bkgwkrReadMakeRwysXMLAirports.WorkerReportsProgress = True
                ' A click while the worker is still running is ignored, since RunWorkerAsync
                ' throws InvalidOperationException on a busy worker.
                If Not bkgwkrReadMakeRwysXMLAirports.IsBusy Then
                    bkgwkrReadMakeRwysXMLAirports.RunWorkerAsync()
                End If
            End If
        End If
    End Sub

    Private Sub btnImportSingleAptTaxiways_Click(sender As Object, e As EventArgs) Handles btnImportSingleAptTaxiways.Click
        If CurAirport Is Nothing Then
            ' When nothing is loaded, the typed ICAO is looked up in upper case, so "egll" finds
            ' EGLL; a code not in the database leaves CurAirport Nothing and the message below is
            ' shown.
            If Not String.IsNullOrEmpty(txtICAO.Text) Then
                ' Find if it is in the database or not
                Dim curApt As Airport = FlightData.GetAirport(txtICAO.Text.ToUpper, False, True)
                ' If the airport is found, then keep it
                If Not curApt Is Nothing Then
                    CurAirport = curApt
                End If
            End If
        End If

        If CurAirport Is Nothing Then
            Dim msgRet As MsgBoxResult = MsgBox("No airport selected. Irrelevant to update any taxiways from a XML file", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "No airport")
            ICAO_Folder = Nothing
            Return
        Else
            ICAO_Folder = CurAirport.ICAO_Code
        End If

        IFRFolder = "\IFR GPS data"

        Dim dlgres As MsgBoxResult = MsgBox("Do you want to Load Taxiways and Gates data from a folder " & vbCrLf & " and update the current airport ?", MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Import from a folder ?")
        If dlgres = MsgBoxResult.Yes Then
            MaxFolder = SelectMaxFolder()
            Dim fTWY As String = MaxFolder
            If Not MaxFolder Is Nothing Then
                ' The same split as the gates button: an X-Plane folder goes to the X-Plane
                ' workers, and any other folder must hold both flight1 files.
                If CurFileType = "FOLDER" Then
                    If Directory.Exists(MaxFolder) Then
                        ReadAndModifyAirportTaxiways()
                    Else
                        Dim dlgRet As MsgBoxResult = MsgBox("Sorry, No Selected FTW File found of Airport", CType(&H40000, MsgBoxStyle), "No FTW file found")
                    End If
                Else
                    If Not File.Exists(fTWY & CFGFileName) OrElse Not File.Exists(fTWY & BGLFileName) Then
                        MsgBox("Sorry, No Airport Taxiways data found in folder : " & vbCrLf & "Please check there are both flight1.cfg and flight1.bgl files in the same folder as the scenery.cfg file. Aborting.", MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "No Taxiways data found in file")
                    Else
                        ImportSceneryData()
                    End If
                End If
            End If
        End If


    End Sub

    Private Sub bkgwkrReadAllTaxiways_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bkgwkrReadAllTaxiways.DoWork
        gTaxiMntImportInProgress = True
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        taxiwaysProcessed = 0
        worker.ReportProgress(0)
        Dim bDbOpenedLocal As Boolean = False
        ' The connection is opened only if it is not already open, and bDbOpenedLocal records this
        ' so that only a connection opened here is closed after the deletes.
        If mBaseDb.Database.Connection.State <> ConnectionState.Open Then
            mBaseDb.Database.Connection.Open()
            bDbOpenedLocal = True
        End If
        ' With overwrite off, the user-modified airports are read into memory here, before the
        ' deletes below remove every airport row.
        If Not mOverwriteTaxiwaysAtModifiedAirports Then
            userModifiedAirports = (From a In mBaseDb.Airports Where a.UserModified = True).ToList
        End If

        Try
            ' The timeout is raised to 180 seconds for each of the three table-wide deletes, which
            ' empty boundary points and taxiways before the airports.
            mBaseDb.Database.CommandTimeout = 180
            Dim commandText As String = "DELETE FROM dbo.BoundaryPoints;"
            Dim r1 = mBaseDb.Database.ExecuteSqlCommand(commandText)
            commandText = "delete from dbo.Taxiways"
            Dim r2 = mBaseDb.Database.ExecuteSqlCommand(commandText)
            commandText = "DELETE FROM dbo.Airports"
            Dim r3 = mBaseDb.Database.ExecuteSqlCommand(commandText)
            If bDbOpenedLocal Then
                mBaseDb.Database.Connection.Close()
            End If
        Catch ex As Exception
            Dim mr = MsgBox("Error with SQL delete: " & ex.ToString, MsgBoxStyle.Exclamation, Nothing)
            SetCursor(Cursors.Default, Me)
            ' After a failed delete the handler stops here, so neither import below runs on a
            ' partly emptied database.
            Exit Sub
        End Try

        ' The MakeRwys new airports are loaded first, and the Airports.xml import runs after them
        ' only when overwrite is on.
        loadTaxiDatabase(worker)
        If mOverwriteTaxiwaysAtModifiedAirports Then
            loadAirportsInDatabase(worker)
        End If

        bkgwkrReadAllTaxiways_RunWorkerCompleted()
        SetCursor(Cursors.Default, Me)
    End Sub

    Private Sub bkgwkrReadMakeRwysXMLAirports_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bkgwkrReadMakeRwysXMLAirports.DoWork
        gTaxiMntImportInProgress = True
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        ' This worker runs only the MakeRwys step, with no deletes, so airports already in the
        ' database are kept and only missing ones are added.
        loadTaxiDatabase(worker)
    End Sub

End Class
