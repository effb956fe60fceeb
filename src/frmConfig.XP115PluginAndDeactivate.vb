' Configuration form handlers that keep global settings in step with their controls, storing each
' new value through gAppDataMgr as soon as the control changes or is validated. Picking the
' X-Plane root folder sets the label that the plugin installer later reads. The installer clears
' both plugin folders under the aircraft folder, then copies one bundled folder there, chosen by
' the slow-link checkbox. License deactivation opens an encrypted session with the license
' service, sends the key and hardware id, reports the returned status and closes the application
' when the deactivation is accepted.
Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form



#Region "XP11.5"

    Private Sub chkUseXP115Traffic_CheckChanged(sender As Object, e As EventArgs) Handles chkUseXP115Traffic.CheckedChanged
        ' The global is updated first so the running code sees the change even before it is
        ' stored.
        gUseXP115Traffic = chkUseXP115Traffic.Checked
        gAppDataMgr.SetBooleanValue(KEY_USE_XP115_TFC, gUseXP115Traffic, True)
    End Sub

    Private Sub btnXP115RootDir_Click(sender As Object, e As EventArgs) Handles btnXP115RootDir.Click

        dlgFolders.ShowNewFolderButton = False
        If dlgFolders.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The label is the source the installer reads, so it must be set along with the
            ' global.
            lblXP115RootDir.Text = dlgFolders.SelectedPath
            gXP115RootDir = lblXP115RootDir.Text
            gAppDataMgr.SetValue(mXPlaneRoot, gXP115RootDir, True)

        End If
    End Sub

    Private Sub btnInstallXP115Plugin_Click(sender As Object, e As EventArgs) Handles btnInstallXP115Plugin.Click
        ' The label text is checked, not gXP115RootDir, so the installer relies on the folder
        ' shown on the form.
        If String.IsNullOrEmpty(lblXP115RootDir.Text) OrElse Not IO.Directory.Exists(lblXP115RootDir.Text) Then
            MessageBox.Show(Me, "Unable to install plugin; please make sure that the XP11.5 folder is correctly set.", gAppName, MessageBoxButtons.OK)
            Return
        End If

        Dim xpRoot As String = lblXP115RootDir.Text
        ' The suffix test ignores case, so a path that already ends in AC_DROP_DIR in any casing
        ' is not extended a second time.
        If Not xpRoot.ToLower.EndsWith(AC_DROP_DIR.ToLower) Then xpRoot &= AC_DROP_DIR
        If Not IO.Directory.Exists(xpRoot) Then
            Dim dr As DialogResult = MessageBox.Show(Me, "Missing Aircraft Folder; default installation used.", gAppName, MessageBoxButtons.OK)
            Return
        End If

        Dim d As String = IO.Path.Combine(xpRoot, "Pilot2ATC")
        ' Both plugin folders are removed before the copy, so the target is empty when
        ' CopyDirectory runs and only the chosen variant is left installed.
        If IO.Directory.Exists(d) Then FileIO.FileSystem.DeleteDirectory(d, FileIO.DeleteDirectoryOption.DeleteAllContents)

        d = IO.Path.Combine(xpRoot, "P2A2021")
        If IO.Directory.Exists(d) Then FileIO.FileSystem.DeleteDirectory(d, FileIO.DeleteDirectoryOption.DeleteAllContents)

        Dim sTgtDir As String = xpRoot & "\P2A2021"
        Dim sDir As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "Pilot2ATC")

        ' Unchecked, the bundled Pilot2ATC folder is copied into P2A2021; checked, the bundled
        ' P2A2021 folder is copied into Pilot2ATC.
        If chkUseSlowXPLink.Checked Then
            sDir = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "P2A2021")
            sTgtDir = xpRoot & "\Pilot2ATC"
        End If

        'Now copy to target
        FileIO.FileSystem.CopyDirectory(sDir, sTgtDir)
    End Sub
#End Region

#Region "License & Version"


    Private Sub btnDeactivate_Click(sender As Object, e As EventArgs) Handles btnDeactivate.Click
        Dim sCurHwId As String = LicHelper.GetCurrentHardwareId
        Dim sUserKey As String = mAppSettings.GetProperty(LicenceSettings.kLicenseKeyValue)

        ' A key of any other length ends the handler silently, with no message and no call to the
        ' service.
        If sUserKey.Length <> 29 Then Return


        Dim sessionKey As Guid = Guid.NewGuid()
        Try
            Dim sCryptKey As String

            Using svc As New P2ALicMgr.LicSvcClient

                ' The order matters: the service key is fetched, ClientEncryption is initialised
                ' with it, and the session is started before any licence call.
                sCryptKey = svc.GetEncryptKey(sessionKey)
                ClientEncryption.Init(sessionKey, sCryptKey)

                ' we must initiate a session before making any calls
                Dim sessionInitiated As Boolean = svc.InitiateSession(sessionKey, ClientEncryption.SessionKey.RSAEncryptedAESKey)

                Dim lv As New P2ALicMgr.LicenseValidator
                lv.ProdCode = gSimName
                lv.LicKey = sUserKey
                lv.HdweId = sCurHwId
                lv.User = "" 'leave blank
                lv.deactivationReason = P2ALicMgr.DeactivationReason.UserInitiatedDeactivation
                lv.Comment = "" 'leave blank
                ' The validator is encrypted, sent under the session guid, and the encrypted reply
                ' is decrypted into a RegistrationStatus.
                Dim objLicStatus As P2ALicMgr.RegistrationStatus = ClientEncryption.DecryptObjectBytes(Of P2ALicMgr.RegistrationStatus)(svc.UserDeactivateLicenseKey(ClientEncryption.SessionKey.guid, ClientEncryption.EncryptObject(Of P2ALicMgr.LicenseValidator)(lv)))

                Dim sMsg As String = ""
                Select Case objLicStatus
                    ' A key that was never activated is reported as deactivated too, since in both
                    ' cases it is no longer active here.
                    Case P2ALicMgr.RegistrationStatus.Success, P2ALicMgr.RegistrationStatus.LicenseKeyNotActivated
                        sMsg = "This license has been successfully deactivated."

                    Case P2ALicMgr.RegistrationStatus.AlreadyActivatedOnAnotherMachine, P2ALicMgr.RegistrationStatus.InvalidHardwareId
                        sMsg = "P2A is NOT deactivated. This license is activated on another machine."

                    Case P2ALicMgr.RegistrationStatus.InvalidLicenseKey
                        sMsg = "Invalid license key, please try again."

                    Case Else
                        ' Any other status shows its enum name, so new service statuses still give
                        ' a readable message.
                        sMsg = "Unknown value: " & [Enum].GetName(GetType(P2ALicMgr.RegistrationStatus), objLicStatus)

                End Select

                Dim dr As DialogResult = MessageBox.Show(sMsg, gAppName, MessageBoxButtons.OK)
                ' The application exits only after the user dismisses the message, and only for
                ' the two statuses reported as deactivated.
                If objLicStatus = P2ALicMgr.RegistrationStatus.Success OrElse objLicStatus = P2ALicMgr.RegistrationStatus.LicenseKeyNotActivated Then
                    Application.Exit()
                End If
            End Using
        Catch ex As Exception
            ' A server that refuses or cannot be reached is reported as the licence dialog reports it.
            MessageBox.Show("Could not deactivate this license : " & ex.Message, gAppName, MessageBoxButtons.OK)
        End Try
    End Sub

#End Region

#Region "String Sets"

#Region "Delegated"

    ''' <summary>
    ''' Delegate signatures for setting text on a label or a text box; note the two take their
    ''' parameters in opposite order.
    ''' </summary>
    Private Delegate Sub delSetTextProperty(ByVal txt As String, ByVal lbl As Label)
    Private Delegate Sub delSetTextBoxText(ByVal txtBox As TextBox, ByVal txt As String)

#End Region

#End Region

    Private Sub btnReloadVoices_Click(sender As System.Object, e As System.EventArgs) Handles btnReloadVoices.Click
        ' Nothing is reloaded while gATCVoices is still unset.
        If gATCVoices IsNot Nothing Then gATCVoices.Load(ATC_VOICES_FILE)
    End Sub

    Private Sub btnSetAllRandomVolumes_Click(sender As System.Object, e As System.EventArgs) Handles btnSetAllRandomVolumes.Click
        Dim voicevol As Decimal = Me.numAllRandomVolumes.Value

        For Each dv As ATCVoice In bsATCRandomVoices.List
            ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
            dv.VoiceVolume = CInt(voicevol)
        Next

        ' Both the bound random voices and every voice in gATCVoices get the volume before one
        ' save writes the file.
        gATCVoices.Voices.ForEach(Sub(v) v.VoiceVolume = CInt(voicevol))

        gATCVoices.Save(ATC_VOICES_FILE)

        ' False tells the grid that only values changed, not the column layout.
        bsATCRandomVoices.ResetBindings(False)

    End Sub

    Private Sub numGoAroundDistance_Validated(sender As Object, e As EventArgs) Handles numGoAroundDistance.Validated
        ' Validated runs only after focus leaves the control and validation succeeds, not on each
        ' spin of the value.
        gGoAroundDistance = Me.numGoAroundDistance.Value
        gAppDataMgr.SetValue(P2ASettingNames.DEFAULT_GO_AROUND_DISTANCE, gGoAroundDistance, True)
    End Sub

    Private Sub chkConversationFileNewOnStartup_CheckedChanged(sender As Object, e As EventArgs) Handles chkConversationFileNewOnStartup.CheckedChanged
        gConversationFileNewOnStartup = chkConversationFileNewOnStartup.Checked
        gAppDataMgr.SetBooleanValue(P2ASettingNames.CONVER_FILE_NEW_EACH_FLT, gConversationFileNewOnStartup, True)
    End Sub

    Private Sub numExtendedFinalDist_Validated(sender As Object, e As EventArgs) Handles numExtendedFinalDist.Validated
        gVectorExtFinalDist = Me.numExtendedFinalDist.Value
        ' This value and the final separation are stored as strings, while the go-around and
        ' vector leg distances are passed as values.
        gAppDataMgr.SetValue(P2ASettingNames.VECTOR_EXT_FINAL_DIST, gVectorExtFinalDist.ToString, True)
    End Sub

    Private Sub numVectorLegDist_Validated(sender As Object, e As EventArgs) Handles numVectorLegDist.Validated
        gVectorLegDistance = Me.numVectorLegDist.Value
        gAppDataMgr.SetValue(P2ASettingNames.VECTOR_DISTANCE, gVectorLegDistance, True)
    End Sub

    Private Sub numOnFinalSeparationSecs_Validated(sender As Object, e As EventArgs) Handles numOnFinalSeparationSecs.Validated
        AITrafficFinalSeparationSeconds = Me.numOnFinalSeparationSecs.Value
        gAppDataMgr.SetValue(SET_TFC_FINAL_SEP_SECS, AITrafficFinalSeparationSeconds.ToString, True)
    End Sub

    Private Sub chkIgnoreAIRACGateInfo_CheckedChanged(sender As Object, e As EventArgs) Handles chkIgnoreAIRACGateInfo.CheckedChanged
    End Sub

    Private Sub chkATCAssignsSquawkCodes_CheckedChanged(sender As Object, e As EventArgs) Handles chkATCAssignsSquawkCodes.CheckedChanged
        gATCAssignsSquawkCodes = chkATCAssignsSquawkCodes.Checked
        gAppDataMgr.SetBooleanValue(ATC_ASSIGNS_SQUAWKS, gATCAssignsSquawkCodes, True)
    End Sub

End Class
