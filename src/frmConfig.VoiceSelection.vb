' Handles the configuration form's controls for speech voices, speech rates, the speech output
' device and radio background audio, copying each committed choice into shared globals and
' persisting it through gAppDataMgr. The voice combo boxes keep gAssignedVoiceNames in step: the
' voice a role used before is taken out and the new one is added once, so the list tracks the
' names currently in use. The tower, departure, centre, approach and destination roles read their
' previous voice back from the stored setting, while the pilot and ATIS roles use their own
' globals instead. Numeric controls commit on validation, and many also commit when Enter is
' pressed by calling that same Validated handler.
Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    Private Sub cbTowerVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbTowerVoice.SelectionChangeCommitted
        ' The previous voice must be read before the SetValue call below overwrites the same key.
        ' An unset key yields the empty default, which the check below skips, so a role's first
        ' choice only adds a name.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108275), "")

        ' Removal is skipped while nothing is assigned yet. Example: stored tower voice X, list
        ' [X, Z], user picks Y; X is removed giving [Z], then Y is stored and appended, giving [Z,
        ' Y].
        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        ' The new selection is stored under the same key it was read from, so the next change for
        ' this role removes exactly this name.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108275), CStr(cbTowerVoice.SelectedItem), True)
        ' The Contains check keeps each name in the list at most once, even when another role has
        ' already added it.
        If Not gAssignedVoiceNames.Contains(CStr(cbTowerVoice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbTowerVoice.SelectedItem))
        End If
    End Sub

    Private Sub cbDepartureVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbDepartureVoice.SelectionChangeCommitted
        ' Same steps as the tower handler, on the departure key: read the old voice, drop it from
        ' the list, store the new one, then add it if absent.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108304), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108304), CStr(cbDepartureVoice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbDepartureVoice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbDepartureVoice.SelectedItem))
        End If
    End Sub

    Private Sub cbATCCenter1Voice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbATCCenter1Voice.SelectionChangeCommitted
        ' Each centre handler repeats the pattern with its own key argument. When editing one, the
        ' GetValue and SetValue arguments must stay identical, or the name removed next time will
        ' not be the one stored here.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108341), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108341), CStr(cbATCCenter1Voice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbATCCenter1Voice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbATCCenter1Voice.SelectedItem))
        End If
    End Sub

    Private Sub cbATCCenter2Voice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbATCCenter2Voice.SelectionChangeCommitted
        ' Second centre role, same read, remove, store and add order with its own key.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108380), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108380), CStr(cbATCCenter2Voice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbATCCenter2Voice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbATCCenter2Voice.SelectedItem))
        End If
    End Sub

    Private Sub cbATCCenter3Voice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbATCCenter3Voice.SelectionChangeCommitted
        ' Third centre role, same order; only the key argument and combo box differ.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108419), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108419), CStr(cbATCCenter3Voice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbATCCenter3Voice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbATCCenter3Voice.SelectedItem))
        End If
    End Sub

    Private Sub cbATCCenter4Voice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbATCCenter4Voice.SelectionChangeCommitted
        ' Fourth centre role, same order; only the key argument and combo box differ.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108458), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108458), CStr(cbATCCenter4Voice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbATCCenter4Voice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbATCCenter4Voice.SelectedItem))
        End If
    End Sub

    Private Sub cbApproachVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbApproachVoice.SelectionChangeCommitted
        ' Approach role follows the tower pattern with its own key.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108497), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108497), CStr(cbApproachVoice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbApproachVoice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbApproachVoice.SelectedItem))
        End If
    End Sub

    Private Sub cbDestGroundVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbDestGroundVoice.SelectionChangeCommitted
        ' Destination ground role follows the same pattern with its own key.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108532), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108532), CStr(cbDestGroundVoice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbDestGroundVoice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbDestGroundVoice.SelectedItem))
        End If
    End Sub

    Private Sub cbDestTowerVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbDestTowerVoice.SelectionChangeCommitted
        ' Destination tower role follows the same pattern with its own key.
        Dim previousVoice As String = gAppDataMgr.GetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108571), "")

        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(previousVoice) Then
                gAssignedVoiceNames.Remove(previousVoice)
            End If
        End If
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108571), CStr(cbDestTowerVoice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbDestTowerVoice.SelectedItem)) Then
            gAssignedVoiceNames.Add(CStr(cbDestTowerVoice.SelectedItem))
        End If
    End Sub

    Private Sub cbPilotVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbPilotVoice.SelectionChangeCommitted
        If gAssignedVoiceNames.Count > 0 Then
            ' Unlike the roles above, the previous pilot voice comes from the gPilotVoiceName
            ' global rather than the stored setting, and it is removed without first checking for
            ' an empty name.
            gAssignedVoiceNames.Remove(gPilotVoiceName)
        End If
        ' The global is updated before it is stored and added, so the setting, the list and the
        ' call at the end all use the new name.
        gPilotVoiceName = CStr(cbPilotVoice.SelectedItem)
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108608), gPilotVoiceName, True)
        If Not gAssignedVoiceNames.Contains(gPilotVoiceName) Then
            gAssignedVoiceNames.Add(gPilotVoiceName)
        End If
        ' Called last, once the list, the global and the stored setting all hold the new pilot
        ' voice.
        gPilotVoiceChanged()
    End Sub

    Private Sub cbATISVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbATISVoice.SelectionChangeCommitted
        If gAssignedVoiceNames.Count > 0 Then
            ' Same flow as the pilot handler but using gATISVoiceName, with no change notification
            ' afterwards.
            gAssignedVoiceNames.Remove(gATISVoiceName)
        End If
        gATISVoiceName = CStr(cbATISVoice.SelectedItem)
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108637), gATISVoiceName, True)
        If Not gAssignedVoiceNames.Contains(gATISVoiceName) Then
            gAssignedVoiceNames.Add(gATISVoiceName)
        End If
    End Sub

    Private Sub cbSpeechOutputDevice_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbSpeechOutputDevice.SelectionChangeCommitted
        ' The selected device name is passed as text to SetSpeechOutputDevice, which performs the
        ' switch.
        Dim success As Boolean = SetSpeechOutputDevice(CStr(cbSpeechOutputDevice.SelectedItem))
    End Sub

    Private Sub btnRadioBackgroundFileName_Click(sender As Object, e As EventArgs) Handles btnRadioBackgroundFileName.Click
        'open file dialog for audio file
        dlgOpen.Filter = A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108664)
        ' Only an OK result changes anything; cancelling leaves the text box, the stored path and
        ' the loaded audio as they were.
        If (dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtRadioBackgroundFileName.Text = dlgOpen.FileName
            ' The chosen path is shown and stored before LoadBackgroundAudio runs, so the reload
            ' happens after the setting already holds the new file.
            gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(104379), dlgOpen.FileName, True)
            'Load audio file
            LoadBackgroundAudio()
        End If
    End Sub

    Private Sub numRadioBackgroundVolumePercent_KeyDown(sender As Object, e As KeyEventArgs) Handles numRadioBackgroundVolumePercent.KeyDown
        ' Enter applies the value immediately by calling the Validated handler directly, with Me
        ' as sender; without it the value is applied only when focus leaves and the control
        ' validates.
        If e.KeyCode = Keys.Enter Then
            numRadioBackgroundVolumePercent_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numRadioBackgroundVolumePercent_Validated(sender As Object, e As EventArgs) Handles numRadioBackgroundVolumePercent.Validated
        ' CInt rounds the Decimal value to the nearest even integer on halves, so 50.5 becomes 50
        ' and 51.5 becomes 52; that integer, as text, is what gets stored.
        gRadioBackgroundVolumePercent = CInt(numRadioBackgroundVolumePercent.Value)
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108715), CStr(gRadioBackgroundVolumePercent), True)
        ' Settings are saved explicitly here before the background audio is reloaded, so the new
        ' level is both persisted and heard.
        gAppDataMgr.SaveAppSettings()
        'Reload background audio level
        LoadBackgroundAudio()
    End Sub

    Private Sub numAppVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numAppVol.KeyDown
        ' Each KeyDown handler from here on forwards Enter to its own control's Validated handler
        ' in the same way, so pressing Enter and leaving the field run identical code.
        If e.KeyCode = Keys.Enter Then
            numAppVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numATCVol1_KeyDown(sender As Object, e As KeyEventArgs) Handles numATCVol1.KeyDown
        ' Enter on the first ATC volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numATCVol1_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numATCVol2_KeyDown(sender As Object, e As KeyEventArgs) Handles numATCVol2.KeyDown
        ' Enter on the second ATC volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numATCVol2_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numATCVol3_KeyDown(sender As Object, e As KeyEventArgs) Handles numATCVol3.KeyDown
        ' Enter on the third ATC volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numATCVol3_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numATCVol4_KeyDown(sender As Object, e As KeyEventArgs) Handles numATCVol4.KeyDown
        ' Enter on the fourth ATC volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numATCVol4_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numATISVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numATISVol.KeyDown
        ' Enter on the ATIS volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numATISVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numClrDelVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numClrDelVol.KeyDown
        ' Enter on the numClrDelVol field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numClrDelVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numDepVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numDepVol.KeyDown
        If e.KeyCode = Keys.Enter Then
            numDepVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numDestGndVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numDestGndVol.KeyDown
        ' Enter on the destination ground volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numDestGndVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numDestTwrVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numDestTwrVol.KeyDown
        If e.KeyCode = Keys.Enter Then
            numDestTwrVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numFSSVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numFSSVol.KeyDown
        If e.KeyCode = Keys.Enter Then
            numFSSVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numGndVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numGndVol.KeyDown
        ' Enter on the ground volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numGndVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numPilotVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numPilotVol.KeyDown
        ' Enter on the pilot volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numPilotVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numTwrVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numTwrVol.KeyDown
        If e.KeyCode = Keys.Enter Then
            numTwrVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numUnicomVol_KeyDown(sender As Object, e As KeyEventArgs) Handles numUnicomVol.KeyDown
        ' Enter on the Unicom volume field runs its Validated handler.
        If e.KeyCode = Keys.Enter Then
            numUnicomVol_Validated(Me, New EventArgs())
        End If
    End Sub

    Private Sub numSpeedClrDel_Validated(sender As Object, e As EventArgs) Handles numSpeedClrDel.Validated
        ' Speech rates are applied only on Validated, when focus leaves the control. The global
        ' receives the value rounded by CInt, while the stored text is formatted from the Decimal
        ' Value itself; for a whole number such as 3 both read as 3.
        gSpeechRateClrDel = CInt(numSpeedClrDel.Value)
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108758), CStr(numSpeedClrDel.Value), True)
    End Sub

    Private Sub numSpeedFSS_Validated(sender As Object, e As EventArgs) Handles numSpeedFSS.Validated
        ' Same pattern for the FSS rate: integer global first, then the stored text.
        gSpeechRateFSS = CInt(numSpeedFSS.Value)
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108791), CStr(numSpeedFSS.Value), True)
    End Sub

    Private Sub numSpeedUnicom_Validated(sender As Object, e As EventArgs) Handles numSpeedUnicom.Validated
        gSpeechRateUnicom = CInt(numSpeedUnicom.Value)
        ' Unicom rate follows the same global-then-store pattern with its own key.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108818), CStr(numSpeedUnicom.Value), True)
    End Sub

    Private Sub numSpeedGround_Validated(sender As Object, e As EventArgs) Handles numSpeedGround.Validated
        gSpeechRateGround = CInt(numSpeedGround.Value)
        ' Ground rate follows the same pattern with its own key.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108851), CStr(numSpeedGround.Value), True)
    End Sub

    Private Sub numSpeedTower_Validated(sender As Object, e As EventArgs) Handles numSpeedTower.Validated
        gSpeechRateTower = CInt(numSpeedTower.Value)
        ' Tower rate follows the same pattern with its own key.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108884), CStr(numSpeedTower.Value), True)
    End Sub

    Private Sub numSpeedDeparture_Validated(sender As Object, e As EventArgs) Handles numSpeedDeparture.Validated
        gSpeechRateDeparture = CInt(numSpeedDeparture.Value)
        ' Departure rate follows the same pattern with its own key.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108915), CStr(numSpeedDeparture.Value), True)
    End Sub

    Private Sub numSpeedATCCtr1_Validated(sender As Object, e As EventArgs) Handles numSpeedATCCtr1.Validated
        ' Each centre rate has its own global and key, numbered to match its control, so the four
        ' centre roles can speak at different rates.
        gSpeechRateATCCtr1 = CInt(numSpeedATCCtr1.Value)
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108954), CStr(numSpeedATCCtr1.Value), True)
    End Sub

    Private Sub numSpeedATCCtr2_Validated(sender As Object, e As EventArgs) Handles numSpeedATCCtr2.Validated
        gSpeechRateATCCtr2 = CInt(numSpeedATCCtr2.Value)
        ' Second centre rate, same pattern.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(108989), CStr(numSpeedATCCtr2.Value), True)
    End Sub

    Private Sub numSpeedATCCtr3_Validated(sender As Object, e As EventArgs) Handles numSpeedATCCtr3.Validated
        gSpeechRateATCCtr3 = CInt(numSpeedATCCtr3.Value)
        ' Third centre rate, same pattern.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(109024), CStr(numSpeedATCCtr3.Value), True)
    End Sub

    Private Sub numSpeedATCCtr4_Validated(sender As Object, e As EventArgs) Handles numSpeedATCCtr4.Validated
        gSpeechRateATCCtr4 = CInt(numSpeedATCCtr4.Value)
        ' Fourth centre rate, same pattern.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(109059), CStr(numSpeedATCCtr4.Value), True)
    End Sub

    Private Sub numSpeedApproach_Validated(sender As Object, e As EventArgs) Handles numSpeedApproach.Validated
        gSpeechRateApproach = CInt(numSpeedApproach.Value)
        ' Approach rate follows the same pattern with its own key.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(109094), CStr(numSpeedApproach.Value), True)
    End Sub

    Private Sub numSpeedDestGround_Validated(sender As Object, e As EventArgs) Handles numSpeedDestGround.Validated
        gSpeechRateDestGround = CInt(numSpeedDestGround.Value)
        ' Destination ground rate follows the same pattern with its own key.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(109131), CStr(numSpeedDestGround.Value), True)
    End Sub

    Private Sub numSpeedDestTower_Validated(sender As Object, e As EventArgs) Handles numSpeedDestTower.Validated
        gSpeechRateDestTower = CInt(numSpeedDestTower.Value)
        ' Destination tower rate follows the same pattern with its own key.
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(109172), CStr(numSpeedDestTower.Value), True)
    End Sub

    Private Sub numSpeedPilot_Validated(sender As Object, e As EventArgs) Handles numSpeedPilot.Validated
        ' The pilot rate follows the same pattern; unlike the pilot voice handler, nothing is
        ' called after the change is stored.
        gSpeechRatePilot = CInt(numSpeedPilot.Value)
        gAppDataMgr.SetValue(A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(109211), CStr(numSpeedPilot.Value), True)
    End Sub

End Class
