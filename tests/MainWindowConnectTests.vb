' Runs the main window against the simulated simulator. Each test first resets the simulator and
' sets its position and values, then opens the window, sets the global flight plan and clicks
' connect. It then moves the simulated aircraft and checks what the displays and the GPS globals
' report. EndSession in each Finally ends the session even when an assertion fails, so the next
' test starts disconnected.
Imports P2A2021

Public Class MainWindowConnectTests

    ' Connect (F7) with the simulated aircraft parked at San Francisco and a plan to San Jose: the
    ' altitude, COM and transponder displays show its values and follow it when it climbs, the GPS
    ' displays show the plan's next waypoint and distance; F7 again disconnects.
    <Fact>
    Public Sub ConnectShowsTheSimulatedAircraftAndFollowsIt()
        RunWithin(90,
            Sub()
                Assert.True(FlightData.Init())
                ' Reset clears values left by earlier tests before this test sets its own.
                FSUIPC.SimulatedSim.Reset()
                FSUIPC.SimulatedSim.Latitude = 37.6155
                FSUIPC.SimulatedSim.Longitude = -122.3892
                ' Altitude is set equal to ground elevation, which is why the altitude display is
                ' expected to read "13".
                FSUIPC.SimulatedSim.AltitudeFeet = 13
                FSUIPC.SimulatedSim.GroundElevationFeet = 13
                gGrammarDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Grammar") & IO.Path.DirectorySeparatorChar
                IO.Directory.CreateDirectory(gGrammarDirectory)
                Using main As New frmP2AMain
                    Try
                        main.Show()
                        Application.DoEvents()
                        ' The plan is assigned after the window is shown and before connecting.
                        gGPSFlightPlan = FlightPlanTests.BayPlan()
                        main.btnConnect.PerformClick()
                        Assert.True(gSim.IsConnected)
                        Assert.Equal("13", main.dispAltitude.BotText)
                        Assert.Equal("1200", main.dispXPDR.BotText)

                        FSUIPC.SimulatedSim.OnGround = False
                        FSUIPC.SimulatedSim.AltitudeFeet = 5500
                        FSUIPC.SimulatedSim.Com1MHz = 120.5
                        ' The displays update on the window's own timing, so messages are pumped
                        ' every 20 ms for up to five seconds until the altitude reads 5500.
                        Dim giveUp = Date.Now.AddSeconds(5)
                        While main.dispAltitude.BotText <> "5500" AndAlso Date.Now < giveUp
                            Application.DoEvents()
                            Threading.Thread.Sleep(20)
                        End While
                        Assert.Equal("5500", main.dispAltitude.BotText)
                        ' A COM frequency of 120.5 is shown with three decimals, as "120.500".
                        Assert.Equal("120.500", main.freqDispComActive.TextFreq)
                        Assert.NotEqual("", main.btnWPT.BotText)
                        Assert.Equal(gGPS.NextWayPointIdentifier, main.btnWPT.BotText)
                        ' The distance is compared with the GPS's own value formatted to one
                        ' decimal; 31.24 NM, for example, shows as "31.2".
                        Assert.Equal(gGPS.DistanceToDestination.ToString("F1"), main.btnDestDist.BotText)

                        ' The same button toggles the connection off.
                        main.btnConnect.PerformClick()
                        Assert.False(gSim.IsConnected)
                    Finally
                        EndSession()
                    End Try
                End Using
            End Sub)
    End Sub

    ' Cleared for take-off on San Francisco's 28R with the plan to San Jose: on the climb-out 1 NM
    ' off the runway the GPS's next waypoint (the main window's one-second timer) is still OSI, and
    ' it moves on to San Jose only as OSI is passed.
    <Fact>
    Public Sub NextWaypointMovesOnOnlyAsTheFixIsPassed()
        RunWithin(120,
            Sub()
                Assert.True(FlightData.Init())
                FSUIPC.SimulatedSim.Reset()
                Dim rwy = FlightData.GetAirport("KSFO").GetRunway("28R")
                ' True heading is the runway heading plus the airport's magnetic variation; a
                ' heading of 280 with a variation of 14 gives 294.
                Dim hdg = CSng(rwy.Heading.Value + FlightData.GetAirport("KSFO").MagVar.Value)
                ' Each move marks the aircraft on the ground below 100 feet, holds 120 knots and
                ' sets the position last. It then lets the simulator link run twice before the
                ' caller asserts.
                Dim fly = Sub(pos As GeoPoint, feet As Integer, course As Single)
                              FSUIPC.SimulatedSim.OnGround = feet < 100
                              FSUIPC.SimulatedSim.AltitudeFeet = feet
                              FSUIPC.SimulatedSim.HeadingTrue = course
                              FSUIPC.SimulatedSim.IASKnots = 120
                              FSUIPC.SimulatedSim.Latitude = pos.Latitude
                              FSUIPC.SimulatedSim.Longitude = pos.Longitude
                              LetTheSimulatorLinkRun()
                              LetTheSimulatorLinkRun()
                          End Sub
                FSUIPC.SimulatedSim.Latitude = rwy.Position.Latitude
                FSUIPC.SimulatedSim.Longitude = rwy.Position.Longitude
                FSUIPC.SimulatedSim.GroundElevationFeet = 13
                Using main As New frmP2AMain
                    Try
                        main.Show()
                        Application.DoEvents()
                        gGPSFlightPlan = FlightPlanTests.BayPlan()
                        main.btnConnect.PerformClick()
                        gATCFlt.State.State = FlightState.TakeoffIFR
                        fly(rwy.Position, 13, hdg)
                        ' Route(1) is the plan's second entry, the fix the climb-out heads for.
                        Dim osi = gGPSFlightPlan.Route(1).Position
                        Dim outbound = Geo.GetLatLonOfRadialDistanceNM(rwy.Position, hdg, 1)
                        fly(outbound, 300, hdg)
                        Assert.Equal("OSI", main.btnWPT.BotText)

                        Dim course = Geo.GetTrueCourseDegrees(outbound, osi)
                        ' Six miles along the course toward the fix still leaves it ahead, so the
                        ' next waypoint must not change yet.
                        fly(Geo.GetLatLonOfRadialDistanceNM(outbound, course, 6), 3500, course)
                        Assert.Equal("OSI", main.btnWPT.BotText)
                        ' Only at the fix's own position does the next waypoint move on to the
                        ' destination.
                        fly(osi, 6000, course)
                        Assert.Equal("KSJC", main.btnWPT.BotText)
                        main.btnConnect.PerformClick()
                    Finally
                        EndSession()
                    End Try
                End Using
            End Sub)
    End Sub
End Class
