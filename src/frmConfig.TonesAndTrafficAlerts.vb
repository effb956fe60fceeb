' Event handlers on the configuration form that copy each control change into a global setting and
' save it right away through gAppDataMgr. The voice clear buttons take the stored voice name out
' of gAssignedVoiceNames, blank the matching combo box and store an empty name. The tone handlers
' keep a file name, a play flag and a volume from 0 to 1 in globals, and they set
' mTonePlayerOutputStream to Nothing whenever the PTT or speech tone file or volume changes. The
' test buttons pass the current file to PlaySystemSound. AddTrafficAlertsTab loads the traffic
' alert globals into the text boxes, and the Validated handlers parse the box contents back with
' Val.
Imports System.ComponentModel.Design
Imports System.Speech.Synthesis
Imports NAudio.Wave
Imports System.Linq
Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The stored name has to be read before SetValue overwrites it with an empty string. If the
    ''' two steps were swapped, Remove would look for "" and the old voice would stay in
    ''' gAssignedVoiceNames.
    ''' </summary>
    Private Sub btnClearVoiceDepartureGnd_Click(sender As Object, e As EventArgs) Handles btnClearVoiceDepartureGnd.Click
        ' The Count guard skips the lookup and removal when no voice is assigned at all.
        If gAssignedVoiceNames.Count > 0 Then
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(APP_DATA_PARM_NAME_GROUND_VOICE_NAME, ""))
        End If
        ' An index of -1 leaves the combo box with no selected voice, which matches the empty name
        ' stored next.
        cbGroundVoice.SelectedIndex = -1
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_GROUND_VOICE_NAME, "", True)
    End Sub

    ''' <summary>
    ''' This works like the ground clear. The clearance delivery name is removed from the shared
    ''' list before its stored value is blanked.
    ''' </summary>
    Private Sub btnClearClrDel_Click(sender As Object, e As EventArgs) Handles btnClearClrDel.Click
        If gAssignedVoiceNames.Count > 0 Then
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(APP_DATA_PARM_NAME_CLR_DEL_VOICE_NAME, ""))
        End If
        cbClearanceDeliveryVoices.SelectedIndex = -1
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_CLR_DEL_VOICE_NAME, "", True)
    End Sub

    ''' <summary>
    ''' Same order as the other clear buttons: remove the approach voice by its stored name, then
    ''' clear the control and the setting.
    ''' </summary>
    Private Sub btnClearVoiceApproach_Click(sender As Object, e As EventArgs) Handles btnClearVoiceApproach.Click
        If gAssignedVoiceNames.Count > 0 Then
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(APP_DATA_PARM_NAME_APPR_VOICE_NAME, ""))
        End If
        cbApproachVoice.SelectedIndex = -1
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_APPR_VOICE_NAME, "", True)
    End Sub

    ''' <summary>
    ''' The Unicom voice is released by the name still in storage, so the removal must run before
    ''' SetValue.
    ''' </summary>
    Private Sub btnClearVoiceUnicom_Click(sender As Object, e As EventArgs) Handles btnClearVoiceUnicom.Click
        If gAssignedVoiceNames.Count > 0 Then
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(APP_DATA_PARM_NAME_UNICOM_VOICE_NAME, ""))
        End If
        cbUnicomVoices.SelectedIndex = -1
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_UNICOM_VOICE_NAME, "", True)
    End Sub

    ''' <summary>
    ''' The destination tower voice is released by its stored name before that name is set to empty.
    ''' </summary>
    Private Sub btnClearVoiceDestTwr_Click(sender As Object, e As EventArgs) Handles btnClearVoiceDestTwr.Click
        If gAssignedVoiceNames.Count > 0 Then
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(APP_DATA_PARM_NAME_DEST_TWR_VOICE_NAME, ""))
        End If
        cbDestTowerVoice.SelectedIndex = -1
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_DEST_TWR_VOICE_NAME, "", True)
    End Sub

    ''' <summary>
    ''' The destination ground voice follows the same remove, deselect and blank sequence.
    ''' </summary>
    Private Sub btnClearVoiceDestGnd_Click(sender As Object, e As EventArgs) Handles btnClearVoiceDestGnd.Click
        If gAssignedVoiceNames.Count > 0 Then
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(APP_DATA_PARM_NAME_DEST_GND_VOICE_NAME, ""))
        End If
        cbDestGroundVoice.SelectedIndex = -1
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_DEST_GND_VOICE_NAME, "", True)
    End Sub

    ''' <summary>
    ''' The FSS voice is released the same way, and the clear steps run in the same order.
    ''' </summary>
    Private Sub btnClearVoiceFSS_Click(sender As Object, e As EventArgs) Handles btnClearVoiceFSS.Click
        If gAssignedVoiceNames.Count > 0 Then
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(APP_DATA_PARM_NAME_FSS_VOICE_NAME, ""))
        End If
        cbFSSVoices.SelectedIndex = -1
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_FSS_VOICE_NAME, "", True)
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user commits a choice. It does not fire for
    ''' SelectedIndex assignments made in code. The Nothing check keeps an empty selection from
    ''' being saved.
    ''' </summary>
    Private Sub cbComRadioSwapTone_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbComRadioSwapTone.SelectionChangeCommitted
        If cbComRadioSwapTone.SelectedItem IsNot Nothing Then
            gRadioSwapToneFileName = CStr(cbComRadioSwapTone.SelectedItem)
            gAppDataMgr.SetValue(APP_DATA_PARM_NAME_RADIO_SWAP_TONE_FILENAME, gRadioSwapToneFileName, True)
        End If
    End Sub

    ''' <summary>
    ''' This flag is saved with SetBooleanValue, while the PTT and speech flags are saved as strings
    ''' through CStr.
    ''' </summary>
    Private Sub chkPlayComRadioSwapTone_CheckedChanged(sender As Object, e As EventArgs) Handles chkPlayComRadioSwapTone.CheckedChanged
        gPlayComRadioSwapTone = chkPlayComRadioSwapTone.Checked
        gAppDataMgr.SetBooleanValue(APP_DATA_PARM_NAME_PLAY_COM_SWAP_TONE, gPlayComRadioSwapTone, True)
        If chkPlayComRadioSwapTone.Checked Then
            ' When the tone is turned on with no file chosen, the first list entry is picked so
            ' there is a file to play. If the list is empty, the flag is on but
            ' gRadioSwapToneFileName keeps its earlier value.
            If cbComRadioSwapTone.SelectedIndex < 0 Then
                If cbComRadioSwapTone.Items.Count > 0 Then
                    ' Setting SelectedIndex in code does not raise SelectionChangeCommitted. So
                    ' the global and the stored file name are updated here by hand.
                    cbComRadioSwapTone.SelectedIndex = 0
                    gRadioSwapToneFileName = CStr(cbComRadioSwapTone.SelectedItem)
                    gAppDataMgr.SetValue(APP_DATA_PARM_NAME_RADIO_SWAP_TONE_FILENAME, gRadioSwapToneFileName, True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 1D is a Decimal literal that plays the swap tone at full volume. No volume control exists
    ''' for this tone.
    ''' </summary>
    Private Sub btnTestComRadioSwapTone_Click(sender As Object, e As EventArgs) Handles btnTestComRadioSwapTone.Click
        If Not String.IsNullOrEmpty(gRadioSwapToneFileName) Then
            PlaySystemSound(gRadioSwapToneFileName, 1D)
        End If
    End Sub

    ''' <summary>
    ''' The flag is saved as text, so True is stored in the string form CStr produces.
    ''' </summary>
    Private Sub chkPTTPressedTone_CheckedChanged(sender As Object, e As EventArgs) Handles chkPTTPressedTone.CheckedChanged
        gPlayPTTPressedTone = chkPTTPressedTone.Checked
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_PLAY_PTT_PRESSED_TONE, CStr(gPlayPTTPressedTone), True)
        If chkPTTPressedTone.Checked Then
            If comboPTTPressedTone.SelectedIndex < 0 Then
                If comboPTTPressedTone.Items.Count > 0 Then
                    comboPTTPressedTone.SelectedIndex = 0
                    gPTTPressedToneFileName = CStr(comboPTTPressedTone.SelectedItem)
                    gAppDataMgr.SetValue(APP_DATA_PARM_NAME_PTT_PRESSED_TONE_FILENAME, gPTTPressedToneFileName, True)
                    ' The cached tone output stream is dropped after the file changes.
                    mTonePlayerOutputStream = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub comboPTTPressedTone_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles comboPTTPressedTone.SelectionChangeCommitted
        If comboPTTPressedTone.SelectedItem IsNot Nothing Then
            gPTTPressedToneFileName = CStr(comboPTTPressedTone.SelectedItem)
            gAppDataMgr.SetValue(APP_DATA_PARM_NAME_PTT_PRESSED_TONE_FILENAME, gPTTPressedToneFileName, True)
            ' The tone output stream is cleared each time the user commits a new PTT tone file.
            mTonePlayerOutputStream = Nothing
        End If
    End Sub

    Private Sub numPTTPressedToneVolume_Validated(sender As Object, e As EventArgs) Handles numPTTPressedToneVolume.Validated
        ' The control holds a percentage. For example, a control value of 75 becomes 75 / 100 =
        ' 0.75 before CSng narrows it to Single.
        gPTTPressedToneVolume = CSng(numPTTPressedToneVolume.Value / 100)
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_PTT_PRESSED_TONE_VOLUME, CStr(gPTTPressedToneVolume), True)
        mTonePlayerOutputStream = Nothing
    End Sub

    Private Sub btnPTTPressedToneTest_Click(sender As Object, e As EventArgs) Handles btnPTTPressedToneTest.Click
        If Not String.IsNullOrEmpty(gPTTPressedToneFileName) Then
            ' The Single volume is converted back to Decimal with CDec for the PlaySystemSound
            ' call.
            PlaySystemSound(gPTTPressedToneFileName, CDec(gPTTPressedToneVolume))
        End If
    End Sub

    Private Sub cbSpeechRecognitionTone_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbSpeechRecognitionTone.SelectionChangeCommitted
        If cbSpeechRecognitionTone.SelectedItem IsNot Nothing Then
            gSpeechRecognizedToneFileName = CStr(cbSpeechRecognitionTone.SelectedItem)
            gAppDataMgr.SetValue(APP_DATA_PARM_NAME_SPEECH_RECOGNIZED_TONE_FILE_NAME, gSpeechRecognizedToneFileName, True)
            ' The tone output stream is cleared each time the speech recognition tone file
            ' changes.
            mTonePlayerOutputStream = Nothing
        End If
    End Sub

    Private Sub numSpeechRecognizedToneVolume_Validated(sender As Object, e As EventArgs) Handles numSpeechRecognizedToneVolume.Validated
        ' This uses the same scaling as the PTT volume, so 40 becomes 0.4.
        gSpeechRecognizedToneVolume = CSng(numSpeechRecognizedToneVolume.Value / 100)
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_SPEECH_RECOGNIZED_VOLUME, CStr(gSpeechRecognizedToneVolume), True)
        mTonePlayerOutputStream = Nothing
    End Sub
    Private Sub chkPlaySpeechRecognitionTone_CheckedChanged(sender As Object, e As EventArgs) Handles chkPlaySpeechRecognitionTone.CheckedChanged
        gPlaySpeechTone = chkPlaySpeechRecognitionTone.Checked
        gAppDataMgr.SetValue(APP_DATA_PARM_NAME_PLAY_SPEECH_RECOGNIZED_TONE, CStr(gPlaySpeechTone), True)
        If chkPlaySpeechRecognitionTone.Checked Then
            ' As with the other tones, turning it on with nothing chosen selects the first entry
            ' if one exists.
            If cbSpeechRecognitionTone.SelectedIndex < 0 Then
                If cbSpeechRecognitionTone.Items.Count > 0 Then
                    cbSpeechRecognitionTone.SelectedIndex = 0
                    gSpeechRecognizedToneFileName = CStr(cbSpeechRecognitionTone.SelectedItem)
                    gAppDataMgr.SetValue(APP_DATA_PARM_NAME_SPEECH_RECOGNIZED_TONE_FILE_NAME, gSpeechRecognizedToneFileName, True)
                    mTonePlayerOutputStream = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub btnTestSpeechRecognitionTone_Click(sender As Object, e As EventArgs) Handles btnTestSpeechRecognitionTone.Click
        If Not String.IsNullOrEmpty(gSpeechRecognizedToneFileName) Then
            PlaySystemSound(gSpeechRecognizedToneFileName, CDec(gSpeechRecognizedToneVolume))
        End If
    End Sub

    ''' <summary>
    ''' Only controls are filled here. Setting Checked raises CheckedChanged when the value differs,
    ''' and that handler writes the same value back to storage.
    ''' </summary>
    Private Sub AddTrafficAlertsTab()
        txtNoJoyTrafficAlertInterval.Text = CStr(gTrafficNoJoyAlertIntervalSeconds)
        txtSightedTrafficAlertInterval.Text = CStr(gTrafficSightedAlertIntervalSeconds)
        txtNoJoyTrafficAlertDistanceInterval.Text = CStr(gTrafficNoJoyAlertDistanceInterval)
        txtTrafficALertProximity.Text = CStr(gTrafficAlertProximity)
        txtTrafficAlertVerticalSeparation.Text = CStr(gTrafficVertSeparationFt)
        chkAirborneTrafficAlertsOn.Checked = gAirborneTrafficAlertsEnabled
    End Sub

    Private Sub txtNoJoyTrafficAlertInterval_Validated(sender As Object, e As EventArgs) Handles txtNoJoyTrafficAlertInterval.Validated
        ' Val reads the leading number and ignores the rest, so "12abc" gives 12 and "" gives 0.
        ' CInt then rounds halves to even, so "7.5" gives 8 and "6.5" gives 6.
        gTrafficNoJoyAlertIntervalSeconds = CInt(Val(txtNoJoyTrafficAlertInterval.Text))
        gAppDataMgr.SetValue(APP_DATA_PARAM_TRAFFIC_NOJOY_INTEVAL_SECONDS, CStr(gTrafficNoJoyAlertIntervalSeconds), True)
    End Sub

    Private Sub txtNoJoyTrafficAlertDistanceInterval_Validated(sender As Object, e As EventArgs) Handles txtNoJoyTrafficAlertDistanceInterval.Validated
        ' The value is kept as a Single, so fractions survive. For example, "2.5" stays 2.5.
        gTrafficNoJoyAlertDistanceInterval = CSng(Val(txtNoJoyTrafficAlertDistanceInterval.Text))
        gAppDataMgr.SetValue(APP_DATA_PARAM_TRAFFIC_NOJOY_INTEVAL_DISTANCE_NM, CStr(gTrafficNoJoyAlertDistanceInterval), True)
    End Sub

    Private Sub txtSightedTrafficAlertInterval_Validated(sender As Object, e As EventArgs) Handles txtSightedTrafficAlertInterval.Validated
        ' Val and CInt parse and round this interval the same way as the no-joy interval.
        gTrafficSightedAlertIntervalSeconds = CInt(Val(txtSightedTrafficAlertInterval.Text))
        gAppDataMgr.SetValue(APP_DATA_PARAM_TRAFFIC_SIGHTED_INTEVAL_SECONDS, CStr(gTrafficSightedAlertIntervalSeconds), True)
    End Sub

    Private Sub txtTrafficALertProximity_Validated(sender As Object, e As EventArgs) Handles txtTrafficALertProximity.Validated
        ' The proximity is parsed to Single, so "1.5" stays 1.5, while text with no leading number
        ' becomes 0.
        gTrafficAlertProximity = CSng(Val(txtTrafficALertProximity.Text))
        gAppDataMgr.SetValue(APP_DATA_PARAM_TRAFFIC_PROXIMITY_NM, CStr(gTrafficAlertProximity), True)
    End Sub

    Private Sub txtTrafficAlertVerticalSeparation_Validated(sender As Object, e As EventArgs) Handles txtTrafficAlertVerticalSeparation.Validated
        ' The separation is stored as a whole number of feet, so "999.5" rounds to 1000.
        gTrafficVertSeparationFt = CInt(Val(txtTrafficAlertVerticalSeparation.Text))
        gAppDataMgr.SetValue(APP_DATA_PARAM_TRAFFIC_PROXIMITY_ALT_SEP_FT, CStr(gTrafficVertSeparationFt), True)
    End Sub

    Private Sub chkAirborneTrafficAlertsOn_CheckedChanged(sender As Object, e As EventArgs) Handles chkAirborneTrafficAlertsOn.CheckedChanged
        gAirborneTrafficAlertsEnabled = chkAirborneTrafficAlertsOn.Checked
        ' The value is saved as a boolean, whereas the numeric traffic settings are saved as
        ' strings.
        gAppDataMgr.SetBooleanValue(APP_DATA_PARAM_TRAFFIC_ALERTS_AIRBORNE_ENABLED, gAirborneTrafficAlertsEnabled, True)
    End Sub

End Class
