Imports System.Data.SQLite
Imports System.IO
Imports P2A2021

''' <summary>
''' The imports of the taxiway window (X-Plane, MakeRwys, ARTCC centres), run through its buttons and
''' dialogs as a user runs them, on small input files. The navigation database is put back as it
''' was after each.
''' </summary>
Public Class TaxiwayImportTests

    ' KSFO with six taxi nodes, five edges (the first an unnamed lead-in from the stand, as scenery
    ' draws them) and two gates (a 1300 row and an older 15 row); KOAK with two nodes, one edge and
    ' one gate.
    Private Const AptDat As String = "I
1100 Version

1     13 1 0 KSFO San Francisco Intl
1300 37.61620 -122.38600 270.0 gate jets|turboprops A1
15 37.61650 -122.38550 270.0 Gate A2
1201 37.61550 -122.38920 both 0 stand
1201 37.61600 -122.38500 both 1 A_start
1201 37.61600 -122.37000 both 2 A_end
1201 37.61500 -122.35800 both 3 B_end
1201 37.613484 -122.357091 both 4 thr28R
1201 37.628250 -122.393696 both 5 end28R
1202 0 1 twoway taxiway
1202 1 2 twoway taxiway A
1202 2 3 twoway taxiway B
1202 3 4 twoway taxiway B
1202 4 5 twoway runway 28R

1     9 1 0 KOAK Metropolitan Oakland Intl
1201 37.72000 -122.22000 both 0 B_1
1201 37.72100 -122.22100 both 1 B_2
1202 0 1 twoway taxiway_C B
1300 37.72050 -122.22150 90.0 tie_down props Ramp 5
99
"

    ' The X-Plane import of the current airport gives it the file's taxi points, paths and gates, in
    ' the database and on the window's map; the other airports stay as they were. An unnamed edge
    ' stays unnamed, so the route from the stand to the runway starts at its taxiway.
    <Fact>
    Public Sub XPlaneImportGivesTheAirportItsTaxiNetworkAndGates()
        Dim folder = XPlaneFolder()
        WithWindow("KSFO", folder,
            Sub(f)
                f.tabsMain.SelectedTab = f.tabImportScenery
                f.rbImportFromXPlane.Checked = True
                f.txtXPlaneRootFolder.Text = folder
                f.btnImportSingleAptTaxiways.PerformClick()
                WaitFor(f.bkgwkrReadXPAptTaxiways, "X-Plane Import")
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim sfo = db.Airports.Single(Function(a) a.ICAO_Code = "KSFO")
                    Assert.Equal({"A_end", "A_start", "B_end", "end28R", "stand", "thr28R"}, sfo.TaxiPoints.Select(Function(p) p.Name).OrderBy(Function(n) n, StringComparer.Ordinal))
                    Assert.Equal({"(no name):stand>A_start", "28R:thr28R>end28R", "A:A_start>A_end", "B:A_end>B_end", "B:B_end>thr28R"}, sfo.TaxiPaths.Select(Function(p) If(p.Name, "(no name)") & ":" & String.Join(">", p.TaxiPoints.Select(Function(t) t.Name))).OrderBy(Function(n) n, StringComparer.Ordinal))
                    Assert.Equal(TaxiPathType.Runway, sfo.TaxiPaths.Single(Function(p) p.Name = "28R").Type)
                    Assert.Equal({"A1:Gate_Medium", "A2:Ramp_GA"}, sfo.Gates.Select(Function(g) g.GateName & ":" & g.Type.ToString).OrderBy(Function(n) n))
                    Assert.Equal(37.6162F, sfo.Gates.Single(Function(g) g.GateName = "A1").Position.Latitude.Value, 4)
                    Assert.Empty(db.Airports.Single(Function(a) a.ICAO_Code = "KOAK").TaxiPoints)
                End Using
                Assert.Equal(6, f.CurAirport.TaxiPoints.Count)
                Assert.Equal(2, f.bsGates.Count)
                Assert.Equal(5, f.GMap1.Overlays.Single(Function(o) o.Id = "Taxiways").Routes.Count)
                ' Ground's route from the stand to 28R, found as Ground finds it, starts at the lead-in's
                ' taxiway Alpha.
                Dim route = f.CurAirport.FindRoute(f.CurAirport.Runways.Single(Function(r) r.Name = "28R"), New GeoPoint(37.6155F, -122.3892F), False)
                Assert.Equal({"A", "B"}, route.Where(Function(p) p.Name IsNot Nothing).Select(Function(p) p.Name).Distinct)
            End Sub)
    End Sub

    ' The same folder imported for all airports does each airport of the database it holds. An
    ' airport the user changed keeps its taxiways, and its gates unless "Overwrite Gates At
    ' Modified Airports" is ticked.
    <Fact>
    Public Sub XPlaneImportOfAllAirportsLeavesAChangedAirportAsTheOptionsSay()
        Dim folder = XPlaneFolder()
        WithWindow("KSFO", folder,
            Sub(f)
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    db.Airports.Single(Function(a) a.ICAO_Code = "KSFO").UserModified = True
                    db.SaveChanges()
                End Using
                f.tabsMain.SelectedTab = f.tabImportScenery
                f.rbImportFromXPlane.Checked = True
                f.txtXPlaneRootFolder.Text = folder
                f.chkOverwriteGatesAtModifiedAirports.Checked = True
                Try
                    f.btnImportTaxiwaysFromAllAirports.PerformClick()
                    WaitFor(f.bkgwkrReadXPAllTaxiways, "X-Plane Import")
                Finally
                    f.chkOverwriteGatesAtModifiedAirports.Checked = False
                End Try
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim oak = db.Airports.Single(Function(a) a.ICAO_Code = "KOAK")
                    Assert.Equal({"B_1", "B_2"}, oak.TaxiPoints.Select(Function(p) p.Name).OrderBy(Function(n) n))
                    Assert.Equal("B", oak.TaxiPaths.Single.Name)
                    Assert.Equal("RAMP 5", oak.Gates.Single.GateName)
                    Dim sfo = db.Airports.Single(Function(a) a.ICAO_Code = "KSFO")
                    Assert.DoesNotContain(sfo.TaxiPoints, Function(p) p.Name = "A_start")
                    Assert.Equal({"A1", "A2"}, sfo.Gates.Select(Function(g) g.GateName).OrderBy(Function(n) n))
                End Using
            End Sub)
    End Sub

    ' With "Import New Airports From MkRWS XML" ticked, the MakeRwys import adds the airport of
    ' runways.xml that the database lacks, with its runways and its gate from the gates list; an
    ' airport already there is left alone.
    <Fact>
    Public Sub MakeRwysImportAddsTheNewAirportWithItsRunways()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, "runways.xml"),
            "<data><ICAO id=""KHAF""><ICAOName>Half Moon Bay</ICAOName><Country>United States</Country>" &
            "<Latitude>37.513428</Latitude><Longitude>-122.501144</Longitude><Altitude>66</Altitude>" &
            "<Runway id=""12""><Len>5000</Len><Hdg>128.0</Hdg><Lat>37.517536</Lat><Lon>-122.507919</Lon></Runway>" &
            "<Runway id=""30""><Len>5000</Len><Hdg>308.0</Hdg><Lat>37.509319</Lat><Lon>-122.494369</Lon></Runway></ICAO>" &
            "<ICAO id=""KSFO""><ICAOName>Another name</ICAOName><Latitude>37.6</Latitude><Longitude>-122.3</Longitude></ICAO></data>")
        File.WriteAllText(Path.Combine(folder, "g5.csv"), "KHAF,GA,1,37.514,-122.501,0,10,1" & vbLf)
        WithWindow("KSFO", folder,
            Sub(f)
                f.tabsMain.SelectedTab = f.tabImportScenery
                f.txtXPlaneRootFolder.Text = ""
                f.chkImportMkRWNewAirports.Checked = True
                Try
                    f.btnImportNewMakeRwysAirports.PerformClick()
                    WaitFor(f.bkgwkrReadMakeRwysXMLAirports, Nothing)
                Finally
                    f.chkImportMkRWNewAirports.Checked = False
                End Try
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim haf = db.Airports.Single(Function(a) a.ICAO_Code = "KHAF")
                    Assert.Equal("Half Moon Bay", haf.Name)
                    Assert.Equal({"12:128", "30:308"}, haf.Runways.Select(Function(r) r.Name & ":" & r.Heading).OrderBy(Function(n) n))
                    Assert.Equal("GA1", haf.Gates.Single.GateName)
                    Assert.NotEqual("Another name", db.Airports.Single(Function(a) a.ICAO_Code = "KSFO").Name)
                End Using
            End Sub)
    End Sub

    ' "Import and Update All" for P3D, with "Import New Airports From MkRWS XML" ticked, empties the
    ' airports and puts back those of the folder's runways.xml, with their runways.
    <Fact>
    Public Sub P3DImportOfAllAirportsReloadsTheMakeRwysAirports()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, "flight1.cfg"), "[General]")
        File.WriteAllText(Path.Combine(folder, "flight1.bgl"), "")
        File.WriteAllText(Path.Combine(folder, "runways.xml"),
            "<data><ICAO id=""KHAF""><ICAOName>Half Moon Bay</ICAOName><Latitude>37.513428</Latitude><Longitude>-122.501144</Longitude>" &
            "<Runway id=""12""><Len>5000</Len><Hdg>128.0</Hdg><Lat>37.517536</Lat><Lon>-122.507919</Lon></Runway></ICAO>" &
            "<ICAO id=""KSFO""><ICAOName>San Francisco</ICAOName><Latitude>37.6</Latitude><Longitude>-122.3</Longitude></ICAO></data>")
        File.WriteAllText(Path.Combine(folder, "g5.csv"), "KHAF,GA,1,37.514,-122.501,0,10,1" & vbLf)
        WithWindow("KSFO", folder,
            Sub(f)
                f.tabsMain.SelectedTab = f.tabImportScenery
                f.rbImportFromP3D.Checked = True
                f.chkImportMkRWNewAirports.Checked = True
                Try
                    f.btnImportTaxiwaysFromAllAirports.PerformClick()
                    WaitFor(f.bkgwkrReadAllTaxiways, "Taxiway Import")
                Finally
                    f.chkImportMkRWNewAirports.Checked = False
                End Try
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Assert.Equal({"KHAF", "KSFO"}, db.Airports.Select(Function(a) a.ICAO_Code).OrderBy(Function(n) n))
                    Assert.Equal("12", db.Airports.Single(Function(a) a.ICAO_Code = "KHAF").Runways.Single.Name)
                End Using
            End Sub)
    End Sub

    ' "Import and Update All" for P3D, with "Overwrite Taxiways At Modified Airports" ticked, empties
    ' the airports and puts back those of the folder's Airports.xml, the first one of the file too,
    ' its dot-decimal position read as such under a comma-decimal culture.
    <Fact>
    Public Sub P3DImportOfAllAirportsReloadsTheAirportsXmlAirports()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, "flight1.cfg"), "[General]")
        File.WriteAllText(Path.Combine(folder, "flight1.bgl"), "")
        File.WriteAllText(Path.Combine(folder, "Airports.xml"),
            "<Airports><Airport ICAO=""KHAF""><name>Half Moon Bay</name><latitude>37.513428</latitude><longitude>-122.501144</longitude></Airport></Airports>")
        WithWindow("KSFO", folder,
            Sub(f)
                f.tabsMain.SelectedTab = f.tabImportScenery
                f.rbImportFromP3D.Checked = True
                f.chkOverwriteTaxiwaysAtModifiedAirports.Checked = True
                Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
                Try
                    f.btnImportTaxiwaysFromAllAirports.PerformClick()
                    WaitFor(f.bkgwkrReadAllTaxiways, "Taxiway Import")
                Finally
                    Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
                    f.chkOverwriteTaxiwaysAtModifiedAirports.Checked = False
                End Try
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim haf = db.Airports.Single
                    Assert.Equal("Half Moon Bay", haf.Name)
                    Assert.Equal(37.513428, haf.Position_Latitude, 5)
                End Using
            End Sub)
    End Sub

    ' An earth-centres XML with two centres replaces the centre controllers and their boundary
    ' points (kept to single precision), and Show ARTCC Airspace draws the two airspaces.
    <Fact>
    Public Sub ArtccImportReplacesTheCentresAndShowsTheirAirspaces()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim centres = Path.Combine(folder, "test_earthcenters.xml")
        File.WriteAllText(centres, "<EarthCenters><PolygonParent>" &
            Centre("ZOA", "127.8", "Oakland Center", "37.9 -122.4", "38.8 -123.8", "38.8 -121.0", "37.0 -121.0", "37.0 -123.8") &
            Centre("ZLA", "132.15", "Los Angeles Center", "35.5 -119.0", "37.0 -121.0", "37.0 -117.5", "34.0 -117.5", "34.0 -121.0") &
            "</PolygonParent></EarthCenters>")
        WithWindow("KSFO", centres,
            Sub(f)
                f.tabsFunctionSelect.SelectedTab = f.tabAirspace
                f.btnImportARTCCs.PerformClick()
                WaitFor(f.bkgwkrReadCenters, "Center Import")
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim ctlrs = db.ATCControllers.Where(Function(c) c.Airspaces.Count > 0).ToList
                    Assert.Equal({"Los Angeles Center", "Oakland Center"}, ctlrs.Select(Function(c) c.Name).OrderBy(Function(n) n))
                    Dim zoa = ctlrs.Single(Function(c) c.Name = "Oakland Center")
                    Assert.Equal(127.8F, zoa.Frequency.Value, 2)
                    Assert.Equal({38.8F, 38.8F, 37.0F, 37.0F}, zoa.Airspaces.Single.BoundaryPoints.Select(Function(b) b.Position_Latitude.Value))
                End Using
                f.btnShowARTCCAirspace.PerformClick()
                Assert.Equal(2, f.GMap1.Overlays.Single(Function(o) o.Id = "AdditionalOverlay").Routes.Count)
            End Sub)
    End Sub

    ' A centre without a controller of its own, after one with, leaves that controller where its own
    ' airspace puts it.
    <Fact>
    Public Sub ArtccImportPlacesEachControllerInItsOwnAirspace()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim centres = Path.Combine(folder, "test_earthcenters.xml")
        File.WriteAllText(centres, "<EarthCenters><PolygonParent>" &
            Centre("ZOA", "127.8", "Oakland Center", "37.9 -122.4", "38.8 -123.8", "38.8 -121.0", "37.0 -121.0", "37.0 -123.8") &
            "<Center Name=""ZLA"" Type=""ARTCC""><Polygon Latitude=""35.5"" Longitude=""-119.0""/>" &
            "<BoundaryPoint Latitude=""37.0"" Longitude=""-121.0""/><BoundaryPoint Latitude=""34.0"" Longitude=""-117.5""/><BoundaryPoint Latitude=""34.0"" Longitude=""-121.0""/></Center>" &
            "</PolygonParent></EarthCenters>")
        WithWindow("KSFO", centres,
            Sub(f)
                f.tabsFunctionSelect.SelectedTab = f.tabAirspace
                f.btnImportARTCCs.PerformClick()
                WaitFor(f.bkgwkrReadCenters, "Center Import")
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim zoa = db.ATCControllers.Single(Function(c) c.Name = "Oakland Center")
                    Assert.InRange(zoa.Position.Latitude.Value, 37.8F, 38.0F)
                End Using
            End Sub)
    End Sub

    ' Two centres with the same boundary, so the same computed centre, store one airspace: the
    ' boundary points of the one dropped go with it, and no point is stored without its airspace.
    <Fact>
    Public Sub ArtccImportOfTwoCentresWithOneCentreLeavesNoPointWithoutItsAirspace()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim centres = Path.Combine(folder, "test_earthcenters.xml")
        File.WriteAllText(centres, "<EarthCenters><PolygonParent>" &
            Centre("ZOA", "127.8", "Oakland Center", "37.9 -122.4", "38.8 -123.8", "38.8 -121.0", "37.0 -121.0", "37.0 -123.8") &
            Centre("ZOB", "128.1", "Oakland East", "37.8 -122.3", "38.8 -123.8", "38.8 -121.0", "37.0 -121.0", "37.0 -123.8") &
            "</PolygonParent></EarthCenters>")
        WithWindow("KSFO", centres,
            Sub(f)
                f.tabsFunctionSelect.SelectedTab = f.tabAirspace
                f.btnImportARTCCs.PerformClick()
                WaitFor(f.bkgwkrReadCenters, "Center Import")
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Assert.Equal(0, db.Database.SqlQuery(Of Integer)("SELECT COUNT(*) FROM BoundaryPoints WHERE AirspaceId NOT IN (SELECT Id FROM Airspaces)").Single)
                End Using
            End Sub)
    End Sub

    ' An earth-centres XML without its PolygonParent element is not read: the import says so (no
    ' completion message) and the centre controllers stored before it stay.
    <Fact>
    Public Sub ArtccImportOfAFileWithoutPolygonParentKeepsTheCentres()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim centres = Path.Combine(folder, "test_earthcenters.xml")
        File.WriteAllText(centres, "<EarthCenters>" & Centre("ZLA", "132.15", "Los Angeles Center", "35.5 -119.0", "37.0 -121.0", "37.0 -117.5", "34.0 -117.5") & "</EarthCenters>")
        WithWindow("KSFO", centres,
            Sub(f)
                Dim before As List(Of String)
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    before = db.ATCControllers.Where(Function(c) c.Airspaces.Count > 0).Select(Function(c) c.Name).ToList
                End Using
                Assert.NotEmpty(before)
                f.tabsFunctionSelect.SelectedTab = f.tabAirspace
                f.btnImportARTCCs.PerformClick()
                WaitFor(f.bkgwkrReadCenters, "Center Import")
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Assert.Equal(before, db.ATCControllers.Where(Function(c) c.Airspaces.Count > 0).Select(Function(c) c.Name).ToList)
                End Using
            End Sub)
    End Sub

    ' The import folder's TaxiwayGates.txt gives the airport its paths and points; a file whose
    ' point type is not a number fails the import (its worker's completion then commits no removal
    ' of the old rows) and adds nothing.
    <Fact>
    Public Sub TaxiwayGatesFileImportAddsItsPathsAndFailsOnAPointTypeThatIsNoNumber()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName & Path.DirectorySeparatorChar
        Dim gatesFile = Path.Combine(folder, "TaxiwayGates.txt")
        WithWindow("KSFO", folder,
            Sub(f)
                Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                GetType(frmTaxiwayGateMnt).GetField("mImportFolder", flags).SetValue(f, folder)
                Dim import = GetType(frmTaxiwayGateMnt).GetMethod("ProcessTaxiwayFile", flags)
                Dim worker As New ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
                File.WriteAllText(gatesFile, "KSFO,Q,50,37.6100,-122.3900,1,50,37.6100,-122.3800,1" & vbLf)
                import.Invoke(f, {worker})
                File.WriteAllText(gatesFile, "KSFO,R,50,37.6200,-122.3900,X,50,37.6200,-122.3800,1" & vbLf)
                Assert.Throws(Of Reflection.TargetInvocationException)(Sub() import.Invoke(f, {worker}))
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim sfo = db.Airports.Single(Function(a) a.ICAO_Code = "KSFO")
                    Assert.Equal({"Q"}, sfo.TaxiPaths.Where(Function(p) p.Name = "Q" OrElse p.Name = "R").Select(Function(p) p.Name))
                    Assert.Equal(2, sfo.TaxiPaths.Single(Function(p) p.Name = "Q").TaxiPoints.Count)
                End Using
            End Sub)
    End Sub

    ' The navigation data's bulk insert (FlightData.BulkInsert, which copies the centre controllers'
    ' airspaces and links after emptying their tables) passes on a failure: rows the database
    ' refuses, the same link twice, raise the error and nothing is written.
    <Fact>
    Public Sub NavigationDataBulkInsertPassesOnRefusedRows()
        Dim links As New List(Of AirspaceATCController) From {
            New AirspaceATCController With {.Airspace_Id = 90000, .ATCController_Id = 7},
            New AirspaceATCController With {.Airspace_Id = 90000, .ATCController_Id = 7}}
        Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
            Assert.ThrowsAny(Of Exception)(Sub() FlightData.BulkInsert(db.Database.Connection.ConnectionString, "AirspaceATCController", links))
            Assert.Equal(0, db.Database.SqlQuery(Of Integer)("SELECT COUNT(*) FROM AirspaceATCController WHERE Airspace_Id = 90000").Single)
        End Using
    End Sub

    ' The taxiway window's bulk inserts, which the centre and taxiway imports call after removing
    ' the rows they replace, pass on a failure: rows the database refuses, the same centre link or
    ' the same path-point link twice, raise the error (the centre import then shows it instead of
    ' "Center import completed.") and nothing is written.
    <Fact>
    Public Sub TaxiwayWindowBulkInsertsPassOnRefusedRows()
        WithWindow("KSFO", Path.GetTempPath(),
            Sub(f)
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim cs = db.Database.Connection.ConnectionString
                    Dim link = New AirspaceATCController With {.Airspace_Id = 90000, .ATCController_Id = 7}
                    Assert.ThrowsAny(Of Exception)(Sub() f.BulkInsert(cs, "AirspaceATCController", {link, link}))
                    Dim pathPoint = New TaxiPathTaxiPoint With {.TaxiPaths_Id = 90000, .TaxiPoints_Id = 7}
                    Assert.ThrowsAny(Of Exception)(Sub() f.BulkInsertManyToManyTable(cs, "TaxiPathTaxiPoint", "TaxiPaths_Id", "TaxiPoints_Id", New List(Of TaxiPathTaxiPoint) From {pathPoint, pathPoint}))
                    Assert.Equal(0, db.Database.SqlQuery(Of Integer)("SELECT COUNT(*) FROM AirspaceATCController WHERE Airspace_Id = 90000").Single)
                    Assert.Equal(0, db.Database.SqlQuery(Of Integer)("SELECT COUNT(*) FROM TaxiPathTaxiPoint WHERE TaxiPaths_Id = 90000").Single)
                End Using
            End Sub)
    End Sub

    ' The all-gates import's bulk insert, which follows the removal of every gate, passes on a
    ' failure: rows the database refuses (the same centre link twice) raise the error, so the
    ' import no longer reports 100% with nothing written.
    <Fact>
    Public Sub GateImportBulkInsertPassesOnRefusedRows()
        WithWindow("KSFO", Path.GetTempPath(),
            Sub(f)
                Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                    Dim link = New AirspaceATCController With {.Airspace_Id = 90000, .ATCController_Id = 7}
                    Assert.ThrowsAny(Of Exception)(Sub() f.BulkInsertWithAutoIncrementId(db.Database.Connection.ConnectionString, "AirspaceATCController", {link, link}))
                End Using
            End Sub)
    End Sub

    Private Shared Function Centre(name As String, freq As String, title As String, centrePoint As String, ParamArray points As String()) As String
        Dim xy = Function(p As String) p.Split(" "c)
        Return "<Center Name=""" & name & """ Type=""ARTCC""><Polygon Latitude=""" & xy(centrePoint)(0) & """ Longitude=""" & xy(centrePoint)(1) & """/>" &
            "<ATCAirportName Frequency=""" & freq & """ Code=""" & name & """ Name=""" & title & """/>" &
            String.Concat(points.Select(Function(p) "<BoundaryPoint Latitude=""" & xy(p)(0) & """ Longitude=""" & xy(p)(1) & """/>")) & "</Center>"
    End Function

    Private Shared Function XPlaneFolder() As String
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim earthNavData = Directory.CreateDirectory(Path.Combine(folder, "Custom Scenery", "Global Airports", "Earth nav data")).FullName
        File.WriteAllText(Path.Combine(earthNavData, "apt.dat"), AptDat)
        Return folder
    End Function

    ''' <summary>
    ''' Runs body on the taxiway window opened at the airport, answering its message boxes (OK, Yes)
    ''' and its dialogs with the given folder or file; the navigation database is put back after.
    ''' </summary>
    Private Shared Sub WithWindow(icao As String, folderOrFile As String, body As Action(Of frmTaxiwayGateMnt))
        Dim navData = P2ASQLite.SQLiteFiles.DatabaseFileFor(FlightData.BaseDBFileName)
        Dim kept = Path.GetTempFileName()
        CopyDatabase(navData, kept)
        SyncLock Answered
            Answered.Clear()
        End SyncLock
        Try
            RunWithin(90,
                Sub()
                    Assert.True(FlightData.Init())
                    gTaxiMntAptCode = icao
                    Using f As New frmTaxiwayGateMnt()
                        f.Show()
                        Application.DoEvents()
                        f.dlgFolders.SelectedPath = folderOrFile
                        Using t As New Timer With {.Interval = 200}
                            AddHandler t.Tick, Sub() AnswerDialogs(folderOrFile)
                            t.Start()
                            body(f)
                        End Using
                    End Using
                End Sub)
        Finally
            CopyDatabase(kept, navData)
            File.Delete(kept)
        End Try
    End Sub

    ''' <summary>The captions of the message boxes answered since the window opened.</summary>
    Private Shared ReadOnly Answered As New List(Of String)

    Private Shared Sub AnswerDialogs(fileName As String)
        For Each dlg In Application.OpenForms.Cast(Of Form).ToList
            Dim controls = AllControls(dlg).ToList
            If dlg.GetType.Name.Contains("MessageBox") Then
                SyncLock Answered
                    If Not Answered.Contains(dlg.Text) Then Answered.Add(dlg.Text)
                End SyncLock
                Dim ok = controls.OfType(Of Button).First(Function(b) {"OK", "Yes"}.Contains(b.Text.Replace("&", "")))
                dlg.BeginInvoke(New Action(Sub() ok.PerformClick()))
            ElseIf dlg.Text = "Browse For Folder" Then
                dlg.BeginInvoke(New Action(Sub() controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()))
            ElseIf dlg.Text = "Open" Then
                ChooseFile(dlg, fileName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Waits until the import's worker has finished and a message box of that caption (any caption
    ''' for Nothing) was answered.
    ''' </summary>
    Private Shared Sub WaitFor(worker As ComponentModel.BackgroundWorker, caption As String)
        Dim sw = Stopwatch.StartNew
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(50)
            SyncLock Answered
                If Not worker.IsBusy AndAlso If(caption Is Nothing, Answered.Count > 0, Answered.Contains(caption)) Then Answered.Clear() : Return
            End SyncLock
        Loop While sw.Elapsed.TotalSeconds < 60
        Throw New TimeoutException("the import did not finish; answered: " & String.Join(", ", Answered))
    End Sub

    Private Shared Sub CopyDatabase(fromFile As String, toFile As String)
        Using source As New SQLiteConnection("Data Source=" & fromFile), target As New SQLiteConnection("Data Source=" & toFile)
            source.Open()
            target.Open()
            source.BackupDatabase(target, "main", "main", -1, Nothing, 0)
        End Using
    End Sub
End Class
