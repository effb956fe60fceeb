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

    ' After Next on San Francisco's runways, another airport typed with Enter shows its own
    ' runways from the first.
    <Fact>
    Public Sub TypedAirportAfterNextShowsItsRunways()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Using f As New frmAptInfo
                    f.Show()
                    f.Airport = FlightData.GetAirport("KSFO", True, True)
                    f.TabControl1.SelectedTab = f.tabRunways
                    f.btnRunwayNext.PerformClick()
                    f.txtIdentifier.Text = "KOAK"
                    Raise(f.txtIdentifier, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                    Assert.Equal("KOAK", f.Airport.Identifier)
                    Assert.Equal(6, f.bsRunway.Count)
                    Assert.Equal(0, f.bsRunway.Position)
                End Using
            End Sub)
    End Sub

    ' The Runways tab shows the runway's magnetic variation: San Francisco's, 13.
    <Fact>
    Public Sub RunwaysTabShowsTheMagneticVariation()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Using f As New frmAptInfo
                    f.Show()
                    f.Airport = FlightData.GetAirport("KSFO", True, True)
                    f.TabControl1.SelectedTab = f.tabRunways
                    Application.DoEvents()
                    Assert.Equal("13", f.Label2.Text)
                End Using
            End Sub)
    End Sub

    ' With the pilot's runway selection forced (the setting's default), the departure runway the
    ' pilot chose, 01R, stays San Francisco's active departure runway while 28R is its arrival runway.
    <Fact>
    Public Sub PilotSelectedDepartureRunwayStaysAcrossTheArrivalFlow()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim ksfo = FlightData.GetAirport("KSFO", True, True)
                Dim forced = gForcePilotRunwaySelect
                Try
                    gForcePilotRunwaySelect = True
                    ksfo.ActiveArrivalRunway = ksfo.GetRunway("28R")
                    ksfo.UserSelectedDepRwy = ksfo.GetRunway("01R")
                    ksfo.SetIFRDepartureRunway()
                    Assert.Equal("01R", ksfo.ActiveDepartureRunway.Name)
                Finally
                    gForcePilotRunwaySelect = forced
                    ksfo.UserSelectedDepRwy = Nothing
                    ksfo.ActiveArrivalRunway = Nothing
                    ksfo.ActiveDepartureRunway = Nothing
                End Try
            End Sub)
    End Sub
End Class
