' Event handlers for the configuration form that keep global option variables and the stored app
' data in step with the form's controls. Each handler copies a control's state into a global, then
' persists it through gAppDataMgr. Some handlers set other checkboxes from code, and those changes
' run the other boxes' own handlers. SetUpToneCollections builds the shared wav name list before
' filling the three tone combo boxes from it. SetUpVoicePaths loads the per-facility audio paths
' and the chatter mode, and the browse and clear buttons write a chosen or empty path back.
Imports System.IO

Partial Public Class frmConfig
    Inherits Form

    Private Sub chkATCAssignsSTARs_CheckedChanged(sender As Object, e As EventArgs) Handles chkATCAssignsSTARs.CheckedChanged
        ' Setting Checked from code raises this event too, as
        ' chkForceSTARAssignment_CheckedChanged does. When the global already matches the box, the
        ' comparison makes the call a no-op, so nothing is saved or traced twice.
        If (gATCAssignsSTARs <> chkATCAssignsSTARs.Checked) Then
            gATCAssignsSTARs = chkATCAssignsSTARs.Checked
            gAppDataMgr.SetBooleanValue(eOptATCAssignsSTARs, gATCAssignsSTARs, True)
            Trace.WriteLine("ATC Config change: gATCAssignsSTARs = " & gATCAssignsSTARs.ToString & " - " & Now.ToString)
        End If

    End Sub

    Private Sub chkForceSTARAssignment_CheckedChanged(sender As Object, e As EventArgs) Handles chkForceSTARAssignment.CheckedChanged
        If (gForceSTARAssignment <> chkForceSTARAssignment.Checked) Then
            gForceSTARAssignment = chkForceSTARAssignment.Checked
            gAppDataMgr.SetBooleanValue(eOptForceSTARAssignment, gForceSTARAssignment, True)
            Trace.WriteLine("ATC Config change: gForceSTARAssignment = " & gForceSTARAssignment.ToString & " - " & Now.ToString)

            ' Forcing STAR assignment implies that ATC assigns STARs. Checking the box runs
            ' chkATCAssignsSTARs_CheckedChanged, which updates and saves gATCAssignsSTARs.
            ' Unchecking the force option leaves the ATC option as it was.
            If (gForceSTARAssignment AndAlso (Not gATCAssignsSTARs)) Then
                chkATCAssignsSTARs.Checked = True      ' force ATC STAR assignments
            End If
        End If
    End Sub

    Private Sub chkATCAssignsApproaches_CheckedChanged(sender As Object, e As EventArgs) Handles chkATCAssignsApproaches.CheckedChanged
        If (gATCAssignsApproaches <> chkATCAssignsApproaches.Checked) Then
            gATCAssignsApproaches = chkATCAssignsApproaches.Checked
            gAppDataMgr.SetBooleanValue(eOptAtcAssignsApproaches, gATCAssignsApproaches, True)
            Trace.WriteLine("ATC Config change: gATCAssignsApproaches = " & gATCAssignsApproaches.ToString & " - " & Now.ToString)
        End If
    End Sub

    Private Sub chkATCAssignsSIDs_CheckedChanged(sender As Object, e As EventArgs) Handles chkATCAssignsSIDs.CheckedChanged
        If (gATCAssignSIDs <> chkATCAssignsSIDs.Checked) Then
            gATCAssignSIDs = chkATCAssignsSIDs.Checked
            gAppDataMgr.SetBooleanValue(eOptATCAssignsSIDs, gATCAssignSIDs, True)
            Trace.WriteLine("ATC Config change: gATCAssignSIDs = " & gATCAssignSIDs.ToString & " - " & Now.ToString)
        End If
    End Sub

    ''' <summary>
    ''' This handler and the ones below it have no match guard, unlike the STAR, SID and approach
    ''' handlers. Every CheckedChanged event therefore saves the value, including one raised from
    ''' code.
    ''' </summary>
    Private Sub chkATCIgnoresSpeedLimits_CheckedChanged(sender As Object, e As EventArgs) Handles chkATCIgnoresSpeedLimits.CheckedChanged
        gATCIgnoresSpeedLimits = chkATCIgnoresSpeedLimits.Checked
        gAppDataMgr.SetBooleanValue(eOptATCIgnoresSpeedLimits, gATCIgnoresSpeedLimits, True)
    End Sub

    Private Sub chkATCIgnoresAltitudeSpeedLimit_CheckedChanged(sender As Object, e As EventArgs) Handles chkATCIgnoresAltitudeSpeedLimit.CheckedChanged
        gATCIgnoresAltitudeSpeedLimit = chkATCIgnoresAltitudeSpeedLimit.Checked
        gAppDataMgr.SetBooleanValue(eOptATCIgnoresAltitudeSpeedLimit, gATCIgnoresAltitudeSpeedLimit, True)
    End Sub

    Private Sub chkExportSIDSTARWaypoints_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportSIDSTARWaypoints.CheckedChanged
        gExportSIDSTARWaypoints = chkExportSIDSTARWaypoints.Checked
        gAppDataMgr.SetBooleanValue(eExportSIDSTARWaypoints, gExportSIDSTARWaypoints, True)
    End Sub

    Private Sub chkUseRandomVoices_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseRandomVoices.CheckedChanged
        gUseRandomVoices = chkUseRandomVoices.Checked
        gAppDataMgr.SetBooleanValue(eOptUseRandomVoices, gUseRandomVoices, True)
    End Sub

    Private Sub chkDisplayRandomVoiceAssignments_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisplayRandomVoiceAssignments.CheckedChanged
        gDisplayRandomVoiceAssignments = chkDisplayRandomVoiceAssignments.Checked
        gAppDataMgr.SetBooleanValue(eOptDisplayRandomVoiceAssignments, gDisplayRandomVoiceAssignments, True)
    End Sub

    ''' <summary>
    ''' Validated fires once focus leaves the control with a valid value, not on each spin click.
    ''' The Decimal is rounded to an Integer by CInt and then stored as text, for example 30 becomes
    ''' "30".
    ''' </summary>
    Private Sub numAltitudeChangeLeadTimeSecs_Validated(sender As Object, e As EventArgs) Handles numAltitudeChangeLeadTimeSecs.Validated
        gAltitudeChangeLeadTimeSec = CInt(numAltitudeChangeLeadTimeSecs.Value)
        gAppDataMgr.SetValue(eOptAltitudeChangeLeadTime, CStr(gAltitudeChangeLeadTimeSec), True)
    End Sub

    Private Sub numFrequencyChangeTime_Validated(sender As Object, e As EventArgs) Handles numFrequencyChangeTime.Validated
        gFreqChangeTime = CInt(numFrequencyChangeTime.Value)
        gAppDataMgr.SetValue(eOptFreqChangeTime, CStr(gFreqChangeTime), True)
    End Sub

    ''' <summary>
    ''' Responding to the radio requires the copilot to change frequencies. Checking
    ''' chkCopilotChangesFreq runs its handler, which saves that option and turns on inline grammar
    ''' help.
    ''' </summary>
    Private Sub chkCopilotRespondsToRadio_CheckedChanged(sender As Object, e As EventArgs) Handles chkCopilotRespondsToRadio.CheckedChanged
        gCopilotRespondsToRadio = chkCopilotRespondsToRadio.Checked
        gAppDataMgr.SetBooleanValue(eOptCopilotRespondsToRadio, gCopilotRespondsToRadio, True)
        ' If the frequency box was already checked, setting it again raises no event. Lines below
        ' therefore set grammar help themselves instead of relying on the other handler.
        If gCopilotRespondsToRadio Then
            gShowInlineGrammarHelp = True
            chkCopilotChangesFreq.Checked = True     ' force it
            gAppDataMgr.SetBooleanValue(eoInlineGrammarShow, True, True)
        End If

    End Sub

    Private Sub chkCopilotChangesFreq_CheckedChanged(sender As Object, e As EventArgs) Handles chkCopilotChangesFreq.CheckedChanged
        gCopilotChangesFrequencies = chkCopilotChangesFreq.Checked
        gAppDataMgr.SetBooleanValue(eOptCopilotChangesFreq, gCopilotChangesFrequencies, True)
        ' Together with the previous handler, this keeps the rule that responding to the radio
        ' implies changing frequencies. Clearing this box clears the respond box. That handler
        ' does nothing further when it turns false, so the two handlers never call each other in a
        ' loop.
        If Not gCopilotChangesFrequencies Then
            chkCopilotRespondsToRadio.Checked = False       ' force
        Else
            gShowInlineGrammarHelp = True
            gAppDataMgr.SetBooleanValue(eoInlineGrammarShow, True, True)
        End If
    End Sub

    Private Sub chkCopilotChangesXPDR_CheckedChanged(sender As Object, e As EventArgs) Handles chkCopilotChangesXPDR.CheckedChanged
        gCopilotChangesXPDR = chkCopilotChangesXPDR.Checked
        gAppDataMgr.SetBooleanValue(eOptCopilotChangesXPDR, gCopilotChangesXPDR, True)                 ' save in app data
    End Sub

    Private Sub SetUpToneCollections()
        ' The tone folder sits under the root of the system drive. With a system directory of
        ' C:\Windows\System32 the root is C:\, and cRadioToneFilePath is appended to it (mono reports
        ' no system folder: the root is then "/"). A missing folder gives no tones.
        gToneFileDir = Path.GetPathRoot(Environment.SystemDirectory & Path.DirectorySeparatorChar) & cRadioToneFilePath
        ' With no folder, an empty array leaves gAudioFileList unchanged and the tone combo boxes
        ' get no entries.
        Dim uFiles As String() = If(Directory.Exists(gToneFileDir), Directory.GetFiles(gToneFileDir), New String() {})

        For Each uFile In uFiles
            Dim uName As String = Path.GetFileName(uFile)
            ' The last three characters are compared without regard to case. "Click.WAV" gives
            ' "WAV", which becomes "wav" and is kept, while "Click.mp3" is skipped. Only the bare
            ' name is stored, and gToneFileDir holds the folder.
            If (uName.Substring(uName.Length - 3, 3).ToLower = "wav") Then
                gAudioFileList.Add(uName)               ' just wav files
            End If
        Next

        ' Each of these adds the whole of gAudioFileList to its combo box, so the list must be
        ' complete first. AddRange appends, so a second call would list every name twice.
        Call SetUpSpeechRecognizedTone()
        Call SetUpPTTPressedTone()
        Call SetUpComRadioSwapTone()

        ' The stored percentage is clamped into 0..100 before it reaches the control. A stored 150
        ' shows as 100 and -5 shows as 0.
        numRadioBackgroundVolumePercent.Value = Math.Min(Math.Max(0, gRadioBackgroundVolumePercent), 100)
    End Sub

    Private Sub SetUpComRadioSwapTone()

        ' When no swap tone name is stored yet, SetUpRadioSwapToneInfo runs before the combo box
        ' is filled and selected.
        If String.IsNullOrEmpty(gRadioSwapToneFileName) Then
            SetUpRadioSwapToneInfo()
        End If

        cbComRadioSwapTone.Items.AddRange(gAudioFileList.ToArray)
        ' Setting SelectedItem only picks an entry when the stored name equals one of the listed
        ' wav names exactly. Otherwise the box is left without a match.
        cbComRadioSwapTone.SelectedItem = gRadioSwapToneFileName
        chkPlayComRadioSwapTone.Checked = gPlayComRadioSwapTone
    End Sub

    Private Sub SetUpPTTPressedTone()

        If String.IsNullOrEmpty(gPTTPressedToneFileName) Then
            SetUpPTTPressedToneInfo()
        End If

        comboPTTPressedTone.Items.AddRange(gAudioFileList.ToArray)
        comboPTTPressedTone.SelectedItem = gPTTPressedToneFileName
        chkPTTPressedTone.Checked = gPlayPTTPressedTone
        ' The control shows the stored volume multiplied by 100, so a stored 0.75 appears as 75.
        numPTTPressedToneVolume.Value = gPTTPressedToneVolume * 100
    End Sub

    Private Sub SetUpSpeechRecognizedTone()
        ' This follows the same pattern as the other tone setups: info is filled in when the name
        ' is empty, then the combo box is populated and the checkbox and volume are mirrored.
        If String.IsNullOrEmpty(gSpeechRecognizedToneFileName) Then
            SetUpSpeechRecognizedToneInfo()
        End If

        cbSpeechRecognitionTone.Items.AddRange(gAudioFileList.ToArray)
        cbSpeechRecognitionTone.SelectedItem = gSpeechRecognizedToneFileName
        chkPlaySpeechRecognitionTone.Checked = gPlaySpeechTone
        numSpeechRecognizedToneVolume.Value = gSpeechRecognizedToneVolume * 100
    End Sub

    ''' <summary>
    ''' Each path is read with "" as the default, so a facility with nothing stored shows a blank
    ''' box.
    ''' </summary>
    Private Sub SetUpVoicePaths()

        txtClearanceDelAudio.Text = gAppDataMgr.GetValue(eVoicePath2CD, "")
        txtGroundAudio.Text = gAppDataMgr.GetValue(eVoicePath2GND, "")
        txtDestGroundAudio.Text = gAppDataMgr.GetValue(eVoicePath2DstGND, "")
        txtTowerAudio.Text = gAppDataMgr.GetValue(eVoicePath2TWR, "")
        txtDestTowerAudio.Text = gAppDataMgr.GetValue(eVoicePath2DstTower, "")
        txtDepartureAudio.Text = gAppDataMgr.GetValue(eVoicePath2DEP, "")
        txtATCCenterAudio.Text = gAppDataMgr.GetValue(eVoicePath2CTR, "")
        txtApproachAudio.Text = gAppDataMgr.GetValue(eVoicePath2APP, "")
        txtUnicomAudio.Text = gAppDataMgr.GetValue(eVoicePath2UNICOM, "")
        txtFSSAudio.Text = gAppDataMgr.GetValue(eVoicePath2FSS, "")
        txtRootATCChatterFolder.Text = gAppDataMgr.GetValue(eRootATCC, "")
        gChatterOption = gAppDataMgr.GetValue(eATCChatterPath, "")
        ' The stored string picks which radio button to check. Checking a button from code also
        ' runs its CheckedChanged handler, which writes the same mode back to the global and the
        ' app data.
        Select Case gChatterOption
            Case eATCChatterNames.ac2TrafficControllerByAirport
                rbUseAirportChatterFolders.Checked = True
            Case eATCChatterNames.ac2TrafficControllerByCountry
                rbUseCountryChatterFolders.Checked = True
            Case eATCChatterNames.ac2TrafficControllerByController
                rbUseControllerFolders.Checked = True
            Case eATCChatterNames.ac2TrafficControllerByFile
                rbUseDesignatedChatterFiles.Checked = True
            ' An empty or unknown stored mode falls back to designated chatter files. That choice
            ' is saved so later reads find a known value.
            Case Else
                gAppDataMgr.SetValue(eATCChatterPath, eATCChatterNames.ac2TrafficControllerByFile, True)
                gChatterOption = eATCChatterNames.ac2TrafficControllerByFile
                rbUseDesignatedChatterFiles.Checked = True
        End Select

        txtRadioBackgroundFileName.Text = gAppDataMgr.GetValue(eRadioBackgroundNoiseFileName, "")
    End Sub

    ''' <summary>
    ''' Each radio handler stores its own fixed chatter mode constant in both gChatterOption and the
    ''' app data, whatever the Checked state at the time of the event.
    ''' </summary>
    Private Sub rbUseAirportChatterFolders_CheckedChanged(sender As Object, e As EventArgs) Handles rbUseAirportChatterFolders.CheckedChanged
        gChatterOption = eATCChatterNames.ac2TrafficControllerByAirport
        gAppDataMgr.SetValue(eATCChatterPath, eATCChatterNames.ac2TrafficControllerByAirport, True)
    End Sub

    Private Sub rbUseCountryChatterFolders_CheckedChanged(sender As Object, e As EventArgs) Handles rbUseCountryChatterFolders.CheckedChanged
        gChatterOption = eATCChatterNames.ac2TrafficControllerByCountry
        gAppDataMgr.SetValue(eATCChatterPath, eATCChatterNames.ac2TrafficControllerByCountry, True)
    End Sub

    Private Sub rbUseDesignatedChatterFiles_CheckedChanged(sender As Object, e As EventArgs) Handles rbUseDesignatedChatterFiles.CheckedChanged
        gChatterOption = eATCChatterNames.ac2TrafficControllerByFile
        gAppDataMgr.SetValue(eATCChatterPath, eATCChatterNames.ac2TrafficControllerByFile, True)
    End Sub

    Private Sub rbUseControllerFolders_CheckedChanged(sender As Object, e As EventArgs) Handles rbUseControllerFolders.CheckedChanged
        gChatterOption = eATCChatterNames.ac2TrafficControllerByController
        gAppDataMgr.SetValue(eATCChatterPath, eATCChatterNames.ac2TrafficControllerByController, True)
    End Sub

    ''' <summary>
    ''' Every browse button sets the audio filter on the shared dlgOpen before showing it. Only OK
    ''' updates the text box and the stored path, so Cancel keeps the previous file.
    ''' </summary>
    Private Sub btnClearanceDelAudioFile_Click(sender As Object, e As EventArgs) Handles btnClearanceDelAudioFile.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtClearanceDelAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2CD, dlgOpen.FileName, True)
        End If

    End Sub

    ''' <summary>
    ''' Clearing stores an empty string rather than removing the key. SetUpVoicePaths reads that
    ''' back as a blank box.
    ''' </summary>
    Private Sub btnClearClrDelivery_Click(sender As Object, e As EventArgs) Handles btnClearClrDelivery.Click
        txtClearanceDelAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2CD, "", True)
    End Sub

    ''' <summary>
    ''' Departure ground uses eVoicePath2GND, and destination ground has its own key,
    ''' eVoicePath2DstGND.
    ''' </summary>
    Private Sub btnGroundAudioFile_Click(sender As Object, e As EventArgs) Handles btnGroundAudioFile.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtGroundAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2GND, dlgOpen.FileName, True)
        End If
    End Sub

    Private Sub btnClearDepGround_Click(sender As Object, e As EventArgs) Handles btnClearDepGround.Click
        txtGroundAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2GND, "", True)
    End Sub

    Private Sub btnDestGroundAudio_Click(sender As Object, e As EventArgs) Handles btnDestGroundAudio.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtDestGroundAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2DstGND, dlgOpen.FileName, True)
        End If
    End Sub

    Private Sub btnClearDestGround_Click(sender As Object, e As EventArgs) Handles btnClearDestGround.Click
        txtDestGroundAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2DstGND, "", True)
    End Sub

    ''' <summary>
    ''' Departure tower stores under eVoicePath2TWR, and destination tower uses eVoicePath2DstTower.
    ''' </summary>
    Private Sub btnTowerAudioFile_Click(sender As Object, e As EventArgs) Handles btnTowerAudioFile.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtTowerAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2TWR, dlgOpen.FileName, True)
        End If

    End Sub

    Private Sub btnClearDepTower_Click(sender As Object, e As EventArgs) Handles btnClearDepTower.Click
        txtTowerAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2TWR, "", True)
    End Sub

    Private Sub btnDestTowerAudio_Click(sender As Object, e As EventArgs) Handles btnDestTowerAudio.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtDestTowerAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2DstTower, dlgOpen.FileName, True)
        End If
    End Sub

    Private Sub btnClearDestTower_Click(sender As Object, e As EventArgs) Handles btnClearDestTower.Click
        txtDestTowerAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2DstTower, "", True)
    End Sub

    Private Sub btnDepartureAudioFile_Click(sender As Object, e As EventArgs) Handles btnDepartureAudioFile.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtDepartureAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2DEP, dlgOpen.FileName, True)
        End If
    End Sub

    Private Sub btnClearDeparture_Click(sender As Object, e As EventArgs) Handles btnClearDeparture.Click
        txtDepartureAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2DEP, "", True)
    End Sub

    ''' <summary>
    ''' Center audio uses eVoicePath2CTR. Each browse and clear pair must use the same key and text
    ''' box so the clear button empties what browse filled.
    ''' </summary>
    Private Sub btnATCCenterAudioFile_Click(sender As Object, e As EventArgs) Handles btnATCCenterAudioFile.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtATCCenterAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2CTR, dlgOpen.FileName, True)
        End If
    End Sub

    Private Sub btnClearCenters_Click(sender As Object, e As EventArgs) Handles btnClearCenters.Click
        txtATCCenterAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2CTR, "", True)
    End Sub

    ''' <summary>
    ''' Approach follows the same browse pattern under eVoicePath2APP. The chosen full path is shown
    ''' and stored unchanged.
    ''' </summary>
    Private Sub btnApproachAudioFile_Click(sender As Object, e As EventArgs) Handles btnApproachAudioFile.Click
        dlgOpen.Filter = eAudioFileFilter
        If dlgOpen.ShowDialog = DialogResult.OK Then
            txtApproachAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(eVoicePath2APP, dlgOpen.FileName, True)
        End If
    End Sub

    ''' <summary>
    ''' Emptying the approach path works like the other clear buttons, updating both the text box
    ''' and the stored value at once.
    ''' </summary>
    Private Sub btnClearApproach_Click(sender As Object, e As EventArgs) Handles btnClearApproach.Click
        txtApproachAudio.Text = ""
        gAppDataMgr.SetValue(eVoicePath2APP, "", True)
    End Sub

End Class
