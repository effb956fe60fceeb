Imports P2A2021

Public Class TrafficTests

    Private Shared Function Runway28R() As Runway
        Return FlightData.GetAirport("KSFO").GetRunway("28R")
    End Function

    ' An AI aircraft standing on 28R keeps the runway occupied for the tower's take-off checks
    ' until it has taxied off it.
    <Fact>
    Public Sub RunwayIsOccupiedUntilTheTrafficHasLeftIt()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Dim ai As New FSUIPC.SimulatedAIPlane With {.ID = 7, .Latitude = 37.6211, .Longitude = -122.3752, .AltitudeFeet = 13, .HeadingTrue = 298, .OnGround = True, .ATCIdentifier = "UAL12"}
                    FSUIPC.SimulatedSim.AITraffic.Add(ai)
                    LetTheSimulatorLinkRun()
                    Assert.False(gATCFlt.State.IsRunwayClear(Runway28R(), True))

                    ai.Latitude = 37.6235 ' on the taxiway north of the runway
                    LetTheSimulatorLinkRun()
                    Assert.True(gATCFlt.State.IsRunwayClear(Runway28R(), True))
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' With the settings' final separation at three minutes, an AI aircraft on a 5 NM final to
    ' 28R leaves the final occupied; one en route 30 NM away does not count.
    <Fact>
    Public Sub FinalIsOccupiedByTrafficWithinTheSeparation()
        RunWithin(30,
            Sub()
                Dim separation = AITrafficFinalSeparationSeconds
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    AITrafficFinalSeparationSeconds = 180
                    FSUIPC.SimulatedSim.AITraffic.Add(New FSUIPC.SimulatedAIPlane With {.ID = 8, .Latitude = 37.5744, .Longitude = -122.2642, .AltitudeFeet = 1600, .HeadingTrue = 298, .GroundSpeedKnots = 140, .ATCIdentifier = "UAL34"})
                    FSUIPC.SimulatedSim.AITraffic.Add(New FSUIPC.SimulatedAIPlane With {.ID = 9, .Latitude = 37.9, .Longitude = -121.8, .AltitudeFeet = 8000, .HeadingTrue = 60, .GroundSpeedKnots = 250, .ATCIdentifier = "DAL56"})
                    LetTheSimulatorLinkRun()
                    ' The check samples the traffic on its first call and every third call after.
                    Dim clear = Enumerable.Range(0, 3).Select(Function(i) gATCFlt.State.IsFinalClear(Runway28R())).Last
                    Assert.False(clear)
                    Assert.Equal({"UAL34"}, gAITrafficOnFinal.Select(Function(a) a.ATCIdentifier))
                Finally
                    AITrafficFinalSeparationSeconds = separation
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' With metric units, traffic 4000 ft above the aircraft is within the 5000 ft alert separation;
    ' traffic 7000 ft above is not.
    <Fact>
    Public Sub TrafficAlertKeepsTheSeparationInMetricUnits()
        RunWithin(30,
            Sub()
                Dim units = gUnitsOfMeasure
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    gUnitsOfMeasure = InternationalUnitValue.Metric
                    FSUIPC.SimulatedSim.AltitudeFeet = 3000
                    LetTheSimulatorLinkRun()
                    FSUIPC.SimulatedSim.AITraffic.Add(New FSUIPC.SimulatedAIPlane With {.ID = 10, .Latitude = 37.65, .Longitude = -122.35, .AltitudeFeet = 7000, .ATCIdentifier = "UAL78"})
                    FSUIPC.SimulatedSim.AITraffic.Add(New FSUIPC.SimulatedAIPlane With {.ID = 11, .Latitude = 37.65, .Longitude = -122.35, .AltitudeFeet = 10000, .ATCIdentifier = "DAL90"})
                    Dim near As simAIAcft = New FSUIPC.AIPlaneInfo(10L)
                    Dim above As simAIAcft = New FSUIPC.AIPlaneInfo(11L)
                    Assert.True(near.TrafficAlert)
                    Assert.False(above.TrafficAlert)
                Finally
                    gUnitsOfMeasure = units
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' The airport information window's METAR line is the simulator's weather in METAR form.
    <Fact>
    Public Sub MetarLineShowsTheSimulatorsWeather()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    FSUIPC.SimulatedSim.WindDirection = 280
                    FSUIPC.SimulatedSim.TemperatureC = -3
                    FSUIPC.SimulatedSim.VisibilityMeters = 4000
                    gForceWxUpdate = True
                    Using f As New frmAptInfo
                        f.Show()
                        f.Airport = FlightData.GetAirport("KSFO", True, True)
                        Assert.Matches("^KSFO \d{6}Z 28005KT 4000 M03/08 A2992$", f.lblMETARStr.Text)
                    End Using
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' An AI aircraft that has left the simulator, once dropped from the traffic lists, no longer
    ' listens to the simulator's second ticks.
    <Fact>
    Public Sub TrafficThatLeftStopsListeningToTheSimulatorSecond()
        RunWithin(30,
            Sub()
                Dim ticks = GetType(simAIAcft).Assembly.GetType("P2A2021.modP2AEventGlobal").
                    GetField("gSimSecondTimerFiredEvent", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
                Dim listening = Function() If(CType(ticks.GetValue(Nothing), [Delegate])?.GetInvocationList(), {}).
                    Any(Function(h) TypeOf h.Target Is simAIAcft AndAlso CType(h.Target, simAIAcft).Id = 12)
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Dim ai As New FSUIPC.SimulatedAIPlane With {.ID = 12, .Latitude = 37.6235, .Longitude = -122.3752, .AltitudeFeet = 13, .OnGround = True, .ATCIdentifier = "UAL14"}
                    FSUIPC.SimulatedSim.AITraffic.Add(ai)
                    LetTheSimulatorLinkRun()
                    Assert.True(listening())
                    FSUIPC.SimulatedSim.AITraffic.Remove(ai)
                    LetTheSimulatorLinkRun()
                    LetTheSimulatorLinkRun()
                    Assert.DoesNotContain(gTrafficGround, Function(a) a.Id = 12)
                    Assert.False(listening())
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub
End Class
