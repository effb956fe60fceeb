Imports FSUIPC
Imports P2A2021

Public Class SimulatorTests

    ' gSim reads the aircraft and the radios through FSUIPC, and its half-second timer follows the
    ' aircraft when it moves.
    <Fact>
    Public Sub SimulatorStateReachesTheProgramAndFollowsChanges()
        RunWithin(30,
            Sub()
                SimulatedSim.Reset()
                SimulatedSim.Latitude = 37.6189 : SimulatedSim.Longitude = -122.3749
                SimulatedSim.IASKnots = 120
                SimulatedSim.Com1MHz = 120.5
                Dim faults As New List(Of Exception)
                Dim onFault As Threading.ThreadExceptionEventHandler = Sub(s, e) faults.Add(e.Exception)
                AddHandler Application.ThreadException, onFault
                gSim = New P2ASimulatorFSUIPC
                Try
                    gSim.Init()
                    Assert.True(gSim.IsConnected)
                    Assert.Equal(37.6189, CDbl(gSim.Location.Latitude), 3)
                    Assert.Equal(-122.3749, CDbl(gSim.Location.Longitude), 3)
                    Assert.Equal(120 * 128, gSim.IndicatedAirSpeed)
                    Assert.Equal(120.5F, New simRadioStack().Com1Freq)

                    SimulatedSim.Latitude = 37.7
                    Dim giveUp = Date.Now.AddSeconds(5)
                    While Math.Abs(CDbl(gSim.Location.Latitude) - 37.7) > 0.001 AndAlso Date.Now < giveUp
                        Application.DoEvents()
                        Threading.Thread.Sleep(20)
                    End While
                    Assert.Empty(faults)
                    Assert.Equal(37.7, CDbl(gSim.Location.Latitude), 3)
                Finally
                    RemoveHandler Application.ThreadException, onFault
                    gSim.ShutDown()
                    gSim = Nothing
                    SimulatedSim.Reset()
                End Try
            End Sub)
    End Sub

    ' The runways the simulator's own ATC uses keep their left/right designator, which tells
    ' parallel runways apart.
    <Fact>
    Public Sub SimulatorActiveRunwaysKeepTheirDesignator()
        RunWithin(30,
            Sub()
                SimulatedSim.Reset()
                SimulatedSim.ActiveRunwayAirport = "KSFO" : SimulatedSim.TakeoffRunway = "28R" : SimulatedSim.LandingRunway = "28L"
                gSim = New P2ASimulatorFSUIPC
                Try
                    gSim.Init()
                    Assert.Equal("28R", gSim.GetSIMActiveRunwayName("KSFO", True))
                    Assert.Equal("28L", gSim.GetSIMActiveRunwayName("KSFO", False))
                Finally
                    gSim.ShutDown()
                    gSim = Nothing
                    SimulatedSim.Reset()
                End Try
            End Sub)
    End Sub

    ' The pilot's altimeter setting is written to the simulator (inches of mercury to millibars).
    <Fact>
    Public Sub AltimeterSetByTheProgramReachesTheSimulator()
        RunWithin(30,
            Sub()
                SimulatedSim.Reset()
                gSim = New P2ASimulatorFSUIPC
                Try
                    gSim.Init()
                    gSim.AltimeterSetting = 29.92F
                    Assert.Equal(1013.2, SimulatedSim.QNHMillibars, 0)
                    Assert.Equal(29.92F, gSim.AltimeterSetting)
                Finally
                    gSim.ShutDown()
                    gSim = Nothing
                    SimulatedSim.Reset()
                End Try
            End Sub)
    End Sub

    ' The aircraft's flight level is its altitude corrected to the standard 1013 mb: at 5000 ft with
    ' the simulator's altimeter at 1003 mb it reads 5300.
    <Fact>
    Public Sub FlightLevelCorrectsTheAltitudeForTheAltimeter()
        RunWithin(30,
            Sub()
                SimulatedSim.Reset()
                SimulatedSim.AltitudeFeet = 5000 : SimulatedSim.QNHMillibars = 1003
                gSim = New P2ASimulatorFSUIPC
                Try
                    gSim.Init()
                    Assert.Equal(5300, New simAcft().ActualFlightLevel)
                Finally
                    gSim.ShutDown()
                    gSim = Nothing
                    SimulatedSim.Reset()
                End Try
            End Sub)
    End Sub

    ' Without a simulator the link stays down instead of failing.
    <Fact>
    Public Sub NoSimulatorLeavesTheLinkDisconnected()
        RunWithin(30,
            Sub()
                SimulatedSim.Reset()
                SimulatedSim.Available = False
                Dim sim As New P2ASimulatorFSUIPC
                Try
                    sim.Init()
                    Assert.False(sim.IsConnected)
                    Assert.False(sim.FSUIPCIsOpen)
                Finally
                    sim.ShutDown()
                    SimulatedSim.Reset()
                End Try
            End Sub)
    End Sub

    ' Flying at 120 kt towards OSI, the next waypoint of the plan from San Francisco, the aircraft
    ' is a minute later 2 NM on from where it is, and 2 NM nearer OSI.
    <Fact>
    Public Sub PositionAMinuteAlongTheRouteIsShortOfTheNextWaypoint()
        FlyingTowardsOSI(
            Sub(acft, osi)
                Dim later = acft.PositionAlongRouteInSeconds(60)
                Assert.Equal(2.0, Geo.GetDistanceNM(acft.Position, later), 1)
                Assert.Equal(Geo.GetDistanceNM(acft.Position, osi.Position) - 2.0, Geo.GetDistanceNM(later, osi.Position), 1)
            End Sub)
    End Sub

    ' Flying at 120 kt towards OSI, the aircraft is five minutes after passing OSI 10 NM on along
    ' the next leg, to San Jose.
    <Fact>
    Public Sub PositionPastTheNextWaypointIsOnTheFollowingLeg()
        FlyingTowardsOSI(
            Sub(acft, osi)
                Dim later = acft.PositionAlongRouteInSeconds(CInt(acft.SecondsTo(osi.Position)) + 300)
                Assert.Equal(10.0, Geo.GetDistanceNM(osi.Position, later), 1)
                Assert.Equal(Geo.GetDistanceNM(osi.Position, osi.NextWaypoint.Position) - 10.0, Geo.GetDistanceNM(later, osi.NextWaypoint.Position), 1)
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs check with the aircraft airborne off San Francisco at 120 kt, OSI the next waypoint of
    ''' the ATC plan from San Francisco.
    ''' </summary>
    Private Shared Sub FlyingTowardsOSI(check As Action(Of simAcft, FPWpt))
        RunWithin(30,
            Sub()
                SimulatedSim.Reset()
                SimulatedSim.Latitude = 37.6155 : SimulatedSim.Longitude = -122.3892
                SimulatedSim.OnGround = False : SimulatedSim.AltitudeFeet = 3000
                SimulatedSim.HeadingTrue = 159 : SimulatedSim.GroundSpeedKnots = 120
                gSim = New P2ASimulatorFSUIPC
                Try
                    gSim.Init()
                    gATCFlightPlan = FlightPlanTests.BayPlan()
                    Dim osi = gATCFlightPlan.Route.Single(Function(w) w.Identifier = "OSI")
                    gATCFlightPlan.NextWaypoint = osi
                    check(New simAcft, osi)
                Finally
                    gATCFlightPlan = Nothing
                    gSim.ShutDown()
                    gSim = Nothing
                    SimulatedSim.Reset()
                End Try
            End Sub)
    End Sub
End Class
