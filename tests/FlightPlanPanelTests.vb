Imports System.IO
Imports P2A2021

Public Class FlightPlanPanelTests

    ''' <summary>San Francisco direct to San Jose, IFR at 6000 ft and 120 kt.</summary>
    Private Shared Function DirectPlan() As FltPlan
        Assert.True(FlightData.Init())
        Return New FltPlan With {.Type = FlightPlanType.IFR, .PlanGrndSpeed = 120, .CruiseAltitude = 6000,
                                 .DepartureAirport = FlightData.GetAirport("KSFO"), .DestinationAirport = FlightData.GetAirport("KSJC")}
    End Function

    ''' <summary>The plan panel as the FPL button shows it, holding the plan.</summary>
    Private Shared Function ShowPanel(plan As FltPlan) As ucFltPln
        Dim host As New Form With {.Width = 900, .Height = 600}
        host.Show()
        Dim panel As New ucFltPln With {.SynchContext = CType(Threading.SynchronizationContext.Current, WindowsFormsSynchronizationContext), .Dock = DockStyle.Fill}
        host.Controls.Add(panel)
        panel.LoadFlightPlan(plan)
        Return panel
    End Function

    ''' <summary>Once a window of the kind is shown (a modal dialog) and ready, the action runs on it.</summary>
    Private Shared Sub WhenShown(Of T As Form)(act As Action(Of T), Optional ready As Func(Of T, Boolean) = Nothing)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso (ready Is Nothing OrElse ready(x)))
                                 If f Is Nothing Then Return
                                 tmr.Stop()
                                 act(f)
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>
    ''' Runs the action answering, as a user does, its open-file dialog with the file and its message
    ''' boxes (a short plan's top-of-descent notice) with OK.
    ''' </summary>
    Private Shared Sub Answering(file As String, act As Action)
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   For Each dlg In Application.OpenForms.Cast(Of Form).Where(Function(d) d.Visible AndAlso (d.Text = "Open" OrElse d.GetType.Name.Contains("MessageBox"))).ToList
                                       If dlg.Text = "Open" Then
                                           dlg.BeginInvoke(New Action(Sub() ChooseFile(dlg, file)))
                                           Continue For
                                       End If
                                       Dim ok = AllControls(dlg).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK")
                                       dlg.BeginInvoke(New Action(AddressOf ok.PerformClick))
                                   Next
                               End Sub
            t.Start()
            act()
        End Using
    End Sub

    ' File on the plan panel validates the plan and files it with ATC, so that Clearance Delivery
    ' (118.2) gives the clearance for it.
    <Fact>
    Public Sub FiledPlanGetsTheClearance()
        RunWithin(60,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Dim plan = DirectPlan()
                    Dim panel = ShowPanel(plan)
                    Dim shown As String = Nothing
                    WhenShown(Of frmAirwaySelect)(Sub(f)
                                                      shown = f.ucAirwaySelect1.Label1.Text
                                                      f.ucAirwaySelect1.btnCancel.PerformClick()
                                                  End Sub)
                    panel.btnFPLFile.PerformClick()
                    Assert.Equal("Flight Plan Filed", shown)
                    Assert.Same(plan, gATCFlightPlan)
                    Assert.Equal(FlightPlanStatus.Filed, gATCFlightPlan.Status)

                    gRadioStack.Com1Freq = 118.2F
                    Assert.Contains("Cleared to", Say("Clearance Delivery " & getPhoneticCallSign(False) & " request IFR clearance"))
                    Assert.Equal(FlightPlanStatus.Delivered, gATCFlightPlan.Status)
                Finally
                    gATCFlightPlan = Nothing
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' VFR on the plan panel gives the destination's traffic pattern as the approach, flown to the
    ' runway after the downwind and base legs.
    <Fact>
    Public Sub VFRGivesThePatternApproach()
        RunWithin(60,
            Sub()
                gAcft = Nothing ' not connected (as after a disconnect): the pattern is planned from the departure
                Dim plan = DirectPlan()
                Dim panel = ShowPanel(plan)
                gAutoLoadRecommendedProcedures = True ' the start-up's default
                panel.rbFltPlnVFR.PerformClick()
                Assert.Equal(FlightPlanType.VFR, plan.Type)
                Assert.Equal(ApproachType.VFRPattern, plan.ActiveApproachPlan.Type)
                Dim ids = plan.Route.Select(Function(w) w.Identifier).ToList
                Assert.True(ids.IndexOf("PtDownwind") > 0 AndAlso ids.IndexOf("PtDownwind") < ids.IndexOf("PtBase"), String.Join(",", ids))
                Assert.Equal("KSJC", ids.Last)
                gGPSFlightPlan = Nothing
                gAutoLoadRecommendedProcedures = False
            End Sub)
    End Sub

    ' Insert New After on the selected waypoint's options adds the fix entered on the alpha pad
    ' after it; Up moves it back before the waypoint.
    <Fact>
    Public Sub WaypointIsInsertedAfterAndMovedUp()
        RunWithin(60,
            Sub()
                Dim plan = FlightPlanTests.BayPlan()
                Dim panel = ShowPanel(plan)
                panel.bsRoute.Position = plan.Route.FindIndex(Function(w) w.Identifier = "OSI")
                WhenShown(Of frmWptOptions)(Sub(f)
                                                WhenShown(Of dlgAlphaPad)(Sub(pad)
                                                                              pad.Value = "SJC"
                                                                              ' Its Enter key (a drawn button, clicked as a user clicks it).
                                                                              Raise(pad.btnAlphaPadEnter, "OnClick", EventArgs.Empty)
                                                                          End Sub)
                                                f.btnInsertAfter.PerformClick()
                                            End Sub)
                panel.btnFPLAutoPlan.PerformClick()
                Assert.Equal({"KSFO", "OSI", "SJC", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))

                panel.bsRoute.Position = 2
                panel.btnWptUp.PerformClick()
                Assert.Equal({"KSFO", "SJC", "OSI", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
                Assert.Equal("SJC", CType(panel.bsRoute.Current, FPWpt).Identifier)
                gGPSFlightPlan = Nothing
            End Sub)
    End Sub

    ' A saved plan loaded while a late row of a longer plan is selected (past the loaded plan's
    ' last row) shows its own rows, which can be selected.
    <Fact>
    Public Sub PlanLoadsOverALateRowOfALongerOne()
        RunWithin(60,
            Sub()
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".xml")
                FlightPlanTests.BayPlan().Save(file)
                Try
                    Dim plan = FlightPlanTests.BayPlan()
                    plan.AddWaypoint("MENLO", New GeoPoint(37.46F, -122.15F))
                    plan.AddWaypoint("SJC", New GeoPoint(37.37F, -121.95F))
                    Dim panel = ShowPanel(plan)
                    panel.dgvFltPln.CurrentCell = panel.dgvFltPln.Rows(plan.Route.Count - 1).Cells(1)
                    Answering(file, AddressOf panel.btnFPLLoad.PerformClick)
                    Assert.Equal({"KSFO", "OSI", "KSJC"}, gGPSFlightPlan.Route.Select(Function(w) w.Identifier))
                    panel.dgvFltPln.CurrentCell = panel.dgvFltPln.Rows(2).Cells(1)
                    Assert.Equal("KSJC", CType(panel.bsRoute.Current, FPWpt).Identifier)
                Finally
                    IO.File.Delete(file)
                    gGPSFlightPlan = Nothing
                End Try
            End Sub)
    End Sub

    ' RoutAdd on the plan's VOR SAU offers its airway V27 to the fixes along it (not SAU itself);
    ' Load with OSI adds V27's fixes after SAU.
    <Fact>
    Public Sub AirwayIsAddedFromAVor()
        RunWithin(60,
            Sub()
                Dim plan = DirectPlan()
                plan.AddWaypoint(FlightData.GetNearestVOR("SAU", plan.DepartureAirport.Position))
                Dim panel = ShowPanel(plan)
                panel.bsRoute.Position = 1
                Dim offered As New List(Of String)
                WhenShown(Of frmAirwaySelect)(Sub(f)
                                                  Dim list = f.ucAirwaySelect1.listToWaypoints
                                                  offered.AddRange(list.Items.Cast(Of Object).Select(AddressOf list.GetItemText))
                                                  list.SelectedIndex = list.FindStringExact("OSI")
                                                  f.ucAirwaySelect1.btnLoad.PerformClick()
                                              End Sub, Function(f) f.ucAirwaySelect1.Label1.Text <> "Select Airway")
                Answering(Nothing, AddressOf panel.btnWptAdd.PerformClick)
                Assert.DoesNotContain("SAU", offered)
                Assert.Equal({"KSFO", "SAU", "SFO", "OSI", "TOD", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
                gGPSFlightPlan = Nothing
            End Sub)
    End Sub

    ' RoutAdd on SAU of the plan Oakland - SAU - OSI - San Jose: V27 to OSI, the plan's next fix,
    ' puts SFO between them, in the plan and its grid at once; the top of descent stays before
    ' San Jose.
    <Fact>
    Public Sub AirwayToThePlansNextFixJoinsIt()
        RunWithin(60,
            Sub()
                Dim plan = DirectPlan()
                plan.DepartureAirport = FlightData.GetAirport("KOAK")
                plan.AddWaypoint(FlightData.GetNearestVOR("SAU", plan.DepartureAirport.Position))
                plan.AddWaypoint(FlightData.GetNearestVOR("OSI", plan.DepartureAirport.Position))
                Dim panel = ShowPanel(plan)
                panel.bsRoute.Position = 1
                WhenShown(Of frmAirwaySelect)(Sub(f)
                                                  Dim list = f.ucAirwaySelect1.listToWaypoints
                                                  list.SelectedIndex = list.FindStringExact("OSI")
                                                  f.ucAirwaySelect1.btnLoad.PerformClick()
                                              End Sub, Function(f) f.ucAirwaySelect1.Label1.Text <> "Select Airway")
                Answering(Nothing, AddressOf panel.btnWptAdd.PerformClick)
                Dim expected = {"KOAK", "SAU", "SFO", "OSI", "TOD", "KSJC"}
                Assert.Equal(expected, plan.Route.Select(Function(w) w.Identifier))
                Assert.Equal(expected, panel.dgvFltPln.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, FPWpt).Identifier))
                gGPSFlightPlan = Nothing
            End Sub)
    End Sub

    ' Appr on a plan from San Jose via MENLO: ILS 28L with its MENLO transition joins the route
    ' with its fixes DUMBA and AXMUL and the runway threshold; the transition drawn on the map
    ' keeps its own legs (the approach's first leg is drawn with it, not added to it).
    <Fact>
    Public Sub IlsApproachJoinsWithItsFixes()
        RunWithin(60,
            Sub()
                Dim plan = DirectPlan()
                plan.DepartureAirport = FlightData.GetAirport("KSJC")
                plan.DestinationAirport = FlightData.GetAirport("KSFO")
                plan.AddWaypoint("MENLO", New GeoPoint(37.46F, -122.15F))
                Dim panel = ShowPanel(plan)
                Dim trans As APPRTransition = Nothing, finalLeg As TERP_Leg = Nothing
                WhenShown(Of frmAPPRs)(Sub(f)
                                           f.cbRunways.SelectedItem = "28L"
                                           Raise(f.cbRunways, "OnSelectionChangeCommitted", EventArgs.Empty)
                                           f.cbTransitions.SelectedItem = "MENLO"
                                           trans = f.SelectedTransition
                                           finalLeg = f.SelectedFINALApproach.TERP_Legs.First
                                           f.btnLoad.PerformClick()
                                       End Sub)
                Answering(Nothing, AddressOf panel.btnAPPRAdd.PerformClick)
                Assert.Equal({"KSJC", "TOD", "MENLO", "DUMBA", "AXMUL", "RW28L", "KSFO"}, plan.Route.Select(Function(w) w.Identifier))
                Assert.DoesNotContain(finalLeg, trans.TERP_Legs)
                gGPSFlightPlan = Nothing
            End Sub)
    End Sub

    ' Import XML of an X-Plane plan (.fms) into a fresh pane, IFR ticked, keeps the plan as the file
    ' gives it: its fixes and its type (en route), with no pattern approach, and a cruise of 7000
    ' typed on it stays 7000; a VFR simulator plan (.pln) shows VFR.
    <Fact>
    Public Sub FmsImportKeepsItsTypeAndCruise()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Dim fms = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".fms")
                IO.File.WriteAllLines(fms, {"I", "1100 Version", "CYCLE 2012", "ADEP KOAK", "ADES KSJC", "NUMENR 4",
                    "1 KOAK ADEP 9.000000 37.721278 -122.220722",
                    "3 SAU DRCT 0.000000 37.855306 -122.522833",
                    "3 OSI DRCT 0.000000 37.392511 -122.281306",
                    "1 KSJC ADES 62.000000 37.362600 -121.929100"})
                Dim pln = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".pln")
                IO.File.WriteAllText(pln, "<?xml version=""1.0"" encoding=""UTF-8""?><SimBase.Document Type=""AceXML"" version=""1,0""><FlightPlan.FlightPlan>" &
                    "<FPType>VFR</FPType><CruisingAlt>4500</CruisingAlt><DepartureID>KSFO</DepartureID><DestinationID>KSJC</DestinationID>" &
                    "</FlightPlan.FlightPlan></SimBase.Document>")
                gAutoLoadRecommendedProcedures = True ' the start-up's default
                Dim cruise = gFPCruiseAlt
                Try
                    Dim panel = ShowPanel(New FltPlan)
                    Answering(fms, AddressOf panel.btnFPLImport.PerformClick)
                    WhenShown(Of dlgNumPad)(Sub(pad)
                                                pad.Value = "7000"
                                                Raise(pad.btnEnter, "OnClick", EventArgs.Empty)
                                            End Sub)
                    Answering(Nothing, Sub() Raise(panel.dispCruiseAlt, "OnClick", EventArgs.Empty))
                    Assert.Equal({"KOAK", "SAU", "OSI", "KSJC"}, gGPSFlightPlan.Route.Select(Function(w) w.Identifier))
                    Assert.Equal(FlightPlanType.Enroute, gGPSFlightPlan.Type)
                    Assert.Equal(7000, gGPSFlightPlan.CruiseAltitude)
                    Assert.Null(gGPSFlightPlan.ActiveApproachPlan)

                    Dim another = ShowPanel(New FltPlan)
                    Answering(pln, AddressOf another.btnFPLImport.PerformClick)
                    Assert.Equal(FlightPlanType.VFR, gGPSFlightPlan.Type)
                    Assert.True(another.rbFltPlnVFR.Checked)
                Finally
                    IO.File.Delete(fms)
                    IO.File.Delete(pln)
                    gGPSFlightPlan = Nothing
                    gAutoLoadRecommendedProcedures = False
                    gFPCruiseAlt = cruise
                End Try
            End Sub)
    End Sub

    ' Direct to an airport (KOAK) from San Francisco, on the ground and then airborne, gives a new
    ' plan whose route runs to it, shown in the pane.
    <Fact>
    Public Sub DirectToAnAirportGivesARouteToIt()
        RunWithin(90,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Dim panel = ShowPanel(New FltPlan)
                    For Each airborne In {False, True}
                        FSUIPC.SimulatedSim.OnGround = Not airborne
                        FSUIPC.SimulatedSim.AltitudeFeet = If(airborne, 3000, 13)
                        LetTheSimulatorLinkRun()
                        WhenShown(Of frmDirectTo)(Sub(f)
                                                      Raise(f.lblAPT, "OnClick", EventArgs.Empty)
                                                      f.txtIdentifier.Text = "KOAK"
                                                      Raise(f.txtIdentifier, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                                                      Raise(f.btnLoad, "OnClick", EventArgs.Empty)
                                                  End Sub)
                        Using dlg As New frmDirectTo With {.DirectFPL = New FltPlan}
                            dlg.ShowDialog()
                        End Using
                        Assert.Equal({"KSFO", "KOAK"}, {gGPSFlightPlan.Route.First.Identifier, gGPSFlightPlan.Route.Last.Identifier})
                        Assert.Equal(gGPSFlightPlan.Route.Count, panel.dgvFltPln.RowCount)
                    Next
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' A simulator plan (.pln) of a VFR flight San Francisco - OSI - San Jose keeps its fix, at the
    ' position the file gives, and its flight rules.
    <Fact>
    Public Sub PlnFileKeepsItsFixAndRules()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".pln")
                Dim wpt = Function(id As String, kind As String, pos As String) "<ATCWaypoint id=""" & id & """><ATCWaypointType>" & kind &
                                                                               "</ATCWaypointType><WorldPosition>" & pos & "</WorldPosition></ATCWaypoint>"
                IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""UTF-8""?><SimBase.Document Type=""AceXML"" version=""1,0""><FlightPlan.FlightPlan>" &
                    "<Title>KSFO to KSJC</Title><FPType>VFR</FPType><CruisingAlt>4500</CruisingAlt><DepartureID>KSFO</DepartureID><DestinationID>KSJC</DestinationID>" &
                    wpt("KSFO", "Airport", "N37° 37' 8.30"",W122° 22' 29.60"",+000013.00") &
                    wpt("OSI", "VOR", "N37° 23' 24.00"",W122° 16' 48.00"",+000000.00") &
                    wpt("KSJC", "Airport", "N37° 21' 45.00"",W121° 55' 44.00"",+000062.00") &
                    "</FlightPlan.FlightPlan></SimBase.Document>")
                Try
                    Dim plan As New FltPlan
                    plan.ImportFromFS_P3D(file)
                    Assert.Equal(FlightPlanType.VFR, plan.Type)
                    Assert.Equal({"KSFO", "OSI", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
                    Dim osi = plan.Route(1).Position
                    Assert.Equal(37.39, osi.Latitude.Value, 2)
                    Assert.Equal(-122.28, osi.Longitude.Value, 2)
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub

    ' An X-Plane 11 plan (.fms) gives its departure and destination (ADEP, ADES) and its three
    ' fixes, a VOR and two named fixes, in order.
    <Fact>
    Public Sub XPlane11FmsFileGivesItsAirportsAndFixes()
        RunWithin(30,
            Sub()
                Assert.True(FlightData.Init())
                Dim file = Path.Combine(Path.GetTempPath, "P2ATest-" & Guid.NewGuid.ToString("N") & ".fms")
                IO.File.WriteAllLines(file, {"I", "1100 Version", "CYCLE 2012", "ADEP KSFO", "ADES KSJC", "NUMENR 5",
                    "1 KSFO ADEP 13.000000 37.618972 -122.374889",
                    "3 OSI DRCT 0.000000 37.392500 -122.281300",
                    "11 MENLO DRCT 0.000000 37.463900 -122.153300",
                    "11 EDDYY DRCT 0.000000 37.326400 -122.099700",
                    "1 KSJC ADES 62.000000 37.362600 -121.929100"})
                Try
                    Dim plan As New FltPlan
                    plan.ImportFromXPlane11FMSFile(file)
                    Assert.Equal("KSFO", plan.DepartureAirportICAOCode)
                    Assert.Equal("KSJC", plan.DestinationAirportICAOCode)
                    Assert.Equal({"KSFO", "OSI", "MENLO", "EDDYY", "KSJC"}, plan.Route.Select(Function(w) w.Identifier))
                Finally
                    IO.File.Delete(file)
                End Try
            End Sub)
    End Sub
End Class
