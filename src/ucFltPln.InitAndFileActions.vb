' Keeps this flight-plan control in step with the shared GPS and ATC flight plans. It loads a plan
' into bsFltPln, marks route waypoints as passed when ATC moves the active waypoint during
' approach states, and sends button clicks to the airway-select dialog or to plan edits.
' gGPSFlightPlan is set from bsFltPln.Current both by InitFlightPlan and by the DataSourceChanged
' handler, and bsRoute is then moved to the next waypoint. Each plan edit is followed by
' gOnGPSFlightPlanChanged or PlanChanged with the current plan.
Partial Public Class ucFltPln
    Inherits UserControl

    Public Sub OnActiveATCWaypointChanged(ToWpt As FPWpt)
        If gGPSFlightPlan Is Nothing Then Return

        ' Only these vectored and cleared approach states move the route; in any other state the
        ' call leaves both plans and bsRoute untouched.
        If {FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival, FlightState.ClearedForVectoredApproach, FlightState.ClearedForApproach, FlightState.ClearedToLand}.Contains(gATCFlt.State.State) Then
            Dim NextWptIdx As Integer = 0

            ' The search for ToWpt starts after the last STAR fix, so a waypoint that appears both
            ' in the STAR and later in the route is matched in the later place. With no STAR fix
            ' the index is -1 and the search starts at 0.
            Dim LastSTARFixIndex As Integer = gGPSFlightPlan.Route.FindLastIndex(Function(Wpt As FPWpt) As Boolean
                                                                                     Return Wpt.OwnerType = FPWptOwnerType.STAR
                                                                                 End Function)
            ' Matching is by reference, not by identifier. If ToWpt is not found, -1 comes back
            ' and the loop below runs from -2 down to 0, which does nothing.
            NextWptIdx = gGPSFlightPlan.Route.FindIndex(LastSTARFixIndex + 1, Function(Wpt) As Boolean
                                                                                  Return Wpt Is ToWpt
                                                                              End Function)
            ' Every waypoint before ToWpt is marked passed, walking back to the start of the
            ' route, including ones already marked.
            For i As Integer = NextWptIdx - 1 To 0 Step -1
                gGPSFlightPlan.Route(i).Passed = True
            Next

            If gATCFlightPlan IsNot Nothing Then
                ' The ATC plan is searched on its own, because ToWpt can sit at a different index
                ' there than in the GPS route.
                Dim LastSTARFATCfixIndex As Integer = gATCFlightPlan.Route.FindLastIndex(Function(Wpt As FPWpt) As Boolean
                                                                                             Return Wpt.OwnerType = FPWptOwnerType.STAR
                                                                                         End Function)
                Dim NextATCWptIdx As Integer = gATCFlightPlan.Route.FindIndex(LastSTARFATCfixIndex + 1, Function(Wpt) As Boolean
                                                                                           Return Wpt Is ToWpt
                                                                                       End Function)
                For i As Integer = NextATCWptIdx - 1 To 0 Step -1
                    gATCFlightPlan.Route(i).Passed = True
                Next
            End If

            'Keep the bindingsource in sync
            Dim skipCount As Integer = gGPSFlightPlan.Route.Where(Function(Wpt) As Boolean
                                                                            ' The count takes in all passed waypoints in the
                                                                            ' route, not only those just marked. If a waypoint
                                                                            ' after ToWpt is passed, the result can drop below
                                                                            ' zero and the move is skipped.
                                                                            Return Wpt.Passed
                                                                        End Function).Select(Function(Wpt) Wpt).Count
            ' NextWptIdx holds the index from the GPS route, and the
            ' count of passed waypoints from the GPS route is taken off it. For example, index 5
            ' with 5 waypoints passed gives position 0.
            NextWptIdx -= skipCount
            ' A ToWpt that was not found gives -1 minus the count, so it never reaches this move.
            If NextWptIdx > -1 Then
                ' The route is reset to its first row before it is moved, so the move to
                ' NextWptIdx always starts from a known row.
                bsRoute.Position = 0
                bsRoute.Position = NextWptIdx
            End If
        End If
    End Sub

    Private Sub InitFlightPlan(cPlan As FltPlan)
        If cPlan Is Nothing Then
            ' With no plan given, a new empty plan takes its type from the IFR/VFR radio buttons.
            cPlan = New FltPlan
            'Set default  based on radiobox choice
            If rbFltPlnIFR.Checked Then
                cPlan.Type = FlightPlanType.IFR
            Else
                cPlan.Type = FlightPlanType.VFR
            End If
        Else
            'Set radiobox choice based on plan type
            ' The box shows the plan's type; it does not run the conversion of a user's tick.
            _InitFlightPlan = True
            ' Any type other than IFR ticks the VFR button.
            If cPlan.Type = FlightPlanType.IFR Then
                rbFltPlnIFR.Checked = True
            Else
                rbFltPlnVFR.Checked = True
            End If
            _InitFlightPlan = False
        End If
        ' Setting the data source raises bsFltPln_DataSourceChanged, which already sets
        ' gGPSFlightPlan when there is a current item.
        bsFltPln.DataSource = cPlan

        InitBindings()

        ' bsFltPln.Current is the plan just bound, so the global now refers to the same object the
        ' control shows.
        gGPSFlightPlan = bsFltPln.Current

        If Not _InitFlightPlan Then
            'Enable FPL validation
            If gGPSFlightPlan.IsValidated Then
                ' Lime marks a validated plan on the validate button; white marks one that is not
                ' validated.
                btnFPLValidate.ForeColor = Color.Lime
            Else
                btnFPLValidate.ForeColor = Color.White
            End If
            'Disable GroundOps
            gGPSFlightPlan.Status = FlightPlanStatus.Created
            ' The status is put back to Created and the file button turns white, so a plan that
            ' has just been loaded counts as not filed.
            btnFPLFile.ForeColor = Color.White
        End If

        'Keep the bindingsource in sync
        gGPS.SetNearestActiveWaypoint()

        bsRoute.Position = 0
        ' If there is no next waypoint, the route stays on its first row.
        If gGPS.NextWaypoint IsNot Nothing Then bsRoute.Position = bsRoute.IndexOf(gGPS.NextWaypoint)

        ' Removing the handler before adding it means loading the same plan twice still attaches
        ' OnGPSFPLChanged only once.
        RemoveHandler gGPSFlightPlan.FltPlanChanged, AddressOf OnGPSFPLChanged
        AddHandler gGPSFlightPlan.FltPlanChanged, AddressOf OnGPSFPLChanged
    End Sub

    Private Sub InitBindings()
        ' The flight-plan source is resumed before the route source, and each goes through
        ' UIBindingSourceAction.
        UIBindingSourceAction(bsFltPln, Sub(BS As BindingSource)
                                            BS.ResumeBinding()
                                        End Sub)
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource)
                                           BS.ResumeBinding()
                                       End Sub)
    End Sub

    Private Sub bsFltPln_DataSourceChanged(sender As Object, e As EventArgs) Handles bsFltPln.DataSourceChanged
        ' The flag is set before the checks below, so it is raised even when the new source is
        ' empty.
        _DataSourceChanged = True
        If bsFltPln.DataSource Is Nothing Then Return
        If bsFltPln.Current Is Nothing Then Return
        ' The route source is resumed only when a plan is actually current, and then the global
        ' follows that plan.
        UIBindingSourceAction(bsRoute, Sub(BS As BindingSource)
                                           BS.ResumeBinding()
                                       End Sub)
        gGPSFlightPlan = bsFltPln.Current
    End Sub

    ''' <summary>
    ''' Supplies the active waypoint and owns the dialogs opened from this control; it is hidden at
    ''' the end of each click.
    ''' </summary>
    Private _frmWptOptions As frmWptOptions
    ''' <summary>
    ''' Created on first use and created again after it has been disposed.
    ''' </summary>
    Private _frmAirwaySelect As frmAirwaySelect
    ''' <summary>
    ''' True only while InitFlightPlan sets the radio buttons from a loaded plan.
    ''' </summary>
    Private _InitFlightPlan As Boolean
    Private _DataSourceChanged As Object

    Private Sub FPLAction_Click(sender As Object, e As EventArgs) Handles btnFPLValidate.Click, btnFPLFile.Click
        Dim Btn As Button = sender

        ' The dialog form is made ready before the Select, so each branch below can use it.
        If _frmAirwaySelect Is Nothing OrElse _frmAirwaySelect.IsDisposed Then _frmAirwaySelect = New frmAirwaySelect

        Dim aFPL As FltPlan = bsFltPln.Current
        Select Case Btn.Name
            Case btnFPLValidate.Name
                If _frmAirwaySelect Is Nothing OrElse _frmAirwaySelect.IsDisposed Then _frmAirwaySelect = New frmAirwaySelect
                _frmAirwaySelect.Action = VALIDATE_
                _frmAirwaySelect.FromWaypoint = _frmWptOptions.ActiveWaypoint
                ' The dialog opens modally, owned by the waypoint-options form, with the VALIDATE_
                ' action and the active waypoint as its start.
                _frmAirwaySelect.ShowDialog(_frmWptOptions)
            Case btnFPLFile.Name
                If _frmAirwaySelect Is Nothing OrElse _frmAirwaySelect.IsDisposed Then _frmAirwaySelect = New frmAirwaySelect
                _frmAirwaySelect.Action = FILE_
                _frmAirwaySelect.FromWaypoint = _frmWptOptions.ActiveWaypoint
                Dim dr As DialogResult = _frmAirwaySelect.ShowDialog(_frmWptOptions)

            Case VIA_
                Dim ActiveWpt As FPWpt = _frmWptOptions.ActiveWaypoint
                ' An airway may start only outside the STAR and approach, and inside a SID only
                ' from its last fix, that is, one whose next waypoint is not a SID.
                If {FPWptOwnerType.STAR, FPWptOwnerType.APPR}.Contains(ActiveWpt.OwnerType) OrElse
                    (ActiveWpt.OwnerType = FPWptOwnerType.SID AndAlso
                    ActiveWpt.SubsequentWaypoint IsNot Nothing AndAlso
                    ActiveWpt.SubsequentWaypoint.OwnerType = FPWptOwnerType.SID) Then
                    Dim [Resume] As DialogResult
                    [Resume] = MessageBox.Show(Me, "You cannot add an airway connection in the approach or arrival segment", "VIA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    'Check if the current 'ActiveWaypoint' is a user waypoint
                    AddUserWaypoint(_frmWptOptions.ActiveWaypoint, VIA_)
                    gOnGPSFlightPlanChanged(bsFltPln.Current)
                End If

            Case DCT_
                Dim ActiveWpt As FPWpt = _frmWptOptions.ActiveWaypoint
                ' A direct leg is refused from any SID waypoint, and from a STAR or approach
                ' waypoint that comes after another STAR or approach waypoint. The first fix of
                ' those segments is allowed.
                If ActiveWpt.OwnerType = FPWptOwnerType.SID OrElse
                    ({FPWptOwnerType.STAR, FPWptOwnerType.APPR}.Contains(ActiveWpt.OwnerType) AndAlso
                    ActiveWpt.PreviousWaypoint IsNot Nothing AndAlso
                    {FPWptOwnerType.STAR, FPWptOwnerType.APPR}.Contains(ActiveWpt.PreviousWaypoint.OwnerType)) Then
                    MessageBox.Show(Me, "You cannot add an airway connection in the approach or arrival segment", "VIA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    'Check if the current 'ActiveWaypoint' is a user waypoint
                    AddUserWaypoint(_frmWptOptions.ActiveWaypoint, DCT_)
                    gOnGPSFlightPlanChanged(bsFltPln.Current)
                End If

            Case DEL_
                Dim ActiveWpt As FPWpt = _frmWptOptions.ActiveWaypoint
                ' Waypoints that belong to a SID, STAR or approach cannot be removed one at a
                ' time.
                If {FPWptOwnerType.SID, FPWptOwnerType.STAR, FPWptOwnerType.APPR}.Contains(ActiveWpt.OwnerType) Then
                    MessageBox.Show(Me, "You cannot add an airway connection in the approach or arrival segment", "VIA", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    aFPL.RemoveWaypoint(_frmWptOptions.ActiveWaypoint)
                    gOnGPSFlightPlanChanged(bsFltPln.Current)
                End If

            Case MAP_
                gOnMapCenterRequest(_frmWptOptions.ActiveWaypoint.Position)

            Case _frmWptOptions.btnInsertAfter.Name, _frmWptOptions.btnInsertBefore.Name
                ' The button's name decides the side: the insert-after button inserts after the
                ' active waypoint, and any other button inserts before it.
                InsertUserWaypoint(_frmWptOptions.ActiveWaypoint, Btn.Name = _frmWptOptions.btnInsertAfter.Name)
                gOnGPSFlightPlanChanged(bsFltPln.Current)
        End Select

        _frmWptOptions.Hide()
    End Sub

    'Select the new airway
    Private Sub AirwaySelect_Closing(sender As Button, e As EventArgs)
        Dim Btn As Button = sender
        Dim aFPL As FltPlan = bsFltPln.Current
        Select Case Btn.Name
            Case VIA_
                ' An airway is added only when the dialog was opened for VALIDATE_ and a plan is
                ' current.
                If aFPL Is Nothing OrElse _frmAirwaySelect.Action <> VALIDATE_ Then Exit Select
                'Add the airway to the route
                Dim FixNavFix As NavFix = _frmAirwaySelect.FromWaypoint.Fix
                ' When the from-waypoint has no fix, the nearest nav fix with the same identifier
                ' is looked up around the chosen to-waypoint's position.
                If FixNavFix Is Nothing AndAlso _frmAirwaySelect.SelectedToWaypoint IsNot Nothing Then FixNavFix = FlightData.GetNearestNavFix(_frmAirwaySelect.FromWaypoint.Identifier, _frmAirwaySelect.SelectedToWaypoint.Position)
                If FixNavFix Is Nothing OrElse _frmAirwaySelect.SelectedToWaypoint Is Nothing OrElse _frmAirwaySelect.SelectedAirway Is Nothing Then
                    ' Exit Sub leaves the whole method, so the UpdateFPLButtons call at the end is
                    ' skipped on this path.
                    Exit Sub
                Else
                    aFPL.AddAirway(FixNavFix, _frmAirwaySelect.SelectedToWaypoint, _frmAirwaySelect.SelectedAirway)
                    ' AddAirway takes the from-fix out of the route and adds the airway's fixes to the
                    ' plan's own waypoints: the route is built again from them.
                    PlanChanged(aFPL)
                End If

            Case DEL_
                ' Airway removal runs only for a dialog opened with the FILE_ action.
                If _frmAirwaySelect.Action = FILE_ AndAlso aFPL IsNot Nothing Then
                    'Remove the airway from the route
                    aFPL.RemoveAirway(_frmAirwaySelect.FromWaypoint.Fix, _frmAirwaySelect.SelectedToWaypoint)
                    gOnGPSFlightPlanChanged(bsFltPln.Current)
                End If

        End Select

        'In case we cancelled, we must leave the current FPLAction agnostic
        If Not Btn.Name = FILE_ Then
            ' Unless the button is named FILE_, the plan buttons are reset with
            ' UpdateFPLButtons(False).
            UpdateFPLButtons(False)
        End If
    End Sub

End Class
