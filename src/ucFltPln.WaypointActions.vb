Imports System.ComponentModel

''' <summary>
''' More of the flight-plan panel: the names of the waypoint actions, the settings keys and numpad
''' titles, and the handlers the panel joins to the plan, the waypoint options and the airway
''' dialog.
''' </summary>
Partial Public Class ucFltPln

    ' Waypoint actions (names of the waypoint-options buttons).
    Private Const VIA_ As String = "btnLoadAirway"
    Private Const DCT_ As String = "btnRemoveAirway"
    Private Const DEL_ As String = "btnRemove"
    Private Const MAP_ As String = "btnShowOnMap"
    ' Actions of the airway dialog: Validate (the plan is validated; an airway may be loaded) and
    ' File (the plan is filed with ATC; an airway may be unloaded).
    Private Const VALIDATE_ As String = frmAirwaySelect.VALIDATE_
    Private Const FILE_ As String = frmAirwaySelect.FILE_

    ' Numpad titles, which tell what an entry sets.
    Private Const c_Flight_Plan_Cruise_Altitude As String = "Flight Plan Cruise Altitude"
    Private Const c_Flight_Plan_Ground_Speed As String = "Flight Plan Ground Speed"
    Private Const c_Flight_Plan_Descent_Rate As String = "Flight Plan Descent Rate"
    Private Const c_Flight_Plan_Climb_Rate As String = "Flight Plan Climb Rate"
    Private Const c_WP_At_Altitude1 As String = "Waypoint At Altitude"
    ' Settings keys (the ones the panel's Load reads).
    Private Const c_FltPlnCruiseAltitude As String = "FltPlnCruiseAlt"
    Private Const c_FPlnGS As String = "FPlnGS"
    Private Const c_FPlnDescentRate As String = "FPlnDescentRate"
    Private Const c_FPlnClimbRate As String = "FPlnClimbRate"

    ''' <summary>
    ''' The GPS plan changed: the plan and its route lists are shown again.
    ''' </summary>
    Private Sub OnGPSFPLChanged(ByVal FltPlan As FltPlan, ByVal e As PropertyChangedEventArgs)
        UIBindingSourceAction(bsFltPln, Sub(BS As BindingSource) BS.ResetCurrentItem())
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource) BS.ResetBindings(False))
    End Sub

    ''' <summary>
    ''' Another plan became the GPS plan: it is shown.
    ''' </summary>
    Private Sub OnFltPlanChanged(ByVal NewFltPlan As FltPlan)
        If NewFltPlan Is Nothing Then Exit Sub
        OnFlightPlanChanged(NewFltPlan, New PropertyChangedEventArgs(""))
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource) BS.ResetBindings(False))
    End Sub

    Private Sub OnWaypointOptionsButtonClicked(ByVal sender As Button, ByVal e As EventArgs)
        FPLAction_Click(sender, e)
    End Sub

    Private Sub OnAirwaySelectButtonClicked(ByVal sender As Button, ByVal e As EventArgs)
        ' The airway window's Load and Unload buttons stand for the VIA and DEL actions.
        Dim act As String = If(sender.Name = "btnLoad", VIA_, If(sender.Name = "btnUnload", DEL_, sender.Name))
        AirwaySelect_Closing(New Button With {.Name = act}, e)
    End Sub

    Private Sub OnDlgNumPadVisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        NumPad1_DialogEndValueChanged(sender, e)
    End Sub

    Private Sub RefreshBindingSource(ByVal BS As BindingSource)
        BS.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' Scrolls the route grid so the active row is at the top.
    ''' </summary>
    Private Sub SetFirstDisplayedScrolling(ByVal C As Control)
        Dim dgv = CType(C, DataGridView)
        If bsRoute.Position >= 0 AndAlso bsRoute.Position < dgv.RowCount Then dgv.FirstDisplayedScrollingRowIndex = bsRoute.Position
    End Sub

    ''' <summary>
    ''' Shows the plan buttons as done (lime) or open (white).
    ''' </summary>
    Private Sub UpdateFPLButtons(ByVal Done As Boolean)
        Dim c As Color = If(Done, Color.Lime, Color.White)
        UIAction(btnFPLValidate, Sub(ctl As Control) ctl.ForeColor = c)
        UIAction(btnFPLFile, Sub(ctl As Control) ctl.ForeColor = c)
    End Sub

    ''' <summary>
    ''' Unloads the procedure windows (SID, STAR, approach), whose choices were made for the plan's
    ''' earlier flight rules (the plan keeps the procedures it was given): they are made anew on
    ''' their next use. With Announce the plan change is announced.
    ''' </summary>
    Private Sub unloadProcs(ByVal Announce As Boolean)
        For Each frm As Form In {SelectSID, SelectSTAR, SelectAPPR}
            If frm IsNot Nothing Then frm.Dispose()
        Next
        Dim fp As FltPlan = TryCast(bsFltPln.Current, FltPlan)
        If Announce AndAlso fp IsNot Nothing Then gOnGPSFlightPlanChanged(fp)
    End Sub

    ''' <summary>
    ''' Inserts after or before the waypoint the fix whose identifier is entered on the alpha pad
    ''' (the one of that name nearest the waypoint), among the plan's own route waypoints.
    ''' </summary>
    Private Sub InsertUserWaypoint(ByVal Wpt As FPWpt, ByVal After As Boolean)
        Dim fp As FltPlan = TryCast(bsFltPln.Current, FltPlan)
        If Wpt Is Nothing OrElse fp Is Nothing Then Exit Sub
        dlgAlphaPad.Text = "Enter Waypoint ID"
        dlgAlphaPad.Clear()
        If dlgAlphaPad.ShowDialog(Me) <> DialogResult.OK OrElse String.IsNullOrWhiteSpace(dlgAlphaPad.Value) Then Exit Sub
        Dim Fix As NavFix = FlightData.GetNearestNavFix(dlgAlphaPad.Value.Trim.ToUpper, Wpt.Position)
        If Fix Is Nothing Then Exit Sub
        ' The route waypoints that come before the new one in the route give its place among them.
        Dim i As Integer = fp.Route.Take(fp.Route.IndexOf(Wpt) + If(After, 1, 0)).Count(Function(w) fp.ActiveRouteWpts.Contains(w))
        fp.InsertActiveRouteWaypoint(i, New FPWpt(Fix) With {.OwnerType = FPWptOwnerType.Route})
    End Sub

    ''' <summary>
    ''' Connects the waypoint to the next one: by an airway chosen in the airway dialog (VIA_) or
    ''' direct (DCT_).
    ''' </summary>
    Private Sub AddUserWaypoint(ByVal Wpt As FPWpt, ByVal Action As String)
        If Wpt Is Nothing Then Exit Sub
        Select Case Action
            Case VIA_
                If _frmAirwaySelect Is Nothing OrElse _frmAirwaySelect.IsDisposed Then _frmAirwaySelect = New frmAirwaySelect
                _frmAirwaySelect.Action = VALIDATE_
                _frmAirwaySelect.FromWaypoint = Wpt
                _frmAirwaySelect.ShowDialog(Me)
            Case DCT_
                Wpt.Via = FltPlan.DCT
                Dim fp As FltPlan = TryCast(bsFltPln.Current, FltPlan)
                If fp IsNot Nothing Then fp.BuildFPRoute(False)
        End Select
    End Sub

End Class
