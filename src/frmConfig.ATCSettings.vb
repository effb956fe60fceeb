' Each handler here copies one setting from its control into a shared global and hands it to
' gAppDataMgr under a fixed upper-case key. Text boxes turn their text into a number with Val,
' then CShort, CInt or CSng. Check boxes pass their Checked state. TextChanged and CheckedChanged
' handlers store on every change. Validated handlers store only when focus leaves the box, or, for
' the radius boxes, also when Enter is pressed. The call-sign button instead writes several keys
' and then refreshes the call sign, the aircraft, the speech grammars and any listeners, in that
' order.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Media

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every keystroke, so typing "250" stores 2, then 25, then 250, and clearing the box
    ''' stores 0.
    ''' </summary>
    Private Sub txtAllowedAltVar_TextChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtAllowedAltVar.TextChanged
        ' Val reads only the leading numeric part and gives 0 when there is none, so "300ft"
        ' becomes 300. CShort rounds halves to even ("2.5" gives 2) and throws OverflowException
        ' above 32767.
        gAltVar = CShort(Val(txtAllowedAltVar.Text))
        gAppDataMgr.SetValue("ALTVAR", gAltVar, True)
        ' Only this handler calls SaveAppSettings itself; every other handler here only calls
        ' SetValue or SetBooleanValue.
        gAppDataMgr.SaveAppSettings()
    End Sub

    ''' <summary>
    ''' Validated fires only after the box loses focus and validation succeeds, so the global keeps
    ''' its old value while the user is still typing.
    ''' </summary>
    Private Sub txtAltWarningInterval_Validated(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtAltWarningInterval.Validated
        gAltWarningInterval = CShort(Val(txtAltWarningInterval.Text))
        gAppDataMgr.SetValue("ALTWARNINGPERIOD", gAltWarningInterval, True)
    End Sub

    Private Sub txtClimbDescentWarningInterval_Validated(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtClimbDescentWarningInterval.Validated

        ' Non-numeric text is shown as "0" before parsing. Val stops at characters that IsNumeric
        ' may still accept, so "1,000" passes the check but stores 1.
        If Not IsNumeric(txtClimbDescentWarningInterval.Text) Then txtClimbDescentWarningInterval.Text = 0
        ' Converted with CInt rather than CShort, so values above 32767 are kept here.
        gClimbDescentWarningInterval = CInt(Val(txtClimbDescentWarningInterval.Text))
        gAppDataMgr.SetValue("CLIMBDESCENTPERIOD", gClimbDescentWarningInterval, True)
    End Sub

    Private Sub txtHeadingWarningInterval_Validated(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtHeadingWarningInterval.Validated
        ' Same Val-then-CShort path as the altitude interval: an empty or non-numeric box stores
        ' 0.
        gHeadingWarningInterval = CShort(Val(txtHeadingWarningInterval.Text))
        gAppDataMgr.SetValue("HEADINGWARNINGPERIOD", gHeadingWarningInterval, True)
    End Sub

    Private Sub txtOffCourseWarningInterval_Validated(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtOffCourseWarningInterval.Validated
        gOffCourseWarningInterval = CShort(Val(txtOffCourseWarningInterval.Text))
        gAppDataMgr.SetValue("OFFCOURSEWARNINGPERIOD", gOffCourseWarningInterval, True)
    End Sub

    ''' <summary>
    ''' A TextChanged handler, so each partly typed value is stored in turn, as with the altitude
    ''' variance.
    ''' </summary>
    Private Sub txtAcceptableVS_TextChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtAcceptableVS.TextChanged
        gAltChgRate = CShort(Val(txtAcceptableVS.Text))
        gAppDataMgr.SetValue("ALTCHGRATE", gAltChgRate, True)
    End Sub

    Private Sub txtAllowedHeadingVariance_TextChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtAllowedHeadingVariance.TextChanged
        ' Each keystroke stores the partial value, and "-" alone stores 0.
        gHdgVar = CShort(Val(txtAllowedHeadingVariance.Text))
        gAppDataMgr.SetValue("HDGVAR", gHdgVar, True)
    End Sub

    Private Sub txtVFRPatternSizeAdjustment_Validated(
   ByVal sender As System.Object, ByVal e As System.EventArgs) _
   Handles txtVFRPatternSizeAdjustment.Validated
        ' CInt rounds halves to even, so "1.5" and "2.5" both store 2.
        gVFRPatternSizeAdjustment = CInt(Val(txtVFRPatternSizeAdjustment.Text))
        gAppDataMgr.SetValue("VFRPATTERNADJUSTMENT", gVFRPatternSizeAdjustment, True)
    End Sub

    Private Sub txtDirectToPause_Validated(
  ByVal sender As System.Object, ByVal e As System.EventArgs) _
  Handles txtDirectToPause.Validated
        gDirectToPauseSeconds = CInt(Val(txtDirectToPause.Text))
        gAppDataMgr.SetValue("DIRECTTOPAUSETIME", gDirectToPauseSeconds, True)
    End Sub

    Private Sub txtAllowedCourseDeviation_Validated(
  ByVal sender As System.Object, ByVal e As System.EventArgs) _
  Handles txtAllowedCourseDeviation.Validated
        ' CSng keeps the fraction, so "0.5" is stored as 0.5 and not rounded.
        gAllowedCourseDeviation = CSng(Val(txtAllowedCourseDeviation.Text))
        gAppDataMgr.SetValue("ALLOWEDCOURSEDEVIATION", gAllowedCourseDeviation, True)
    End Sub

    Private Sub txtVFRSquawkCode_Validated(
ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles txtVFRSquawkCode.Validated
        ' The code is stored as a plain integer, so leading zeros are lost: "0400" is stored as
        ' 400.
        gVFRSquawkCode = CInt(Val(txtVFRSquawkCode.Text))
        gAppDataMgr.SetValue("VFRSQUAWKCODE", gVFRSquawkCode, True)
    End Sub

#Region "Wx"

    Private Sub txtMaxNearbyWeatherDistance_Validated(
ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles txtMaxNearbyWeatherDistance.Validated
        ' Non-numeric text stores 0, because Val returns 0 when no leading digits are found.
        gMaxNearbyWxDist = CInt(Val(txtMaxNearbyWeatherDistance.Text))
        gAppDataMgr.SetValue("MAXNEARBYWEATHER", gMaxNearbyWxDist, True)
    End Sub

    Private Sub numWxRefreshTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles numWxRefreshTime.ValueChanged
        ' NumericUpDown.Value is a Decimal, and Convert.ToInt32 rounds it to the nearest even
        ' integer, so 2.5 becomes 2.
        gWXRefreshTime = Convert.ToInt32(numWxRefreshTime.Value)
        gAppDataMgr.SetValue("WXREFRESHTIME", gWXRefreshTime, True)
    End Sub

#End Region

    ''' <summary>
    ''' Writes the stored call-sign keys first and only then reloads the call sign and tells the
    ''' aircraft, the listener and the callback, so each of them sees the new values.
    ''' </summary>
    Private Sub btnSaveCallSign_Click(sender As Object, e As EventArgs) _
        Handles btnSaveCallSign.Click

        ' The type is taken from gCallSign as it already stands; this handler reads it from no
        ' control and stores the enum as an integer.
        gAppDataMgr.SetValue("ATCCALLSIGN", CInt(gCallSign.Type), True)

        gCallSign.IsHeavy = chkHeavy.Checked
        gAppDataMgr.SetBooleanValue("ATCHEAVY", chkHeavy.Checked, True)

        gCallSign.Call_Sign = txtAirlineMfg.Text
        gAppDataMgr.SetValue("ATCCOMPANY", gCallSign.Call_Sign, True)

        gCallSign.FlightTailNumber = txtFlightTailNumber.Text
        gAppDataMgr.SetValue("ATCNUMBER", gCallSign.FlightTailNumber, True)

        ' The airline code is kept, upper-cased, only for the Airline type, so "abc" is stored as
        ' "ABC".
        If gCallSign.Type = CallSignType.Airline Then
            gCallSign.AirlineCode = txtAirlineCode.Text.ToUpper
            gAppDataMgr.SetValue("AIRLINECODE", gCallSign.AirlineCode, True)
        Else
            ' For other types the code is cleared both in memory and in the stored settings, so a
            ' code from an earlier airline setup does not linger.
            gCallSign.AirlineCode = ""
            gAppDataMgr.SetValue("AIRLINECODE", "", True)
        End If

        ' Load runs only after every field above has been set from the form.
        gCallSign.Load()


        ' InitCallSign is skipped unless both the sim and the aircraft objects exist.
        If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
            gAcft.InitCallSign()
        End If

        ' Grammars are reloaded only when a listener exists, with False as the argument.
        If gATCListener IsNot Nothing Then gATCListener.ReloadGrammars(False)

        ' The callback runs last and receives the updated gCallSign object.
        gOnCallSignChanged(gCallSign)
    End Sub
#Region "Phonetics"

    ''' <summary>
    ''' Pressing Enter commits the radius at once without leaving the box. When focus leaves later,
    ''' Validated runs again and stores the same value.
    ''' </summary>
    Private Sub txtControllerNameRadius_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
    Handles txtControllerNameRadius.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Calls the Validated handler directly with empty event args; that handler reads only
            ' the text box, not its arguments.
            txtControllerNameRadius_Validated(sender, New EventArgs)
        End If
    End Sub

    Private Sub txtControllerNameRadius_Validated(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles txtControllerNameRadius.Validated
        ' Each radius box stores CInt(Val(text)), so "12.5" becomes 12 and an empty box becomes 0.
        gControllerNameRadius = CInt(Val(txtControllerNameRadius.Text))
        gAppDataMgr.SetValue("CONTROLLERNAMERADIUS", gControllerNameRadius, True)
    End Sub

    ''' <summary>
    ''' Works the same way as the controller-name radius: Enter stores the value at once.
    ''' </summary>
    Private Sub txtATCCenterRadius_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
        Handles txtATCCenterRadius.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtATCCenterRadius_Validated(sender, New EventArgs)
        End If
    End Sub

    Private Sub txtATCCenterRadius_Validated(
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtATCCenterRadius.Validated

        ' Same conversion as the other radius boxes; non-numeric text stores 0.
        gATCCenterRadius = CInt(Val(txtATCCenterRadius.Text))
        gAppDataMgr.SetValue("ATCCENTERRADIUS", gATCCenterRadius, True)

    End Sub

    ''' <summary>
    ''' Enter commits the tower radius without waiting for focus to leave.
    ''' </summary>
    Private Sub txtTowerRadius_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
        Handles txtTowerRadius.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtTowerRadius_Validated(sender, New EventArgs)
        End If
    End Sub

    Private Sub txtTowerRadius_Validated(
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtTowerRadius.Validated
        gTowerRadius = CInt(Val(txtTowerRadius.Text))
        gAppDataMgr.SetValue("TOWERRADIUS", gTowerRadius, True)

    End Sub

    ''' <summary>
    ''' Enter commits the departure radius without waiting for focus to leave.
    ''' </summary>
    Private Sub txtDepartureRadius_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
        Handles txtDepartureRadius.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtDepartureRadius_Validated(sender, New EventArgs)
        End If
    End Sub

    Private Sub txtDepartureRadius_Validated(
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtDepartureRadius.Validated
        gDepartureRadius = CInt(Val(txtDepartureRadius.Text))
        gAppDataMgr.SetValue("DEPARTURERADIUS", gDepartureRadius, True)

    End Sub

    ''' <summary>
    ''' Enter commits the approach radius without waiting for focus to leave.
    ''' </summary>
    Private Sub txtApproachRadius_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
        Handles txtApproachRadius.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtApproachRadius_Validated(sender, New EventArgs)
        End If
    End Sub

    Private Sub txtApproachRadius_Validated(
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtApproachRadius.Validated
        gApproachRadius = CInt(Val(txtApproachRadius.Text))
        gAppDataMgr.SetValue("APPROACHRADIUS", gApproachRadius, True)

    End Sub

#End Region

    ''' <summary>
    ''' CheckedChanged also fires when Checked is set from code, so setting the box from code writes
    ''' the value back through this handler as well.
    ''' </summary>
    Private Sub chkForcePilotRunwaySelection_CheckedChanged(
ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles chkForcePilotRunwaySelection.CheckedChanged

        gForcePilotRunwaySelect = chkForcePilotRunwaySelection.Checked
        gAppDataMgr.SetBooleanValue("FORCEPILOTSELECTION", gForcePilotRunwaySelect, True)
        ' Each change to this option is also written to the trace output with its new state.
        Trace.WriteLine("Force pilot selection of runway: " & gForcePilotRunwaySelect.ToString)

    End Sub

    Private Sub chkAutoLoadRecommendedProcedures_CheckedChanged(
ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles chkAutoLoadRecommendedProcedures.CheckedChanged

        ' Stored under AUTOLOADPROCEDURES; the key name differs from the global's name.
        gAutoLoadRecommendedProcedures = chkAutoLoadRecommendedProcedures.Checked
        gAppDataMgr.SetBooleanValue("AUTOLOADPROCEDURES", gAutoLoadRecommendedProcedures, True)

    End Sub

    Private Sub chkCalcSafeEnRouteAltitudes_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkCalcSafeEnRouteAltitudes.CheckedChanged
        gCalcSafeEnRouteAltitudes = chkCalcSafeEnRouteAltitudes.Checked
        ' The key CALCMINENROUTEALT backs this box, not a key matching the global's name.
        gAppDataMgr.SetBooleanValue("CALCMINENROUTEALT", gCalcSafeEnRouteAltitudes, True)
    End Sub

    Private Sub chkOnlyDisplayAIRACDataAirports_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkOnlyDisplayAIRACDataAirports.CheckedChanged
        gOnlyDisplayAIRACDataAirports = chkOnlyDisplayAIRACDataAirports.Checked
        gAppDataMgr.SetBooleanValue("ONLYDISPAIRACAIRPORTS", gOnlyDisplayAIRACDataAirports, True)
    End Sub

    Private Sub chkIgnoreBearingBasedAltitudes_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkIgnoreBearingBasedAltitudes.CheckedChanged

        gIgnoreBearingBasedAltitudes = chkIgnoreBearingBasedAltitudes.Checked
        gAppDataMgr.SetBooleanValue("IGNOREBEARINGBASEDALTS", gIgnoreBearingBasedAltitudes, True)
    End Sub

    Private Sub chkIgnoreAirwayAltitudeRestrictions_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkIgnoreAirwayAltitudeRestrictions.CheckedChanged
        gIgnoreAirwayAltitudeRestrictions = chkIgnoreAirwayAltitudeRestrictions.Checked
        gAppDataMgr.SetBooleanValue("IGNOREAIRWAYALTITUDES", gIgnoreAirwayAltitudeRestrictions, True)
    End Sub

    Private Sub chkIgnoreSIDAltitudeRestrictions_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkIgnoreSIDAltitudeRestrictions.CheckedChanged
        gIgnoreSIDAltitudeRestrictions = chkIgnoreSIDAltitudeRestrictions.Checked
        gAppDataMgr.SetBooleanValue("IGNORESIDALTITUDES", gIgnoreSIDAltitudeRestrictions, True)
    End Sub

    Private Sub chkIgnoreAvionicsSwitch_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkIgnoreAvionicsSwitch.CheckedChanged
        gIgnoreAvionicsSwitch = chkIgnoreAvionicsSwitch.Checked
        gAppDataMgr.SetBooleanValue("IGNOREAVIONICSSW", gIgnoreAvionicsSwitch, True)
    End Sub

    Private Sub chkIgnoreBatterySwitch_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkIgnoreBatterySwitch.CheckedChanged
        gIgnoreBatterySwitch = chkIgnoreBatterySwitch.Checked
        gAppDataMgr.SetBooleanValue("IGNOREBATTERYSW", gIgnoreBatterySwitch, True)
    End Sub

    ''' <summary>
    ''' Turning grammar help off also turns off the copilot frequency option; turning it back on
    ''' leaves that option unchecked.
    ''' </summary>
    Private Sub chkShowGrammarHelp_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkShowGrammarHelp.CheckedChanged
        gShowInlineGrammarHelp = chkShowGrammarHelp.Checked
        gAppDataMgr.SetBooleanValue("SHOWINLINEGRAMMARHELP", gShowInlineGrammarHelp, True)
        ' Setting Checked here raises chkCopilotChangesFreq's own CheckedChanged event if its
        ' state actually changes.
        If Not gShowInlineGrammarHelp Then chkCopilotChangesFreq.Checked = False 'it depends on this
    End Sub

    Private Sub chkEliminateProgramClosingWarning_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkEliminateProgramClosingWarning.CheckedChanged
        gEliminateProgramClosingWarning = chkEliminateProgramClosingWarning.Checked
        gAppDataMgr.SetBooleanValue("ELIMINATEPROGRAMCLOSINGWARNING", gEliminateProgramClosingWarning, True)
    End Sub

    Private Sub chkEnableHiddenAcft_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkEnableHiddenAcft.CheckedChanged
        gEnableHiddenAcft = chkEnableHiddenAcft.Checked
        gAppDataMgr.SetBooleanValue("ENABLEHIDDENACFT", gEnableHiddenAcft, True)
    End Sub

    Private Sub chkPauseOnSIMPause_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkPauseOnSIMPause.CheckedChanged
        gPauseOnSIMPause = chkPauseOnSIMPause.Checked
        ' The key is PAUSEWHENSIMPAUSED, which differs from the global's name.
        gAppDataMgr.SetBooleanValue("PAUSEWHENSIMPAUSED", gPauseOnSIMPause, True)
    End Sub

    Private Sub chkDisableAutoDisconnect_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkDisableAutoDisconnect.CheckedChanged
        gDisableAutoDisconnect = chkDisableAutoDisconnect.Checked
        gAppDataMgr.SetBooleanValue("DISABLEAUTODISCONNECT", gDisableAutoDisconnect, True)
    End Sub

    Private Sub chkAllowNegativeScreenLocations_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkAllowNegativeScreenLocations.CheckedChanged
        gAllowNegativeScreenLocations = chkAllowNegativeScreenLocations.Checked
        ' Stored under ALLOWNEGATIVESCREENLOCS; only the flag is saved here.
        gAppDataMgr.SetBooleanValue("ALLOWNEGATIVESCREENLOCS", gAllowNegativeScreenLocations, True)
    End Sub

    Private Sub chkStartOnMainScreen_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkStartOnMainScreen.CheckedChanged
        gStartOnMainScreen = chkStartOnMainScreen.Checked
        gAppDataMgr.SetBooleanValue("STARTONMAINSCREEN", gStartOnMainScreen, True)
    End Sub

    Private Sub chkSilenceConnectTone_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkSilenceConnectTone.CheckedChanged
        gSilenceConnectTone = chkSilenceConnectTone.Checked
        gAppDataMgr.SetBooleanValue("SILENCECONNECTTONE", gSilenceConnectTone, True)
    End Sub

    Private Sub chkReverseComChannels_CheckedChanged(
    ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkReverseComChannels.CheckedChanged
        gReverseComChannels = chkReverseComChannels.Checked
        ' Stored under REVERSECOMCHANNELS as a Boolean.
        gAppDataMgr.SetBooleanValue("REVERSECOMCHANNELS", gReverseComChannels, True)
    End Sub

    Private Sub chkUseDecimal_CheckedChanged(
    ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles chkUseDecimal.CheckedChanged
        gUseDecimalInsteadOfPoint = chkUseDecimal.Checked
        ' Written through SetValue with a Boolean value, unlike the check boxes around it, which
        ' use SetBooleanValue.
        gAppDataMgr.SetValue("USEDECIMAL", gUseDecimalInsteadOfPoint, True)
    End Sub

    Private Sub chkShowCurrrentlyAssignedFreq_CheckedChanged(
        ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkShowCurrrentlyAssignedFreq.CheckedChanged
        ' The control's name has three r's and is used here as it stands.
        gShowCurrentlyAssignedFreq = chkShowCurrrentlyAssignedFreq.Checked
        gAppDataMgr.SetBooleanValue("SHOWASSIGNEDFREQ", gShowCurrentlyAssignedFreq, True)
        ' The event is raised after the global and the stored value are updated, so handlers
        ' receive the new state.
        RaiseEvent ShowAssignedFreqChanged(gShowCurrentlyAssignedFreq)
    End Sub

    Private Sub chkRandomizeSIDSTARs_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkRandomizeSIDSTARs.CheckedChanged

        ' The key is RANDOMIZESIDSSTARS, and the value is stored on every toggle.
        gRandomizeSIDsSTARs = chkRandomizeSIDSTARs.Checked
        gAppDataMgr.SetBooleanValue("RANDOMIZESIDSSTARS", gRandomizeSIDsSTARs, True)

    End Sub

    Private Sub chkRandomizeApproachTypes_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkRandomizeApproachTypes.CheckedChanged


        ' Stored under RANDOMIZEAPPROACHES each time the box changes state.
        gRandomizeApproachTypes = chkRandomizeApproachTypes.Checked
        gAppDataMgr.SetBooleanValue("RANDOMIZEAPPROACHES", gRandomizeApproachTypes, True)


    End Sub

End Class
