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

    ''' <summary>Once a window of the kind is shown (a modal dialog), the action runs on it.</summary>
    Private Shared Sub WhenShown(Of T As Form)(act As Action(Of T))
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
                                 If f Is Nothing Then Return
                                 tmr.Stop()
                                 act(f)
                             End Sub
        tmr.Start()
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
                                                                              GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(pad.btnAlphaPadEnter, {EventArgs.Empty})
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
