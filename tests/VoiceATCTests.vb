Imports P2A2021

Public Class VoiceATCTests

    ' The typed (Say It) path at San Francisco with an IFR plan to San Jose filed at 7000 ft: a
    ' request the controller cannot make out gets "say again"; the clearance request gets the
    ' clearance, with the filed cruise to expect, and the plan is delivered; a read-back with
    ' another squawk is corrected with the assigned one; the read-back, the taxi request to
    ' Ground and the take-off request to Tower get their controllers' replies.
    <Fact>
    Public Sub ClearanceReadbackTaxiAndTakeoffAreAnswered()
        RunWithin(240,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    gATCFlightPlan = gGPSFlightPlan
                    gATCFlightPlan.CruiseAltitude = 7000
                    gATCFlightPlan.FileFltPlan()
                    Dim replies As New List(Of String)
                    AddHandler gATCListener.PilotInteractionStarted, Sub(phrase, suggested, pilotTalking)
                                                                         If Not pilotTalking Then replies.Add(phrase)
                                                                     End Sub
                    Dim cs = getPhoneticCallSign(False)

                    Assert.Contains("Say again", Say(cs & " request purple monkey dishwasher"))

                    gRadioStack.Com1Freq = 118.2F
                    Dim clearance = Say("Clearance Delivery " & cs & " request IFR clearance")
                    Assert.Contains("Cleared to", clearance)
                    Assert.Contains("Runway " & gATC.AssignedRunway.SpokenName, clearance)
                    Assert.Contains("Contact Departure", clearance)
                    Assert.Contains("Expect cruise altitude of Seven thousand feet", clearance)
                    Assert.Contains("Squawk " & gATCFlt.SpokenSquawkCode, clearance)
                    Assert.Equal(FlightPlanStatus.Delivered, gATCFlightPlan.Status)

                    Dim wrongSquawk = If(gATCFlt.SquawkCode = "1234", "four three two one", "one two three four")
                    Assert.Contains("negative please squawk " & gATCFlt.SpokenSquawkCode, Say("cleared as filed squawk " & wrongSquawk & " " & cs))
                    Assert.Equal(FlightState.FlightPlanDelivered, gATCFlt.State.State)
                    Assert.Contains("Ground Control", Say("cleared as filed squawk " & gATCFlt.SpokenSquawkCode & " " & cs))
                    Assert.Equal(FlightState.FlightPlanReadbackCorrect, gATCFlt.State.State)

                    gRadioStack.Com1Freq = 121.8F
                    Assert.Contains("Runway " & gATC.AssignedRunway.SpokenName, Say("Ground " & cs & " ready to taxi"))
                    Assert.Equal(ATCControllerType.Ground, gATCListener.ATCController.ATC.Type)
                    Assert.Equal(FlightState.TaxiOut, gATCFlt.State.State)

                    ' Ready at the runway's threshold with nothing on the runway or its final.
                    FSUIPC.SimulatedSim.Latitude = gATC.AssignedRunway.Position.Latitude
                    FSUIPC.SimulatedSim.Longitude = gATC.AssignedRunway.Position.Longitude
                    LetTheSimulatorLinkRun()
                    gRadioStack.Com1Freq = 120.5F
                    Assert.Contains("Runway " & gATC.AssignedRunway.SpokenName, Say("Tower " & cs & " ready for departure"))
                    Assert.Equal(ATCControllerType.Tower, gATCListener.ATCController.ATC.Type)
                    Assert.Equal(FlightState.TakeoffIFR, gATCFlt.State.State)

                    ' Airborne above the field the tower hands off to Departure (the call sign said
                    ' once); the check-ins with Departure and then with the center reach their
                    ' handlers: the altitude reported is kept, and the flight goes en route on its
                    ' activated plan.
                    AddHandler gMainSecondTimerFired, AddressOf gATCFlt.onSecondTimerFired
                    Dim fly = Function(feet As Integer) As String
                                  HearOut()
                                  FSUIPC.SimulatedSim.OnGround = False
                                  FSUIPC.SimulatedSim.AltitudeFeet = feet
                                  replies.Clear()
                                  LetTheSimulatorLinkRun()
                                  gOnMainSecondTimerFired()
                                  Return String.Join(" ", replies)
                              End Function
                    Assert.StartsWith(cs & ", contact NorCal Departure One Three Five Point One", fly(2500))
                    gRadioStack.Com1Freq = 135.1F
                    Assert.DoesNotContain("initial contact", Say("Departure " & cs & " with you climbing through two thousand five hundred for six thousand"))
                    Assert.Equal(2500, CInt(gATCFlt.LastReportedAltitude))
                    fly(6000)
                    gRadioStack.Com1Freq = 127.8F
                    Assert.DoesNotContain("Unable", Say("Center " & cs & " with you at six thousand"))
                    Assert.Equal(6000, CInt(gATCFlt.LastReportedAltitude))
                    Assert.Equal(FlightState.EnRouteIFR, gATCFlt.State.State)
                    Assert.Equal(FlightPlanStatus.Activated, gATCFlightPlan.Status)
                Finally
                    If gATCFlt IsNot Nothing Then RemoveHandler gMainSecondTimerFired, AddressOf gATCFlt.onSecondTimerFired
                    gATCFlightPlan = Nothing
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' At gate A1 at San Francisco with the plan to San Jose filed, in a west wind (the 28s active),
    ' the taxi request to Ground is answered with the route to runway 28R by its taxiways.
    <Fact>
    Public Sub GroundGivesTheTaxiRouteToTheRunwayByItsTaxiways()
        RunWithin(120,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    FSUIPC.SimulatedSim.Latitude = 37.6142
                    FSUIPC.SimulatedSim.Longitude = -122.3925
                    FSUIPC.SimulatedSim.WindDirection = 290
                    FSUIPC.SimulatedSim.WindSpeedKnots = 12
                    Dim ksfo = FlightData.GetAirport("KSFO")
                    Do
                        gForceWxUpdate = True
                        LetTheSimulatorLinkRun()
                    Loop Until ksfo.CurrentWindSpeed = 12
                    ksfo.SetActiveRunways(True)
                    gATCFlightPlan = gGPSFlightPlan
                    gATCFlightPlan.FileFltPlan()

                    gRadioStack.Com1Freq = 121.8F
                    Dim taxi = Say("Ground " & getPhoneticCallSign(False) & " ready to taxi")
                    Assert.Equal("28R", gATC.AssignedRunway.Name)
                    Assert.Matches("Taxi to Runway Two Eight Right taxi via taxiway +Alpha Bravo +hold short runway Two Eight Right", taxi)
                Finally
                    gATCFlightPlan = Nothing
                    EndSession()
                    FlightData.GetAirport("KSFO").SetActiveRunways(True)
                End Try
            End Sub)
    End Sub

    ' In a west wind (the 28s active) the turn to the plan's first fix, more than 45 degrees off the
    ' runway, is given with the take-off as a heading of three digits.
    <Fact>
    Public Sub TakeoffTurnIsGivenAsAHeading()
        RunWithin(120,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    FSUIPC.SimulatedSim.WindDirection = 290
                    FSUIPC.SimulatedSim.WindSpeedKnots = 12
                    Dim ksfo = FlightData.GetAirport("KSFO")
                    Do
                        gForceWxUpdate = True
                        LetTheSimulatorLinkRun()
                    Loop Until ksfo.CurrentWindSpeed = 12
                    ksfo.SetActiveRunways(True)
                    gATCFlightPlan = gGPSFlightPlan
                    gATCFlightPlan.FileFltPlan()
                    Dim cs = getPhoneticCallSign(False)
                    gRadioStack.Com1Freq = 121.8F
                    Say("Ground " & cs & " ready to taxi")
                    FSUIPC.SimulatedSim.Latitude = gATC.AssignedRunway.Position.Latitude
                    FSUIPC.SimulatedSim.Longitude = gATC.AssignedRunway.Position.Longitude
                    LetTheSimulatorLinkRun()
                    gRadioStack.Com1Freq = 120.5F
                    Assert.Matches("left turn heading (Zero|One|Two|Three) \w+ \w+ degrees", Say("Tower " & cs & " ready for departure"))
                Finally
                    gATCFlightPlan = Nothing
                    EndSession()
                    FlightData.GetAirport("KSFO").SetActiveRunways(True)
                End Try
            End Sub)
    End Sub

    ' A radio check answered on the tuned frequency (no controller has the flight yet) leaves
    ' push-to-talk working: the next press starts the recogniser.
    <Fact>
    Public Sub PushToTalkListensAfterARadioCheck()
        RunWithin(60,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Dim cs = getPhoneticCallSign(False)
                    Assert.Contains("loud and clear", Say("Clearance Delivery " & cs & " radio check"))
                    HearOut()

                    gATCListener.Listen(Nothing, EventArgs.Empty)

                    Assert.True(gATCListener.Listening)
                    gATCListener.StopListening(Nothing, EventArgs.Empty)
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' The airport's ATIS broadcast names the airport with its information letter and reads the
    ' simulator's weather.
    <Fact>
    Public Sub AtisNamesTheAirportWithItsInformationLetter()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Dim atis = GetATIS(FlightData.GetAirport("KSFO"))
                    Assert.Matches("(?i)^san francisco.* at [a-z-]+ in zulu time", atis)
                    Assert.Contains(" Wind ", atis)
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' A gate said digit by digit keeps its spoken zeros ("one zero one" is gate 101), and a heading
    ' ending in a tens word keeps its units zero ("two seventy" is 270).
    <Fact>
    Public Sub SpokenGateAndHeadingKeepTheirZeros()
        Assert.Equal("101", SpokenGateToGateName("one zero one"))
        Assert.Equal(270, SpokenHeadingToInteger("two seventy"))
    End Sub

    ' A weather readback whose report has no altimeter, with no station within 100 NM that has
    ' one (the simulator gives no pressure, and reports are fetched afresh at each read), is read.
    <Fact>
    Public Sub WeatherWithoutAnAltimeterNearbyIsStillRead()
        RunWithin(30,
            Sub()
                Dim refresh = gWXRefreshTime
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    gWXRefreshTime = 0
                    FSUIPC.SimulatedSim.QNHMillibars = 0
                    Assert.Contains("Temp / Dewpoint", getWeatherReadback(FlightData.GetAirport("KSFO")))
                    ' the airports' reports have the standard pressure again for the next tests
                    FSUIPC.SimulatedSim.QNHMillibars = 1013.25
                    For Each apt In FlightData.Airports
                        Dim wx = apt.CurrentWeather
                    Next
                Finally
                    gWXRefreshTime = refresh
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' The name controllers say for an airport or navaid has its abbreviations written out once,
    ' and leaves the other words whole.
    <Fact>
    Public Sub SpokenNameWritesOutItsAbbreviations()
        RunWithin(30,
            Sub()
                Assert.Equal("SAINT AUGUSTINE", FixName("St Augustine"))
                Assert.Equal("TRAVIS AIRFORCE BASE", FixName("Travis AFB"))
            End Sub)
    End Sub
End Class
