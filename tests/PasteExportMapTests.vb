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
