Imports P2A2021

Public Class AirportInfoTests

    ' The airport information window shows the airport it is given: Oakland's runways and a
    ' frequency entry for each of its controllers.
    <Fact>
    Public Sub ShowsTheAirportsRunwaysAndFrequencies()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Using f As New frmAptInfo
                    f.Show()
                    f.Airport = FlightData.GetAirport("KOAK", True, True)
                    Assert.Equal(6, f.bsRunway.Count)
                    Dim shown = f.tableFreqs.Controls.OfType(Of ucATCFreq).Select(Function(u) u.ATCCtlr).ToList
                    Assert.Equal(6, shown.Intersect(f.Airport.Controllers).Count)
                End Using
            End Sub)
    End Sub
End Class
