' Drives the taxiway and gate window through its own controls (the typed airport code, menu items,
' buttons, tabs and the airlines grid) and checks that each edit reaches the navigation database
' or the program's text files. Each test runs inside RunWithin, opens the window with OpenTyped,
' and in a Finally block puts back what it changed: Oakland's gates and UserModified flag,
' Oakland's controller links, the marked KSFO gate, or the controller and airline files from their
' saved text. The tests share one navigation database, so those restorations keep expected counts
' such as Oakland's six controllers true for the next test.
Imports P2A2021

Public Class TaxiwayEditTests

    ' The taxiway window opened with no airport, the ICAO code typed and Enter pressed.
    Private Shared Function OpenTyped(icao As String) As frmTaxiwayGateMnt
        ' Clearing both globals makes the window open with no airport, so the typed code alone
        ' decides which airport it loads.
        gTaxiMntAptCode = "" : gInfoObject = Nothing
        Dim f As New frmTaxiwayGateMnt()
        f.Show()
        Application.DoEvents()
        f.txtICAO.Text = icao
        ' Enter goes to the text box's OnKeyDown, the path a real key press takes; the following
        ' DoEvents lets the window handle it before the caller inspects the form.
        Raise(f.txtICAO, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Application.DoEvents()
        Return f
    End Function

    Private Shared Sub RemoveOaklandGates()
        Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
            ' Saving a gate sets the airport's UserModified flag, so both the gates and the flag
            ' are reset here.
            db.Gates.RemoveRange(db.Gates.Where(Function(g) g.Airport.ICAO_Code = "KOAK"))
            db.Airports.Single(Function(a) a.ICAO_Code = "KOAK").UserModified = False
            db.SaveChanges()
        End Using
    End Sub

    ''' <summary>
    ''' Nothing unlinks every Oakland controller from its airport; the test that passes Nothing
    ''' passes 2 back in its Finally.
    ''' </summary>
    Private Shared Sub SetOaklandControllersAirport(id As Integer?)
        Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
            For Each c In db.ATCControllers.Where(Function(x) x.ICAO = "KOAK")
                c.Airport_Id = id
            Next
            db.SaveChanges()
        End Using
    End Sub

    ' A gate added on the map of a typed airport is in the database after Save.
    <Fact>
    Public Sub AddedGateIsSavedToTheDatabase()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Try
                    Using f = OpenTyped("KOAK")
                        f.AddGateToolStripMenuItem.PerformClick()
                        ' The count of 1 relies on Oakland having no gates beforehand, which
                        ' RemoveOaklandGates leaves behind.
                        Assert.Equal(1, f.bsGates.Count)
                        f.btnSaveTaxiway.PerformClick()
                    End Using
                    Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                        Dim koak = db.Airports.Single(Function(a) a.ICAO_Code = "KOAK")
                        Assert.Equal({"New Gate"}, koak.Gates.Select(Function(g) g.Name))
                        Assert.True(koak.UserModified)
                    End Using
                Finally
                    RemoveOaklandGates()
                End Try
            End Sub)
    End Sub

    ' Show/Hide Gates draws each gate of the airport once, then hides them. Gate B20, deleted from
    ' its right-click menu and saved, is gone from the program's airport once the window closes.
    <Fact>
    Public Sub ShowHideGatesTogglesAndADeletedGateStaysGone()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Assert.Contains("B20", FlightData.GetAirport("KSFO").GateList.Select(Function(g) g.GateName))
                Try
                    Using f = OpenTyped("KSFO")
                        Dim gates = f.GMap1.Overlays.Single(Function(o) o.Id = "Parking").Markers
                        ' The lambda re-reads the markers on each call and sorts the tooltips, so
                        ' an empty overlay yields "".
                        Dim names = Function() String.Join(",", gates.Select(Function(m) m.ToolTipText).OrderBy(Function(n) n))
                        ' Show, hide, then show again: the third click leaves B20's marker on the
                        ' map for the delete that follows.
                        f.btnShowHideGates.PerformClick()
                        Assert.Equal("A1,B20,G91", names())
                        f.btnShowHideGates.PerformClick()
                        Assert.Equal("", names())
                        f.btnShowHideGates.PerformClick()
                        Dim b20 = gates.Single(Function(m) m.ToolTipText = "B20")
                        ' Marker centre in map coordinates: e.g. LocalPosition.X 100, Offset.X
                        ' -10, width 20 gives 100 - 10 + 20 \ 2 = 100.
                        Dim x = b20.LocalPosition.X + b20.Offset.X + b20.Size.Width \ 2, y = b20.LocalPosition.Y + b20.Offset.Y + b20.Size.Height \ 2
                        ' Hovering over B20's centre is what points the delete menu item at that
                        ' gate in this test.
                        Raise(f.GMap1, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
                        f.tsmiDeleteGate.PerformClick()
                        f.btnSaveTaxiway.PerformClick()
                        Assert.Equal("A1,G91", names())
                        f.Close()
                    End Using
                    ' Checked after Close, so the deletion has also reached the program's own KSFO
                    ' airport, not just the window's data.
                    Assert.Equal({"A1", "G91"}, FlightData.GetAirport("KSFO").GateList.Select(Function(g) g.GateName))
                Finally
                    Using db As New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
                        ' The row named "B20,AAL" is still in the table after the delete, so
                        ' restoring it means relinking it to airport 1 rather than re-adding it.
                        db.Gates.Single(Function(g) g.Name = "B20,AAL").Airport_Id = 1
                        db.Airports.Single(Function(a) a.ICAO_Code = "KSFO").UserModified = False
                        db.SaveChanges()
                    End Using
                End Try
            End Sub)
    End Sub

    ' An airport whose database holds no controllers (Oakland's unlinked here) is saved: the
    ' program's controllers of the same code belong to another context and stay out of it.
    <Fact>
    Public Sub AirportWithoutControllersIsSaved()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                SetOaklandControllersAirport(Nothing)
                Try
                    Using f = OpenTyped("KOAK")
                        f.AddGateToolStripMenuItem.PerformClick()
                        f.btnSaveTaxiway.PerformClick()
                        ' No pending changes after Save means the save committed everything in the
                        ' window's context.
                        Assert.False(f.mBaseDb.ChangeTracker.HasChanges())
                    End Using
                Finally
                    SetOaklandControllersAirport(2)
                    RemoveOaklandGates()
                End Try
            End Sub)
    End Sub

    ' The controllers tab lists Oakland's six controllers; one added there is saved with them
    ' to UserDefinedControllers.txt under the airport's code.
    <Fact>
    Public Sub ControllersTabSavesTheAirportsControllers()
        RunWithin(60,
            Sub()
                Assert.True(FlightData.Init())
                Dim file = IO.Path.Combine(Application.StartupPath, "UserDefinedControllers.txt")
                ' Nothing records that the file did not exist, so the Finally deletes it instead
                ' of rewriting it.
                Dim before As String = If(IO.File.Exists(file), IO.File.ReadAllText(file), Nothing)
                Try
                    Using f = OpenTyped("KOAK")
                        f.tabsFunctionSelect.SelectedTab = f.tabCtlrs
                        Application.DoEvents()
                        Assert.Equal(6, f.bsAptCtlrs.Count)
                        f.btnAddCtlr.PerformClick()
                        ' btnAddCtlr adds one row to the six already listed.
                        Assert.Equal(7, f.bsAptCtlrs.Count)
                        f.btnSaveCtlrs.PerformClick()
                        Assert.False(f.mBaseDb.ChangeTracker.HasChanges())
                    End Using
                    Dim lines = IO.File.ReadAllLines(file)
                    ' Every saved controller line starts with the airport code and a comma, so
                    ' seven lines means the six plus the new one.
                    Assert.Equal(7, lines.Count(Function(l) l.StartsWith("KOAK,")))
                    Assert.Contains("KOAK,Oakland Tower,6,118.3,", lines.First(Function(l) l.Contains("Tower")))
                Finally
                    FlightData.RemoveUserDefinedCtlr("KOAK")
                    If before Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, before)
                End Try
            End Sub)
    End Sub

    ' An airline added in the airlines grid (its code typed in the grid) and one deleted there
    ' are in Airlines.txt after Save.
    <Fact>
    Public Sub AirlinesGridSavesAddedAndDeletedAirlines()
        RunWithin(60,
            Sub()
                Dim file = IO.Path.Combine(Application.StartupPath, "Airlines.txt")
                Dim before As String = If(IO.File.Exists(file), IO.File.ReadAllText(file), Nothing)
                ' A fixed two-airline file makes the result predictable: adding SWA and deleting
                ' AAL must leave SWA and UAL.
                IO.File.WriteAllLines(file, {"AAL,American Airlines,AMERICAN,United States,False", "UAL,United Airlines,UNITED,United States,False"})
                Try
                    ' Reloading before the window opens makes the program's airline list match the
                    ' file just written.
                    FlightData.ReadAirlineCodes()
                    Using f = OpenTyped("KOAK")
                        f.tabsMain.SelectedTab = f.tabAirline
                        Application.DoEvents()
                        Dim g = f.adgvAirlines
                        f.btnAddAirline.PerformClick()
                        ' The new row is expected at index 0, and column 1 holds the code; EndEdit
                        ' commits the typed text as a user's edit would.
                        g.CurrentCell = g.Rows(0).Cells(1)
                        g.BeginEdit(True) : g.EditingControl.Text = "SWA" : g.EndEdit()
                        ' Making AAL's cell current is what selects the row that btnDeleteAirline
                        ' removes.
                        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) "AAL".Equals(r.Cells(1).Value)).Cells(1)
                        f.btnDeleteAirline.PerformClick()
                        f.btnSaveAirlines.PerformClick()
                    End Using
                    ' Compares the first comma field of each line, in file order.
                    Assert.Equal({"SWA", "UAL"}, IO.File.ReadAllLines(file).Select(Function(l) l.Split(","c)(0)))
                Finally
                    If before Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, before)
                    ' Reloaded after the file is restored so later tests see the original airline
                    ' codes.
                    FlightData.ReadAirlineCodes()
                End Try
            End Sub)
    End Sub
End Class
