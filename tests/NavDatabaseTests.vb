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
End Class
