' Holds the event handlers for the configuration form's flight-plan folders, ATC behaviour
' switches, aircraft limits, call sign, random voices and X-Plane address settings. Nearly every
' handler follows one path: it reads the control, copies the value into a program-wide g-prefixed
' variable that the rest of the program reads, and then persists it through gAppDataMgr under a
' KEY_ constant so the setting survives a restart. The folder buttons all share the single
' dlgFolders dialog. The airline lookup runs from LoadAirlineCodes into the checked list and then
' into gAirlineCode and gCallSign. The random-voice buttons work on gATCVoices through the
' bsATCRandomVoices binding source. Option Strict Off is needed because several handlers read
' .Name, .ICAO_Code, .VoiceRate and similar members from items typed as Object, which only
' compiles with late binding.
Option Strict Off
Imports System.Xml.Serialization
Imports System.Speech.Synthesis
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Management
Imports System.Security.Cryptography

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    Private Sub btnTERPFolder_Click(sender As Object, e As EventArgs) Handles btnTERPFolder.Click
        ' The dialog is shared by every folder button, so this option is set again on each use
        ' rather than relied on from an earlier call.
        dlgFolders.ShowNewFolderButton = True

        ' On Cancel nothing changes: the label, the global and the stored value all keep their
        ' previous path.
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblTERPFolder.Text = dlgFolders.SelectedPath
            ' The global is taken from the label just set, so it always equals the selected path,
            ' and it is updated before persisting so code reading it sees the new folder at once.
            gTERPFolder = lblTERPFolder.Text
            gAppDataMgr.SetValue(KEY_TERP_FOLDER, gTERPFolder, True)
        End If
    End Sub


    Private Sub btnFlightPlanFolder_Click(sender As Object, e As EventArgs) Handles btnFlightPlanFolder.Click
        dlgFolders.ShowNewFolderButton = True

        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblFlightPlanFolder.Text = dlgFolders.SelectedPath
            gFlightPlanFolder = lblFlightPlanFolder.Text
            gAppDataMgr.SetValue(KEY_FLTPLN_FOLDER, gFlightPlanFolder, True)
        End If
    End Sub

    Private Sub btnFSXFltPlnPath_Click(sender As Object, e As EventArgs) Handles btnFSXFltPlnPath.Click
        ' Same label, then global, then stored-value sequence as the TERP folder button, here for
        ' the FSX flight plan path.
        dlgFolders.ShowNewFolderButton = True

        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblFSXFltPlanPath.Text = dlgFolders.SelectedPath
            gFSXFltPlanPath = lblFSXFltPlanPath.Text
            gAppDataMgr.SetValue(KEY_FSXFLTPLNPATH, gFSXFltPlanPath, True)
        End If
    End Sub
    Private Sub btnP3DFltPlnPath_Click(sender As Object, e As EventArgs) Handles btnP3DFltPlnPath.Click
        dlgFolders.ShowNewFolderButton = True

        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblP3DFltPlanPath.Text = dlgFolders.SelectedPath
            gP3DFltPlanPath = lblP3DFltPlanPath.Text
            gAppDataMgr.SetValue(KEY_P3DFLTPLNPATH, gP3DFltPlanPath, True)
        End If
    End Sub

    Private Sub btnXPlaneFltPlnPath_Click(sender As Object, e As EventArgs) Handles btnXPlaneFltPlnPath.Click
        dlgFolders.ShowNewFolderButton = True

        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblXPlaneFltPlanPath.Text = dlgFolders.SelectedPath
            gXPlaneFltPlanPath = lblXPlaneFltPlanPath.Text
            gAppDataMgr.SetValue(KEY_XPlaneFLTPLNPATH, gXPlaneFltPlanPath, True)
        End If
    End Sub

    ''' <summary>
    ''' Fires on every change, including changes made from code, such as the forced check in
    ''' chkLoadClearedFltPln_CheckedChanged.
    ''' </summary>
    Private Sub chkExportClearedFltPln_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportClearedFltPln.CheckedChanged
        gExportClearedFltPln = chkExportClearedFltPln.Checked
        gAppDataMgr.SetBooleanValue(KEY_EXPORT_CLEARED_FPLN, gExportClearedFltPln, True)
    End Sub

    Private Sub chkUseXPlane11Format_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseXPlane11Format.CheckedChanged
        gUseXPlane11Format = chkUseXPlane11Format.Checked
        gAppDataMgr.SetBooleanValue(KEY_USE_XPLANE11, gUseXPlane11Format, True)
    End Sub

    Private Sub chkLoadClearedFltPln_CheckedChanged(sender As Object, e As EventArgs) Handles chkLoadClearedFltPln.CheckedChanged
        ' Loading a cleared plan requires exporting it, so checking Load also checks Export;
        ' unchecking Load leaves Export as it is.
        If (chkLoadClearedFltPln.Checked) Then
            'they were the same thing
            chkExportClearedFltPln.Checked = True
            gExportClearedFltPln = chkExportClearedFltPln.Checked
            gAppDataMgr.SetBooleanValue(KEY_EXPORT_CLEARED_FPLN, gExportClearedFltPln, True)
        End If

        gLoadClearedFltPln = chkLoadClearedFltPln.Checked
        gAppDataMgr.SetBooleanValue(KEY_LOAD_CLEARED_FPLN, gLoadClearedFltPln, True)
    End Sub

    Private Sub chkP2AProvidesATIS_CheckedChanged(sender As Object, e As EventArgs) Handles chkP2AProvidesATIS.CheckedChanged
        gP2AProvidesATIS = chkP2AProvidesATIS.Checked
        gAppDataMgr.SetBooleanValue(KEY_P2A_PROVIDE_ATIS, gP2AProvidesATIS, True)
    End Sub

    Private Sub chkDisplayNextATCWaypoint_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisplayNextATCWaypoint.CheckedChanged
        gDisplayNextATCWpt = chkDisplayNextATCWaypoint.Checked
        gAppDataMgr.SetBooleanValue(KEY_DISPLAY_NEXT_ATC_WPT, gDisplayNextATCWpt, True)
    End Sub

    Private Sub chkEasyClearanceReadback_CheckedChanged(sender As Object, e As EventArgs) Handles chkEasyClearanceReadback.CheckedChanged
        gEasyClearanceReadback = chkEasyClearanceReadback.Checked
        gAppDataMgr.SetBooleanValue(KEY_EASY_CLEARANCE_READBACK, gEasyClearanceReadback, True)
    End Sub

    Private Sub chkDestinationOnlyTaxiReadbacks_CheckedChanged(sender As Object, e As EventArgs) Handles chkDestinationOnlyTaxiReadbacks.CheckedChanged
        gDestinationOnlyTaxiReadbacks = chkDestinationOnlyTaxiReadbacks.Checked
        gAppDataMgr.SetBooleanValue(KEY_DESTINATION_ONLY_TAXI_READBACKS, gDestinationOnlyTaxiReadbacks, True)
    End Sub

    Private Sub chkInfoActsAsTower_CheckedChanged(sender As Object, e As EventArgs) Handles chkInfoActsAsTower.CheckedChanged
        gInfoActsAsTower = chkInfoActsAsTower.Checked
        gAppDataMgr.SetBooleanValue(KEY_INFO_AS_TOWER, gInfoActsAsTower, True)
    End Sub

    Private Sub chkFSSActsAsTower_CheckedChanged(sender As Object, e As EventArgs) Handles chkFSSActsAsTower.CheckedChanged
        gFSSActsAsTower = chkFSSActsAsTower.Checked
        gAppDataMgr.SetBooleanValue(KEY_FSS_AS_TOWER, gFSSActsAsTower, True)
    End Sub

    ''' <summary>
    ''' Enter runs the lookup; typing alone does not refresh the list.
    ''' </summary>
    Private Sub txtAirlineCode_KeyDown(sender As Object, e As KeyEventArgs) Handles txtAirlineCode.KeyDown
        If e.KeyCode = Keys.Enter Then
            LoadAirlineCodes()
        End If
    End Sub
    ''' <summary>
    ''' The code is upper-cased before matching, so typing "abc" searches for "ABC". The list is
    ''' cleared before the empty check, so an empty box leaves an empty list and keeps the current
    ''' airline globals.
    ''' </summary>
    Private Sub LoadAirlineCodes()
        Dim airlineCode As String = txtAirlineCode.Text.ToUpper
        Dim airlineNamesToDisplay() As Airline

        chklistAirlineSelect.Items.Clear()

        If String.IsNullOrEmpty(airlineCode) Then
            Return
        End If

        ' Matches ICAO_Code exactly; a partial code returns no rows rather than a prefix match.
        airlineNamesToDisplay = (From airline As Airline In modP2ADataGlobal.Airlines
                                Where airline.ICAO_Code = airlineCode).ToArray

        chklistAirlineSelect.Items.AddRange(airlineNamesToDisplay)
        ' Items are Airline objects, so DisplayMember makes the list show each airline's Name
        ' instead of the object's text.
        chklistAirlineSelect.DisplayMember = NameOf(Airline.Name)

        ' With exactly one match it is checked and applied at once. With two or more, nothing is
        ' assigned until the user checks and selects one, which the SelectedIndexChanged handler
        ' then handles.
        If chklistAirlineSelect.Items.Count = 1 Then
            chklistAirlineSelect.SetItemChecked(0, True)
            txtAirlineMfg.Text = chklistAirlineSelect.Items(0).Name
            gAirlineCode = airlineCode
            gCallSign.Airline = chklistAirlineSelect.Items(0)
        End If
    End Sub

    Private Sub chklistAirlineSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chklistAirlineSelect.SelectedIndexChanged
        ' An item counts as chosen only when the selected row is also checked. Selecting an
        ' unchecked row clears the name box and gAirlineCode, and this branch does not assign
        ' gCallSign.Airline.
        If chklistAirlineSelect.CheckedIndices.Contains(chklistAirlineSelect.SelectedIndex) Then
            txtAirlineMfg.Text = chklistAirlineSelect.Items(chklistAirlineSelect.SelectedIndex).Name
            gAirlineCode = chklistAirlineSelect.Items(chklistAirlineSelect.SelectedIndex).ICAO_Code
            gCallSign.Airline = chklistAirlineSelect.SelectedItem
        Else
            txtAirlineMfg.Text = ""
            gAirlineCode = ""
        End If
    End Sub

    ''' <summary>
    ''' Only the Airline option shows the lookup group. When another option is checked, this handler
    ''' hides the group, and that option's own handler sets gCallSign.Type.
    ''' </summary>
    Private Sub rbCST_Airline_CheckedChanged(sender As Object, e As EventArgs) Handles rbCST_Airline.CheckedChanged
        If rbCST_Airline.Checked Then
            gbAirlineLookup.Visible = True
            gCallSign.Type = CallSignType.Airline
        Else
            gbAirlineLookup.Visible = False
        End If
    End Sub

    Private Sub rbCST_GA_CheckedChanged(sender As Object, e As EventArgs) Handles rbCST_GA.CheckedChanged
        If rbCST_GA.Checked Then
            gCallSign.Type = CallSignType.GA
        End If
    End Sub

    Private Sub rbCST_Military_CheckedChanged(sender As Object, e As EventArgs) Handles rbCST_Military.CheckedChanged
        If rbCST_Military.Checked Then
            gCallSign.Type = CallSignType.Military
        End If
    End Sub

    ''' <summary>
    ''' Validated runs when focus leaves the control with an accepted value; the Me_VisibleChanged
    ''' handler also forces it when the form is hidden.
    ''' </summary>
    Private Sub numMaxCrosswind_Validated(sender As Object, e As EventArgs) Handles numMaxCrosswind.Validated
        gAcftMaxCrosswind = numMaxCrosswind.Value
        gAppDataMgr.SetValue(KEY_ACFT_CROSSWIND, gAcftMaxCrosswind, True)
    End Sub

    Private Sub numMaxTailwind_Validated(sender As Object, e As EventArgs) Handles numMaxTailwind.Validated
        gAcftMaxTailwind = numMaxTailwind.Value
        gAppDataMgr.SetValue(KEY_ACFT_TAILWIND, gAcftMaxTailwind, True)
    End Sub

    ''' <summary>
    ''' The runway lengths are saved only through Validated, while crosswind and tailwind can also
    ''' be saved with Enter through the KeyDown handlers below.
    ''' </summary>
    Private Sub numMinTakeoffRwyLength_Validated(sender As Object, e As EventArgs) Handles numMinTakeoffRwyLength.Validated
        gAcftMinTakeoffRwyLength = numMinTakeoffRwyLength.Value
        gAppDataMgr.SetValue(KEY_ACFT_MIN_TAKEOFF_RWY, gAcftMinTakeoffRwyLength, True)
    End Sub

    Private Sub numMinLandingRwyLength_Validated(sender As Object, e As EventArgs) Handles numMinLandingRwyLength.Validated
        gAcftMinLandingRwyLength = numMinLandingRwyLength.Value
        gAppDataMgr.SetValue(KEY_ACFT_MIN_LANDING_RWY, gAcftMinLandingRwyLength, True)
    End Sub

    ''' <summary>
    ''' Enter saves the crosswind at once, without waiting for focus to leave the control.
    ''' </summary>
    Private Sub numMaxCrosswind_KeyDown(sender As Object, e As KeyEventArgs) Handles numMaxCrosswind.KeyDown
        If e.KeyCode = Keys.Enter Then
            gAcftMaxCrosswind = numMaxCrosswind.Value
            gAppDataMgr.SetValue(KEY_ACFT_CROSSWIND, gAcftMaxCrosswind, True)
        End If
    End Sub

    Private Sub numMaxTailwind_KeyDown(sender As Object, e As KeyEventArgs) Handles numMaxTailwind.KeyDown
        If e.KeyCode = Keys.Enter Then
            gAcftMaxTailwind = numMaxTailwind.Value
            gAppDataMgr.SetValue(KEY_ACFT_TAILWIND, gAcftMaxTailwind, True)
        End If
    End Sub

    ''' <summary>
    ''' When the form is hidden, ValidateChildren runs validation on the child controls, so a value
    ''' typed into a numeric box but never committed still reaches its Validated handler and is
    ''' saved. The returned result is not used.
    ''' </summary>
    Private Sub Me_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Not Me.Visible Then
            Dim ret As Boolean = Me.ValidateChildren
        End If
    End Sub


    ''' <summary>
    ''' The setting is persisted first, then the hardware id and license key labels are shown or
    ''' hidden to match.
    ''' </summary>
    Private Sub chkHideLicenseInfo_CheckedChanged(sender As Object, e As EventArgs) Handles chkHideLicenseInfo.CheckedChanged
        gHideLicenseInfo = chkHideLicenseInfo.Checked
        gAppDataMgr.SetBooleanValue(KEY_HIDE_LICENSE_INFO, gHideLicenseInfo, True)
        If gHideLicenseInfo Then
            lblHardwareId.Visible = False
            lblLicenseKey.Visible = False
        Else
            lblHardwareId.Visible = True
            lblLicenseKey.Visible = True

        End If
    End Sub

    Private Sub chkPronounceWhinds_CheckedChanged(sender As Object, e As EventArgs) Handles chkPronounceWhinds.CheckedChanged
        gPronounceWhinds = chkPronounceWhinds.Checked
        gAppDataMgr.SetBooleanValue(KEY_PRONOUNCE_WHINDS, gPronounceWhinds, True)
    End Sub

    Private Sub chkLaunchSpeechAssistantAsChildWindow_CheckedChanged(sender As Object, e As EventArgs) Handles chkLaunchSpeechAssistantAsChildWindow.CheckedChanged
        gLaunchSpeechAssistantAsChildWindow = chkLaunchSpeechAssistantAsChildWindow.Checked
        gAppDataMgr.SetBooleanValue(KEY_LAUNCH_SPEECHASSISTANT_ASCHILDWINDOW, gLaunchSpeechAssistantAsChildWindow, True)
    End Sub
    Private Sub chkConversationTextFileEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkConversationTextFileEnabled.CheckedChanged
        gConversationTextFileEnabled = chkConversationTextFileEnabled.Checked
        gAppDataMgr.SetBooleanValue(KEY_CONVERSATION_TEXT_FILE_ENABLED, gConversationTextFileEnabled, True)
    End Sub

    Private Sub btnConversationTextFilePath_Click(sender As Object, e As EventArgs) Handles btnConversationTextFilePath.Click
        ' Offers text files first, with Conversations.txt as the default name; the chosen full
        ' path is stored only on OK.
        dlgSave.Filter = "TXT (*.txt)|*.txt|All files (*.*)|*.*"
        dlgSave.FileName = "Conversations.txt"

        If dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblConversationTextFilePath.Text = dlgSave.FileName
            gConversationTextFilePath = lblConversationTextFilePath.Text
            gAppDataMgr.SetValue(KEY_CONVERSATION_TEXT_FILE_PATH, gConversationTextFilePath, True)
        End If
    End Sub

    Private Sub btnTERPSPDFFileFolderPath_Click(sender As Object, e As EventArgs) Handles btnTERPSPDFFileFolderPath.Click
        dlgFolders.ShowNewFolderButton = True

        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then
            lblTERPSPDFFileFolderPath.Text = dlgFolders.SelectedPath
            gTERPSPDFFileFolderPath = lblTERPSPDFFileFolderPath.Text
            gAppDataMgr.SetValue(KEY_TERPS_PDF_FILE_FOLDER, gTERPSPDFFileFolderPath, True)
        End If

    End Sub

    Private Sub chkMatchSIMRwy_CheckedChanged(sender As Object, e As EventArgs) Handles chkMatchSIMRwy.CheckedChanged
        gMatchSIMRwy = chkMatchSIMRwy.Checked
        gAppDataMgr.SetBooleanValue(KEY_MATCH_SIM_RWY, gMatchSIMRwy, True)
    End Sub


    ''' <summary>
    ''' Runs only when both the listener and its controller exist. It sets up an ILS approach to the
    ''' destination airport's active arrival runway, passing empty strings for rwy and msg.
    ''' </summary>
    Private Sub btnTestArrival_Click(sender As Object, e As EventArgs) Handles btnTestArrival.Click
        If gATCListener IsNot Nothing Then
            If gATCListener.ATCController IsNot Nothing Then
                Dim rwy As String = ""
                Dim msg As String = ""
                gATCListener.ATCController.SetUpILSApproach(rwy, msg, gGPSFlightPlan.DestinationAirport.ActiveArrivalRunway, True, True)
            End If
        End If
    End Sub

    Private Sub btnAddRandomVoice_Click(sender As Object, e As EventArgs) Handles btnAddRandomVoice.Click
        ' The new voice starts with an empty name, rate 0 and volume 75, and the editor opens at
        ' this form's location.
        Dim diag As New frmRandomVoiceEdit() With {
            .ActiveVoice = New ATCVoice With {.Name = "", .VoiceRate = 0, .VoiceVolume = 75},
            .StartPosition = FormStartPosition.Manual,
            .Location = Me.Location}
        Dim ret As DialogResult

        ret = diag.ShowDialog(Me)
        If ret = Windows.Forms.DialogResult.OK Then
            ' The binding source is refreshed only on OK, so a cancelled add leaves the voice list
            ' display unchanged.
            bsATCRandomVoices.ResetBindings(False)
        End If
    End Sub

    Private Sub btnEditRandomVoice_Click(sender As Object, e As EventArgs) Handles btnEditRandomVoice.Click
        Dim diag As New frmRandomVoiceEdit()
        Dim ret As DialogResult

        ' The selected voice object itself is passed to the editor, not a copy made here; no
        ' binding refresh follows the dialog.
        diag.ActiveVoice = cbRandomVoiceNames.SelectedItem
        diag.StartPosition = FormStartPosition.Manual
        diag.Location = Me.Location

        ret = diag.ShowDialog(Me)

    End Sub

    Private Sub btnDeleteRandomVoice_Click(sender As Object, e As EventArgs) Handles btnDeleteRandomVoice.Click
        Dim voice As ATCVoice
        Dim ret As Boolean

        ' Finds the first voice whose Name equals the selected one, so when several voices share a
        ' name only the first is removed.
        voice = (From v As ATCVoice In gATCVoices.Voices
                Where v.Name = cbRandomVoiceNames.SelectedItem.Name).FirstOrDefault

        If voice IsNot Nothing Then
            ret = gATCVoices.Voices.Remove(voice)
            ' The file name is relative, so it is written in the process's current working
            ' directory. The list is saved before the bindings refresh.
            gATCVoices.Save("ATCVoices.xml")
            bsATCRandomVoices.ResetBindings(False)
        End If

    End Sub

    Private Sub btnTestRandomVoice_Click(sender As Object, e As EventArgs) Handles btnTestRandomVoice.Click
        Dim str As Object

        ' Nothing is spoken when no voice is selected.
        If cbRandomVoiceNames.SelectedItem IsNot Nothing Then
            str = cbRandomVoiceNames.SelectedItem.Name
            ' The voice's own volume is multiplied by the global gVolume, so a voice at 75 plays
            ' at 75 times gVolume.
            SpeakPhrase("Hello, my name is " & str & ".", cbRandomVoiceNames.SelectedItem.VoiceRate, cbRandomVoiceNames.SelectedItem.VoiceVolume * gVolume, cbRandomVoiceNames.SelectedItem.VoiceName, True, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Clears the box and stores an empty file name; no global variable is updated in this handler.
    ''' </summary>
    Private Sub btnClearRadioBackgroundFIleName_Click(sender As Object, e As EventArgs) Handles btnClearRadioBackgroundFIleName.Click
        txtRadioBackgroundFileName.Clear()
        gAppDataMgr.SetValue(KEY_RADIO_BACKGROUND_FILENAME, "", True)
    End Sub

    Private Sub btnSaveXPIPAddress_Click(sender As Object, e As EventArgs) Handles btnSaveXPIPAddress.Click
        ' An invalid address keeps both gXPIPAddress and the stored value unchanged; the text box
        ' still shows the rejected entry.
        If Not ValidateIPv4(txtXPHostIPAddress.Text) Then
            Dim ret As DialogResult = MessageBox.Show(Me, "Invalid IP Address - value not changed", "Invalid entry", MessageBoxButtons.OK)
        Else
            gXPIPAddress = txtXPHostIPAddress.Text
            gAppDataMgr.SetValue(KEY_XPLANE_IP_ADDRESS, gXPIPAddress, True)
        End If
    End Sub
End Class
