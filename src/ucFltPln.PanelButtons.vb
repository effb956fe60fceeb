''' <summary>
''' The flight-plan panel's buttons: new, load, save, import and export of the plan, the SID, STAR
''' and approach windows, the waypoint options and moves, the plan values (numpad) and printing.
''' </summary>
Partial Public Class ucFltPln
    Inherits System.Windows.Forms.UserControl

    ' Lines of the plan being printed, and the next one to print
    Private mPrintLines As List(Of String)
    Private mPrintLine As Integer

    ''' <summary>The plan shown in the panel (the GPS plan when none is bound).</summary>
    Private ReadOnly Property CurrentFltPlan As FltPlan
        Get
            Dim fp As FltPlan = TryCast(bsFltPln.Current, FltPlan)
            If fp Is Nothing Then fp = gGPSFlightPlan
            Return fp
        End Get
    End Property

    ''' <summary>The UI thread's context, which the procedure windows post their display updates to.</summary>
    Private Shared Function UIContext() As WindowsFormsSynchronizationContext
        Dim ctx As WindowsFormsSynchronizationContext = TryCast(Threading.SynchronizationContext.Current, WindowsFormsSynchronizationContext)
        If ctx Is Nothing Then ctx = New WindowsFormsSynchronizationContext
        Return ctx
    End Function

    ''' <summary>A plan changed here: the route is built again and the change announced.</summary>
    Private Sub PlanChanged(fp As FltPlan)
        If fp Is Nothing Then Exit Sub
        If fp.DepartureAirport IsNot Nothing AndAlso fp.DestinationAirport IsNot Nothing Then fp.BuildFPRoute()
        gOnGPSFlightPlanChanged(fp)
    End Sub

    Private Sub ucFltPln_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        RefreshBindingSource(bsFltPln)
        RefreshBindingSource(bsRoute)
    End Sub

#Region "Plan"

    Private Sub btnFPLNew_Click(sender As Object, e As EventArgs) Handles btnFPLNew.Click
        gGPSFlightPlan = New FltPlan
        LoadFlightPlan(gGPSFlightPlan)
        gOnGPSFlightPlanChanged(gGPSFlightPlan)
    End Sub

    ''' <summary>Save FPL: the plan as the program's own XML file.</summary>
    Private Sub btnFPLSave_Click(sender As Object, e As EventArgs) Handles btnFPLSave.Click
        Dim fp As FltPlan = CurrentFltPlan
        If fp Is Nothing Then Exit Sub
        dlgSaveFile.Filter = "Flight plan (*.xml)|*.xml|All files (*.*)|*.*"
        If Not String.IsNullOrEmpty(gFlightPlanFolder) AndAlso IO.Directory.Exists(gFlightPlanFolder) Then dlgSaveFile.InitialDirectory = gFlightPlanFolder
        If fp.DepartureAirport IsNot Nothing AndAlso fp.DestinationAirport IsNot Nothing Then
            dlgSaveFile.FileName = fp.DepartureAirport.ICAO_Code & "-" & fp.DestinationAirport.ICAO_Code & ".xml"
        End If
        If dlgSaveFile.ShowDialog(Me) = DialogResult.OK Then fp.Save(dlgSaveFile.FileName)
    End Sub

    ''' <summary>Load: a plan saved by Save FPL becomes the GPS plan.</summary>
    Private Sub btnFPLLoad_Click(sender As Object, e As EventArgs) Handles btnFPLLoad.Click
        dlgOpen.Filter = "Flight plan (*.xml)|*.xml|All files (*.*)|*.*"
        If Not String.IsNullOrEmpty(gFlightPlanFolder) AndAlso IO.Directory.Exists(gFlightPlanFolder) Then dlgOpen.InitialDirectory = gFlightPlanFolder
        If dlgOpen.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim fp As New FltPlan
        fp.Load(dlgOpen.FileName)
        gGPSFlightPlan = fp
        LoadFlightPlan(fp)
        InitFlightPlan(fp)
        gOnGPSFlightPlanChanged(fp)
    End Sub

    ''' <summary>
    ''' Import XML: a simulator plan file (FSX/P3D .pln, MSFS .pln, X-Plane .fms, Aerosoft .flp)
    ''' becomes the GPS plan.
    ''' </summary>
    Private Sub btnFPLImport_Click(sender As Object, e As EventArgs) Handles btnFPLImport.Click
        dlgOpen.Filter = "Simulator plans (*.pln;*.fms;*.flp)|*.pln;*.fms;*.flp|All files (*.*)|*.*"
        If dlgOpen.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim sFile As String = dlgOpen.FileName
        Dim fp As New FltPlan
        Select Case IO.Path.GetExtension(sFile).ToLower
            Case ".fms"
                fp.ImportFromXPlaneFMSFile(sFile)
            Case ".flp"
                fp.ImportFromAerosoft_FLP(sFile)
            Case Else
                fp.ImportFromFS_P3D(sFile)
        End Select
        gGPSFlightPlan = fp
        LoadFlightPlan(fp)
        InitFlightPlan(fp)
        PlanChanged(fp)
    End Sub

    ''' <summary>Export XML: the export window (simulator and add-on formats).</summary>
    Private Sub btnFPLExport_Click(sender As Object, e As EventArgs) Handles btnFPLExport.Click
        Dim fp As FltPlan = CurrentFltPlan
        If fp Is Nothing OrElse fp.DepartureAirport Is Nothing OrElse fp.DestinationAirport Is Nothing Then Exit Sub
        Using frm As New frmFPExport
            frm.FlightPlan = fp
            frm.TopMost = True
            frm.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "Procedures"

    ''' <summary>SID: the departure procedure window on the plan's departure airport.</summary>
    Private Sub btnSIDAdd_Click(sender As Object, e As EventArgs) Handles btnSIDAdd.Click
        Dim fp As FltPlan = CurrentFltPlan
        If fp Is Nothing OrElse fp.DepartureAirport Is Nothing Then Exit Sub
        If SelectSID Is Nothing OrElse SelectSID.IsDisposed Then SelectSID = New frmSIDs With {.SynchContext = UIContext()}
        SelectSID.FlightPln = fp
        SelectSID.TopMost = True
        Select Case SelectSID.ShowDialog(Me)
            Case DialogResult.OK
                fp.ActiveSIDPlan = SelectSID.SelectedSIDPlan
                PlanChanged(fp)
            Case DialogResult.No
                fp.ActiveSIDPlan = Nothing
                PlanChanged(fp)
            Case DialogResult.Yes
                PlanChanged(fp)
        End Select
    End Sub

    ''' <summary>STAR: the arrival procedure window on the plan's destination airport.</summary>
    Private Sub btnSTARAdd_Click(sender As Object, e As EventArgs) Handles btnSTARAdd.Click
        Dim fp As FltPlan = CurrentFltPlan
        If fp Is Nothing OrElse fp.DestinationAirport Is Nothing Then Exit Sub
        If SelectSTAR Is Nothing OrElse SelectSTAR.IsDisposed Then SelectSTAR = New frmSTARs
        SelectSTAR.FlightPln = fp
        SelectSTAR.TopMost = True
        Select Case SelectSTAR.ShowDialog(Me)
            Case DialogResult.OK
                fp.SetActiveSTARPlan(SelectSTAR.SelectedSTARPlan)
                PlanChanged(fp)
            Case DialogResult.No
                fp.SetActiveSTARPlan(Nothing)
                PlanChanged(fp)
            Case DialogResult.Yes
                PlanChanged(fp)
        End Select
    End Sub

    ''' <summary>
    ''' Appr: the approach window on the destination airport (it sets the GPS plan's approach
    ''' itself).
    ''' </summary>
    Private Sub btnAPPRAdd_Click(sender As Object, e As EventArgs) Handles btnAPPRAdd.Click
        Dim fp As FltPlan = CurrentFltPlan
        If fp Is Nothing OrElse fp.DestinationAirport Is Nothing Then Exit Sub
        If SelectAPPR Is Nothing OrElse SelectAPPR.IsDisposed Then SelectAPPR = New frmAPPRs With {.SynchContext = UIContext()}
        SelectAPPR.Airport = fp.DestinationAirport
        SelectAPPR.TopMost = True
        Select Case SelectAPPR.ShowDialog(Me)
            Case DialogResult.OK, DialogResult.No, DialogResult.Yes
                PlanChanged(fp)
        End Select
    End Sub

#End Region

#Region "Waypoints"

    ''' <summary>The waypoint-options window of the selected waypoint (its buttons reach FPLAction_Click).</summary>
    Private Function WaypointOptions() As frmWptOptions
        If _frmWptOptions Is Nothing OrElse _frmWptOptions.IsDisposed Then
            If dlgWaypointOptions Is Nothing OrElse dlgWaypointOptions.IsDisposed Then dlgWaypointOptions = New frmWptOptions
            _frmWptOptions = dlgWaypointOptions
            AddHandler _frmWptOptions.WaypointOptionsButtonClicked, AddressOf OnWaypointOptionsButtonClicked
        End If
        _frmWptOptions.ActiveWaypoint = TryCast(bsRoute.Current, FPWpt)
        Return _frmWptOptions
    End Function

    ''' <summary>Actions: the options of the selected waypoint (airway, direct, remove, map).</summary>
    Private Sub btnFPLAutoPlan_Click(sender As Object, e As EventArgs) Handles btnFPLAutoPlan.Click
        If bsRoute.Current Is Nothing Then Exit Sub
        Dim frm As frmWptOptions = WaypointOptions()
        frm.TopMost = True
        If Not frm.Visible Then frm.ShowDialog(Me)
    End Sub

    ''' <summary>RoutAdd: an airway from the selected waypoint (the VIA action).</summary>
    Private Sub btnWptAdd_Click(sender As Object, e As EventArgs) Handles btnWptAdd.Click
        If bsRoute.Current Is Nothing Then Exit Sub
        WaypointOptions()
        FPLAction_Click(New Button With {.Name = VIA_}, e)
    End Sub

    ''' <summary>Del: removes the selected waypoint (the DEL action).</summary>
    Private Sub btnWptDelete_Click(sender As Object, e As EventArgs) Handles btnWptDelete.Click
        If bsRoute.Current Is Nothing Then Exit Sub
        WaypointOptions()
        FPLAction_Click(New Button With {.Name = DEL_}, e)
    End Sub

    ''' <summary>Up / Dn: the selected route waypoint moves one place up or down the plan and stays selected.</summary>
    Private Sub btnWptUp_Click(sender As Object, e As EventArgs) Handles btnWptUp.Click
        MoveSelectedWaypoint(True)
    End Sub

    Private Sub btnWptDn_Click(sender As Object, e As EventArgs) Handles btnWptDn.Click
        MoveSelectedWaypoint(False)
    End Sub

    Private Sub MoveSelectedWaypoint(Up As Boolean)
        Dim fp As FltPlan = CurrentFltPlan
        Dim wpt As FPWpt = TryCast(bsRoute.Current, FPWpt)
        If fp Is Nothing OrElse wpt Is Nothing Then Exit Sub
        ' Airports and procedure fixes are not the plan's own waypoints: they do not move.
        If If(Up, fp.MoveWaypointUp(wpt), fp.MoveWaypointDn(wpt)) < 0 Then Exit Sub
        gOnGPSFlightPlanChanged(fp)
        bsRoute.Position = bsRoute.IndexOf(wpt)
        UIAction(dgvFltPln, AddressOf SetFirstDisplayedScrolling)
    End Sub

    ''' <summary>Delete removes the selected waypoint, as Del does.</summary>
    Private Sub dgvFltPln_KeyUp(sender As Object, e As KeyEventArgs) Handles dgvFltPln.KeyUp
        If e.KeyCode = Keys.Delete Then
            btnWptDelete_Click(sender, e)
            e.Handled = True
        End If
    End Sub

#End Region

#Region "Plan values"

    ''' <summary>Opens the numpad titled for the value; NumPad1_DialogEndValueChanged applies it.</summary>
    Private Sub EnterPlanValue(sTitle As String)
        If bsFltPln.Current Is Nothing Then Exit Sub
        dlgNumPad1.Text = sTitle
        dlgNumPad1.InputType = NumericInput.Integer
        dlgNumPad1.Value = ""
        dlgNumPad1.TopMost = True
        dlgNumPad1.ShowDialog(Me)
    End Sub

    Private Sub dispCruiseAlt_Click(sender As Object, e As EventArgs) Handles dispCruiseAlt.Click
        EnterPlanValue(c_Flight_Plan_Cruise_Altitude)
    End Sub

    Private Sub dispPlanGS_Click(sender As Object, e As EventArgs) Handles dispPlanGS.Click
        EnterPlanValue(c_Flight_Plan_Ground_Speed)
    End Sub

    Private Sub dispDescentRate_Click(sender As Object, e As EventArgs) Handles dispDescentRate.Click
        EnterPlanValue(c_Flight_Plan_Descent_Rate)
    End Sub

    Private Sub dispClimbRate_Click(sender As Object, e As EventArgs) Handles dispClimbRate.Click
        EnterPlanValue(c_Flight_Plan_Climb_Rate)
    End Sub

#End Region

#Region "Print"

    ''' <summary>Print: the plan's route, one waypoint a line, on the chosen printer.</summary>
    Private Sub btnPrintFPL_Click(sender As Object, e As EventArgs) Handles btnPrintFPL.Click
        Dim fp As FltPlan = CurrentFltPlan
        If fp Is Nothing OrElse fp.Route.Count = 0 Then Exit Sub
        mPrintLines = New List(Of String)
        If fp.DepartureAirport IsNot Nothing AndAlso fp.DestinationAirport IsNot Nothing Then
            mPrintLines.Add(fp.DepartureAirport.ICAO_Code & " - " & fp.DestinationAirport.ICAO_Code & "   Cruise " & CStr(fp.CruiseAltitude) & " ft")
            mPrintLines.Add("")
        End If
        For Each w As FPWpt In fp.Route
            mPrintLines.Add(String.Format("{0,-10}{1,-10}{2,8}{3,10}{4,10}", w.Identifier, w.Via, w.Track.ToString("000"), w.TrackDistance.ToString("0.0"), w.TargetAltitude))
        Next
        mPrintLine = 0
        Using dlg As New PrintDialog With {.Document = PrintDoc, .UseEXDialog = True}
            If dlg.ShowDialog(Me) = DialogResult.OK Then PrintDoc.Print()
        End Using
    End Sub

    Private Sub PrintDoc_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PrintDoc.PrintPage
        Using f As New Font("Courier New", 10)
            Dim y As Single = e.MarginBounds.Top
            Dim h As Single = f.GetHeight(e.Graphics)
            While mPrintLine < mPrintLines.Count AndAlso y + h <= e.MarginBounds.Bottom
                e.Graphics.DrawString(mPrintLines(mPrintLine), f, Brushes.Black, e.MarginBounds.Left, y)
                y += h
                mPrintLine += 1
            End While
        End Using
        e.HasMorePages = mPrintLine < mPrintLines.Count
    End Sub

#End Region

End Class
