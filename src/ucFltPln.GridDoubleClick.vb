' Lets the user edit a flight-plan route by double-clicking grid cells. Column 1 renames a
' user-defined waypoint, column 5 sets a target airspeed and column 8 sets a target altitude, each
' through a modal pad dialog. Name and altitude edits go onto the waypoint taken by row from the
' current item of bsFltPln, while speed edits can also run along the entries of
' gGPSFlightPlan.Route. After an accepted edit, the route binding source is refreshed through
' UIBindingSourceAction and gOnGPSFlightPlanChanged is called with the current plan, so both must
' come after the waypoint fields are final.
Imports CoreUtilities

Partial Public Class ucFltPln
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set to True by both handlers here whenever a cell mouse event reaches the grid; nothing in
    ''' this file reads it or sets it back to False.
    ''' </summary>
    Private gCellMouseDownHandled As Boolean

    ''' <summary>
    ''' Sends a double-click to an editor chosen by column index; clicks on any other column fall
    ''' through the Select and change nothing.
    ''' </summary>
    Private Sub dgvFltPln_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFltPln.CellMouseDoubleClick

        Dim msg As String

        ' Skips the header row (index -1) and any row past the end of bsRoute, so
        ' Route(e.RowIndex) below is only read for a row the route binding source holds.
        If e.RowIndex > -1 AndAlso e.RowIndex < bsRoute.Count Then
            gCellMouseDownHandled = True
            ' Route is reached late-bound through bsFltPln.Current, so the row index is taken to
            ' line up with the plan's route list.
            Dim gFPWpt1 As FPWpt = CType(bsFltPln.Current.Route(e.RowIndex), FPWpt)
            If gFPWpt1 IsNot Nothing Then
                Select Case e.ColumnIndex
                    Case 1
                        ' Only user-defined waypoints can be renamed; double-clicking the name of
                        ' any other waypoint type does nothing.
                        If gFPWpt1.Type = FPWaypointType.UserDefined Then
                            gDlgAlphaPad.Text = "Enter Waypoint Name"
                            gDlgAlphaPad.Clear()
                            If gDlgAlphaPad.ShowDialog() = DialogResult.OK Then
                                ' A non-empty entry becomes both Identifier and Name, while an
                                ' empty entry clears only Name and leaves the old Identifier in
                                ' place.
                                If gDlgAlphaPad.Value.Length > 0 Then
                                    gFPWpt1.Identifier = gDlgAlphaPad.Value
                                    gFPWpt1.Name = gFPWpt1.Identifier
                                Else
                                    gFPWpt1.Name = ""
                                End If
                                ' The refresh and change notification run only when the dialog
                                ' returned OK, whether or not the name was empty.
                                Me.Cursor = Cursors.WaitCursor
                                Me.UIBindingSourceAction(bsRoute, AddressOf Me.RefreshBindingSource)
                                gOnGPSFlightPlanChanged(CType(bsFltPln.Current, FltPlan))
                                Me.Cursor = Cursors.Default
                            End If
                        End If
                    Case 5 'speed changes for 8TFC
                        ' Leaves the speed unchanged when the waypoint already carries a speed
                        ' constraint and neither the callsign is heavy nor ATC ignores the
                        ' altitude speed limit, or when the number pad is already showing.
                        If (gFPWpt1.SpeedConstraint <> 0 AndAlso (gCallSign Is Nothing OrElse gCallSign.IsHeavy = False) AndAlso gATCIgnoresAltitudeSpeedLimit = False) _
                                OrElse dlgNumPad1.Visible Then
                            'do nothing
                        Else

                            ' The shared number pad is created again if it was never made or has
                            ' been disposed, so column 5 and column 8 reuse one instance.
                            If dlgNumPad1 Is Nothing OrElse dlgNumPad1.IsDisposed Then
                                dlgNumPad1 = New dlgNumPad
                            End If
                            dlgNumPad1.Text = "Enter target airspeed in knots"
                            dlgNumPad1.InputType = "knots"
                            dlgNumPad1.Clear()
                            If dlgNumPad1.ShowDialog(Me) = DialogResult.OK Then
                                Try
                                    Me.Cursor = Cursors.WaitCursor
                                    ' Val reads the leading number of the text and yields 0 when
                                    ' there is none, so a blank or non-numeric entry takes the
                                    ' same path as an entered 0, which resets speeds.
                                    Dim num1 As Double = Val(dlgNumPad1.Value)
                                    ' For approach and arrival waypoints the new speed is carried
                                    ' forward from the clicked row to the end of the route.
                                    If {FPWptOwnerType.APPR, FPWptOwnerType.STAR}.Contains(gFPWpt1.OwnerType) Then
                                        For ij As Integer = e.RowIndex To gGPSFlightPlan.Route.Count - 1
                                            ' A speed of 0 restores each waypoint: a constraint
                                            ' for all aircraft brings back FirstSpeed, otherwise
                                            ' the plan ground speed is used and marked as
                                            ' calculated.
                                            If num1 = 0 Then
                                                If gGPSFlightPlan.Route(ij).SpeedConstraint = SpeedConstraint.AllAircraft Then
                                                    gGPSFlightPlan.Route(ij).TargetSpeed = gGPSFlightPlan.Route(ij).FirstSpeed
                                                    gGPSFlightPlan.Route(ij).TargetSpeedCalculated = False
                                                ElseIf bsFltPln.Current IsNot Nothing Then
                                                    ' At 10000 ft or above, or when ATC ignores the
                                                    ' altitude limit, no cap applies; below it the speed
                                                    ' is held to 250, so a plan ground speed of 300
                                                    ' gives 250 at 8000 ft.
                                                    If gGPSFlightPlan.Route(ij).TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = CType(bsFltPln.Current, FltPlan).PlanGrndSpeed
                                                    Else
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = Math.Min(gGPSFlightPlan.PlanGrndSpeed, 250)
                                                    End If
                                                    gGPSFlightPlan.Route(ij).TargetSpeedCalculated = True
                                                End If
                                                ' SecondSpeed and any TERP_Leg speed constraint are
                                                ' cleared for every waypoint on the zero path,
                                                ' whichever branch set TargetSpeed.
                                                gGPSFlightPlan.Route(ij).SecondSpeed = 0
                                                If TypeOf gGPSFlightPlan.Route(ij).Tag Is TERP_Leg Then
                                                    gGPSFlightPlan.Route(ij).Tag.SpeedConstraint = 0
                                                End If
                                            Else
                                                ' Heavy callsigns write the speed onto every
                                                ' waypoint the loop reaches, constrained or not, and
                                                ' below 10000 ft cap it at 280 instead of 250.
                                                If gCallSign IsNot Nothing AndAlso gCallSign.IsHeavy Then
                                                    gGPSFlightPlan.Route(ij).SecondSpeed = CType(num1, Integer)
                                                    If TypeOf gGPSFlightPlan.Route(ij).Tag Is TERP_Leg Then
                                                        gGPSFlightPlan.Route(ij).Tag.SpeedConstraint = num1
                                                    End If
                                                    If gGPSFlightPlan.Route(ij).TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = CType(num1, Integer)
                                                    Else
                                                        ' For example, 300 entered for a heavy at 8000 ft
                                                        ' gives Math.Min(300, 280) = 280; CType to Integer
                                                        ' rounds a fractional entry, with .5 going to the
                                                        ' even neighbour.
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = CType(Math.Min(num1, 280), Integer)
                                                    End If
                                                    gGPSFlightPlan.Route(ij).TargetSpeedCalculated = False

                                                ElseIf gGPSFlightPlan.Route(ij).SpeedConstraint = 0 OrElse gATCIgnoresSpeedLimits Then
                                                    ' Non-heavy callsigns change a waypoint only when it
                                                    ' has no speed constraint or ATC ignores speed
                                                    ' limits, capping at 250 below 10000 ft.
                                                    gGPSFlightPlan.Route(ij).SecondSpeed = CType(num1, Integer)
                                                    If TypeOf gGPSFlightPlan.Route(ij).Tag Is TERP_Leg Then
                                                        gGPSFlightPlan.Route(ij).Tag.SpeedConstraint = num1
                                                    End If
                                                    If gGPSFlightPlan.Route(ij).TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = CType(num1, Integer)
                                                    Else
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = CType(Math.Min(num1, 250), Integer)
                                                    End If
                                                    gGPSFlightPlan.Route(ij).TargetSpeedCalculated = False
                                                ElseIf gGPSFlightPlan.Route(ij).SpeedConstraint <> 0 Then
                                                    ' The first waypoint with its own speed constraint
                                                    ' stops the carry, so no later waypoint gets the new
                                                    ' speed, including unconstrained ones past it.
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    ElseIf gFPWpt1.OwnerType = FPWptOwnerType.SID Then
                                        ' For departure waypoints the speed is carried backward
                                        ' from the clicked row toward the start; the loop stops at
                                        ' index 1, so the entry at index 0 is never changed.
                                        For ij As Integer = e.RowIndex To 1 Step -1
                                            If num1 = 0 Then
                                                If gGPSFlightPlan.Route(ij).SpeedConstraint = SpeedConstraint.AllAircraft Then
                                                    gGPSFlightPlan.Route(ij).TargetSpeed = gGPSFlightPlan.Route(ij).FirstSpeed
                                                    gGPSFlightPlan.Route(ij).TargetSpeedCalculated = False
                                                ElseIf bsFltPln.Current IsNot Nothing Then
                                                    If gGPSFlightPlan.Route(ij).TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = CType(bsFltPln.Current, FltPlan).PlanGrndSpeed
                                                    Else
                                                        gGPSFlightPlan.Route(ij).TargetSpeed = Math.Min(gGPSFlightPlan.PlanGrndSpeed, 250)
                                                    End If
                                                    gGPSFlightPlan.Route(ij).TargetSpeedCalculated = True
                                                End If
                                                gGPSFlightPlan.Route(ij).SecondSpeed = 0
                                                If TypeOf gGPSFlightPlan.Route(ij).Tag Is TERP_Leg Then
                                                    gGPSFlightPlan.Route(ij).Tag.SpeedConstraint = 0
                                                End If
                                            ElseIf gCallSign IsNot Nothing AndAlso gCallSign.IsHeavy Then
                                                gGPSFlightPlan.Route(ij).SecondSpeed = CType(num1, Integer)
                                                If TypeOf gGPSFlightPlan.Route(ij).Tag Is TERP_Leg Then
                                                    gGPSFlightPlan.Route(ij).Tag.SpeedConstraint = num1
                                                End If
                                                If gGPSFlightPlan.Route(ij).TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                    gGPSFlightPlan.Route(ij).TargetSpeed = CType(num1, Integer)
                                                Else
                                                    gGPSFlightPlan.Route(ij).TargetSpeed = CType(Math.Min(num1, 280), Integer)
                                                End If
                                                gGPSFlightPlan.Route(ij).TargetSpeedCalculated = False
                                            ElseIf gGPSFlightPlan.Route(ij).SpeedConstraint = 0 OrElse gATCIgnoresSpeedLimits Then
                                                gGPSFlightPlan.Route(ij).SecondSpeed = CType(num1, Integer)
                                                If TypeOf gGPSFlightPlan.Route(ij).Tag Is TERP_Leg Then
                                                    gGPSFlightPlan.Route(ij).Tag.SpeedConstraint = num1
                                                End If
                                                If gGPSFlightPlan.Route(ij).TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                    gGPSFlightPlan.Route(ij).TargetSpeed = CType(num1, Integer)
                                                Else
                                                    gGPSFlightPlan.Route(ij).TargetSpeed = CType(Math.Min(num1, 250), Integer)
                                                End If
                                                gGPSFlightPlan.Route(ij).TargetSpeedCalculated = False
                                            ElseIf gGPSFlightPlan.Route(ij).SpeedConstraint <> 0 Then
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        ' Waypoints of any other owner type get the speed on that
                                        ' single waypoint only, without carrying it on.
                                        If num1 = 0 Then
                                            If gFPWpt1.SpeedConstraint = SpeedConstraint.AllAircraft Then
                                                gFPWpt1.TargetSpeed = gFPWpt1.FirstSpeed
                                                gFPWpt1.TargetSpeedCalculated = False
                                            ElseIf bsFltPln.Current IsNot Nothing Then
                                                ' Here the 10000 ft test alone picks the uncapped
                                                ' ground speed; gATCIgnoresAltitudeSpeedLimit is not
                                                ' consulted on this reset path.
                                                If gFPWpt1.TargetAltitude >= 10000 Then
                                                    gFPWpt1.TargetSpeed = CType(bsFltPln.Current, FltPlan).PlanGrndSpeed
                                                Else
                                                    gFPWpt1.TargetSpeed = Math.Min(gGPSFlightPlan.PlanGrndSpeed, 250)
                                                End If
                                                gFPWpt1.TargetSpeedCalculated = True
                                                ' On this single-waypoint reset, SecondSpeed and the
                                                ' TERP_Leg constraint are cleared only when the
                                                ' waypoint had no all-aircraft constraint.
                                                gFPWpt1.SecondSpeed = 0
                                                If TypeOf gFPWpt1.Tag Is TERP_Leg Then
                                                    gFPWpt1.Tag.SpeedConstraint = 0
                                                End If
                                            End If
                                        Else
                                            If gCallSign IsNot Nothing AndAlso gCallSign.IsHeavy Then
                                                gFPWpt1.SecondSpeed = CType(num1, Integer)
                                                If TypeOf gFPWpt1.Tag Is TERP_Leg Then
                                                    gFPWpt1.Tag.SpeedConstraint = num1
                                                End If
                                                If gFPWpt1.TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                    gFPWpt1.TargetSpeed = CType(num1, Integer)
                                                Else
                                                    ' A heavy callsign on this single-waypoint path is
                                                    ' capped at 250 below 10000 ft, not 280 as on the
                                                    ' approach, arrival and departure paths.
                                                    gFPWpt1.TargetSpeed = CType(Math.Min(num1, 250), Integer)
                                                End If
                                                gFPWpt1.TargetSpeedCalculated = False
                                            ElseIf gFPWpt1.SpeedConstraint = 0 OrElse gATCIgnoresSpeedLimits Then
                                                ' A non-heavy callsign here sets TargetSpeed only;
                                                ' SecondSpeed and any TERP_Leg constraint keep their
                                                ' old values.
                                                If gFPWpt1.TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                                    gFPWpt1.TargetSpeed = CType(num1, Integer)
                                                Else
                                                    gFPWpt1.TargetSpeed = CType(Math.Min(num1, 250), Integer)
                                                End If
                                                gFPWpt1.TargetSpeedCalculated = False
                                            End If
                                        End If
                                    End If
                                    ' The grid refresh and plan notification run after all
                                    ' waypoint fields are written, so listeners see the whole
                                    ' carried-forward change at once.
                                    Me.UIBindingSourceAction(bsRoute, AddressOf Me.RefreshBindingSource)
                                    gOnGPSFlightPlanChanged(CType(bsFltPln.Current, FltPlan))
                                Catch ex As Exception
                                    ' Any exception from the edit or notification is shown to the
                                    ' user, and Finally always restores the cursor.
                                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Finally
                                    Me.Cursor = Cursors.Default
                                End Try
                            Else
                                ' A cancelled or closed pad is closed explicitly and nothing is
                                ' changed.
                                dlgNumPad1.Close()
                            End If
                        End If
                    Case 8

                        ' Altitude can only be edited on rows strictly between the first and last
                        ' grid rows.
                        If e.RowIndex > 0 AndAlso e.RowIndex < dgvFltPln.RowCount - 1 Then
                            If Not dlgNumPad1.Visible Then
                                If dlgNumPad1 Is Nothing OrElse dlgNumPad1.IsDisposed Then
                                    dlgNumPad1 = New dlgNumPad
                                End If

                                dlgNumPad1.Text = "Enter New Target Altitude"
                                dlgNumPad1.InputType = "knots"
                                dlgNumPad1.Clear()
                                If dlgNumPad1.ShowDialog = DialogResult.OK Then
                                    Dim alt As Double = Val(dlgNumPad1.Value)
                                    ' Entries above 0 and below 610 are scaled by 100, so 120
                                    ' becomes 12000, while 610 and above are taken as entered.
                                    If alt < 610 AndAlso alt > 0 Then alt = alt * 100
                                    ' An altitude of 0 sets FirstAltitude to 0 and marks the
                                    ' target as calculated, without any constraint check.
                                    If alt = 0 Then
                                        gFPWpt1.FirstAltitude = 0
                                        gFPWpt1.TargetAltitudeCalculated = True
                                    Else
                                        Dim dr As DialogResult = DialogResult.None

                                        ' Compares the entry with the waypoint's constraint and
                                        ' sets msg when it falls outside; msg stays Nothing when
                                        ' the altitude fits or the constraint is not listed.
                                        Select Case gFPWpt1.AltitudeConstraint
                                            Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.UserSet_AboveAlt
                                                If alt < gFPWpt1.FirstAltitude Then
                                                    msg = "Above constraint"
                                                End If
                                            Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.UserSet_AtAlt
                                                If alt <> gFPWpt1.FirstAltitude Then
                                                    msg = "At constraint"
                                                End If
                                            Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude, AltitudeConstraint.UserSet_BelowAlt
                                                If alt > gFPWpt1.FirstAltitude Then
                                                    msg = "Below constraint"
                                                End If
                                            Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.UserSet_BetweenAlt1AndAlt2
                                                ' For approach and arrival waypoints SecondAltitude
                                                ' is the lower bound and FirstAltitude the upper
                                                ' bound; for departures the roles are swapped, and
                                                ' other owner types are not checked.
                                                If {FPWptOwnerType.APPR, FPWptOwnerType.STAR}.Contains(gFPWpt1.OwnerType) Then
                                                    If alt < gFPWpt1.SecondAltitude OrElse alt > gFPWpt1.FirstAltitude Then

                                                        msg = "Between constraint"
                                                    End If
                                                ElseIf gFPWpt1.OwnerType = FPWptOwnerType.SID Then
                                                    If alt < gFPWpt1.FirstAltitude OrElse alt > gFPWpt1.SecondAltitude Then
                                                        msg = "Between constraint"
                                                    End If
                                                End If
                                        End Select
                                        ' Only a violation raises the Yes/No prompt; otherwise dr
                                        ' stays None.
                                        If Not String.IsNullOrEmpty(msg) Then
                                            dr = MessageBox.Show(msg & " violated, use new altitude anyway?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                                                          MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                                        End If
                                        ' The new altitude is applied when there was no violation
                                        ' (None) or the user answered Yes; a No leaves the
                                        ' waypoint unchanged.
                                        If {DialogResult.None, DialogResult.Yes}.Contains(dr) Then
                                            gFPWpt1.TargetAltitude = CType(alt, Integer)
                                            gFPWpt1.TargetAltitudeCalculated = False
                                            ' Any constraint value below 5 is raised by 4 once a
                                            ' new altitude is applied, moving it to another member
                                            ' of the enumeration; values of 5 and above are kept.
                                            If gFPWpt1.AltitudeConstraint < 5 Then
                                                gFPWpt1.AltitudeConstraint += 4
                                            End If
                                        End If
                                    End If
                                    ' The refresh and notification run after every OK from the
                                    ' pad, even when the user declined the new altitude; any
                                    ' exception they raise is discarded, and the cursor is still
                                    ' restored.
                                    Try
                                        Me.Cursor = Cursors.WaitCursor
                                        Me.UIBindingSourceAction(bsRoute, AddressOf Me.RefreshBindingSource)
                                        gOnGPSFlightPlanChanged(CType(bsFltPln.Current, FltPlan))
                                    Catch ex As Exception
                                    Finally
                                        Me.Cursor = Cursors.Default
                                    End Try
                                End If
                            Else
                                ' If the pad is already visible, a second double-click closes it
                                ' instead of opening another edit.
                                dlgNumPad1.Close()
                            End If
                        End If
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' A plain mouse press on any cell raises the same flag that the double-click handler sets.
    ''' </summary>
    Private Sub dgvFltPln_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFltPln.CellMouseDown
        gCellMouseDownHandled = True
    End Sub

End Class
