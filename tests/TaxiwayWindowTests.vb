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

    ' A taxi path drawn on San Francisco's map shows its weight limit, and the window then closes,
    ' asking first whether to save the change (answered No).
    <Fact>
    Public Sub WindowClosesAfterATaxiPathIsDrawn()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gTaxiMntAptCode = "KSFO"
                Dim f As New frmTaxiwayGateMnt()
                f.Show()
                Application.DoEvents()
                f.tabsMain.SelectedTab = f.tabMap
                Raise(f.GMap1, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 300, 300, 0))
                f.AddTaxiPath_SelectFirstPoint.PerformClick()
                Raise(f.GMap1, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 420, 300, 0))
                f.AddTaxiPath_SelectSecondPoint.PerformClick()
                Assert.Equal("500000", f.txtTaxiPathWeightLimit.Text)
                Dim asked As String = Nothing
                Using t As New Timer With {.Interval = 200}
                    AddHandler t.Tick, Sub()
                                           Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(b) b.GetType.Name.Contains("MessageBox"))
                                           If box Is Nothing OrElse asked IsNot Nothing Then Return
                                           asked = box.Text
                                           box.BeginInvoke(New Action(Sub() AllControls(box).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "No").PerformClick()))
                                       End Sub
                    t.Start()
                    f.Close()
                End Using
                Assert.Equal(P2A2021.My.Resources.MsgBoxCaptionUserInput, asked)
                Assert.True(f.IsDisposed)
            End Sub)
    End Sub

    ' A taxi path started with the mouse on the aircraft, which is no taxi point, starts at the
    ' point clicked, as on the bare map.
    <Fact>
    Public Sub TaxiPathStartedOnTheAircraftStartsAtThePointClicked()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gTaxiMntAptCode = "KSFO"
                Using f As New frmTaxiwayGateMnt()
                    f.Show()
                    Application.DoEvents()
                    f.tabsMain.SelectedTab = f.tabMap
                    Dim ac = f.GMap1.Overlays.First(Function(o) o.Id = "planes").Markers.First
                    Dim x = ac.LocalPosition.X + ac.Offset.X + ac.Size.Width \ 2, y = ac.LocalPosition.Y + ac.Offset.Y + ac.Size.Height \ 2
                    Raise(f.GMap1, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
                    Raise(f.GMap1, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, x, y, 0))
                    f.AddTaxiPath_SelectFirstPoint.PerformClick()
                    Assert.True(f.AddTaxiPath_SelectSecondPoint.Enabled)
                End Using
            End Sub)
    End Sub

    ' A taxi path of three points, shown with Show Taxiways, is drawn as one green route through
    ' all three.
    <Fact>
    Public Sub TaxiPathOfThreePointsIsDrawnThroughAllThree()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gTaxiMntAptCode = "KSFO"
                Using f As New frmTaxiwayGateMnt()
                    f.Show()
                    Application.DoEvents()
                    f.tabsMain.SelectedTab = f.tabMap
                    Dim path As New TaxiPath With {.Name = "Z"}
                    For Each p In f.CurAirport.TaxiPoints.Take(3)
                        path.TaxiPoints.Add(p)
                    Next
                    f.CurAirport.TaxiPaths.Add(path)
                    Try
                        If f.btnShowHideTaxiways.Text = "Hide Taxiways" Then f.btnShowHideTaxiways.PerformClick()
                        f.btnShowHideTaxiways.PerformClick()
                        Dim drawn = f.GMap1.Overlays.Single(Function(o) o.Id = "Taxiways").Routes.Where(Function(r) r.Tag Is path)
                        Assert.Equal(3, drawn.Single.Points.Count)
                    Finally
                        f.CurAirport.TaxiPaths.Remove(path)
                    End Try
                End Using
            End Sub)
    End Sub

    ' An unknown code typed after Oakland, then San Francisco: the window shows San Francisco's
    ' runways, controllers and gates.
    <Fact>
    Public Sub KnownAirportAfterAnUnknownCodeShowsItsOwnData()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gTaxiMntAptCode = "" : gInfoObject = Nothing
                Using f As New frmTaxiwayGateMnt()
                    f.Show()
                    Application.DoEvents()
                    For Each icao In {"KOAK", "KZZZ", "KSFO"}
                        f.txtICAO.Text = icao
                        Raise(f.txtICAO, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                        Application.DoEvents()
                    Next
                    Assert.Equal("KSFO", f.CurAirport.ICAO_Code)
                    Assert.Equal(8, f.bsRunways.Count)
                    Assert.Equal({"KSFO"}, f.bsAptCtlrs.List.Cast(Of ATCController).Select(Function(c) c.ICAO).Distinct())
                    Assert.Equal(3, f.bsGates.Count)
                End Using
            End Sub)
    End Sub

    ' The first-point step of a taxi path, taken from the point menu with the mouse on no point,
    ' starts no path, so a second point chosen after it adds none.
    <Fact>
    Public Sub FirstPointStepWithNoPointSelectedStartsNoPath()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                gTaxiMntAptCode = "KSFO"
                Using f As New frmTaxiwayGateMnt()
                    f.Show()
                    Application.DoEvents()
                    f.tabsMain.SelectedTab = f.tabMap
                    Dim paths = f.CurAirport.TaxiPaths.Count
                    f.tsmiAddPathFirstTaxiPt.PerformClick()
                    Dim pt = f.GMap1.Overlays.Single(Function(o) o.Id = "Taxiways").Markers.First(Function(m) TypeOf m.Tag Is TaxiPoint)
                    Raise(f.GMap1, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, pt.LocalPosition.X + pt.Offset.X + pt.Size.Width \ 2, pt.LocalPosition.Y + pt.Offset.Y + pt.Size.Height \ 2, 0))
                    f.tsmiAddTaxiPathSecondTaxiPt.PerformClick()
                    Assert.Equal(paths, f.CurAirport.TaxiPaths.Count)
                End Using
            End Sub)
    End Sub
End Class
