Imports P2A2021

Public Class SayItTests

    ''' <summary>Lets the simulator link and the speech queue run until the text is there (or time is up).</summary>
    Private Shared Sub PumpUntil(done As Func(Of Boolean), Optional seconds As Double = 10)
        Dim giveUp = Now.AddSeconds(seconds)
        While Not done() AndAlso Now < giveUp
            Application.DoEvents()
            gOnMainSecondTimerFired()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Picks a phrase of the Say It lists by its type and name and presses Say It.</summary>
    Private Shared Sub SayPhrase(main As frmP2AMain, type As SpeechInteractionType, name As String)
        main.cbPhraseTypes.SelectedItem = type
        Dim phrases = CType(main.bsPhrases.List, IList(Of GrammarData))
        main.bsPhrases.Position = phrases.IndexOf(phrases.First(Function(g) g.PhraseName = name))
        main.btnSayIt.PerformClick()
    End Sub

    ' The Say It panel at San Francisco, COM on Clearance Delivery, a plan to San Jose filed:
    ' "request IFR clearance" chosen in the list is said with the call sign where the phrase puts
    ' it and answered with the clearance; the read-back phrase is said with the assigned squawk and
    ' accepted; the pilot's and ATC's lines are in the conversation; Recent lists what was said;
    ' tuned to Ground, the lists offer what comes next.
    <Fact>
    Public Sub PhrasesChosenInThePanelAreRecognisedAndAnswered()
        RunWithin(90,
            Sub()
                Assert.True(FlightData.Init())
                FSUIPC.SimulatedSim.Reset()
                FSUIPC.SimulatedSim.Latitude = 37.6155
                FSUIPC.SimulatedSim.Longitude = -122.3892
                gRecentSayItPhrases.Clear()
                gGPSFlightPlan = FlightPlanTests.BayPlan()
                Using main As New frmP2AMain
                    Try
                        main.Show()
                        Application.DoEvents()
                        main.btnConnect.PerformClick()
                        gATCFlightPlan = gGPSFlightPlan
                        gATCFlightPlan.FileFltPlan()
                        gRadioStack.Com1Freq = 118.2F
                        main.btnSayItShow.PerformClick()
                        Dim cs = gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                        Dim log = Function() main.txtConversation.Text

                        SayPhrase(main, SpeechInteractionType.Request, "ifr_clearance")
                        PumpUntil(Function() log().Contains("Cleared to"))
                        Assert.Contains("1) " & cs & " request IFR clearance, over", log())
                        Assert.Contains(cs & " request IFR clearance over;", log())
                        Assert.Contains(cs & ", Cleared to Kilo Sierra Juliet Charlie", log())
                        Assert.Equal(FlightPlanStatus.Delivered, gATCFlightPlan.Status)

                        SayPhrase(main, SpeechInteractionType.Readback, "flight_plan")
                        PumpUntil(Function() log().Contains("switch to Ground Control"))
                        Assert.Contains("cleared as filed squawk " & gATCFlt.SpokenSquawkCode & " " & cs & ", over", log())
                        Assert.Contains("switch to Ground Control", log())
                        Assert.Equal(FlightState.FlightPlanReadbackCorrect, gATCFlt.State.State)

                        Dim offered = Function() CType(main.bsPhrases.List, IList(Of GrammarData)).Select(Function(g) g.PhraseName).ToList
                        gRadioStack.Com1Freq = 121.8F
                        Assert.DoesNotContain("flight_plan", offered())
                        main.cbPhraseTypes.SelectedItem = SpeechInteractionType.Request
                        Assert.Contains("taxi", offered())
                        Assert.DoesNotContain("ifr_clearance", offered())

                        main.btnRecentPhrases.PerformClick()
                        Assert.Equal(2, main.lbPhrases.Items.Count)
                    Finally
                        gATCFlightPlan = Nothing
                        EndSession()
                    End Try
                End Using
            End Sub)
    End Sub

    ' At San Francisco in a wind from 290 at 12 knots the active runways are the two 28s, the ones
    ' into the wind within the aircraft's limits: the departure runway is one of them and the ATIS
    ' names just these. When the program follows the simulator's runways, the simulator's active
    ' runway and its parallel are the active ones.
    <Fact>
    Public Sub ActiveRunwaysAreTheOnesIntoTheWindOrTheSimulators()
        RunWithin(60,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=True)
                    FSUIPC.SimulatedSim.WindDirection = 290
                    FSUIPC.SimulatedSim.WindSpeedKnots = 12
                    Dim ksfo = FlightData.GetAirport("KSFO")
                    PumpUntil(Function()
                                  gForceWxUpdate = True
                                  Return ksfo.CurrentWindSpeed = 12
                              End Function)
                    ksfo.SetActiveRunways(True)

                    ksfo.SetIFRDepartureRunway()
                    Assert.StartsWith("28", ksfo.IFRDepartureRunway.Name)
                    Assert.Equal("Arrivals and Departures on two eight right and two eight left", GetSpokenActiveRunways(ksfo))
                    ' with no plan in the GPS, the departure runway is still one of them
                    Dim plan = gGPSFlightPlan
                    gGPSFlightPlan = Nothing
                    ksfo.SetIFRDepartureRunway()
                    Assert.StartsWith("28", ksfo.IFRDepartureRunway.Name)
                    gGPSFlightPlan = plan

                    Dim forcePilotRunway = gForcePilotRunwaySelect
                    gMatchSIMRwy = True
                    gForcePilotRunwaySelect = False
                    FSUIPC.SimulatedSim.TakeoffRunway = "01R"
                    FSUIPC.SimulatedSim.LandingRunway = "01R"
                    ksfo.SetActiveRunways(True)
                    Assert.Equal({"01L", "01R"}, ksfo.DepartureRunways.Select(Function(r) r.Name).OrderBy(Function(n) n))
                    gForcePilotRunwaySelect = forcePilotRunway
                Finally
                    gMatchSIMRwy = False
                    EndSession()
                    FlightData.GetAirport("KSFO").SetActiveRunways(True)
                End Try
            End Sub)
    End Sub

    ' Say It Help opens before Connect with each controller's phrases, and Save Training writes
    ' the training phrases into the program's Grammar folder, which it makes when missing.
    <Fact>
    Public Sub SayItHelpOpensBeforeConnectAndSavesTraining()
        RunWithin(60,
            Sub()
                Dim grammar = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "Grammar")
                If IO.Directory.Exists(grammar) Then IO.Directory.Delete(grammar, True)
                gATCListener = Nothing
                Using main As New frmP2AMain
                    main.Show()
                    Application.DoEvents()
                    main.btnSayItHelp.PerformClick()
                    Dim helper = Application.OpenForms.OfType(Of frmGrammarHelper).Single
                    Try
                        Assert.NotEmpty(helper.cbControllerNames.Items)
                        helper.btnAddPhrase.PerformClick()
                        helper.btnSaveTrainingPhrase.PerformClick()
                        Assert.True(IO.File.Exists(IO.Path.Combine(grammar, "PersonalTraining.txt")))
                    Finally
                        helper.Close()
                        If gSim IsNot Nothing Then gSim.ShutDown()
                        gSim = Nothing
                    End Try
                End Using
            End Sub)
    End Sub

    ' Say It Help's practice (Listen ... Stop) shows a pilot phrase said with the user's call sign as
    ' recognised, and rejects nonsense. The words reach its recogniser as typed text, through the
    ' speech stand-in, while it is not listening (as the stand-in takes them).
    <Fact>
    Public Sub SayItHelpPracticeRecognisesAPhraseWithTheUsersCallSign()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Using main As New frmP2AMain
                    main.Show()
                    Application.DoEvents()
                    main.btnSayItHelp.PerformClick()
                    Dim helper = Application.OpenForms.OfType(Of frmGrammarHelper).Single
                    Try
                        Dim practise = Function(words As String)
                                           helper.btnListen.PerformClick()
                                           helper.btnListen.PerformClick()
                                           Application.DoEvents()
                                           Dim engine = CType(GetType(frmGrammarHelper).GetField("_RecoEng", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(helper), System.Speech.Recognition.SpeechRecognitionEngine)
                                           engine.EmulateRecognize(words)
                                           helper.btnListen.PerformClick()
                                           helper.btnListen.PerformClick()
                                           Application.DoEvents()
                                           Return helper.txtPracticeSpeech.Text
                                       End Function
                        Dim cs = getPhoneticCallSign(False)
                        Assert.StartsWith("Text Recognized as : [" & cs & " request IFR clearance]", practise(cs & " request IFR clearance"))
                        Assert.Equal("Speech rejected - please re-state request", practise("purple monkey dishwasher"))
                    Finally
                        helper.Close()
                        If gSim IsNot Nothing Then gSim.ShutDown()
                        gSim = Nothing
                    End Try
                End Using
            End Sub)
    End Sub
End Class
