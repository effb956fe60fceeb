' Fills the configuration form's voice, speech-rate, volume and silence-timeout controls from
' shared globals and the app-data store, and writes changes made on the form back to both. All
' voice combo boxes share one cached list of installed voice names, and each station's saved voice
' is selected from it; when no voice is saved and exactly one voice is installed, that voice is
' saved and selected. The event handlers copy a control's value into its global and persist it
' through gAppDataMgr.SetValue. Where relevant, they also have the active listener reload its
' recognition settings, or set gForceWxUpdate so that weather is fetched again.
#Region "Imports"

Imports System.Data.SqlClient
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports System.ServiceProcess

#End Region

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one fixed pattern per station: add the voice names, choose the selection, then load
    ''' that station's speech rate and volume. Station keys read from the store here include
    ''' ClearanceDeliveryVoice, TowerVoice and DestinationTowerVoice. Pilot and ATIS instead read
    ''' their names from globals.
    ''' </summary>
    Public Sub LoadVoiceSettings()

        Dim sTemp As String

        ' The installed-voice list is fetched only when it is Nothing or empty, so later calls
        ' reuse the cached list. If the fetch still returns no voices, every station falls through
        ' to the Else branch with no selection.
        If gInstalledVoiceNames Is Nothing OrElse gInstalledVoiceNames.Count = 0 Then
            gInstalledVoiceNames = GetInstalledVoiceNames()
        End If

        ' AddRange appends rather than replaces, so the combo box must start empty or the names
        ' appear twice. ToArray gives the object array that AddRange takes.
        cbClearanceDeliveryVoices.Items.AddRange(gInstalledVoiceNames.ToArray())

        ' The empty default means a missing key and a key saved as an empty string are treated the
        ' same: as "no voice chosen yet".
        sTemp = gAppDataMgr.GetValue("ClearanceDeliveryVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            ' SelectedItem picks the entry equal to the saved name, so the stored string must
            ' match an installed voice name exactly.
            cbClearanceDeliveryVoices.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            ' With exactly one installed voice there is nothing to choose, so that voice is
            ' written to the store as well as selected. The next load then takes the saved-name
            ' branch instead of this one.
            gAppDataMgr.SetValue("ClearanceDeliveryVoice", gInstalledVoiceNames.Item(0), True)
            cbClearanceDeliveryVoices.SelectedIndex = 0
        Else
            ' Reached with two or more voices and none saved, or with no voices at all. Index -1
            ' leaves the box blank so the user must pick a voice.
            cbClearanceDeliveryVoices.SelectedIndex = -1
        End If
        ' NumericUpDown.Value throws ArgumentOutOfRangeException for a value outside
        ' Minimum..Maximum. These globals are assigned without clamping, so they must already lie
        ' within each control's range.
        numSpeedClrDel.Value = gSpeechRateClrDel
        numClrDelVol.Value = gClrDelVolume

        cbFSSVoices.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("FSSVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbFSSVoices.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("FSSVoice", gInstalledVoiceNames.Item(0), True)
            cbFSSVoices.SelectedIndex = 0
        Else
            cbFSSVoices.SelectedIndex = -1
        End If
        numSpeedFSS.Value = gSpeechRateFSS
        numFSSVol.Value = gFSSVolume

        cbUnicomVoices.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("UnicomVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbUnicomVoices.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("UnicomVoice", gInstalledVoiceNames.Item(0), True)
            cbUnicomVoices.SelectedIndex = 0
        Else
            cbUnicomVoices.SelectedIndex = -1
        End If
        numSpeedUnicom.Value = gSpeechRateUnicom
        numUnicomVol.Value = gUnicomVolume

        cbGroundVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("GroundVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbGroundVoice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("GroundVoice", gInstalledVoiceNames.Item(0), True)
            cbGroundVoice.SelectedIndex = 0
        Else
            cbGroundVoice.SelectedIndex = -1
        End If
        numSpeedGround.Value = gSpeechRateGround
        numGndVol.Value = gGndVolume

        cbTowerVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("TowerVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbTowerVoice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("TowerVoice", gInstalledVoiceNames.Item(0), True)
            cbTowerVoice.SelectedIndex = 0
        Else
            cbTowerVoice.SelectedIndex = -1
        End If
        numSpeedTower.Value = gSpeechRateTower
        numTwrVol.Value = gTwrVolume

        cbDepartureVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("DepartureVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbDepartureVoice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("DepartureVoice", gInstalledVoiceNames.Item(0), True)
            cbDepartureVoice.SelectedIndex = 0
        Else
            cbDepartureVoice.SelectedIndex = -1
        End If
        numSpeedDeparture.Value = gSpeechRateDeparture
        numDepVol.Value = gDepVolume

        cbATCCenter1Voice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("ATCCenter1Voice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbATCCenter1Voice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("ATCCenter1Voice", gInstalledVoiceNames.Item(0), True)
            cbATCCenter1Voice.SelectedIndex = 0
        Else
            cbATCCenter1Voice.SelectedIndex = -1
        End If
        numSpeedATCCtr1.Value = gSpeechRateATCCtr1
        numATCVol1.Value = gATC1Volume

        cbATCCenter2Voice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("ATCCenter2Voice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbATCCenter2Voice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("ATCCenter2Voice", gInstalledVoiceNames.Item(0), True)
            cbATCCenter2Voice.SelectedIndex = 0
        Else
            cbATCCenter2Voice.SelectedIndex = -1
        End If
        numSpeedATCCtr2.Value = gSpeechRateATCCtr2
        numATCVol2.Value = gATC2Volume

        cbATCCenter3Voice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("ATCCenter3Voice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbATCCenter3Voice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("ATCCenter3Voice", gInstalledVoiceNames.Item(0), True)
            cbATCCenter3Voice.SelectedIndex = 0
        Else
            cbATCCenter3Voice.SelectedIndex = -1
        End If
        numSpeedATCCtr3.Value = gSpeechRateATCCtr3
        numATCVol3.Value = gATC3Volume

        cbATCCenter4Voice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("ATCCenter4Voice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbATCCenter4Voice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("ATCCenter4Voice", gInstalledVoiceNames.Item(0), True)
            cbATCCenter4Voice.SelectedIndex = 0
        Else
            cbATCCenter4Voice.SelectedIndex = -1
        End If
        numSpeedATCCtr4.Value = gSpeechRateATCCtr4
        numATCVol4.Value = gATC4Volume

        cbApproachVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("ApproachVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbApproachVoice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("ApproachVoice", gInstalledVoiceNames.Item(0), True)
            cbApproachVoice.SelectedIndex = 0
        Else
            cbApproachVoice.SelectedIndex = -1
        End If
        numSpeedApproach.Value = gSpeechRateApproach
        numAppVol.Value = gAppVolume

        cbDestGroundVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("DestinationGroundVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbDestGroundVoice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("DestinationGroundVoice", gInstalledVoiceNames.Item(0), True)
            cbDestGroundVoice.SelectedIndex = 0
        Else
            cbDestGroundVoice.SelectedIndex = -1
        End If
        numSpeedDestGround.Value = gSpeechRateDestGround
        numDestGndVol.Value = gDestGndVolume

        cbDestTowerVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        sTemp = gAppDataMgr.GetValue("DestinationTowerVoice", "")
        If Not String.IsNullOrEmpty(sTemp) Then
            cbDestTowerVoice.SelectedItem = sTemp
        ElseIf gInstalledVoiceNames.Count = 1 Then
            gAppDataMgr.SetValue("DestinationTowerVoice", gInstalledVoiceNames.Item(0), True)
            cbDestTowerVoice.SelectedIndex = 0
        Else
            cbDestTowerVoice.SelectedIndex = -1
        End If
        numSpeedDestTower.Value = gSpeechRateDestTower
        numDestTwrVol.Value = gDestTwrVolume

        ' The pilot voice is read from the global gPilotVoiceName rather than from the store, so
        ' the global must be loaded before this method runs.
        cbPilotVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        If Not String.IsNullOrEmpty(gPilotVoiceName) Then
            cbPilotVoice.SelectedItem = gPilotVoiceName
        ElseIf gInstalledVoiceNames.Count = 1 Then
            ' Unlike the station voices above, the single-voice default here also updates the
            ' global, so code reading gPilotVoiceName sees the voice at once.
            gPilotVoiceName = gInstalledVoiceNames.Item(0)
            gAppDataMgr.SetValue("PilotVoice", gInstalledVoiceNames.Item(0), True)
            cbPilotVoice.SelectedIndex = 0
        Else
            cbPilotVoice.SelectedIndex = -1
        End If
        numSpeedPilot.Value = gSpeechRatePilot
        numPilotVol.Value = gPilotVolume

        cbATISVoice.Items.AddRange(gInstalledVoiceNames.ToArray())
        If Not String.IsNullOrEmpty(gATISVoiceName) Then
            cbATISVoice.SelectedItem = gATISVoiceName
        ElseIf gInstalledVoiceNames.Count = 1 Then
            ' Mirrors the pilot case: the global and the ATISVoice key are both set, so the
            ' in-memory and saved names agree.
            gATISVoiceName = gInstalledVoiceNames.Item(0)
            gAppDataMgr.SetValue("ATISVoice", gInstalledVoiceNames.Item(0), True)
            cbATISVoice.SelectedIndex = 0
        Else
            cbATISVoice.SelectedIndex = -1
        End If
        numSpeedATIS.Value = gSpeechRateATIS
        numATISVol.Value = gATISVolume

    End Sub

    ''' <summary>
    ''' Each timeout is pinned to 0..2000 before being shown. For example, a stored -5 becomes 0 and
    ''' 3500 becomes 2000, so an out-of-range stored value cannot reach the control as is.
    ''' </summary>
    Private Sub LoadSilenceTimeouts()
        numInitialSilenceTimeout.Value = Math.Min(Math.Max(0, gInitialSilenceTimeout), 2000)
        numEndSilenceTimeout.Value = Math.Min(Math.Max(0, gEndSilenceTimeout), 2000)
        numEndSilenceTimeoutAmbiguous.Value = Math.Min(Math.Max(0, gEndSIlenceTimeoutAmbiguous), 2000)
    End Sub

    ''' <summary>
    ''' Validated fires after the control loses focus and passes validation, so the value is saved
    ''' once per edit rather than once per keystroke.
    ''' </summary>
    Private Sub numInitialSilenceTimeout_Validated(sender As Object, e As EventArgs) Handles numInitialSilenceTimeout.Validated
        ' Convert.ToInt32 on a Decimal rounds to the nearest integer, with halves going to the
        ' even neighbour (2.5 gives 2, 3.5 gives 4).
        gInitialSilenceTimeout = Convert.ToInt32(numInitialSilenceTimeout.Value)
        gAppDataMgr.SetValue("InitialSilenceTimeout", CStr(gInitialSilenceTimeout), True)
        ' Reloading makes the recognizer pick up the new timeout right away. The call is skipped
        ' when no listener exists, and the saved value is then used whenever settings are next
        ' loaded.
        If gATCListener IsNot Nothing Then gATCListener.LoadRecoEngineSettings()
    End Sub

    Private Sub numEndSilenceTimeout_Validated(sender As Object, e As EventArgs) Handles numEndSilenceTimeout.Validated
        gEndSilenceTimeout = Convert.ToInt32(numEndSilenceTimeout.Value)
        gAppDataMgr.SetValue("EndSilenceTimeout", CStr(gEndSilenceTimeout), True)
        If gATCListener IsNot Nothing Then gATCListener.LoadRecoEngineSettings()
    End Sub

    ''' <summary>
    ''' This one handles ValueChanged instead of Validated. It therefore runs on every change,
    ''' including the assignment in LoadSilenceTimeouts when that changes the value: the clamped
    ''' number is then stored and the listener reloaded during loading.
    ''' </summary>
    Private Sub numEndSilenceTimeoutAmbiguous_ValueChanged(sender As Object, e As EventArgs) Handles numEndSilenceTimeoutAmbiguous.ValueChanged
        gEndSIlenceTimeoutAmbiguous = Convert.ToInt32(numEndSilenceTimeoutAmbiguous.Value)
        gAppDataMgr.SetValue("EndSilenceTimeoutAmbiguous", CStr(gEndSIlenceTimeoutAmbiguous), True)
        If gATCListener IsNot Nothing Then gATCListener.LoadRecoEngineSettings()
    End Sub

    ''' <summary>
    ''' Unlike the other handlers here, this one calls SaveAppSettings straight after SetValue, so
    ''' the setting is written out at once rather than only staged.
    ''' </summary>
    Private Sub chkStayCenteredWhenZooming_CheckedChanged(sender As Object, e As EventArgs) Handles chkStayCenteredWhenZooming.CheckedChanged

        gStayCenteredOnZoom = chkStayCenteredWhenZooming.Checked

        gAppDataMgr.SetValue("StayCenteredOnZoom", CStr(gStayCenteredOnZoom), True)
        gAppDataMgr.SaveAppSettings()

    End Sub

    ''' <summary>
    ''' Clipboard.SetText throws on a null or empty string, so the copy happens only when the
    ''' license object's Text property has content.
    ''' </summary>
    Private Sub btnCopyLicKey_Click(sender As Object, e As EventArgs) Handles btnCopyLicKey.Click
        If Not String.IsNullOrEmpty(oLicense.GetProperty("Text")) Then Clipboard.SetText(oLicense.GetProperty("Text"))
    End Sub

    Private Sub btnCopyRegID_Click(sender As Object, e As EventArgs)
        If Not String.IsNullOrEmpty(oLicense.GetProperty("Text")) Then Clipboard.SetText(oLicense.GetProperty("Text"))
    End Sub

    ''' <summary>
    ''' Reads the same Text property as the other copy buttons, so every one of them puts the same
    ''' string on the clipboard.
    ''' </summary>
    Private Sub btnCopyHardwareId_Click(sender As Object, e As EventArgs) Handles btnCopyHardwareId.Click
        If Not String.IsNullOrEmpty(oLicense.GetProperty("Text")) Then Clipboard.SetText(oLicense.GetProperty("Text"))
    End Sub

    Private Sub btnRadioTest_Click(sender As Object, e As EventArgs) Handles btnRadioTest.Click
        ' VB evaluates this left to right as (gATCListener Is Nothing) = False, so RadioTest runs
        ' only when a listener exists.
        If gATCListener Is Nothing = False Then gATCListener.RadioTest()
    End Sub

    Private Sub cbUnitsOfMeasure_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbUnitsOfMeasure.SelectionChangeCommitted
        ' The selected index is cast straight to the enum, so the order of the combo items must
        ' match the enum's numeric values. For example, index 1 is stored as "1" and later read
        ' back as the same member.
        gUnitsOfMeasure = CType(cbUnitsOfMeasure.SelectedIndex, InternationalUnitValue)
        gAppDataMgr.SetValue("UnitsOfMeasure", CStr(CInt(gUnitsOfMeasure)), True)
    End Sub

    Private Sub btnXPlaneRootWxFolder_Click(sender As Object, e As EventArgs) Handles btnXPlaneRootWxFolder.Click
        ' The same shared folder dialog is reused for every folder setting, so its options are set
        ' again before each use.
        dlgFolders.ShowNewFolderButton = False
        ' The label, global and stored value change only when the user confirms with OK;
        ' cancelling leaves all three as they were.
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblXplaneRootWxFolder.Text = dlgFolders.SelectedPath
            gXplaneRootWXFolder = lblXplaneRootWxFolder.Text
            gAppDataMgr.SetValue("XPlaneRootWxFolder", gXplaneRootWXFolder, True)
        End If
    End Sub

    Private Sub btnFSGlobalRealWeatherFolder_Click(sender As Object, e As EventArgs) Handles btnFSGlobalRealWeatherFolder.Click
        dlgFolders.ShowNewFolderButton = False
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblFSGlobalRealWxFolder.Text = dlgFolders.SelectedPath
            gFSGRWFolder = lblFSGlobalRealWxFolder.Text
            gAppDataMgr.SetValue("FSGlobalRealWxFolder", gFSGRWFolder, True)
        End If
        ' The weather refresh flag is set even when the dialog is cancelled, so a refresh is
        ' requested either way. The X-Plane folder handler above does not set it.
        gForceWxUpdate = True
    End Sub

    Private Sub btnOPUSWeatherFolder_Click(sender As Object, e As EventArgs) Handles btnOPUSWeatherFolder.Click
        dlgFolders.ShowNewFolderButton = False
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblOPUSWeatherFolder.Text = dlgFolders.SelectedPath
            gOPUSWeatherFolder = lblOPUSWeatherFolder.Text
            gAppDataMgr.SetValue("OPUSWeatherFolder", gOPUSWeatherFolder, True)
        End If
        gForceWxUpdate = True
    End Sub

    Private Sub btnASNWeatherFolder_Click(sender As Object, e As EventArgs) Handles btnASNWeatherFolder.Click
        dlgFolders.ShowNewFolderButton = False
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblASNWeatherFolder.Text = dlgFolders.SelectedPath
            gASNWeatherFolder = lblASNWeatherFolder.Text
            ' This folder is stored under the key "ASNSnapshotsFolder", not one built from the
            ' control's name, so anything that reads it back must use that key.
            gAppDataMgr.SetValue("ASNSnapshotsFolder", gASNWeatherFolder, True)
        End If
        gForceWxUpdate = True
    End Sub

    Private Sub btnREXWeatherFolder_Click(sender As Object, e As EventArgs) Handles btnREXWeatherFolder.Click
        dlgFolders.ShowNewFolderButton = False
        If dlgFolders.ShowDialog = Windows.Forms.DialogResult.OK Then
            lblREXWxFolder.Text = dlgFolders.SelectedPath
            gREXWeatherFolder = lblREXWxFolder.Text
            gAppDataMgr.SetValue("REXWeatherFolder", gREXWeatherFolder, True)
        End If
        gForceWxUpdate = True
    End Sub

    ''' <summary>
    ''' A radio group raises CheckedChanged on both the button being cleared and the one being set.
    ''' Only the newly checked button writes the source, but both set the refresh flag. Switching
    ''' from SIM to NOAA, for example, runs this handler (flag only) and rbNOAAWx_CheckedChanged
    ''' (source becomes "NOAA").
    ''' </summary>
    Private Sub rbSIMWx_CheckedChanged(sender As Object, e As EventArgs) Handles rbSIMWx.CheckedChanged
        If rbSIMWx.Checked Then
            ' The source is kept as a short code string in both the global and the CurWxSource
            ' key. The six codes used here are SIM, NOAA, ASN, OPUS, FSGRW and REX.
            gCurWxSource = "SIM"
            gAppDataMgr.SetValue("CurWxSource", "SIM", True)
        End If
        gForceWxUpdate = True
    End Sub

    Private Sub rbNOAAWx_CheckedChanged(sender As Object, e As EventArgs) Handles rbNOAAWx.CheckedChanged
        If rbNOAAWx.Checked Then
            gCurWxSource = "NOAA"
            gAppDataMgr.SetValue("CurWxSource", "NOAA", True)
        End If
        gForceWxUpdate = True
    End Sub

    Private Sub rbASNWx_CheckedChanged(sender As Object, e As EventArgs) Handles rbASNWx.CheckedChanged
        If rbASNWx.Checked Then
            gCurWxSource = "ASN"
            gAppDataMgr.SetValue("CurWxSource", "ASN", True)
        End If
        gForceWxUpdate = True
    End Sub


    Private Sub rbOPUSWx_CheckedChanged(sender As Object, e As EventArgs) Handles rbOPUSWx.CheckedChanged
        If rbOPUSWx.Checked Then
            gCurWxSource = "OPUS"
            gAppDataMgr.SetValue("CurWxSource", "OPUS", True)
        End If
        ' The flag is set whether or not this button is the one now checked, following the rule
        ' the other source buttons share.
        gForceWxUpdate = True
    End Sub

    Private Sub rbFSGRWx_CheckedChanged(sender As Object, e As EventArgs) Handles rbFSGRWx.CheckedChanged
        If rbFSGRWx.Checked Then
            gCurWxSource = "FSGRW"
            gAppDataMgr.SetValue("CurWxSource", "FSGRW", True)
        End If
        gForceWxUpdate = True
    End Sub

    ''' <summary>
    ''' Same pattern as the other weather sources: persist "REX" only when checked, and always ask
    ''' for a weather update.
    ''' </summary>
    Private Sub rbREXWx_CheckedChanged(sender As Object, e As EventArgs) Handles rbREXWx.CheckedChanged
        If rbREXWx.Checked Then
            gCurWxSource = "REX"
            gAppDataMgr.SetValue("CurWxSource", "REX", True)
        End If
        gForceWxUpdate = True
    End Sub


End Class
