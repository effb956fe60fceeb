' Reacts to values confirmed on the numeric keypad dialog and to the IFR/VFR radio buttons,
' writing the results into the flight plan that is current in bsFltPln. The keypad's caption text
' decides which field is being set: cruise altitude, ground speed, the selected route waypoint's
' altitude, descent rate or climb rate. Plan-wide values are also copied to globals and saved to
' app settings. Most branches then refresh the binding source and call gOnGPSFlightPlanChanged.
' Every confirmed entry also clears the validated flag on the GPS and ATC plans.
Imports P2ACore

Partial Public Class ucFltPln
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds the waypoint taken from bsRoute.Current during a waypoint altitude entry; it is only
    ''' assigned in that branch.
    ''' </summary>
    Private mFPWpt As FPWpt

#Region "Settings-Tab Based Events"

    ''' <summary>
    ''' Runs only after the keypad is hidden, holds a non-empty value and was closed with OK. Values
    ''' go through Val, so non-numeric text becomes 0 and "12a" becomes 12.
    ''' </summary>
    Private Sub NumPad1_DialogEndValueChanged(sender As Object, e As EventArgs)
        If dlgNumPad1.Visible = False Then
            If dlgNumPad1.Value.Length > 0 Then
                If dlgNumPad1.DialogResult = DialogResult.OK Then
                    Select Case dlgNumPad1.Text
                        Case c_Flight_Plan_Cruise_Altitude '"Flight Plan Cruise Altitude"
                            If bsFltPln.Current IsNot Nothing Then
                                ' An unchanged value is still reapplied when the stored cruise
                                ' altitude is below 500; for example, stored 300 and entered 300
                                ' still goes through the update.
                                If bsFltPln.Current.CruiseAltitude <> Val(dlgNumPad1.Value) OrElse bsFltPln.Current.CruiseAltitude < 500 Then
                                    Try
                                        Cursor = Cursors.WaitCursor
                                        Dim lFP As FltPlan = bsFltPln.Current
                                        lFP.CruiseAltitude = Val(dlgNumPad1.Value)
                                        gFPCruiseAlt = lFP.CruiseAltitude
                                        ' The plan, the global and the saved setting all receive
                                        ' the same value before the constraint checks, so the
                                        ' warnings below never block the change.
                                        gAppDataMgr.SetValue(c_FltPlnCruiseAltitude, gFPCruiseAlt, True) 'Save it to the app settings
                                        '
                                        '12/29/2020 - Add check for at/above alt constraints, if the condition, force a cruise alt change
                                        'The first check is for AT procedures.
                                        If (lFP.ActiveSTARPlan IsNot Nothing AndAlso lFP.ActiveSTARPlan.AtOrAboveAltitudeConstraints.Count > 0) OrElse (lFP.ActiveApproachPlan IsNot Nothing AndAlso lFP.ActiveApproachPlan.AtOrAboveAltitudeConstraints.Count > 0) Then
                                            'Check the highest at or above constraint.
                                            Dim lMaxAltitudeConstraint As Integer = 0
                                            ' Takes the highest at-or-above constraint across the
                                            ' STAR and the approach. For example, a STAR max of
                                            ' 8000 and an approach max of 3000 give 8000, and a
                                            ' cruise altitude of 6000 then raises the warning.
                                            If lFP.ActiveSTARPlan IsNot Nothing AndAlso lFP.ActiveSTARPlan.AtOrAboveAltitudeConstraints.Count > 0 Then
                                                lMaxAltitudeConstraint = lFP.ActiveSTARPlan.AtOrAboveAltitudeConstraints.Max
                                            End If
                                            If lFP.ActiveApproachPlan IsNot Nothing AndAlso lFP.ActiveApproachPlan.AtOrAboveAltitudeConstraints.Count > 0 Then
                                                lMaxAltitudeConstraint = Math.Max(lMaxAltitudeConstraint, lFP.ActiveApproachPlan.AtOrAboveAltitudeConstraints.Max)
                                            End If
                                            If lMaxAltitudeConstraint > lFP.CruiseAltitude Then
                                                Dim lret As DialogResult = MessageBox.Show(Me, "At or above altitude constraint is " & CStr(lMaxAltitudeConstraint) & " ft. But Cruise altitude is lower than the constraint. Either increase the Cruise Altitude or Adjust the procedure at or above altitude constraint.", _
                                                                                           "At or above Altitude Constraint", MessageboxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                            End If
                                        End If
                                        ' SID constraints are checked on their own, with a
                                        ' different warning. This check runs even when the
                                        ' STAR/approach warning has already been shown.
                                        If lFP.ActiveSIDPlan IsNot Nothing Then
                                            If lFP.ActiveSIDPlan.AtOrAboveAltitudeConstraints.Count > 0 Then
                                                Dim lMaxSIDAtOrAboveAlt As Integer = lFP.ActiveSIDPlan.AtOrAboveAltitudeConstraints.Max
                                                If lMaxSIDAtOrAboveAlt > lFP.CruiseAltitude Then
                                                    Dim lRetVal As DialogResult = MessageBox.Show(Me, "At or above altitude constraint is " & CStr(lMaxSIDAtOrAboveAlt) & " ft. This can result in minor GPS jumps at legs that have altitude constraints. Either increase the Cruise Altitude or Adjust the procedure at or above altitude constraint.",
                                                                                               "At or above Altitude Constraint", MessageboxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                                                End If
                                            End If
                                        End If

                                        ' Runs only if none of the steps above threw; an exception
                                        ' skips the notification, and Finally still restores the
                                        ' cursor.
                                        gOnGPSFlightPlanChanged(bsFltPln.Current)
                                    Catch ex As Exception

                                    Finally
                                        Cursor = Cursors.Default
                                    End Try
                                End If
                            End If
                            ' Clearing the result means a later firing of this handler won't treat
                            ' the old OK as a fresh confirmation.
                            dlgNumPad1.DialogResult = Windows.Forms.DialogResult.None
                        Case c_Flight_Plan_Ground_Speed '"Flight Plan Ground Speed"
                            If bsFltPln.Current IsNot Nothing Then
                                Try
                                    Cursor = Cursors.WaitCursor
                                    ' Unlike cruise altitude, ground speed is applied even when
                                    ' the value is unchanged.
                                    gFPlnGS = Val(dlgNumPad1.Value)
                                    gAppDataMgr.SetValue(c_FPlnGS, gFPlnGS, True) 'Save it to the app settings
                                    bsFltPln.Current.PlanGrndSpeed = gFPlnGS
                                    ' Refreshes controls bound to the current plan before it is
                                    ' published as gGPSFlightPlan and the change is announced.
                                    UIBindingSourceAction(bsFltPln, Sub(bs) bs.ResetCurrentItem())
                                    gGPSFlightPlan = bsFltPln.Current
                                    gOnGPSFlightPlanChanged(bsFltPln.Current)
                                Catch ex As Exception
                                Finally
                                    Cursor = Cursors.Default
                                End Try
                            End If
                            dlgNumPad1.DialogResult = Windows.Forms.DialogResult.None
                        Case c_WP_At_Altitude1 '"Waypoint At Altitude"
                            mFPWpt = bsRoute.Current
                            If mFPWpt IsNot Nothing Then
                                Try
                                    Cursor = Cursors.WaitCursor
                                    '
                                    'If the flight plan already has waypoint altitudes set, cross check the value entered against them, based on constraint
                                    '
                                    Dim lNewAlt As Double = Val(dlgNumPad1.Value)
                                    ' Small entries are read as hundreds of feet: 50 becomes 5000,
                                    ' and 610 stays 610.
                                    If lNewAlt < 610 Then 'The user entered 50 in stead of 5000
                                        lNewAlt *= 100
                                    End If
                                    Dim lNewTgtAlt As Double = lNewAlt
                                    Dim lbetweenAT1AT2 As Boolean = True
                                    ' Clamps the entry to the waypoint's constraint. The flag
                                    ' starts True and becomes False only for at-or-below, or for a
                                    ' between entry above the second altitude.
                                    Select Case mFPWpt.AltitudeConstraint
                                        Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.UserSet_AboveAlt '"At or Above Altitude 1"
                                            lbetweenAT1AT2 = True
                                            ' At-or-above keeps the higher of the entry and the
                                            ' first altitude; with a first altitude of 4000, an
                                            ' entry of 3000 gives 4000.
                                            If lNewAlt >= mFPWpt.FirstAltitude Then
                                                lNewTgtAlt = lNewAlt
                                            Else
                                                lNewTgtAlt = mFPWpt.FirstAltitude
                                            End If
                                        Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.UserSet_AtAlt '"At Altitude 1"
                                            ' At-altitude ignores the entry and always targets the
                                            ' first altitude.
                                            lNewTgtAlt = mFPWpt.FirstAltitude
                                        Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude, AltitudeConstraint.UserSet_BelowAlt '"At or Below Altitude 1"
                                            lbetweenAT1AT2 = False
                                            ' At-or-below keeps the lower value; with a first
                                            ' altitude of 6000, an entry of 7000 gives 6000.
                                            If lNewAlt <= mFPWpt.FirstAltitude Then
                                                lNewTgtAlt = lNewAlt
                                            Else
                                                lNewTgtAlt = mFPWpt.FirstAltitude 'Default target alt is at/below alt 1
                                            End If
                                        Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.UserSet_BetweenAlt1AndAlt2 '"Between Alt 1 and Alt 2"
                                            ' Between clamps to the range from first to second
                                            ' altitude. With 3000 to 6000, an entry of 7000 gives
                                            ' 6000 with the flag False, and 2000 gives 3000 with
                                            ' the flag True.
                                            If lNewAlt >= mFPWpt.FirstAltitude AndAlso lNewAlt <= mFPWpt.SecondAltitude Then
                                                lNewTgtAlt = lNewAlt
                                                lbetweenAT1AT2 = True
                                            ElseIf lNewAlt > mFPWpt.SecondAltitude Then
                                                lNewTgtAlt = mFPWpt.SecondAltitude 'Default target alt is at/above alt 1 & at/below alt 2
                                                lbetweenAT1AT2 = False
                                            ElseIf lNewAlt < mFPWpt.FirstAltitude Then
                                                lNewTgtAlt = mFPWpt.FirstAltitude
                                                lbetweenAT1AT2 = True
                                            Else
                                                lNewTgtAlt = lNewAlt
                                                lbetweenAT1AT2 = True
                                            End If
                                        Case AltitudeConstraint.NoRestriction, AltitudeConstraint.UserSet_NoRest '"No Restrictions"
                                            lNewTgtAlt = lNewAlt
                                    End Select
                                    ' With bearing-based altitudes enabled, the clamped value is
                                    ' passed on with the GPS plan's route bearing, whether that
                                    ' plan is VFR, and the flag set above.
                                    If gIgnoreBearingBasedAltitudes = True Then
                                        mFPWpt.TargetAltitude = lNewTgtAlt
                                    Else
                                        mFPWpt.TargetAltitude = CalculateBearingBasedAltitude(lNewTgtAlt, gGPSFlightPlan.RouteBearing, gGPSFlightPlan.Type = FlightPlanType.VFR, lbetweenAT1AT2)
                                    End If
                                    'By design
                                    mFPWpt.TargetAltitudeCalculated = False 'Because this is a manual input and has priority.
                                    ' Relies on the numeric order of AltitudeConstraint: any value
                                    ' under 5 is shifted up by 4, so 1 becomes 5, which the
                                    ' comment above calls the user-set form.
                                    If mFPWpt.AltitudeConstraint < 5 Then 'convert back to user constraint so we know this is user set and we don't override what the user wanted.
                                        mFPWpt.AltitudeConstraint += 4
                                    End If
                                    UIBindingSourceAction(bsFltPln, Sub(bs) bs.ResetCurrentItem())
                                    gGPSFlightPlan = bsFltPln.Current
                                    gOnGPSFlightPlanChanged(bsFltPln.Current)
                                Catch ex As Exception
                                    ' Only this branch reports errors to the user; the other
                                    ' branches show nothing on failure.
                                    MessageBox.Show(Me, ex.Message, c_WP_At_Altitude1, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Finally
                                    Cursor = Cursors.Default
                                End Try
                            End If
                        Case c_Flight_Plan_Descent_Rate
                            If bsFltPln.Current IsNot Nothing Then
                                ' The global and the saved setting keep the raw entry, while the
                                ' plan gets 0 for any entry that is not positive. For example,
                                ' -200 is saved as -200, but the plan's rate becomes 0 and the
                                ' display turns grey.
                                gFPlnDescentRate = Val(dlgNumPad1.Value)
                                gAppDataMgr.SetValue(c_FPlnDescentRate, gFPlnDescentRate, True) 'Save it to the app settings
                                If gFPlnDescentRate > 0 Then
                                    Me.dispDescentRate.ForeColor = Color.Lime
                                    bsFltPln.Current.DescentRate = gFPlnDescentRate
                                Else
                                    Me.dispDescentRate.ForeColor = Color.LightGray
                                    bsFltPln.Current.DescentRate = 0
                                End If
                                UIBindingSourceAction(bsFltPln, Sub(bs) bs.ResetCurrentItem())
                                gOnGPSFlightPlanChanged(bsFltPln.Current)
                            End If
                            dlgNumPad1.DialogResult = Windows.Forms.DialogResult.None
                        Case c_Flight_Plan_Climb_Rate
                            If bsFltPln.Current IsNot Nothing Then
                                ' Mirrors the descent-rate branch: positive entries are applied
                                ' and shown in lime, and anything else sets the plan rate to 0
                                ' with a grey display.
                                gFPlnClimbRate = Val(dlgNumPad1.Value)
                                gAppDataMgr.SetValue(c_FPlnClimbRate, gFPlnClimbRate, True) 'Save it to the app settings
                                If gFPlnClimbRate > 0 Then
                                    Me.dispClimbRate.ForeColor = Color.Lime
                                    bsFltPln.Current.ClimbRate = gFPlnClimbRate
                                Else
                                    Me.dispClimbRate.ForeColor = Color.LightGray
                                    bsFltPln.Current.ClimbRate = 0
                                End If
                                UIBindingSourceAction(bsFltPln, Sub(bs) bs.ResetCurrentItem())
                                gOnGPSFlightPlanChanged(bsFltPln.Current)
                            End If
                            dlgNumPad1.DialogResult = Windows.Forms.DialogResult.None
                    End Select

                    '
                    ' 12/04/2020 v 1.12.12-3
                    '
                    gGPSFlightPlan.IsValidated = False
                    ' Runs for every confirmed entry, including one whose caption matched no case,
                    ' so any edit forces the plan to be validated again. The validate button's
                    ' colour is reset to match.
                    If gATCFlightPlan IsNot Nothing Then gATCFlightPlan.IsValidated = False
                    Me.btnFPLValidate.ForeColor = Color.White

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' CheckedChanged also fires when the button is unchecked, so the Checked test limits the work
    ''' to selecting IFR.
    ''' </summary>
    Private Sub rbFltPln_IFR(sender As Object, e As EventArgs) Handles rbFltPlnIFR.CheckedChanged
        If bsFltPln.Current IsNot Nothing Then
            If rbFltPlnIFR.Checked Then
                CType(bsFltPln.Current, FltPlan).Type = FlightPlanType.IFR
                ' With auto-load on, procedures are unloaded and the change is announced before
                ' the bound item is refreshed; with it off, only the type changes and the refresh
                ' runs.
                If gAutoLoadRecommendedProcedures Then
                    unloadProcs(False)
                    gOnGPSFlightPlanChanged(bsFltPln.Current)
                End If
                UIBindingSourceAction(bsFltPln, Sub(bs) bs.ResetCurrentItem())
            End If
        End If
    End Sub
#End Region 'Settings-Tab Based Events
    Private Sub rbFltPln_VFR_Checked(sender As Object, e As EventArgs) Handles rbFltPlnVFR.CheckedChanged
        ' Skipped while _InitFlightPlan is set, so loading a plan that is already VFR doesn't
        ' clear its procedures.
        If bsFltPln.Current IsNot Nothing AndAlso Not _InitFlightPlan Then
            If rbFltPlnVFR.Checked Then
                Dim lFPlan As FltPlan = bsFltPln.Current
                ' SID, STAR and approach are cleared before the type change and regardless of
                ' auto-load, so they stay cleared even when no pattern approach is built.
                lFPlan.ActiveSIDPlan = Nothing 'This is for the display. Change SID to starting wp as you don't need any STAR or approach
                lFPlan.ActiveSTARPlan = Nothing
                lFPlan.ActiveApproachPlan = Nothing

                lFPlan.Type = FlightPlanType.VFR
                If gAutoLoadRecommendedProcedures Then
                    ' The pattern approach is built from the departure airport's position and the
                    ' destination's active arrival runway. It is assigned before unloadProcs and
                    ' the change notification run.
                    If lFPlan.DestinationAirport IsNot Nothing Then
                        'Get the FINAL corresponding with pattern.
                        Dim lFINALVApporoach As FINALApproach = lFPlan.DestinationAirport.CreateVFRApproach(lFPlan.DepartureAirport.Position,
                                                                                                             lFPlan.DestinationAirport.ActiveArrivalRunway,
                                                                                                             ApproachType.VFRPattern)
                        lFPlan.ActiveApproachPlan = New ApproachPlan(lFINALVApporoach)
                        '
                        'unload procedures
                        '
                        unloadProcs(False)
                        gOnGPSFlightPlanChanged(bsFltPln.Current)
                    End If
                End If
                ' Refreshes the bound controls even when auto-load is off or there is no
                ' destination airport.
                UIBindingSourceAction(bsFltPln, Sub(bs) bs.ResetCurrentItem())
            End If
        End If
    End Sub

End Class
