Imports P2A2021

Public Class PasteExportMapTests

    ' A plan pasted with an airway entered from its last fix (V27 runs PYE - SAU - SFO - OSI)
    ' imports with the airway's fix in between, and the import ends the dialog, so that its owner
    ' takes clicks again.
    <Fact>
    Public Sub PastedAirwayFromItsLastFixExpandsAndEndsTheDialog()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Using f As New frmFPLPaste
                    AddHandler f.Shown, Sub()
                                            f.cbSourceFormat.SelectedItem = "SimBrief"
                                            f.txtPastedInput.Text = String.Join(vbLf, "KSFO", "OSI", "V27", "SAU", "KOAK")
                                            f.btnFPLImport.PerformClick()
                                        End Sub
                    Assert.Equal(DialogResult.OK, f.ShowDialog())
                End Using
                Assert.Equal({"KSFO", "OSI", "SFO", "SAU", "KOAK"}, gGPSFlightPlan.Route.Select(Function(w) w.Identifier))
                gGPSFlightPlan = Nothing
            End Sub)
    End Sub

    ' Import FPL takes one paste after another: a refused paste is answered with a message and
    ' the dialog stays, an accepted one ends it, also when the dialog is opened again after an
    ' accepted paste.
    <Fact>
    Public Sub ImportFPLAnswersEveryPasteAfterAnAcceptedOne()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Dim pastes As New Queue(Of String)
                Dim answered = 0
                ' One timer answers the message boxes, the other pastes (a timer does not tick again
                ' while its own tick waits for a box).
                Dim answer As New Timer With {.Interval = 200}
                AddHandler answer.Tick,
                    Sub()
                        Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name.Contains("MessageBox"))
                        If box Is Nothing Then Return
                        answered += 1
                        box.Controls.OfType(Of Button).First.PerformClick()
                    End Sub
                Dim t As New Timer With {.Interval = 300}
                AddHandler t.Tick,
                    Sub()
                        Dim dlg = Application.OpenForms.OfType(Of frmFPLPaste).FirstOrDefault(Function(f) f.Visible)
                        If dlg Is Nothing OrElse pastes.Count = 0 Then Return
                        dlg.cbSourceFormat.SelectedItem = "SimBrief"
                        dlg.txtPastedInput.Text = pastes.Dequeue()
                        dlg.btnFPLImport.PerformClick()
                    End Sub
                Using main As New frmP2AMain
                    main.Show()
                    t.Start()
                    answer.Start()
                    For i = 1 To 2
                        gGPSFlightPlan = Nothing
                        pastes.Enqueue("ZZZZ")
                        pastes.Enqueue(String.Join(vbLf, "KSFO", "OSI", "V27", "SAU", "KOAK"))
                        main.btnFPLImporter.PerformClick()
                        Assert.Equal(2 * i, answered)
                        Assert.Equal("KOAK", gGPSFlightPlan.DestinationAirport.Identifier)
                    Next
                    t.Dispose()
                    answer.Dispose()
                End Using
                gGPSFlightPlan = Nothing
            End Sub)
    End Sub

    ' The runway given with the departure airport chooses the SID's runway transition, and the
    ' one given with the destination becomes its arrival runway.
    <Fact>
    Public Sub SimBriefRunwaysChooseTheSIDTransitionAndArrivalRunway()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                ' An arrival runway an earlier flight left at San Francisco would take the departure
                ' runway into its own direction (Airport.ActiveDepartureRunway): none is left.
                FlightData.GetAirport("KSFO").ActiveArrivalRunway = Nothing
                Dim plan As New FltPlan
                Assert.True(plan.ImportFromSimBrief(String.Join(vbLf, "KSFO/28L", "SSTIK4", "SAU", "KSJC/30R")))
                Assert.Equal("28L", plan.ActiveSIDPlan.RunwayTransitionSID.TransitionName)
                Assert.Equal("KSFO", plan.Route.First.Identifier)
                Assert.Equal("28L", plan.Route.First.Name)
                Assert.Equal("30R", plan.DestinationAirport.IFRArrivalRunway.Name)
            End Sub)
    End Sub
End Class
