Imports P2A2021

Public Class VoiceATCTests

    ' With an IFR plan to San Jose filed, the pilot's clearance request to San Francisco
    ' Clearance Delivery is answered with a clearance.
    <Fact>
    Public Sub IFRClearanceRequestIsAnsweredWithAClearance()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    gATCFlightPlan = gGPSFlightPlan
                    gATCFlightPlan.FileFltPlan()
                    gLastTransmissions.Clear()

                    gATCListener.InjectPilotSpeech(getPhoneticCallSign(False) & " request IFR clearance")

                    Assert.Contains(gLastTransmissions.Values, Function(t) t.Contains("Cleared to"))
                Finally
                    gATCFlightPlan = Nothing
                    EndSession()
                End Try
            End Sub)
    End Sub
End Class
