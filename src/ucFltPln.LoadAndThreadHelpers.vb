Imports P2A2021
Imports System.ComponentModel

Partial Public Class ucFltPln
    Inherits System.Windows.Forms.UserControl


    Public Property SynchContext As System.Windows.Forms.WindowsFormsSynchronizationContext
    Private frmWptOptions As frmWptOptions
    Private frmAirwaySelect As frmAirwaySelect
    Private dgvCellStyleNormal As System.Windows.Forms.DataGridViewCellStyle
    Private dgvCellStyleBold As System.Windows.Forms.DataGridViewCellStyle
    Private gFPLNextWaypoint As FPWpt
    Private gLoadNewFltPln As Object
    Private bSkipRoutePositionChanged As Boolean

    ' Prevent timer driven action from generation an Exception.
    ' ObjectDisposedException
    '                Message: Unable to dispose of the ‘dlgNumPad’ control because it was created on a different thread than the one on which dispose() was invoked.
    'Cross thread access is not allowed on Winforms, the below generalised Action sub allows us to encapsulate all Control changes 
    ' and execute them on the Main UI SynchContext saved durning form load.
    ' We encapsulate our Control references with a nested Control class that provides an Action that we can Send/Post to the current Asynchronization 
    ' context of our Form UI thread. That is the only thing that can update the UI thread.
    Public Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, ByVal Action As System.Action(Of BindingSource))
        ' Send is synchronous, so the caller blocks until the UI thread has run the action.
        ' SynchContext must be set before the first call.
        SynchContext.Send(Sub(state As Object) Action(control), Nothing)
    End Sub

    Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As System.Action(Of Control))
        SynchContext.Send(Sub(state As Object) Action(control), Nothing)
    End Sub

    Private Sub SetDataGridRowSelection(ByVal dg As DataGridView, ByVal row As Integer)
        If dg.InvokeRequired Then
            Dim d As New SetDataGridRowSelectionCallback(AddressOf SetDataGridRowSelection)
            ' Invoke re-enters this method on the grid's thread, where InvokeRequired is False and
            ' the else branch runs.
            Dim o As Object = dg.Invoke(d, New Object() {dg, row})
        Else
            dg.ClearSelection()
            ' row must be a valid index, or Rows(row) throws.
            dg.Rows(row).Selected = True
        End If
    End Sub

    Private Sub SetTextBoxValue(ByVal ctrl As TextBox,
       ByVal Text As String)

        If ctrl.InvokeRequired Then
            Dim d As New SetTextBoxValueCallback(AddressOf SetTextBoxValue)
            Dim o As Object = ctrl.Invoke(d, New Object() {ctrl, Text})
        Else
            ctrl.Text = Text
        End If
    End Sub

    Private Sub SetLabelText(ByVal ctl As Label,
      ByVal Text As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If ctl.InvokeRequired Then
            Dim d As New SetLabelValueCallback(AddressOf SetLabelText)
            Dim o As Object = ctl.Invoke(d, New Object() {ctl, Text})
        Else
            ctl.Text = Text
        End If
    End Sub

    Private Sub SetRadioButtonChecked(ByVal ctl As RadioButton, ByVal Checked As Boolean)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If ctl.InvokeRequired Then
            Dim d As New SetRadioButtonCheckedCallBack(AddressOf SetRadioButtonChecked)
            Dim o As Object = ctl.Invoke(d, New Object() {ctl, Checked})
        Else
            ctl.Checked = Checked
        End If
    End Sub

    Public Sub UIFormAction(Of T As Form)(ByVal Frm As T, ByVal Action As System.Action(Of Form))
        SynchContext.Send(Sub(state As Object) Action(Frm), Nothing)
    End Sub

    Public Property SplitCtl As SplitContainer
    ''' <summary>
    ''' A Nothing plan is ignored, so the grid keeps the previously loaded plan.
    ''' </summary>
    Public Sub LoadFlightPlan(FltPlan As FltPlan)

        If FltPlan IsNot Nothing Then
            gLoadNewFltPln = True
            ' mono's grid moves to the route's old row while it rebinds, past the end of a shorter plan.
            bsRoute.Position = 0
            bsFltPln.DataSource = FltPlan
            ' mono's BindingSource drops the route member the designer names before its source; it is
            ' named again once a plan is there (on Windows it is kept, and this changes nothing).
            ' mono's grid also keeps the columns it resolved against the plan, so it is bound again.
            If bsRoute.DataMember <> "Route" Then
                bsRoute.DataMember = "Route"
                dgvFltPln.DataSource = Nothing : dgvFltPln.DataSource = bsRoute
            End If
            gGPSFlightPlan = FltPlan
            ' Removing before adding keeps one subscription when the same plan is loaded again.
            RemoveHandler gGPSFlightPlan.FltPlanChanged, AddressOf OnFlightPlanChanged
            AddHandler gGPSFlightPlan.FltPlanChanged, AddressOf OnFlightPlanChanged
            'To trigger reset of highlight
            bsRoute.Position = bsRoute.Count - 1
            ' Moving to the last row and then to 1 makes PositionChanged fire even when Position
            ' was already 1. Row 0 is skipped because bsRoute_PositionChanged ignores positions of
            ' 0 or less.
            bsRoute.Position = 1
            btnFPLFile.ForeColor = Drawing.Color.White
            btnFPLValidate.ForeColor = Drawing.Color.White
            AddHandler gGPSFlightPlan.FltPlnTypeChanged, AddressOf OnFlightPlanTypeChanged
        End If
    End Sub

    Private Sub OnFlightPlanChanged(ByVal FltPlan As FltPlan, ByVal e As PropertyChangedEventArgs)
        Try
            bsFltPln.DataSource = FltPlan
            ' ResetBindings, not ResetCurrentItem: under mono only a reset reaches the header's bindings and the route grid.
            UIBindingSourceAction(bsFltPln, Sub(BS As BindingSource) BS.ResetBindings(False))   ' Need to trigger DataGridView to refresh
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnFlightPlanTypeChanged(FltPlan As FltPlan)
        If FltPlan IsNot Nothing Then
            ' An empty property name conventionally means every property changed.
            OnFlightPlanChanged(FltPlan, New PropertyChangedEventArgs(""))
        End If
    End Sub

    Private Sub bsRoute_PositionChanged(sender As Object, e As EventArgs) Handles bsRoute.PositionChanged

        ' The flag suppresses exactly one position change and then clears itself.
        If bSkipRoutePositionChanged Then
            bSkipRoutePositionChanged = False
            Exit Sub
        End If

        ' Position is -1 on an empty list and 0 on the first row; neither is highlighted here.
        If bsRoute.Position <= 0 Then Exit Sub
        If gGPS.NextWaypoint Is Nothing Then Exit Sub

        If gGPS.NextWaypoint.Type = FPWaypointType.ArcSegment Then Exit Sub

        For Each p As Object In dgvFltPln.Rows
            p.DefaultCellStyle = dgvCellStyleNormal
        Next

        gFPLNextWaypoint = gGPS.NextWaypoint

        Dim fpwIndex As Integer = bsRoute.Position
        ' Only fully visible rows are counted, so a partly shown last row does not count as
        ' displayed.
        Dim fpdgvCount As Integer = dgvFltPln.DisplayedRowCount(False)
        Dim bsRouteCount As Integer = bsRoute.Count

        'Needs attention if there have been page overs on the datagridview
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource) BS.ResetCurrentItem())   ' Need to trigger DataGridView to refresh

        If bsRouteCount > fpdgvCount Then   'There is a datagridview Scroll
            ' For example, with 30 routes and 10 displayed rows, index 25 gives 30 - 25 = 5, which
            ' is less than 10. The first displayed row becomes 20 so the last page stays full.
            ' Index 12 gives 18, so the active row goes to the top.
            If bsRouteCount - fpwIndex < fpdgvCount Then        'Will be reaching end of DataGridView page
                UIAction(dgvFltPln, Sub(C As Control) CType(C, DataGridView).FirstDisplayedScrollingRowIndex = bsRouteCount - fpdgvCount)  '  then set scroll at end
            Else
                UIAction(dgvFltPln, AddressOf SetFirstDisplayedScrolling)  'Otherwise set active row at top
            End If
        End If

        If bsRoute.Current IsNot Nothing Then
            ' The RowCount check keeps the index in range when the grid has fewer rows than the
            ' binding source position.
            If dgvFltPln.RowCount > fpwIndex Then dgvFltPln.Rows(fpwIndex).DefaultCellStyle = dgvCellStyleBold
        End If

    End Sub

    Private Sub ucFltPln_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If gLargeFont Then
            dgvFltPln.DefaultCellStyle.Font = New System.Drawing.Font(dgvFltPln.DefaultCellStyle.Font.Name, 12, FontStyle.Bold)
        Else
            dgvFltPln.DefaultCellStyle.Font = New System.Drawing.Font(dgvFltPln.DefaultCellStyle.Font.Name, 8.5, FontStyle.Regular)
        End If

        'Set default cruise alt
        gFPCruiseAlt = Val(gAppDataMgr.GetValue("FltPlnCruiseAlt", ""))
        ' Val returns 0 for an empty or non-numeric string, so a missing or zero setting becomes
        ' 18000 and is saved back.
        If gFPCruiseAlt = 0 Then
            gFPCruiseAlt = 18000
            gAppDataMgr.SetValue("FltPlnCruiseAlt", gFPCruiseAlt, True)
        End If
        gFPlnGS = Val(gAppDataMgr.GetValue("FPlnGS", ""))
        If gFPlnGS = 0 Then
            gFPlnGS = 250
            gAppDataMgr.SetValue("FPlnGS", gFPlnGS, True)
        End If
        ' These defaults are passed to GetValue and are not written back. A stored 0 is kept.
        gFPlnDescentRate = Val(gAppDataMgr.GetValue("FPlnDescentRate", 1200))
        gFPlnClimbRate = Val(gAppDataMgr.GetValue("FPlnClimbRate", 2500))

        AddHandler gGPSFlightPlanChanged, AddressOf OnFltPlanChanged

        ' The handler is only attached when gGPS exists at load time.
        If gGPS IsNot Nothing Then
            AddHandler gActiveGPSWaypointChanged, AddressOf OnActiveWaypointChanged
        End If

        If gATCFlt IsNot Nothing Then
            AddHandler gActiveATCWaypointChanged, AddressOf OnActiveATCWaypointChanged
        End If

        ' frmWptOptions and frmAirwaySelect are the windows built with the panel, which the waypoint
        ' actions use too; dlgNumPad1 must already exist before Load runs.
        frmWptOptions = dlgWaypointOptions : _frmWptOptions = dlgWaypointOptions
        frmAirwaySelect = dlgAirwaySelect : _frmAirwaySelect = dlgAirwaySelect
        AddHandler frmWptOptions.WaypointOptionsButtonClicked, AddressOf OnWaypointOptionsButtonClicked
        AddHandler frmAirwaySelect.ButtonClicked, AddressOf OnAirwaySelectButtonClicked
        AddHandler dlgNumPad1.VisibleChanged, AddressOf OnDlgNumPadVisibleChanged
        AddHandler gTODDistanceChanged, AddressOf OnBindingNeeded
    End Sub

    Private Sub OnBindingNeeded(ByVal TODDistance As Integer)
        UIBindingSourceAction(bsFltPln, Sub(BS As BindingSource) BS.ResetCurrentItem())  'Need to trigger DataGridView to refresh
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource) BS.ResetCurrentItem())
        ' ResetBindings(False) refreshes every row without re-reading the list schema.
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource) BS.ResetBindings(False))  'Needed to add bold active waypoint
        'Need to update binding as active waypoint for highlighting
        If gGPS.NextWaypoint Is Nothing Then Exit Sub

        Dim j As Integer = 0 'New ID is The next waypoint

        If gGPS.NextWaypoint.Identifier <> "SETS" Then
            'New ID is the next waypoint
            j = bsRoute.IndexOf(gGPS.NextWaypoint)  'New waypoint
        Else
            ' This index comes from gGPSFlightPlan.Route but is used as a bsRoute position, so
            ' both must hold the waypoints in the same order.
            j = gGPSFlightPlan.Route.FindIndex(Function(F As FPWpt) (F.Type = FPWaypointType.ActiveLeg))
        End If
        ' Setting Position raises bsRoute_PositionChanged, which reapplies the bold highlight.
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource) BS.Position = j)
    End Sub

    Public Sub OnActiveWaypointChanged(ToWpt As FPWpt)

        'This handler is selected when gGPS.ActiveWaypointID is changed
        'It is possible for the NW to change whilst the Active remains the same such as after Turn to New Course
        'Don't change the highlighting if we are on an Approach

        If gATCFlt.State.State = FlightState.ClearedForApproach Or
            gATCFlt.State.State = FlightState.ClearedForVectoredApproach Or
            gATCFlt.State.State = FlightState.VectoredVisualApproach Or
            gATCFlt.State.State = FlightState.IFRVectoredArrival Or
            gATCFlt.State.State = FlightState.ClearedToLand Then Exit Sub

        'Need to set next waypoint passed en route (if any).

        Dim i As Integer = -1
        ' Searching starts after the last passed waypoint, so an ID that appears earlier in the
        ' route is not matched again. With nothing passed, FindLastIndex returns -1 and the search
        ' starts at 0.
        Dim lastPassedIndex As Integer = gGPSFlightPlan.Route.FindLastIndex(Function(F As FPWpt) F.Passed)
        i = gGPSFlightPlan.Route.FindIndex(lastPassedIndex + 1, Function(F As FPWpt) F.ID = ToWpt.ID)

        ' Every waypoint before the target is marked passed. If the target is not found, i is -1
        ' and the loop does nothing.
        For j As Integer = i - 1 To 0 Step -1
            gGPSFlightPlan.Route(j).Passed = True
        Next

        'Now do the same for the ATCFlightPlan.Route where the edit is made
        If gATCFlightPlan IsNot Nothing Then

            'i now refers to the index in gATCFlightPlan.Route.
            Dim lastATCPassedIndex As Integer = gATCFlightPlan.Route.FindLastIndex(Function(F As FPWpt) F.Passed)
            ' The ATC route is searched separately because its indices may differ from the GPS
            ' route.
            i = gATCFlightPlan.Route.FindIndex(lastATCPassedIndex + 1, Function(F As FPWpt) F.ID = ToWpt.ID)

            For j As Integer = i - 1 To 0 Step -1
                gATCFlightPlan.Route(j).Passed = True
            Next
        End If

        ' The binding source list must be a List(Of FPWpt) for this conversion.
        Dim k As List(Of FPWpt) = bsRoute.List
        Dim FPWpts As IEnumerable(Of FPWpt) = k.Where(Function(F) F.ID = ToWpt.ID).Select(Function(S) S)

        If FPWpts.Count = 1 Then
            i = k.IndexOf(FPWpts(0))  'New ID from the indexOf point in datagridView
        ElseIf FPWpts.Count > 1 Then
            'Multiple Waypoints.  Find next in sequence
            i = k.FindIndex(Function(F As FPWpt) F.ID = ToWpt.ID)

        End If

        If i > -1 Then
            UIAction(dgvFltPln, Sub(C As Control) CType(C, DataGridView).ClearSelection())
            ' mono's grid moves to the new position at once: it takes a rebuilt route's rows first.
            bsRoute.ResetBindings(False)
            ' Moving to 0 first guarantees that the move to i raises PositionChanged even if i was
            ' already current. The handler ignores position 0.
            bsRoute.Position = 0    'reset (redundant?)
            bsRoute.Position = i    'Select active waypoint in momory
            UIAction(dgvFltPln, AddressOf SetFirstDisplayedScrolling) 'Move scrollbar to the waypoint selected (to the top -1)
        End If
    End Sub

End Class
