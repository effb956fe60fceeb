Imports System.Data.Entity
Imports P2A2021

Public Class NavDatabaseTests

    ' The navigation database the program opens (the current-cycle file, through its entity
    ' model) holds the shipped airports with their runways.
    <Fact>
    Public Sub CurrentCycleDatabaseHoldsSanFranciscoWithItsRunways()
        Using db As New P2ADataModelContainer(CreateLocalDBConnectionString(FlightData.DynoDBFileName, FlightData.DataModelName))
            Dim ksfo = db.Airports.Include("Runways").Single(Function(a) a.ICAO_Code = "KSFO")
            Assert.Equal(8, ksfo.Runways.Count)
            Assert.Contains(ksfo.Runways, Function(r) r.Name = "28R")
        End Using
    End Sub

    ' The program's start-up load of the navigation data fills the airport list the rest of the
    ' program looks airports up in.
    <Fact>
    Public Sub InitLoadsTheAirportList()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Assert.Contains(FlightData.Airports, Function(a) a.ICAO_Code = "KOAK")
                Assert.Equal("KSJC", FlightData.GetAirport("SJC", True).ICAO_Code)
            End Sub)
    End Sub

    ' Of two controllers heard near San Francisco, the airport's tower and the centre (whose radio
    ' has no airport), with none assigned yet, the tower is the one kept: the centre is sorted
    ' without reading the heading of an airport it does not have.
    <Fact>
    Public Sub NearbyTowerIsChosenOverTheCentre()
        RunWithin(30,
            Sub()
                Dim atc As ATC = Nothing
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    LetTheSimulatorLinkRun()
                    atc = gATC
                    gATC = Nothing
                    Dim tower As New ATCController With {.ICAO = "KSFO"}
                    Dim centre As New ATCController With {.ICAO = "ZOA"}
                    Assert.Same(tower, ResolveMultiControllerType(New List(Of ATCController) From {centre, tower}))
                Finally
                    If atc IsNot Nothing Then gATC = atc
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' A DME arc flown to the right from the 360 radial to the 270 radial goes the long way round,
    ' through east and south, and ends on the 270 radial.
    <Fact>
    Public Sub RightArcAgainstTheShortWayEndsOnItsRadial()
        Dim centre As New GeoPoint With {.Latitude = 37.6155, .Longitude = -122.3892}
        Dim arc = Geo.GetDMEArcRoute(centre, 360, TurnDirection.TurnRight, 270, 10, 10)
        Assert.Equal(27, arc.Count)
        Assert.Equal(180, Geo.GetTrueCourseDegrees(centre, arc(17)))
        Assert.Equal(270, Geo.GetTrueCourseDegrees(centre, arc.Last))
    End Sub

    ' A 180° turn from north to south ends two turn radii abeam its start, to the east turning
    ' right as to the west turning left, whatever the variation given for the arc's tracks.
    <Fact>
    Public Sub TurnArcsEndAbeamTheirStartWithAVariation()
        Dim start As New GeoPoint With {.Latitude = 37.6155, .Longitude = -122.3892}
        Dim rightEnd = GetTurnArc(Nothing, 360, start, 180, TurnDirection.TurnRight, 150, 10, 3).Last.Position
        Dim leftEnd = GetTurnArc(Nothing, 360, start, 180, TurnDirection.TurnLeft, 150, 10, 3).Last.Position
        Assert.Equal(90, Geo.GetTrueCourseDegrees(start, rightEnd))
        Assert.Equal(270, Geo.GetTrueCourseDegrees(start, leftEnd))
    End Sub

    ' A height not found on the centerline of a 0.5 NM wide path is looked for on lines one sample
    ' interval (0.1 NM) further out each time: the elevation service finds it 12 NM along only on
    ' the line 0.2 NM to one side (its start more than 0.003° of longitude off the centerline).
    <Fact>
    Public Sub ElevationIsSoughtFurtherOutAcrossThePath()
        Dim start As New GeoPoint With {.Latitude = 37.0, .Longitude = -122.0}
        Dim dest As New GeoPoint With {.Latitude = 37.5, .Longitude = -122.0}
        Using New ElevationServiceStandIn(Function(op, args) If(Math.Abs(args("lon1") + 122.0) > 0.003, 12.0F, 99.0F))
            Assert.Equal(12.0F, Geo.FindDistanceNMToElevationFt(start, dest, 1000, 0.5, 0.1))
        End Using
    End Sub

    ' With metric units, a highest elevation of 1000 ft along the path (rounded up to 1100 ft) is
    ' given as 340 m, to the nearest 10 m.
    <Fact>
    Public Sub MetricMaximumElevationIsInMetres()
        Dim units = gUnitsOfMeasure
        Try
            gUnitsOfMeasure = InternationalUnitValue.Metric
            Using New ElevationServiceStandIn(Function(op, args) 1000.0F)
                Dim start As New GeoPoint With {.Latitude = 37.0, .Longitude = -122.0}
                Assert.Equal(340, Geo.GetMaxElevationAlongPathManually(start, 360, 0.2, 0.1))
            End Using
        Finally
            gUnitsOfMeasure = units
        End Try
    End Sub
End Class
