' Fills the configuration form's controls from the program's global settings when it opens, and
' writes some of those settings back as the user edits them. The load handler subscribes to global
' events first, so later weather-source and call-sign changes reload the matching controls. It
' then copies globals into controls and calls a series of Load* helpers, several of which call
' each other. The marshalling helpers re-run a control update on the UI thread when called from
' another thread. The Validated handlers parse the AGL text boxes back into globals and store them
' through gAppDataMgr.
Imports P2A2021
Imports System.Threading

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before UIAction is called, because UIAction sends every action through this
    ''' context.
    ''' </summary>
    Public Property SynchContext As WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Send is synchronous: the caller waits until the action has run on the context's thread. The
    ''' action receives the control typed as a plain Control, whatever T is.
    ''' </summary>
    Public Sub UIAction(Of T As System.Windows.Forms.Control)(ByVal control As T, ByVal Action As System.Action(Of System.Windows.Forms.Control))
        SynchContext.Send(New SendOrPostCallback(Sub() Action(control)), Nothing)
    End Sub

    ''' <summary>
    ''' Raised through modP2AGlobals.gUpdatedWeatherSource, so the weather radio buttons follow a
    ''' weather source changed elsewhere while the form is open.
    ''' </summary>
    Private Sub gUpdatedWeatherSource_Handler()
        LoadWxSettings()
    End Sub

    ''' <summary>
    ''' Rebuilds the call-sign controls from the global gCallSign rather than from the argument.
    ''' </summary>
    Private Sub gCallSignChanged_Handler(ByVal newCallSign As CallSign)
        LoadCallSign()
    End Sub

    ''' <summary>
    ''' p2aUpdateMonitor.Load runs first because the hardware id and license key are read from it a
    ''' few lines later.
    ''' </summary>
    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        p2aUpdateMonitor.Load()
        AddHandler modP2AEventGlobal.SpeechOutputKeyPressed, AddressOf SpeechOutputKeyPressed
        AddHandler modP2AEventGlobal.CopilotRespondToRadioButtonPressed, AddressOf CopilotRespondToRadioBtn_Checked
        AddHandler modP2AGlobals.gUpdatedWeatherSource, AddressOf gUpdatedWeatherSource_Handler
        AddHandler modP2AEventGlobal.gCallSignChanged, AddressOf gCallSignChanged_Handler

        txtXPHostIPAddress.Text = gXPIPAddress
        chkUseXP115Traffic.Checked = gUseXP115Traffic
        lblXP115RootDir.Text = gXP115RootDir
        bsATCRandomVoices.DataSource = gATCVoices.Voices
        ' The hardware id is trimmed before display; the license key is shown exactly as stored.
        lblHardwareId.Text = p2aUpdateMonitor.GetProperty(p2aUpdateMonitor.kHardwareValue).Trim
        lblLicenseKey.Text = p2aUpdateMonitor.GetProperty(p2aUpdateMonitor.kLicenseKeyValue)
        chkStayCenteredWhenZooming.Checked = gStayCenteredOnZoom
        chkRandomizeChatterOrder.Checked = gRandomizeChatterOrder
        chkPlayChatter.Checked = gPlayChatter
        numChatterVolume.Value = gChatterVolume
        numMaxChatterPause.Value = gMaxChatterPause
        numMinChatterPause.Value = gMinChatterPause
        ' Enum.GetNames returns the names in order of their underlying values, so a list index
        ' lines up with a value when the values run 0, 1, 2.
        cbUnitsOfMeasure.DataSource = System.Enum.GetNames(GetType(InternationalUnitValue))
        ' Values below 3 select that list position directly, for example 2 selects the third name;
        ' 3 or more falls back to the first entry.
        If gUnitsOfMeasure < 3 Then cbUnitsOfMeasure.SelectedIndex = gUnitsOfMeasure Else cbUnitsOfMeasure.SelectedIndex = 0

        ' Order matters here: LoadInvisibleFeatures also calls LoadCallSign, LoadWxSettings and
        ' LoadChatterRegions, so those controls are filled before the airline-lookup check at the
        ' end.
        LoadACDatasets()
        LoadAircraftSettings()
        LoadMapSettings()
        LoadWindowSettings()
        chkMinimizeToTaskBar.Checked = gMinimizeToTaskBar
        chkMiniBtnToTaskbar.Checked = gMinimizeBtnToTaskBar
        chkHotKeysRequireFocus.Checked = gHotKeysRequireFocus
        LoadHotKeySettings()
        LoadJoystickSettings()
        LoadAudioSettings()
        LoadSimulatorSettings()
        LoadTrafficSettings()
        LoadInvisibleFeatures()
        LoadVoiceSettings()
        LoadSpeechRecognitionSettings()
        LoadRadioSettings()
        LoadCopilotSettings()

        ' The selected device is set after the data source, because assigning DataSource resets
        ' the selection.
        cbSpeechOutputDevice.DataSource = SpeechOutputDeviceNames
        cbSpeechOutputDevice.SelectedItem = gSpeechOutputDeviceName

        ' Reads the radio button that LoadCallSign set earlier in this handler, so the airline
        ' lookup group appears only for an airline call sign.
        If rbCST_Airline.Checked = True Then
            gbAirlineLookup.Visible = True
        Else
            gbAirlineLookup.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' When called off the UI thread, it re-invokes itself through Invoke with the same arguments,
    ''' and the second call takes the Else branch. Invoke blocks until the label is set, and its
    ''' return value is not used.
    ''' </summary>
    Private Sub SetLabelText(ByVal value As String, ByVal lbl As System.Windows.Forms.Label)
        If lbl.InvokeRequired Then
            Dim result As Object = lbl.Invoke(New SetLabelTextCallback(AddressOf SetLabelText), New Object() {value, lbl})
        Else
            lbl.Text = value
        End If
    End Sub

    ''' <summary>
    ''' Takes the text box first and the value second, the reverse of SetLabelText. The object array
    ''' passed to Invoke must follow each method's own parameter order.
    ''' </summary>
    Private Sub SetTextBoxText(ByVal txt As System.Windows.Forms.TextBox, ByVal value As String)
        If txt.InvokeRequired Then
            Dim result As Object = txt.Invoke(New SetTextBoxTextCallback(AddressOf SetTextBoxText), New Object() {txt, value})
        Else
            txt.Text = value
        End If
    End Sub

    ''' <summary>
    ''' Reached from form load through LoadInvisibleFeatures and from gCallSignChanged. It selects
    ''' the call-sign type radio button and copies the call-sign fields into their boxes.
    ''' </summary>
    Public Sub LoadCallSign()

        'don't reload the call sign if it hasn't been set yet
        If Not gCallSign Is Nothing Then

            Select Case gCallSign.Type

                ' For an airline call sign with an empty code, the code box is cleared and
                ' LoadAirlineCodes still runs once.
                Case CallSignType.Airline

                    rbCST_Airline.Checked = True

                    txtAirlineCode.Text = gCallSign.AirlineCode

                    LoadAirlineCodes()

                Case CallSignType.Military

                    rbCST_Military.Checked = True

                Case Else

                    rbCST_GA.Checked = True

            End Select

            ' Heavy flag, call sign and flight/tail number are copied for every type, not only for
            ' airline call signs.
            chkHeavy.Checked = gCallSign.IsHeavy

            txtAirlineMfg.Text = gCallSign.Call_Sign

            txtFlightTailNumber.Text = gCallSign.FlightTailNumber

            ' Runs for any type with a non-empty airline code. An airline call sign that has a
            ' code therefore sets the box again and runs LoadAirlineCodes a second time.
            If Not String.IsNullOrEmpty(gCallSign.AirlineCode) Then

                txtAirlineCode.Text = gCallSign.AirlineCode

                LoadAirlineCodes()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the advanced settings from globals. NumericUpDown.Value throws
    ''' ArgumentOutOfRangeException if a global falls outside the control's Minimum and Maximum.
    ''' </summary>
    Private Sub LoadInvisibleFeatures()
        LoadCallSign()

        'display a deactivate button?
        btnDeactivate.Visible = gDeactivateVisible
        numGoAroundDistance.Value = CType(gGoAroundDistance, Decimal)
        txtVFRPatternSizeAdjustment.Text = CStr(gVFRPatternSizeAdjustment)

        txtDirectToPause.Text = CStr(gDirectToPauseSeconds)
        txtAllowedCourseDeviation.Text = CStr(gAllowedCourseDeviation)

        txtATCCenterRadius.Text = CStr(gATCCenterRadius)
        txtTowerRadius.Text = CStr(gTowerRadius)
        txtControllerNameRadius.Text = CStr(gControllerNameRadius)
        txtDepartureRadius.Text = CStr(gDepartureRadius)
        txtApproachRadius.Text = CStr(gApproachRadius)
        txtAllowedAltVar.Text = CStr(gAltVar)
        txtAcceptableVS.Text = CStr(gAltChgRate)
        txtHeadingWarningInterval.Text = CStr(gHeadingWarningInterval)
        txtAltWarningInterval.Text = CStr(gAltWarningInterval)
        txtClimbDescentWarningInterval.Text = CStr(gClimbDescentWarningInterval)
        txtOffCourseWarningInterval.Text = CStr(gOffCourseWarningInterval)
        txtAllowedHeadingVariance.Text = CStr(gHdgVar)

        'Weather and Wind
        txtVFRSquawkCode.Text = CStr(gVFRSquawkCode)
        numWxRefreshTime.Value = CType(gWXRefreshTime, Decimal)

        txtMaxNearbyWeatherDistance.Text = CStr(gMaxNearbyWxDist)
        numMaxCrosswind.Value = CType(gAcftMaxCrosswind, Decimal)
        numMaxTailwind.Value = CType(gAcftMaxTailwind, Decimal)

        lblConversationTextFilePath.Text = gConversationTextFilePath
        lblTERPSPDFFileFolderPath.Text = gTERPSPDFFileFolderPath
        chkConversationTextFileEnabled.Checked = gConversationTextFileEnabled
        chkConversationFileNewOnStartup.Checked = gConversationFileNewOnStartup
        chkLaunchSpeechAssistantAsChildWindow.Checked = gLaunchSpeechAssistantAsChildWindow

        chkPronounceWhinds.Checked = gPronounceWhinds
        ' This later assignment decides the button's final visibility, replacing the
        ' gDeactivateVisible value set earlier.
        btnDeactivate.Visible = gShowDeactivateButton
        chkHideLicenseInfo.Checked = gHideLicenseInfo
        numMinTakeoffRwyLength.Value = gAcftMinTakeoffRwyLength
        numMinLandingRwyLength.Value = gAcftMinLandingRwyLength
        numOnFinalSeparationSecs.Value = AITrafficFinalSeparationSeconds
        ' Hides both the hardware id and the license key labels together when the hide option is
        ' set.
        If gHideLicenseInfo Then
            lblHardwareId.Visible = False
            lblLicenseKey.Visible = False
        Else
            lblHardwareId.Visible = True
            lblLicenseKey.Visible = True
        End If
        chkForcePilotRunwaySelection.Checked = gForcePilotRunwaySelect
        chkUseRandomVoices.Checked = gUseRandomVoices
        chkDisplayRandomVoiceAssignments.Checked = gDisplayRandomVoiceAssignments
        chkAutoLoadRecommendedProcedures.Checked = gAutoLoadRecommendedProcedures
        ' chkRandomizeSIDSTARs is assigned again further down from gRandomizeSIDsSTARs, and that
        ' later value is what the user sees.
        chkRandomizeSIDSTARs.Checked = gSetTODManually

        chkIgnoreAvionicsSwitch.Checked = gIgnoreAvionicsSwitch
        chkIgnoreBatterySwitch.Checked = gIgnoreBatterySwitch
        chkEliminateProgramClosingWarning.Checked = gEliminateProgramClosingWarning
        chkEnableHiddenAcft.Checked = gEnableHiddenAcft
        chkDisableAutoDisconnect.Checked = gDisableAutoDisconnect
        chkAllowNegativeScreenLocations.Checked = gAllowNegativeScreenLocations
        chkStartOnMainScreen.Checked = gStartOnMainScreen

        chkSilenceConnectTone.Checked = gSilenceConnectTone
        chkCalcSafeEnRouteAltitudes.Checked = gCalcSafeEnRouteAltitudes
        chkOnlyDisplayAIRACDataAirports.Checked = gOnlyDisplayAIRACDataAirports
        chkIgnoreBearingBasedAltitudes.Checked = gIgnoreBearingBasedAltitudes
        chkIgnoreAirwayAltitudeRestrictions.Checked = gIgnoreAirwayAltitudeRestrictions
        chkIgnoreSIDAltitudeRestrictions.Checked = gIgnoreSIDAltitudeRestrictions

        chkPauseOnSIMPause.Checked = gPauseOnSIMPause
        LoadWxSettings()
        lblXplaneRootWxFolder.Text = gXplaneRootWXFolder
        lblASNWeatherFolder.Text = gASNWeatherFolder
        lblOPUSWeatherFolder.Text = gOPUSWeatherFolder
        lblFSGlobalRealWxFolder.Text = gFSGRWFolder
        lblREXWxFolder.Text = gREXWeatherFolder
        lblTERPFolder.Text = gTERPFolder
        lblFlightPlanFolder.Text = gFlightPlanFolder

        lblXPlaneFltPlanPath.Text = gXPlaneFltPlanPath
        lblFSXFltPlanPath.Text = gFSXFltPlanPath
        lblP3DFltPlanPath.Text = gP3DFltPlanPath
        chkLoadClearedFltPln.Checked = gLoadClearedFltPln
        chkExportClearedFltPln.Checked = gExportClearedFltPln
        chkUseXPlane11Format.Checked = gUseXPlane11Format
        chkP2AProvidesATIS.Checked = gP2AProvidesATIS
        chkDisplayNextATCWaypoint.Checked = gDisplayNextATCWpt
        chkDestinationOnlyTaxiReadbacks.Checked = gDestinationOnlyTaxiReadbacks
        chkEasyClearanceReadback.Checked = gEasyClearanceReadback

        chkInfoActsAsTower.Checked = gInfoActsAsTower
        chkFSSActsAsTower.Checked = gFSSActsAsTower
        chkShowGrammarHelp.Checked = gShowInlineGrammarHelp
        chkMatchSIMRwy.Checked = modP2ADataGlobal.gMatchSIMRwy
        chkReverseComChannels.Checked = gReverseComChannels

        chkUseDecimal.Checked = gUseDecimalInsteadOfPoint
        chkATCAssignsSTARs.Checked = gATCAssignsSTARs
        chkForceSTARAssignment.Checked = gForceSTARAssignment
        chkRandomizeSIDSTARs.Checked = gRandomizeSIDsSTARs
        chkRandomizeApproachTypes.Checked = gRandomizeApproachTypes
        chkATCAssignsApproaches.Checked = gATCAssignsApproaches
        chkShowCurrrentlyAssignedFreq.Checked = gShowCurrentlyAssignedFreq
        chkATCAssignsSIDs.Checked = gATCAssignSIDs
        chkExportSIDSTARWaypoints.Checked = gExportSIDSTARWaypoints
        chkATCIgnoresSpeedLimits.Checked = gATCIgnoresSpeedLimits
        chkATCIgnoresAltitudeSpeedLimit.Checked = gATCIgnoresAltitudeSpeedLimit
        chkATCAssignsSquawkCodes.Checked = gATCAssignsSquawkCodes

        ' Clamped to 10–90 seconds before display. For example, 5 shows as 10, 120 shows as 90,
        ' and 45 is kept.
        numAltitudeChangeLeadTimeSecs.Value = CType(Math.Min(Math.Max(10, gAltitudeChangeLeadTimeSec), 90), Decimal)
        ' Distances below 0.5 show as 0.5; for example, 0.2 becomes 0.5 and 1.5 is kept.
        numVectorLegDist.Value = CType(Math.Max(0.5, gVectorLegDistance), Decimal)
        ' Same idea with a floor of 0.25; for example, 0 shows as 0.25.
        numExtendedFinalDist.Value = CType(Math.Max(0.25, gVectorExtFinalDist), Decimal)
        chkCopilotChangesFreq.Checked = gCopilotChangesFrequencies
        chkCopilotRespondsToRadio.Checked = gCopilotRespondsToRadio
        chkCopilotChangesXPDR.Checked = gCopilotChangesXPDR

        txtMinEnRouteAGL.Text = CStr(gMinEnrouteAGL)
        txtMinApproachAGL.Text = CStr(gMinApproachAGL)
        txtVFRPatternAGL.Text = CStr(gVFRPatternAGL)
        txtIFRPatternAGL.Text = CStr(gIFRPatternAGL)
        LoadChatterRegions()
    End Sub

    ''' <summary>
    ''' The base folder is the app-data "SoundDirectory" value, or gSoundDirectory when that is
    ''' empty. Each subfolder of the resolved atc folder becomes one region entry.
    ''' </summary>
    Public Sub LoadChatterRegions()
        Dim regionsDir As String
        Dim customDir As String = gAppDataMgr.GetValue("SoundDirectory", "")
        If String.IsNullOrEmpty(customDir) Then customDir = gSoundDirectory
        regionsDir = customDir
        ' With base D:\Snd: if D:\Snd\std\atc exists, that folder is used. If neither
        ' D:\Snd\std\atc nor D:\Snd\standard\atc exists, the path becomes D:\Snd\standard\std\atc.
        ' If only D:\Snd\standard\atc exists, D:\Snd\std\atc is used and does not exist, so the
        ' list shows "None".
        If Not System.IO.Directory.Exists(regionsDir & "\std\atc") Then
            If Not System.IO.Directory.Exists(regionsDir & "\standard\atc") Then
                regionsDir &= "\standard"
            End If
        End If
        regionsDir &= "\std\atc"
        ' Cleared first so that calling this again does not add the regions twice.
        cbChatterRegion.Items.Clear()
        If System.IO.Directory.Exists(regionsDir) Then
            Dim regionsAvailable() As String = System.IO.Directory.GetDirectories(regionsDir)
            If regionsAvailable.Count = 0 Then
                cbChatterRegion.Items.Add("None")
            Else
                For Each item As String In regionsAvailable
                    ' Keeps only the last path segment, so "D:\Snd\std\atc\Boston ARTCC" is listed
                    ' as "Boston ARTCC".
                    cbChatterRegion.Items.Add(item.Substring(item.LastIndexOf("\") + 1))
                Next
            End If

        Else
            cbChatterRegion.Items.Add("None")
        End If
        ' The saved region is selected by name, with "Boston ARTCC" used when no default is
        ' stored.
        If Not String.IsNullOrEmpty(gDefaultChatterRegion) Then
            cbChatterRegion.SelectedItem = gDefaultChatterRegion
        Else
            cbChatterRegion.SelectedItem = "Boston ARTCC"
        End If

    End Sub

    ''' <summary>
    ''' Checks the radio button that matches gCurWxSource. A value matching none of the six
    ''' constants leaves the buttons as they were.
    ''' </summary>
    Public Sub LoadWxSettings()
        Select Case gCurWxSource
            Case kSIM_Weather
                Me.rbSIMWx.Checked = True

            Case kASN_Weather
                Me.rbASNWx.Checked = True

            Case kFSGR_Weather
                Me.rbFSGRWx.Checked = True

            Case kNOAA_Weather
                Me.rbNOAAWx.Checked = True

            Case kOPUS_Weather
                Me.rbOPUSWx.Checked = True

            Case kREX_Weather
                Me.rbREXWx.Checked = True

        End Select
    End Sub

    ''' <summary>
    ''' Val reads the leading numeric part of the text, so "1500ft" gives 1500 and "abc" gives 0.
    ''' The parsed value is stored under the global's own name and then the settings are saved.
    ''' </summary>
    Private Sub txtMinEnRouteAGL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinEnRouteAGL.Validated
        'validate, and save
        gMinEnrouteAGL = Val(txtMinEnRouteAGL.Text)
        gAppDataMgr.SetValue(NameOf(gMinEnrouteAGL), CStr(gMinEnrouteAGL), True)
        gAppDataMgr.SaveAppSettings()
    End Sub

    Private Sub txtMinApproachAGL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinApproachAGL.Validated
        'validate, and save
        gMinApproachAGL = Val(txtMinApproachAGL.Text)
        gAppDataMgr.SetValue(NameOf(gMinApproachAGL), CStr(gMinApproachAGL), True)
        gAppDataMgr.SaveAppSettings()
    End Sub

    ''' <summary>
    ''' Only SetValue is called here, unlike the two handlers above, which also call
    ''' SaveAppSettings.
    ''' </summary>
    Private Sub txtVFRPatternAGL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVFRPatternAGL.Validated
        gVFRPatternAGL = Val(txtVFRPatternAGL.Text)
        gAppDataMgr.SetValue(NameOf(gVFRPatternAGL), CStr(gVFRPatternAGL), True)
    End Sub 'txtVFRPatternAGL_Validated

    ''' <summary>
    ''' Parses and stores the IFR pattern altitude the same way as the VFR handler, also without a
    ''' SaveAppSettings call.
    ''' </summary>
    Private Sub txtIFRPatternAGL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIFRPatternAGL.Validated
        gIFRPatternAGL = Val(txtIFRPatternAGL.Text)
        gAppDataMgr.SetValue(NameOf(gIFRPatternAGL), CStr(gIFRPatternAGL), True)
    End Sub
End Class
