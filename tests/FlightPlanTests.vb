Imports System.IO
Imports P2A2021

Public Class FlightPlanTests

    ''' <summary>San Francisco, direct to the Woodside fix, then San Jose; 6000 ft at 120 kt.</summary>
    Friend Shared Function BayPlan() As FltPlan
        Assert.True(FlightData.Init())
        Dim plan As New FltPlan With {.Name = "Bay hop", .Type = FlightPlanType.IFR, .PlanGrndSpeed = 120}
        plan.CruiseAltitude = 6000
        plan.DepartureAirport = FlightData.GetAirport("KSFO")
        plan.DestinationAirport = FlightData.GetAirport("KSJC")
        Assert.NotNull(plan.AddWaypoint("OSI", New GeoPoint(37.39F, -122.28F)))
        Return plan
    End Function

    ' The route runs from the departure airport through the fix to the destination, each leg
    ' with its magnetic track and distance.
    <Fact>
    Public Sub PlanRouteRunsFromDepartureToDestinationWithItsLegs()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                plan.CalcRouteSegmentTrackandDistances()

                Assert.Equal({"KSFO", "OSI", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
                Dim osi = plan.Route.Single(Function(w) w.Identifier = "OSI")
                Assert.Equal(14.3, osi.TrackDistance, 1)
                Assert.InRange(osi.Track, 147, 149)
            End Sub)
    End Sub

    ' A departure and an arrival procedure of the navigation data give their legs as waypoints:
    ' the SID from its runway, its first (heading) leg included, the STAR with all its fixes.
    <Fact>
    Public Sub ProceduresGiveTheirLegsAsWaypoints()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim sid = FlightData.GetAirport("KSFO").CreateSIDPlan("28R", "SSTIK4", "SSTIK")
                Assert.Equal({"KSFO", "CA520", "SAU", "SSTIK"}, sid.ActiveWaypoints.Select(Function(w) w.Identifier))
                Dim star = FlightData.GetAirport("KSFO").CreateSTARPlan("28R", "SERFR4", "")
                Assert.Equal({"SERFR", "NRRLI", "WWAVS", "EPICK", "EDDYY", "SWELS", "MENLO"}, star.ActiveWaypoints.Select(Function(w) w.Identifier).Where(Function(i) i <> "KSFO"))
            End Sub)
    End Sub

    ' The SID recommended for a runway asked for (no arrival runway chosen there) is worked out for
    ' that runway, not the one the wind would choose.
    <Fact>
    Public Sub RecommendedSIDIsForTheRunwayAskedFor()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                plan.DepartureAirport.ActiveArrivalRunway = Nothing
                Dim sid = plan.RecommendedSIDPlan("28L")
                Assert.Equal("28L", plan.DepartureAirport.ActiveDepartureRunway.Name)
                plan.DepartureAirport.SetIFRDepartureRunway()
            End Sub)
    End Sub

    ' A saved plan with a SID loads back with the same airports, cruise altitude and waypoints.
    <Fact>
    Public Sub SavedPlanLoadsBackWithTheSameRoute()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                plan.ActiveSIDPlan = FlightData.GetAirport("KSFO").CreateSIDPlan("28R", "SSTIK4", "SSTIK")
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".xml")
                Try
                    plan.Save(file)
                    Dim loaded As New FltPlan
                    loaded.Load(file)
                    Assert.Equal("KSFO", loaded.DepartureAirportICAOCode)
                    Assert.Equal("KSJC", loaded.DestinationAirportICAOCode)
                    Assert.Equal(6000, loaded.CruiseAltitude)
                    Assert.Contains(loaded.Route, Function(w) w.Identifier = "SAU")
                    Assert.Equal(plan.Route.Select(Function(w) w.Identifier), loaded.Route.Select(Function(w) w.Identifier))
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' Direct to a fix further down the route: the fixes before it leave the route, and the new leg
    ' to it carries its own track and distance.
    <Fact>
    Public Sub DirectToReplacesTheRouteUpToTheFix()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    ' Airborne over the bay (on the ground the plan check stops at the top of descent).
                    FSUIPC.SimulatedSim.OnGround = False
                    FSUIPC.SimulatedSim.AltitudeFeet = 3000
                    Dim giveUp = Date.Now.AddSeconds(5)
                    While gAcft.OnGround AndAlso Date.Now < giveUp
                        Application.DoEvents()
                        Threading.Thread.Sleep(20)
                    End While
                    Dim plan = gGPSFlightPlan
                    plan.AddWaypoint("SJC", New GeoPoint(37.37F, -121.95F))
                    Dim sjc = plan.Route.Single(Function(w) w.Identifier = "SJC")
                    CreateDirectToFPL(plan, gAcft.Position, gGPS.NextWaypoint, sjc, True)
                    Assert.DoesNotContain(plan.Route, Function(w) w.Identifier = "OSI")
                    Dim leg = plan.Route.First(Function(w) w.Identifier = "SJC")
                    Assert.Equal(leg.PreviousWaypoint.Position.HSphereRangeBetween(leg.Position), leg.TrackDistance, 1)
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' A plan exported to the simulator's flight-plan file holds its airports and waypoints, each
    ' with its kind (the fix OSI is a VOR), and imports back with its airports and cruise altitude.
    <Fact>
    Public Sub ExportedSimulatorPlanHoldsTheRouteAndImportsBack()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".PLN")
                Try
                    plan.ExportToMSFSFile(file)
                    Dim ids = XDocument.Load(file).Descendants("ATCWaypoint").Select(Function(w) w.Attribute("id").Value)
                    Assert.Equal({"KSFO", "OSI", "KSJC"}, ids)
                    Assert.Equal({"Airport", "VOR", "Airport"}, XDocument.Load(file).Descendants("ATCWaypointType").Select(Function(t) t.Value))
                    Dim imported As New FltPlan
                    imported.ImportFromFS_P3D(file)
                    Assert.Equal("KSFO", imported.DepartureAirportICAOCode)
                    Assert.Equal("KSJC", imported.DestinationAirportICAOCode)
                    Assert.Equal(6000, imported.CruiseAltitude)
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' A company route exported a second time to the A320's file (the export always writes the
    ' same file) is added under a fresh name, next to the first.
    <Fact>
    Public Sub CompanyRouteExportedTwiceGetsANewName()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                gGPSFlightPlan = plan
                gOverwriteExistingExportFiles = False
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".coRte")
                Try
                    plan.ExportToFFA320_CoRte_File(file)
                    plan.ExportToFFA320_CoRte_File(file)
                    Dim text = IO.File.ReadAllText(file)
                    Assert.Contains("VALUES ('KSFOKSJC','KSFO'", text)
                    Assert.Contains("VALUES ('KSFOKSJC01','KSFO'", text)
                Finally
                    IO.File.Delete(file)
                    gGPSFlightPlan = Nothing
                End Try
            End Sub)
    End Sub

    ' Export without overwriting: a plan name ending in a digit, exported once and once more (as
    ' KSFOKSJC2.1), is given a new name the third time, not the first export's.
    <Fact>
    Public Sub ThirdExportOfANameEndingInADigitGetsANewName()
        RunWithin(30,
            Sub()
                Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N"))).FullName
                Try
                    IO.File.WriteAllText(Path.Combine(dir, "KSFOKSJC2.pln"), "")
                    IO.File.WriteAllText(Path.Combine(dir, "KSFOKSJC2.1.pln"), "")
                    Dim fresh = GetNewFileName(dir, "KSFOKSJC2", ".pln")
                    Assert.False(IO.File.Exists(fresh), fresh)
                Finally
                    Directory.Delete(dir, True)
                End Try
            End Sub)
    End Sub

    ' A plan pasted in the fix list format (entries two spaces apart) imports with its fixes (one or
    ' two) and both airports, even without a cruise altitude or speed.
    <Fact>
    Public Sub PastedPlanImportsItsFixAndAirports()
        RunWithin(60,
            Sub()
                Assert.Equal({"KSFO", "OSI", "KSJC"}, PastedRoute("AirwayPackage", "KSFO  OSI  KSJC"))
                Assert.Equal({"KSFO", "SAU", "OSI", "KSJC"}, PastedRoute("AirwayPackage", "KSFO  SAU  OSI  KSJC"))
            End Sub)
    End Sub

    ' An en-route fix whose name holds a K (EPICK) is exported to the simulator's file with its
    ' name whole, as its id and its ICAO ident.
    <Fact>
    Public Sub ExportedSimulatorPlanKeepsTheKOfAFixName()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                Assert.NotNull(plan.AddWaypoint("EPICK", New GeoPoint(36.95F, -121.95F)))
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".PLN")
                Try
                    plan.ExportToMSFSFile(file)
                    Assert.Equal({"KSFO", "OSI", "EPICK", "KSJC"}, XDocument.Load(file).Descendants("ATCWaypoint").Select(Function(w) w.Attribute("id").Value))
                    Assert.Equal({"KSFO", "OSI", "EPICK", "KSJC"}, XDocument.Load(file).Descendants("ICAOIdent").Select(Function(i) i.Value))
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' A pasted real-world plan whose last route token is DCT does not take its destination as a
    ' fix of its route, even where a fix shares the destination's name.
    <Fact>
    Public Sub PastedPlanEndingInDirectKeepsTheDestinationOffItsFixes()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim namesake As New NavFix With {.Identifier = "KSJC", .Position = New GeoPoint(37.3626F, -121.9291F)}
                FlightData.NavFixes.Add(namesake)
                Try
                    Dim plan As New FltPlan
                    Assert.True(plan.ImportPFPXFltPlan("KSFO-OSI-DCT-KSJC"))
                    Assert.Equal({"OSI"}, plan.ActiveRouteWpts.Select(Function(w) w.Identifier))
                Finally
                    FlightData.NavFixes.Remove(namesake)
                End Try
            End Sub)
    End Sub

    ' A FltPlanGo plan pasted one entry a line, as a text editor copies it (CR LF), imports with its
    ' fix and both airports.
    <Fact>
    Public Sub PastedFltPlanGoPlanImportsItsLines()
        RunWithin(60, Sub() Assert.Equal({"KSFO", "OSI", "KSJC"}, PastedRoute("FltPlanGo", "KSFO" & vbCrLf & "OSI" & vbCrLf & "KSJC")))
    End Sub

    ' An approach transition of a single fix gives that fix as its route.
    <Fact>
    Public Sub OneLegTransitionGivesItsFix()
        Dim tran As New APPRTransition With {.Airport = New Airport With {.MagVar = 14}}
        tran.TERP_Legs.Add(New TERP_Leg With {.Identifier = "MENLO", .Type = WaypointType.IF_InitialFix, .Latitude = 37.46, .Longitude = -122.15})
        Assert.Equal({"MENLO"}, CreateTransitionFPRoute(tran).Select(Function(w) w.Identifier))
    End Sub

    ' Copying a plan whose route holds a Start point leaves that point in the plan itself.
    <Fact>
    Public Sub CloneKeepsTheStartPointInThePlan()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                plan.ActiveRouteWpts.Add(New FPWpt With {.Identifier = "Start", .Position = New GeoPoint(37.3F, -122.1F)})
                Assert.NotNull(plan.Clone(False))
                Assert.Contains(plan.ActiveRouteWpts, Function(w) w.Identifier = "Start")
            End Sub)
    End Sub

    ' A plan that cannot be saved for copying (it has no list of route fixes) gives no copy, and no
    ' error.
    <Fact>
    Public Sub CloneOfAPlanThatCannotBeSavedGivesNothing()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                plan.ActiveRouteWpts = Nothing
                Assert.Null(plan.Clone(False))
            End Sub)
    End Sub

    ' An Aerosoft FLP plan's route leg (from fix, airway, to fix) imports as its two fixes between
    ' the airports.
    <Fact>
    Public Sub AerosoftPlanImportsItsRouteLeg()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".flp")
                Try
                    IO.File.WriteAllLines(file, {"DEPARTURE_ADI" & vbTab & "KSFO", "ARRIVAL_ADI" & vbTab & "KSJC",
                                                 "RTEPT0.baroWay1Name" & vbTab & "SAU", "RTEPT0.airwayName" & vbTab & "DCT", "RTEPT0.baroWay2Name" & vbTab & "OSI"})
                    Dim imported As New FltPlan
                    imported.ImportFromAerosoft_FLP(file)
                    Assert.Equal({"KSFO", "SAU", "OSI", "KSJC"}, imported.Route.Select(Function(w) w.Identifier))
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' An Aerosoft FLP plan's user waypoint (its name line, then its coordinates line) imports as
    ' the fix of that name nearest the coordinates, between the airports; one that is no fix of the
    ' navigation data imports as a point of its name at its coordinates.
    <Fact>
    Public Sub AerosoftPlanImportsItsUserWaypoints()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim import = Function(name As String, latLon As String) As FltPlan
                                 Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".flp")
                                 Try
                                     IO.File.WriteAllLines(file, {"DEPARTURE_ADI" & vbTab & "KSFO", "ARRIVAL_ADI" & vbTab & "KSJC",
                                                                  "USERWPT0.name" & vbTab & name, "USERWPT0.latlon" & vbTab & latLon})
                                     Dim imported As New FltPlan
                                     imported.ImportFromAerosoft_FLP(file)
                                     Return imported
                                 Finally
                                     IO.File.Delete(file)
                                 End Try
                             End Function
                Assert.Equal({"KSFO", "OSI", "KSJC"}, import("OSI", "37.3925,-122.2813").Route.Select(Function(w) w.Identifier))
                Dim own = import("MYWPT", "37.3,-122.1")
                Assert.Equal({"KSFO", "MYWPT", "KSJC"}, own.Route.Select(Function(w) w.Identifier))
                Assert.Equal(37.3, own.Route(1).Position.Latitude.Value, 3)
            End Sub)
    End Sub

    ' A plan exported to X-Plane's file names its own departure airport on the ADEP line.
    <Fact>
    Public Sub XPlaneExportNamesThePlansDepartureAirport()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".fms")
                Try
                    plan.ExportToXPlaneFMSFile(file)
                    Assert.Contains("ADEP KSFO", IO.File.ReadAllLines(file))
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' The short (haversine) distance between two points one degree of latitude apart is 60 NM.
    <Fact>
    Public Sub ShortDistanceAlongAMeridianIsSixtyMilesADegree()
        Assert.Equal(60, Geo.GetShortDistanceNM(37, -122, 38, -122), 1)
    End Sub

    ' An X-Plane 11 plan's STAR keeps its own transition (STARTRANS), not the approach's (APPTRANS).
    <Fact>
    Public Sub XPlane11PlanKeepsTheStarTransition()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".fms")
                IO.File.WriteAllLines(file, {"I", "1100 Version", "CYCLE 2012", "ADEP KSJC", "ADES KSFO", "DESRWY RW28R",
                    "STAR SERFR4", "STARTRANS SERFR", "APP I28R", "APPTRANS MENLO", "NUMENR 2",
                    "1 KSJC ADEP 62.000000 37.362600 -121.929100",
                    "1 KSFO ADES 13.000000 37.618972 -122.374889"})
                Try
                    Dim plan As New FltPlan
                    plan.ImportFromXPlane11FMSFile(file)
                    Assert.Equal("SERFR", plan.ActiveSTARPlan.EnrouteTransitionName)
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' An X-Plane 11 plan (its second line "1100 Version") is read by the X-Plane 11 reader: its
    ' fixes come in order between the airports.
    <Fact>
    Public Sub XPlaneFmsFileOfVersion1100IsReadAsXPlane11()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".fms")
                IO.File.WriteAllLines(file, {"I", "1100 Version", "CYCLE 2012", "ADEP KSFO", "ADES KSJC", "NUMENR 4",
                    "1 KSFO ADEP 13.000000 37.618972 -122.374889",
                    "3 OSI DRCT 0.000000 37.392500 -122.281300",
                    "11 MENLO DRCT 0.000000 37.463900 -122.153300",
                    "1 KSJC ADES 62.000000 37.362600 -121.929100"})
                Try
                    Dim plan As New FltPlan
                    plan.ImportFromXPlaneFMSFile(file)
                    Assert.Equal({"KSFO", "OSI", "MENLO", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' The arrival constraints climb back from a STAR's last fix at the plan's descent rate: with
    ' the fix at 11000 ft, 20 NM flown at 240 kt (5 min) at 1000 ft/min puts the fix before at 16000.
    <Fact>
    Public Sub ArrivalFixesClimbBackAtThePlansDescentRate()
        Assert.Equal(16000, ArrivalAltitudeBeforeTheLastFix(0))
    End Sub

    ' With an optimal altitude given and the next fix above 10000 ft, the leg is timed at the plan's
    ' speed: 20 NM at 300 kt (4 min) at 1000 ft/min puts the fix before the 11000 ft fix at 15000.
    <Fact>
    Public Sub ArrivalLegAbove10000FtIsTimedAtThePlansSpeed()
        Assert.Equal(15000, ArrivalAltitudeBeforeTheLastFix(15000))
    End Sub

    ''' <summary>
    ''' The altitude the arrival constraints give a STAR's middle fix (240 kt) when the plan flies
    ''' 300 kt at 1000 ft/min and the fixes are 20 NM apart, the last at 11000 ft.
    ''' </summary>
    Private Shared Function ArrivalAltitudeBeforeTheLastFix(optimalAltitude As Integer) As Integer
        Dim plan As New FltPlan With {.PlanGrndSpeed = 300, .DescentRate = 1000}
        Dim star As New STARPlan
        star.ActiveWaypoints.AddRange({New FPWpt With {.Identifier = "A", .TargetAltitude = 30000},
                                       New FPWpt With {.Identifier = "B", .TargetSpeed = 240, .TrackDistance = 20},
                                       New FPWpt With {.Identifier = "C", .TargetAltitude = 11000, .TrackDistance = 20}})
        plan.SetActiveSTARPlan(star)
        GetType(FltPlan).GetMethod("ApplyArrvConstraints", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(plan, {star.ActiveWaypoints(0), optimalAltitude})
        Return star.ActiveWaypoints(1).TargetAltitude
    End Function

    ''' <summary>The route of the plan that the paste window imports from the text pasted in the format.</summary>
    Private Shared Function PastedRoute(format As String, text As String) As String()
        Assert.True(FlightData.Init())
        Using f As New frmFPLPaste
            f.Show()
            f.cbSourceFormat.SelectedItem = format
            f.txtPastedInput.Text = text
            f.btnFPLImport.PerformClick()
        End Using
        Dim route = gGPSFlightPlan.Route.Select(Function(w) w.Identifier).ToArray
        gGPSFlightPlan = Nothing
        Return route
    End Function

    ' A time in minutes is shown as hours, minutes and seconds: 90.75 minutes is 1 h 30 min 45 s.
    <Fact>
    Public Sub MinutesAreShownAsHoursMinutesAndSeconds()
        Assert.Equal("01:30:45", FormatMinutesToHrsMin(90.75))
    End Sub

    ' The turn radius at 120 kt in a 25 degree bank is about 0.45 NM (2735 ft).
    <Fact>
    Public Sub TurnRadiusAt120KnotsAnd25DegreesOfBankIsAboutHalfAMile()
        Assert.Equal(0.45, Geo.GetTurnRadiusForBankAngle(120, 25), 2)
    End Sub

    ' An arrival plan with one en-route fix left has no inbound leg to vector onto: no vectored plan.
    <Fact>
    Public Sub ArrivalPlanWithOneFixGivesNoVectoredPlan()
        Dim plan As New ApproachPlan With {.Airport = New Airport With {.MagVar = 14}}
        plan.ActiveWaypoints.Add(New FPWpt With {.Identifier = "MENLO", .Via = gGPSEnroute, .Position = New GeoPoint(37.46F, -122.15F)})
        Dim insert = GetType(modP2ADataGlobal).GetMethod("InsertSIDPatternVectorIntoArrivalPlan", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Assert.Null(insert.Invoke(Nothing, {plan, New GeoPoint(37.6F, -122.4F), 5}))
    End Sub

    ' A navigation-data note (_NonAIRAC.txt) with no "***Cycle" line loads; the cycle is left unset.
    <Fact>
    Public Sub NavDataNoteWithoutACycleLineLoads()
        RunWithin(30,
            Sub()
                Dim note = Path.GetDirectoryName(Application.ExecutablePath) & "\_NonAIRAC.txt"
                Try
                    IO.File.WriteAllText(note, "eAIP" & vbCrLf & "no cycle here")
                    gAIRACCycle = Nothing
                    Assert.True(FlightData.Init())
                    Assert.Null(gAIRACCycle)
                Finally
                    IO.File.Delete(note)
                End Try
            End Sub)
    End Sub

    ' A departure whose SID ends at the route's first waypoint (its other fixes bypassed) climbs
    ' from there: the next fix is given an altitude, the first keeps its own.
    <Fact>
    Public Sub ClimbFromASIDEndingAtTheRouteStart()
        RunWithin(30,
            Sub()
                Dim plan = BayPlan()
                plan.ActiveSIDPlan = New SIDPlan With {.ActiveWaypoints = New List(Of FPWpt) From {plan.Route.First}}
                plan.Route(0).TargetAltitude = 13
                plan.CalculateClimb()
                Assert.Equal(13, plan.Route(0).TargetAltitude)
                Assert.InRange(plan.Route(1).TargetAltitude, 13, 6000)
            End Sub)
    End Sub

    ' A simulator plan (format 3.2) with flight procedures, SID/STAR waypoints exported (the
    ' setting that loads them): its SID (the first Departure waypoint's name, runway 28 RIGHT of
    ' the last) and its ILS approach (runway 28 LEFT of its approach fixes, via the route's MENLO)
    ' are loaded from the navigation data, whose runways are named 28R and 28L.
    <Fact>
    Public Sub SimulatorPlanLoadsItsSIDAndApproach()
        RunWithin(30,
            Sub()
                gExportSIDSTARWaypoints = True
                Try
                    Dim departure = ImportedSimulatorPlan("KSFO", "KSJC",
                        PlnWaypoint("SAU", "VOR", "N37° 51' 19.10"",W122° 31' 22.20"",14", "Departure", "<DepartureFP>SSTIK4</DepartureFP>"),
                        PlnWaypoint("SSTIK", "INTERSECTION", "N37° 55' 59.88"",W123° 3' 0.00"",0", "Departure", "<RunwayNumberFP>28</RunwayNumberFP><RunwayDesignatorFP>RIGHT</RunwayDesignatorFP>"))
                    Assert.Equal({"KSFO", "CA520", "SAU", "SSTIK"}, departure.ActiveSIDPlan.ActiveWaypoints.Select(Function(w) w.Identifier))
                    Dim arrival = ApproachPlanFromSanJose()
                    Assert.Equal("ILS 28L I28L", arrival.ActiveApproachPlan.FINALApproach.FullName)
                    Assert.Equal({"KSJC", "MENLO", "DUMBA", "AXMUL", "RW28L", "KSFO"}, arrival.Route.Select(Function(w) w.Identifier).Where(Function(i) i <> "TOD"))
                Finally
                    gExportSIDSTARWaypoints = False
                End Try
            End Sub)
    End Sub

    ' The same plan with the approach, SID/STAR waypoints not exported (the setting's default):
    ' no approach is loaded and its fixes stay in the route as the file gives them.
    <Fact>
    Public Sub SimulatorPlanWithoutProceduresKeepsTheApproachFixes()
        RunWithin(30,
            Sub()
                gExportSIDSTARWaypoints = False
                Dim arrival = ApproachPlanFromSanJose()
                Assert.Null(arrival.ActiveApproachPlan)
                Assert.Equal({"KSJC", "MENLO", "DUMBA", "AXMUL", "KSFO"}, arrival.Route.Select(Function(w) w.Identifier).Where(Function(i) i <> "TOD"))
            End Sub)
    End Sub

    ''' <summary>A simulator plan from San Jose via MENLO, its fixes DUMBA and AXMUL those of the ILS 28 LEFT approach to San Francisco.</summary>
    Private Shared Function ApproachPlanFromSanJose() As FltPlan
        Dim ils = "<ApproachTypeFP>ILS</ApproachTypeFP><RunwayNumberFP>28</RunwayNumberFP><RunwayDesignatorFP>LEFT</RunwayDesignatorFP>"
        Return ImportedSimulatorPlan("KSJC", "KSFO",
            PlnWaypoint("MENLO", "INTERSECTION", "N37° 27' 50.04"",W122° 9' 11.88"",0"),
            PlnWaypoint("DUMBA", "INTERSECTION", "N37° 32' 4.67"",W122° 10' 2.64"",0", procedure:=ils),
            PlnWaypoint("AXMUL", "INTERSECTION", "N37° 34' 7.54"",W122° 15' 5.76"",0", procedure:=ils))
    End Function

    ''' <summary>
    ''' The plan imported from a simulator plan file of format 3.2 between the airports, through the
    ''' waypoints given, at 6000 ft.
    ''' </summary>
    Private Shared Function ImportedSimulatorPlan(departure As String, destination As String, ParamArray waypoints As String()) As FltPlan
        Assert.True(FlightData.Init())
        Dim airports = New Dictionary(Of String, String) From {{"KSFO", "N37° 37' 8.30"",W122° 22' 29.60"",13"}, {"KSJC", "N37° 21' 45.36"",W121° 55' 44.76"",62"}}
        Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".pln")
        Try
            IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""UTF-8""?><SimBase.Document Type=""AceXML"" version=""1,0""><FlightPlan.FlightPlan>" &
                "<FormatVersion>3.2</FormatVersion><FlightRules>IFR</FlightRules><CruisingAlt>6000</CruisingAlt><DepartureID>" & departure & "</DepartureID><DestinationID>" & destination & "</DestinationID>" &
                PlnWaypoint(departure, "AIRPORT", airports(departure), "Airport") & String.Concat(waypoints) & PlnWaypoint(destination, "AIRPORT", airports(destination), "Airport") &
                "</FlightPlan.FlightPlan></SimBase.Document>")
            Dim plan As New FltPlan With {.PlanGrndSpeed = 120}
            plan.ImportFromFS_P3D(file)
            Return plan
        Finally
            IO.File.Delete(file)
        End Try
    End Function

    ''' <summary>A waypoint of a simulator plan of format 3.2: its kind, position and procedure elements (an approach's make it an approach fix).</summary>
    Private Shared Function PlnWaypoint(id As String, kind As String, position As String, Optional type As String = "Intersection", Optional procedure As String = "") As String
        Return "<ATCWaypoint id=""" & id & """><ATCWaypointType>" & type & "</ATCWaypointType><WorldPosition>" & kind & "</WorldPosition><BasePosition>" & position & "</BasePosition>" &
            "<ApproachFix>" & procedure.Contains("ApproachTypeFP") & "</ApproachFix>" & procedure & "</ATCWaypoint>"
    End Function

    ' An X-Plane 11 plan's procedures, their runways named as the format names them (RW28R): the
    ' SID of its departure runway and transition, the approach with its transition.
    <Fact>
    Public Sub XPlane11PlanLoadsItsSIDAndApproach()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim import = Function(procedures As String()) As FltPlan
                                 Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".fms")
                                 Try
                                     IO.File.WriteAllLines(file, {"I", "1100 Version", "CYCLE 2012"}.Concat(procedures).Concat({"NUMENR 2",
                                         "1 KSFO ADEP 13.000000 37.618972 -122.374889", "1 KSJC ADES 62.000000 37.362600 -121.929100"}))
                                     Dim plan As New FltPlan
                                     plan.ImportFromXPlane11FMSFile(file)
                                     Return plan
                                 Finally
                                     IO.File.Delete(file)
                                 End Try
                             End Function
                Dim departure = import({"ADEP KSFO", "DEPRWY RW28R", "SID SSTIK4", "SIDTRANS SSTIK", "ADES KSJC"})
                Assert.Equal({"KSFO", "CA520", "SAU", "SSTIK", "KSJC"}, departure.Route.Select(Function(w) w.Identifier))
                Dim arrival = import({"ADEP KSJC", "ADES KSFO", "DESRWY RW28L", "APP I28L", "APPTRANS MENLO"})
                Assert.Equal("ILS 28L I28L", arrival.ActiveApproachPlan.FINALApproach.FullName)
                Assert.Equal({"MENLO", "DUMBA", "AXMUL", "RW28L", "KSFO"}, arrival.Route.Skip(1).Select(Function(w) w.Identifier))
            End Sub)
    End Sub

    ' An X-Plane 10 plan (its second line "3 version"): its fixes, each line's kind, name,
    ' altitude and coordinates, come in order between its airports, and it cruises at the altitude
    ' its fixes are flown at, not at the destination line's (the airport's elevation).
    <Fact>
    Public Sub XPlane10PlanImportsItsFixesAndCruise()
        RunWithin(30,
            Sub()
                Dim plan = XPlane10Plan()
                Assert.Equal({"KSFO", "OSI", "MENLO", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
                Assert.Equal(6000, plan.CruiseAltitude)
            End Sub)
    End Sub

    ''' <summary>An X-Plane 10 plan from San Francisco via OSI and MENLO, at 6000 ft, to San Jose.</summary>
    Private Shared Function XPlane10Plan() As FltPlan
        Assert.True(FlightData.Init())
        Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".fms")
        Try
            IO.File.WriteAllLines(file, {"I", "3 version", "1", "3",
                "1 KSFO 13.000000 37.618972 -122.374889",
                "3 OSI 6000.000000 37.392500 -122.281300",
                "11 MENLO 6000.000000 37.463900 -122.153300",
                "1 KSJC 62.000000 37.362600 -121.929100"})
            Dim plan As New FltPlan
            plan.ImportFromXPlaneFMSFile(file)
            Return plan
        Finally
            IO.File.Delete(file)
        End Try
    End Function
End Class
