Imports P2A2021

Public Class ControllerStepTests

    ' The controllers' answers to typed (Say It) calls, as the conversation log gets them.
    Private ReadOnly replies As New List(Of String)

    ' A session at San Francisco with the plan to San Jose filed; the body runs in it.
    Private Sub InSession(body As Action)
        RunWithin(120,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    gATCFlightPlan = gGPSFlightPlan
                    gATCFlightPlan.FileFltPlan()
                    AddHandler gATCListener.PilotInteractionStarted, Sub(phrase, suggested, pilotTalking)
                                                                         If Not pilotTalking Then replies.Add(phrase)
                                                                     End Sub
                    body()
                Finally
                    gAITrafficOnOrOverRunway.Clear()
                    gATCFlightPlan = Nothing
                    EndSession()
                End Try
            End Sub)
    End Sub

    Private Sub MoveTo(pos As GeoPoint, Optional feet As Integer = 13)
        FSUIPC.SimulatedSim.OnGround = feet < 100
        FSUIPC.SimulatedSim.AltitudeFeet = feet
        FSUIPC.SimulatedSim.Latitude = pos.Latitude
        FSUIPC.SimulatedSim.Longitude = pos.Longitude
        LetTheSimulatorLinkRun()
    End Sub

    ' The tower's passes of the state machine, once a second as the main window runs it, until the
    ' tower speaks (at most five).
    Private Function Tower() As String
        HearOut()
        replies.Clear()
        For i = 1 To 5
            gATCFlt.onSecondTimerFired()
            gOnMainSecondTimerFired()
            If replies.Count > 0 Then Exit For
            MoveTo(New GeoPoint(CSng(FSUIPC.SimulatedSim.Latitude), CSng(FSUIPC.SimulatedSim.Longitude)))
        Next
        Return String.Join(" ", replies)
    End Function

    ' Ready for departure at the runway's holding point while an AI aircraft stands on the runway
    ' where it lines up: number one, holding short. Once it rolls the flight lines up behind it,
    ' and is cleared for take-off only when the traffic has left the runway.
    <Fact>
    Public Sub ReadyAtTheRunwayIsNumberOneThenLinesUpAndIsClearedForTakeoff()
        InSession(
            Sub()
                Dim ksfo = FlightData.GetAirport("KSFO")
                ksfo.SetUpForDeparture(gATCFlightPlan, "", False)
                Dim rwy = gATC.AssignedRunway
                Dim hdg = CSng(rwy.Heading.Value + ksfo.MagVar.Value)
                Dim traffic As New FSUIPC.SimulatedAIPlane With {.ID = 77, .HeadingTrue = hdg, .OnGround = True, .AltitudeFeet = 13}
                Dim rollTo = Sub(nm As Single)
                                 Dim p = Geo.GetLatLonOfRadialDistanceNM(rwy.Position, hdg, nm)
                                 traffic.Latitude = p.Latitude
                                 traffic.Longitude = p.Longitude
                             End Sub
                rollTo(0.03F)
                FSUIPC.SimulatedSim.AITraffic.Add(traffic)
                MoveTo(Geo.GetLatLonOfRadialDistanceNM(rwy.Position, hdg + 90, 0.05F))
                gRadioStack.Com1Freq = 120.5F
                Dim cs = getPhoneticCallSign(False)

                Assert.Contains("hold short of runway " & rwy.SpokenName, Say("Tower " & cs & " ready for departure"))
                Assert.Equal(FlightState.NumberOneForDeparture, gATCFlt.State.State)

                rollTo(0.5F)
                Assert.Contains("cleared to line up and wait " & rwy.SpokenName, Tower())
                Assert.DoesNotContain("take-off", Tower())

                FSUIPC.SimulatedSim.AITraffic.Clear()
                Assert.Contains("cleared for take-off runway " & rwy.SpokenName, Tower())
                Assert.Equal(FlightState.TakeoffIFR, gATCFlt.State.State)
            End Sub)
    End Sub

    ' On a vectored approach with no next waypoint (the route's end passed) the check for the
    ' next vectored approach waypoint finds nothing to report.
    <Fact>
    Public Sub VectoredApproachCheckWithoutANextWaypointReportsNothing()
        Dim flt = gATCFlt
        RunWithin(30,
            Sub()
                Try
                    gATCFlt = New ATCFlt
                    gATCFlt.State.LongHandledTriggers.Add("ReachedFirstVectoredApprWpt")
                    gATCFlt.State.CheckReachedNextVectoredApproachWaypoint()
                    Assert.Empty(gATCFlt.State.HandledTriggers)
                Finally
                    gATCFlt = flt
                End Try
            End Sub)
    End Sub

    ' Ready at the runway's holding point: with another aircraft holding short there the flight is
    ' number two; with one on a 5 NM final (three minutes' separation set) it holds short for it,
    ' and the state machine gives no take-off clearance while the traffic is on final.
    <Fact>
    Public Sub ReadyBehindTrafficHoldingShortOrOnFinalIsHeldShort()
        Dim separation = AITrafficFinalSeparationSeconds
        InSession(
            Sub()
                AITrafficFinalSeparationSeconds = 180
                Dim ksfo = FlightData.GetAirport("KSFO")
                ksfo.SetUpForDeparture(gATCFlightPlan, "", False)
                Dim rwy = gATC.AssignedRunway
                Dim hdg = CSng(rwy.Heading.Value + ksfo.MagVar.Value)
                Dim holding = Geo.GetLatLonOfRadialDistanceNM(rwy.Position, hdg - 90, 0.05F)
                FSUIPC.SimulatedSim.AITraffic.Add(New FSUIPC.SimulatedAIPlane With {.ID = 77, .Latitude = holding.Latitude, .Longitude = holding.Longitude, .OnGround = True, .AltitudeFeet = 13})
                MoveTo(Geo.GetLatLonOfRadialDistanceNM(rwy.Position, hdg + 90, 0.05F))
                gRadioStack.Com1Freq = 120.5F
                Dim cs = getPhoneticCallSign(False)
                Assert.Contains("number 2 for departure", Say("Tower " & cs & " ready for departure"))

                Dim final = Geo.GetLatLonOfRadialDistanceNM(rwy.Position, hdg + 180, 5.0F)
                FSUIPC.SimulatedSim.AITraffic.Clear()
                FSUIPC.SimulatedSim.AITraffic.Add(New FSUIPC.SimulatedAIPlane With {.ID = 78, .Latitude = final.Latitude, .Longitude = final.Longitude, .AltitudeFeet = 1600, .HeadingTrue = hdg, .GroundSpeedKnots = 140})
                MoveTo(New GeoPoint(CSng(FSUIPC.SimulatedSim.Latitude), CSng(FSUIPC.SimulatedSim.Longitude)))
                Assert.Contains("hold short of runway " & rwy.SpokenName & ", traffic on final", Say("Tower " & cs & " ready for departure"))
                Assert.DoesNotContain("take-off", Tower() & Tower() & Tower())
            End Sub)
        AITrafficFinalSeparationSeconds = separation
    End Sub

    ' The destination's approach controller answers the check-in with the descent and the approach
    ' to expect; a wrong altitude read back is corrected, the right one confirmed with the approach
    ' clearance and the hand-off to the tower, whose read-back gets the farewell; the tower then clears
    ' the flight to land.
    <Fact>
    Public Sub ApproachCheckInReadBackFarewellAndLandingClearance()
        InSession(
            Sub()
                MoveTo(New GeoPoint(37.37F, -121.97F), 4000)
                gATCFlt.State.State = FlightState.EnRouteIFR
                gRadioStack.Com1Freq = 120.1F
                Dim cs = getPhoneticCallSign(False)

                Dim checkIn = Say("Approach " & cs & " with you at four thousand")
                Assert.Contains("NorCal Approach, altimeter", checkIn)
                Assert.Contains("descend and maintain " & gATC.SpokenAssignedAltitude(18000), checkIn)
                Assert.Equal(FlightState.APPRDescent, gATCFlt.State.State)
                Dim assigned = gATC.SpokenAssignedAltitude(18000)

                Assert.Contains("Negative, maintain " & assigned, Say("descend and maintain nine thousand " & cs))
                Assert.Equal(FlightState.APPRDescent, gATCFlt.State.State)

                Dim confirmed = Say("descend and maintain " & assigned & " " & cs)
                Assert.Contains("read-back correct, cleared approach runway " & gATC.SpokenAssignedRunway, confirmed)
                Assert.Contains("Contact San Jose Tower", confirmed)
                Assert.Equal(FlightState.ClearedForApproach, gATCFlt.State.State)

                Assert.Contains("Good day", Say("contact tower one two four point zero " & cs))

                gRadioStack.Com1Freq = 124.0F
                Assert.Contains("runway " & gATC.SpokenAssignedRunway & ", cleared to land", Say("Tower " & cs & " inbound for landing"))
                Assert.Equal(FlightState.ClearedToLand, gATCFlt.State.State)
            End Sub)
    End Sub

    ' En route with Oakland Center, a descent asked for is given to 1600 ft and said as assigned; San
    ' Jose's approach keeps it at the check-in, accepts its read-back and clears the approach.
    <Fact>
    Public Sub DescentIsSaidAsAssignedAndItsReadBackAccepted()
        InSession(
            Sub()
                MoveTo(New GeoPoint(37.45F, -122.1F), 6000)
                gATCFlt.State.State = FlightState.EnRouteIFR
                gRadioStack.Com1Freq = 127.8F
                Dim cs = getPhoneticCallSign(False)

                Assert.Matches("descend to flight level One Thousand +Six Hundred feet", Say("Center " & cs & " request descent"))
                Assert.Equal(1600, gATC.AssignedAltitude)

                MoveTo(New GeoPoint(37.37F, -121.97F), 4000)
                gRadioStack.Com1Freq = 120.1F
                Assert.Matches("descend and maintain One Thousand +Six Hundred feet", Say("Approach " & cs & " with you at four thousand"))
                Assert.Contains("read-back correct, cleared approach", Say("descend and maintain one thousand six hundred " & cs))
                Assert.Equal(FlightState.ClearedForApproach, gATCFlt.State.State)
            End Sub)
    End Sub

    ' With NorCal Approach and no waypoint ahead (past the plan's last fix), an altitude asked for
    ' is still answered.
    <Fact>
    Public Sub AltitudeAskedForWithNoWaypointAheadIsAnswered()
        InSession(
            Sub()
                MoveTo(New GeoPoint(37.37F, -121.97F), 6000)
                gATCFlt.State.State = FlightState.EnRouteIFR
                gATCFlt.NextWaypoint = Nothing
                gRadioStack.Com1Freq = 120.1F
                Dim cs = getPhoneticCallSign(False)

                Assert.Contains("descend and maintain", Say("Approach " & cs & " request four thousand"))
            End Sub)
    End Sub

    ' Cleared with a squawk that the transponder is set to, handed to Departure after take-off: the
    ' check-in is answered with radar contact.
    <Fact>
    Public Sub DepartureAnswersTheCheckInWithRadarContact()
        InSession(
            Sub()
                Dim cs = getPhoneticCallSign(False)
                gATCAssignsSquawkCodes = True ' the start-up's default
                gRadioStack.Com1Freq = 118.2F
                Say("Clearance Delivery " & cs & " request IFR clearance")
                Say("cleared as filed squawk " & gATCFlt.SpokenSquawkCode & " " & cs)
                FSUIPC.SimulatedSim.Squawk = CInt(gATCFlt.SquawkCode)
                gATCFlt.State.State = FlightState.TakeoffIFR
                gRadioStack.Com1Freq = 120.5F
                MoveTo(New GeoPoint(37.55F, -122.3F), 2000)
                Assert.Contains("contact NorCal Departure", Tower())
                gRadioStack.Com1Freq = 135.1F

                Assert.Contains("radar contact", Say("Departure " & cs & " with you at two thousand"))
                Assert.True(gAcft.RadarContact)
            End Sub)
    End Sub

    ' Cleared for the plan, told by Departure to climb to the cruise altitude and flown past OSI on
    ' the main window's one-second ticks: the controllers' next waypoint moves on to San Jose with
    ' the GPS's. Cleared for the approach while still level and handed to the tower, the flight
    ' hears no "climb" (to the altitude Departure gave).
    <Fact>
    Public Sub ControllersWaypointMovesOnPastTheFixAndNoClimbOnTheApproach()
        InSession(
            Sub()
                AddHandler gMainSecondTimerFired, AddressOf gGPS.onSecondTimerFired
                AddHandler gMainSecondTimerFired, AddressOf gATCFlt.onSecondTimerFired
                Try
                    Dim cs = getPhoneticCallSign(False)
                    ' the altitude tolerance and level-off rate the start-up loads (frmP2AMain.GetDBSettings, defaults)
                    gAltVar = 150
                    gAltChgRate = 400
                    gRadioStack.Com1Freq = 118.2F
                    Say("Clearance Delivery " & cs & " request IFR clearance")
                    Say("cleared as filed squawk " & gATCFlt.SpokenSquawkCode & " " & cs)
                    gATCFlt.State.State = FlightState.TakeoffIFR
                    gOnMainSecondTimerFired()
                    Dim osi = gATCFlightPlan.Route(1).Position
                    Dim course = Geo.GetTrueCourseDegrees(osi, gATCFlightPlan.Route(2).Position)
                    FSUIPC.SimulatedSim.HeadingTrue = course
                    gATCFlt.State.State = FlightState.DepartureIFR
                    MoveTo(Geo.GetLatLonOfRadialDistanceNM(osi, course + 180, 3), 4000)
                    gRadioStack.Com1Freq = 135.1F
                    Say("Departure " & cs & " with you at four thousand")
                    gATCFlt.State.State = FlightState.EnRouteIFR
                    For Each nm In {1.0F, 0.0F}
                        MoveTo(Geo.GetLatLonOfRadialDistanceNM(osi, course + 180, nm), 6000)
                        gOnMainSecondTimerFired()
                    Next
                    Assert.Equal("TOD", gATCFlt.NextWaypoint.Identifier)

                    MoveTo(New GeoPoint(37.37F, -121.97F), 4000)
                    gRadioStack.Com1Freq = 120.1F
                    Say("Approach " & cs & " with you at four thousand")
                    Dim cleared = Say("descend and maintain " & gATC.SpokenAssignedAltitude(18000) & " " & cs)
                    Assert.Equal(FlightState.ClearedForApproach, gATCFlt.State.State)
                    Assert.DoesNotContain("limb", cleared & Say("contact tower one two four point zero " & cs) & Tower())
                Finally
                    RemoveHandler gMainSecondTimerFired, AddressOf gGPS.onSecondTimerFired
                    RemoveHandler gMainSecondTimerFired, AddressOf gATCFlt.onSecondTimerFired
                End Try
            End Sub)
    End Sub

    ' The IFR clearance read back without a departure procedure: Clearance Delivery asks for the
    ' plan's SID, naming it.
    <Fact>
    Public Sub ClearanceReadBackWithoutTheSIDIsAskedForIt()
        InSession(
            Sub()
                gATCFlightPlan.ActiveSIDPlan = FlightData.GetAirport("KSFO").CreateSIDPlan("28R", "SSTIK4", "SSTIK")
                gRadioStack.Com1Freq = 118.2F
                Dim cs = getPhoneticCallSign(False)
                Say("Clearance Delivery " & cs & " request IFR clearance")
                Say("cleared as filed squawk " & gATCFlt.SpokenSquawkCode & " " & cs)
                Assert.Contains("correct SID please. " & gATCFlightPlan.ActiveSIDName & ".", gATCListener.ATCController.SpeechVariables("Request_GetIFRDepartureProcedures"))
            End Sub)
    End Sub

    ' Taxiing with Ground, the flight reaches the holding point of a runway its route crosses: with
    ' nothing on that runway or its final it is told to cross; with an aircraft landing on it, to
    ' hold short and, once it has gone, to go on across. Either way the holding point of its
    ' departure runway stays ahead on the route.
    <Fact>
    Public Sub CrossingARunwayKeepsTheNextHoldingPoint()
        InSession(
            Sub()
                gRadioStack.Com1Freq = 121.8F
                Say("Ground " & getPhoneticCallSign(False) & " ready to taxi")
                Assert.Equal(FlightState.TaxiOut, gATCFlt.State.State)
                Dim departureHold = gAcft.NextHoldPoint
                Dim crossed = FlightData.GetAirport("KSFO").GetRunway(If(gATC.AssignedRunway.Name.StartsWith("01") OrElse gATC.AssignedRunway.Name.StartsWith("19"), "28R", "01R"))
                Dim reachHold = Sub() gAcft.ComingHoldPoints.Insert(0, New TaxiHoldPoint With {.Position = gAcft.Position, .Runway = crossed, .RunwayName = crossed.Name})

                reachHold()
                Assert.Contains("cross runway", Tower())
                Assert.Same(departureHold, gAcft.NextHoldPoint)

                Dim overRunway = Geo.GetLatLonOfRadialDistanceNM(crossed.Position, Geo.GetTrueCourseDegrees(crossed.Position, crossed.OppositeRunway.Position), 0.5F)
                FSUIPC.SimulatedSim.AITraffic.Add(New FSUIPC.SimulatedAIPlane With {.ID = 78, .Latitude = overRunway.Latitude, .Longitude = overRunway.Longitude, .AltitudeFeet = 300, .HeadingTrue = CSng(crossed.Heading.Value), .GroundSpeedKnots = 140})
                reachHold()
                Assert.Contains("hold short", Tower())
                FSUIPC.SimulatedSim.AITraffic.Clear()
                Assert.Contains("across runway", Tower())
                Assert.Same(departureHold, gAcft.NextHoldPoint)
            End Sub)
    End Sub

    ' A call that only names a facility: the ground controller answers for itself with "standby" and
    ' says an approach controller is not on its frequency.
    <Fact>
    Public Sub CallingAControllerThatIsNotThereIsAnswered()
        InSession(
            Sub()
                gRadioStack.Com1Freq = 121.8F
                Dim cs = getPhoneticCallSign(False)
                Assert.Contains("approach is not available on this frequency, this is San Francisco Ground", Say("Approach " & cs))
                Assert.Contains("San Francisco Ground, standby", Say("Ground " & cs))
            End Sub)
    End Sub

    ' A frequency request that names no navaid at all (no subjects): the controller says it does
    ' not know where the flight is.
    <Fact>
    Public Sub FrequencyAskedForWithoutSubjectsIsAnswered()
        InSession(
            Sub()
                Dim reply = ""
                gATCListener.ATCController.GetInformationResponse(reply, Nothing, "Freq", "", Nothing)
                Assert.Equal(" I do not know where you are.", reply)
            End Sub)
    End Sub

    ' The tower's take-off request handling for a flight it has already cleared for take-off, with
    ' the runway and its final clear: the clearance stands and no line-up is issued again.
    <Fact>
    Public Sub TakeoffRequestOnceClearedKeepsTheClearance()
        InSession(
            Sub()
                Dim ksfo = FlightData.GetAirport("KSFO")
                ksfo.SetUpForDeparture(gATCFlightPlan, "", False)
                Dim rwy = gATC.AssignedRunway
                MoveTo(Geo.GetLatLonOfRadialDistanceNM(rwy.Position, CSng(rwy.Heading.Value + ksfo.MagVar.Value) + 90, 0.05F))
                gRadioStack.Com1Freq = 120.5F
                gATCFlt.State.State = FlightState.ClearedForTakeoff
                Dim args As Object() = {"", ""}
                GetType(Controller).GetMethod("ClearedForTakeoff", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(String).MakeByRefType, GetType(String).MakeByRefType}, Nothing).Invoke(gATCListener.ATCController, args)
                Assert.Equal(FlightState.ClearedForTakeoff, gATCFlt.State.State)
                Assert.Equal("", CStr(args(0)))
            End Sub)
    End Sub

    ' Just off the ground with no runway assigned, an IFR clearance asked of the tower is given,
    ' with a squawk.
    <Fact>
    Public Sub AirborneClearanceWithNoRunwayAssignedIsGiven()
        InSession(
            Sub()
                MoveTo(New GeoPoint(37.55F, -122.3F), 2000)
                gATC.AssignedRunway = Nothing
                gRadioStack.Com1Freq = 120.5F
                Dim cs = getPhoneticCallSign(False)
                Assert.Contains("Squawk", Say("Tower " & cs & " request IFR clearance"))
            End Sub)
    End Sub

    ' A plan filed without a departure airport (taken off, as a departure code not found does):
    ' the clearance asked of Clearance Delivery is given, with a squawk.
    <Fact>
    Public Sub ClearanceForAPlanWithoutADepartureAirportIsGiven()
        InSession(
            Sub()
                gATCFlightPlan.RemoveDepartureAirport("KSFO")
                gATCFlightPlan.AddWaypoint("SJC", New GeoPoint(37.37F, -121.95F))
                gATCFlightPlan.FileFltPlan()
                Dim cs = getPhoneticCallSign(False)
                Assert.Contains("Squawk", Say("Clearance Delivery " & cs & " request IFR clearance"))
            End Sub)
    End Sub

    ' On an instrument approach to runway 01R with the tower, at the go-around distance, with no
    ' landing clearance and the heading just left of north (the runway's some 15 degrees to the
    ' right): the flight is sent around.
    <Fact>
    Public Sub GoAroundDistanceReachedJustLeftOfNorthSendsTheFlightAround()
        InSession(
            Sub()
                Dim ksfo = FlightData.GetAirport("KSFO")
                Dim rwy = ksfo.GetRunway("01R")
                gATC.AssignedRunway = rwy
                gATC.AssignedApproach = New ApproachPlan With {.Airport = ksfo, .Type = ApproachType.ILS}
                FSUIPC.SimulatedSim.HeadingTrue = CSng(rwy.Heading.Value + ksfo.MagVar.Value - 15)
                gRadioStack.Com1Freq = 120.5F
                MoveTo(Geo.GetLatLonOfRadialDistanceNM(rwy.Position, CSng(rwy.Heading.Value + ksfo.MagVar.Value) + 180, 0.5F), 300)
                gATCFlt.State.State = FlightState.ClearedForApproach
                Assert.InRange(gAcft.MagHeading, 340, 360)
                gATCFlt.State.CheckReachedGoAroundDistance()
                Assert.Equal(FlightState.MissedApproach, gATCFlt.State.State)
            End Sub)
    End Sub
End Class
