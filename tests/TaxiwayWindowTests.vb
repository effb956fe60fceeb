Imports P2A2021

Public Class TaxiwayWindowTests

    ' The taxiway and gate window opens at San Francisco with its gates, a gate is picked through
    ' the list, and the simulator chosen for imports is kept for the next opening.
    <Fact>
    Public Sub TaxiwayWindowListsTheGatesAndKeepsTheSimulatorChoice()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gTaxiMntAptCode = "KSFO"
                Using f As New frmTaxiwayGateMnt()
                    f.Show()
                    Application.DoEvents()
                    Assert.Equal(3, f.bsGates.Count)
                    f.bsGates.Position = 2
                    Assert.Equal("G91", CType(f.bsGates.Current, Gate).GateName)
                    f.rbImportFromFSX.Checked = True
                End Using
                gTaxiMntAptCode = "KSFO"
                Using f2 As New frmTaxiwayGateMnt()
                    f2.Show()
                    Application.DoEvents()
                    Assert.True(f2.rbImportFromFSX.Checked)
                End Using
            End Sub)
    End Sub
End Class
