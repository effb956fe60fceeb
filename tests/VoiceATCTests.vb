Imports P2A2021

Public Class VoiceATCTests

    ' The typed (Say It) path at San Francisco with an IFR plan to San Jose filed: a request the
    ' controller cannot make out gets "say again"; the clearance request gets the clearance and the
    ' plan is delivered; the read-back, the taxi request to Ground and the take-off request to
    ' Tower get their controllers' replies.
    <Fact>
    Public Sub ClearanceReadbackTaxiAndTakeoffAreAnswered()
        RunWithin(60,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    gATCFlightPlan = gGPSFlightPlan
                    gATCFlightPlan.FileFltPlan()
                    Dim replies As New List(Of String)
                    AddHandler gATCListener.PilotInteractionStarted, Sub(phrase, suggested, pilotTalking)
                                                                         If Not pilotTalking Then replies.Add(phrase)
                                                                     End Sub
                    Dim say = Function(text As String) As String
                                  replies.Clear()
                                  SayItSpeak(text)
                                  gOnMainSecondTimerFired()
                                  Return String.Join(" ", replies)
                              End Function
                    Dim cs = getPhoneticCallSign(False)

                    Assert.Contains("Say again", say(cs & " request purple monkey dishwasher"))

                    gRadioStack.Com1Freq = 118.2F
                    Dim clearance = say("Clearance Delivery " & cs & " request IFR clearance")
                    Assert.Contains("Cleared to", clearance)
                    Assert.Contains("Runway " & gATC.AssignedRunway.SpokenName, clearance)
                    Assert.Contains("Contact Departure", clearance)
                    Assert.Contains("Squawk " & gATCFlt.SpokenSquawkCode, clearance)
                    Assert.Equal(FlightPlanStatus.Delivered, gATCFlightPlan.Status)

                    Assert.Contains("Ground Control", say("cleared as filed squawk " & gATCFlt.SpokenSquawkCode & " " & cs))
                    Assert.Equal(FlightState.FlightPlanReadbackCorrect, gATCFlt.State.State)

                    gRadioStack.Com1Freq = 121.8F
                    Assert.Contains("Runway " & gATC.AssignedRunway.SpokenName, say("Ground " & cs & " ready to taxi"))
                    Assert.Equal(ATCControllerType.Ground, gATCListener.ATCController.ATC.Type)
                    Assert.Equal(FlightState.TaxiOut, gATCFlt.State.State)

                    gRadioStack.Com1Freq = 120.5F
                    Assert.Contains("Runway " & gATC.AssignedRunway.SpokenName, say("Tower " & cs & " ready for departure"))
                    Assert.Equal(ATCControllerType.Tower, gATCListener.ATCController.ATC.Type)
                    Assert.Equal(FlightState.TakeoffIFR, gATCFlt.State.State)
                Finally
                    gATCFlightPlan = Nothing
                    EndSession()
                End Try
            End Sub)
    End Sub
End Class
