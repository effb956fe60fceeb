' Runs the licensing dialog that decides whether the application may start. On load it opens an
' encrypted session with the license web service, then checks the saved key, and it closes with
' DialogResult.OK only when that key validates. Activation, deactivation and trial start are
' button handlers that each build a LicenseValidator from key, product code, email and hardware
' id, encrypt it with ClientEncryption, send it under MachineId and decrypt a RegistrationStatus
' reply. The session must be set up first, because every later call reuses MachineId and the
' encryption state made there. Key, email and hardware id persist through AppSettings between
' runs.
Imports System.IO
Imports System.ServiceModel
Imports P2A2021.P2ALicMgr

Public Class frmLicense
    ''' <summary>
    ''' Holds the saved LicKey, LogonId and HardwareId values. It is loaded once in Load and saved
    ''' after each change, so the next start of the form sees the latest values.
    ''' </summary>
    Private ourAppSettings As New AppSettings
    ''' <summary>
    ''' Session id sent with every service call. It stays Guid.Empty until InitiateSession sets it,
    ''' and that is also how InitiateSession tells a first call from a later one.
    ''' </summary>
    Dim MachineId As Guid
    Dim ProdCode As String = "YOUR_PRODUCT_CODE"
    Dim LicKey As String
    Dim LogonId As String 'email address to use to logon to the license server for silent logon
    ''' <summary>
    ''' Key handed in by the caller. A saved LicKey equal to it means a trial was started, and it is
    ''' the key sent when starting or querying a trial.
    ''' </summary>
    Dim TrialLicKey As String
    Dim HdweId As String

    Public Sub New(TrialLic As String)
        InitializeComponent()
        TrialLicKey = TrialLic
    End Sub

    ''' <summary>
    ''' Returns a fresh client for each request; every caller wraps it in Using, so the channel is
    ''' disposed as soon as that one request ends.
    ''' </summary>
    Private Function GetClient() As LicSvcClient
        Return New LicSvcClient
    End Function

    Private ReadOnly Property CurrHardwareId As String
        Get
            ' Computed on first use and then kept for the form's lifetime, so activation,
            ' validation and deactivation in the same run all send the same id.
            If String.IsNullOrEmpty(HdweId) Then
                HdweId = LicHelper.GetCurrentHardwareId()
            End If
            Return HdweId
        End Get
    End Property

    Private Function InitiateSession() As Boolean
        Using client As LicSvcClient = GetClient()
            Try
                ' Only the first call does the handshake: it fetches a key for the new id,
                ' initialises ClientEncryption with it and sends the RSA-wrapped AES session key.
                ' A later call, with MachineId already set, skips all of this and returns False.
                If MachineId = Guid.Empty Then
                    MachineId = Guid.NewGuid
                    Dim key As String = client.GetEncryptKey(MachineId)
                    ClientEncryption.Init(MachineId, key)
                    client.InitiateSession(MachineId, ClientEncryption.SessionKey.RSAEncryptedAESKey)
                    Return True
                End If
            Catch ex As Exception
                ' An inner exception with this message is treated as the server being down; any
                ' other error shows the full exception text. In both cases the session is not
                ' usable and False is returned.
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message = "Sequence contains no matching element" Then
                    Dim result = MsgBox("The license server is current down." & vbCrLf & " Try again later." & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "Problem encountered")
                Else
                    MsgBox("Error encountered initiating connection with license service :" & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground)
                End If
                Return False
            End Try
        End Using
        Return False
    End Function

    Private Sub frmLicense_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Settings must be loaded before the saved key and email are read into the fields and both
        ' email boxes.
        ourAppSettings.Load()
        LicKey = ourAppSettings.GetProperty("LicKey")
        LogonId = ourAppSettings.GetProperty("LogonId")
        txtUserEMailTrial.Text = LogonId
        txtUserEmail.Text = LogonId

        ' Without a session no other service call can succeed, so the dialog closes with Cancel
        ' and the caller must not start the application.
        If Not InitiateSession() Then
            'Failed to initiate connection with server
            DialogResult = DialogResult.Cancel
            Dim ign = MessageBox.Show(Me, "Invalid license - Application will close!", "Invalid license")
            Me.Close()
            Return
        End If

        ' Three cases follow: a saved permanent key is validated, a saved trial key closes the
        ' form, and no saved key at all also closes the form.
        If Not String.IsNullOrEmpty(LicKey) Then 'if the user is already logged in
            'IF License was entered, we need to see if its valid
            If LicKey <> TrialLicKey Then 'user has a permanent license key
                gbTrial.Visible = False
                gbActivate.Visible = True
                txtLicKey.Text = LicKey 'load the user's license key into the key entry box
                ' A saved permanent key is re-checked with the server on every start. Success or
                ' AlreadyActivatedOnThisMachine closes with OK; any other status leaves the
                ' activation box open and names the status in the label.
                Dim Reg As RegistrationStatus = ValidateLicenseKey()
                If Reg = RegistrationStatus.Success OrElse Reg = RegistrationStatus.AlreadyActivatedOnThisMachine Then
                    'if we can validate the user's license, exit
                    lblStatusMessage.Text = "License Validated."
                    DialogResult = DialogResult.OK 'exit to run P2A2021.EXE
                    Me.Close()
                ElseIf Reg = RegistrationStatus.LicenseKeyNotActivated Then
                    lblStatusMessage.Text = "Your License Key is Invalid or Expired"
                Else
                    lblStatusMessage.Text = "Valididation Result : " & System.Enum.GetName(GetType(RegistrationStatus), Reg)
                End If
            Else 'license key is the trial key issued during trial registration
                ' The trial key is saved only after a trial has started, so finding it here means
                ' a trial is under way; the form closes without setting DialogResult to OK.
                lblStatusMessage.Text = "Trail started : Please check your mail box for trial activation confirmation"
                gbTrial.Visible = False
                gbActivate.Visible = False
                txtLicKey.Text = ""
                Dim ign = MessageBox.Show("TrialLicense Key is installed. Please check your mailbox for the trial activation message", "Information", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                Me.Close()
            End If
        Else
            'No License has yet been issued so Display the Request for Trial License GroupBox
            lblStatusMessage.Text = "No lic key; No Trial key passed, so Get a Trial Key!"
            ' Both group boxes are hidden and the form closes at once, so no trial can be
            ' requested from this path.
            gbTrial.Visible = False
            gbActivate.Visible = False
            txtLicKey.Text = ""
            Dim ign = MessageBox.Show("No license key, No license registeration, so need a Trial Key!", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Asks the server for the trial end date of TrialLicKey on this hardware and shows the days
    ''' left, or the end date and machine id once it has passed. Errors are only written to Trace,
    ''' so the labels keep whatever text they had.
    ''' </summary>
    Private Sub ReportTrialTime()
        Try
            Dim prod As New P2ALicMgr.LicenseValidator With {
                .LicKey = TrialLicKey,
                .User = LogonId,
                .ProdCode = ProdCode,
                .HdweId = CurrHardwareId
            }
            If String.IsNullOrEmpty(txtUserEMailTrial.Text) Then
                lblTrialEmailWarning.Visible = True
            Else
                lblTrialEmailWarning.Visible = False
            End If
            ' GetTrialEndDate returns Date.MinValue on any failure, so that value is read as "no
            ' date received" rather than as a real end date.
            Dim trialEndDate = GetTrialEndDate(prod)

            If Not (trialEndDate = Date.MinValue) Then 'we have retreived an expiry date
                'Calc the number of Days left on license and round up/down to a full day (ignore a part of a day less than Half a Day!)
                Dim tempDays As Double = trialEndDate.Subtract(Date.Now).TotalDays
                ' Rounds to the nearest whole day: 3.6 days left truncates to 3 and the 0.6
                ' remainder lifts it to 4; 0.4 days left stays 0 and is reported as ended.
                Dim tempVal As Double = Math.Truncate(tempDays)
                If tempDays - tempVal >= 0.5 Then tempVal += 1
                ' Zero or fewer days means the trial is over, so the start button is hidden and
                ' the machine id is shown for the user to quote.
                If tempVal > 0 Then
                    Me.lblTrialMsg.Text = "You have : " & tempVal.ToString & " day(s) left in your trial period."
                    Me.btnStartTrial.Text = "Start execution"
                Else
                    lblTrialMsg.Text = "Trial has ended on " & trialEndDate.ToShortDateString & vbCrLf & "Please register or contact P2A support at support@licensing.example with this machine id as subject: " & CurrHardwareId
                    btnStartTrial.Visible = False
                End If
            Else
                Me.lblTrialMsg.Text = "Unable to calculate # of days left in your trial period"
            End If
        Catch ex As Exception
            Trace.WriteLine("ERROR : in report Trail time with error " & ex.ToString)
            Trace.WriteLine("Trial Key Used: " & TrialLicKey)
            Trace.WriteLine("Hardware Id Used: " & CurrHardwareId)
            Trace.WriteLine("Prod Code Used: " & ProdCode)
        End Try
    End Sub

    Private Sub btnExitApplication_Click(sender As Object, e As EventArgs) Handles btnExitApplication.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Sends the saved LicKey with the email from the trial box and the current hardware id, and
    ''' returns the decrypted status. Any failure, including the server-down case, shows a message
    ''' box and returns UnknownError, which Load then reports by name.
    ''' </summary>
    Private Function ValidateLicenseKey() As RegistrationStatus
        Dim ValidateRes As RegistrationStatus
        Using client As LicSvcClient = GetClient()
            Try
                Dim archive = New P2ALicMgr.LicenseValidator With {
                .LicKey = LicKey,
                .ProdCode = ProdCode,
                .User = txtUserEMailTrial.Text.Trim,
                .HdweId = CurrHardwareId
                }
                Dim cryptoRes = client.UserValidateLicense(MachineId, ClientEncryption.EncryptObject(archive))
                ValidateRes = ClientEncryption.DecryptObjectBytes(Of RegistrationStatus)(cryptoRes)
            Catch ex As Exception
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message = "Sequence contains no matching element" Then
                    Dim result = MsgBox("The license server is current down." & vbCrLf & " Try again later." & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "Problem encountered")
                Else
                    Dim ign = MsgBox("Error encountered validating license key :" & vbCrLf & ex.Message, MsgBoxStyle.MsgBoxSetForeground)
                End If
                ValidateRes = RegistrationStatus.UnknownError
                Return ValidateRes
            End Try
        End Using
        Return ValidateRes
    End Function

    ''' <summary>
    ''' Deactivates the key for the entered email. A key typed in the box replaces LicKey and is
    ''' saved first, even when the email check below then stops the request.
    ''' </summary>
    Private Sub btnDeactivateLicense_Click(sender As Object, e As EventArgs) Handles btnDeactivateLicense.Click
        'find key
        Dim old_hdweid As String = ourAppSettings.GetProperty("HardwareId")
        Dim email = txtUserEmail.Text
        If Not String.IsNullOrEmpty(txtLicKey.Text) Then 'use our current key 
            LicKey = txtLicKey.Text.Trim 'take anything from changed key
            ourAppSettings.SetProperty("LicKey", LicKey) 'Save the new license key in the configuration file
            ourAppSettings.Save()
        End If

        If String.IsNullOrEmpty(email) Then
            MsgBox("No email : Cannot deactivate the license - No user to deactivate!", MsgBoxStyle.MsgBoxSetForeground, "License Deactivation")
            Return
        End If

        ' The trimmed email is saved as LogonId, but the request itself sends the untrimmed box
        ' text held in email.
        LogonId = txtUserEmail.Text.Trim
        ourAppSettings.SetProperty("LogonId", LogonId) 'Save the new License User to the Configuration file
        ourAppSettings.Save()

        Using client As LicSvcClient = GetClient()
            Try
                Dim archive = New P2ALicMgr.LicenseValidator With {
                .LicKey = LicKey,
                .ProdCode = ProdCode,
                .User = email,
                .deactivationReason = DeactivationReason.UserInitiatedDeactivation,
                .HdweId = CurrHardwareId
            }
                Dim resBytes = client.UserDeactivateLicenseKey(MachineId, ClientEncryption.EncryptObject(archive))
                Dim res = ClientEncryption.DecryptObjectBytes(Of RegistrationStatus)(resBytes)
                If res = RegistrationStatus.Success Then
                    lblStatusMessage.Text = "Current License key was successfully deactivated"
                ElseIf Not String.IsNullOrEmpty(old_hdweid) Then
                    'didnt work try previous hardware id
                    archive.HdweId = old_hdweid
                    ' When the current hardware id is rejected, the request is repeated with the
                    ' saved one, so a key activated under a different hardware id can still be
                    ' released. With no saved id, the first result is final.
                    resBytes = client.UserDeactivateLicenseKey(MachineId, ClientEncryption.EncryptObject(archive))
                    res = ClientEncryption.DecryptObjectBytes(Of RegistrationStatus)(resBytes)
                    If res = RegistrationStatus.Success Then
                        lblStatusMessage.Text = "Current License key was successfully deactivated"
                    Else
                        lblStatusMessage.Text = "Could not deactivate this license : " & System.Enum.GetName(GetType(RegistrationStatus), res) & " (Invalid Registration Status)."
                    End If
                Else
                    lblStatusMessage.Text = "Could not deactivate this license : " & System.Enum.GetName(GetType(RegistrationStatus), res) & " (Invalid Registration Status)."
                End If
            Catch ex As Exception
                ' The server-down case shows a message box; other errors go only to the status
                ' label, and no settings are rolled back.
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message = "Sequence contains no matching element" Then
                    Dim result = MsgBox("The license server is current down." & vbCrLf & " Try again later." & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "Problem encountered")
                Else
                    lblStatusMessage.Text = "Could not deactivate this license : " & ex.Message
                End If
                Return
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Activates the typed key for the typed email on this hardware. The email is saved before the
    ''' call even if activation then fails; key and hardware id are saved only on Success or
    ''' AlreadyActivatedOnThisMachine, which also closes with OK.
    ''' </summary>
    Private Sub btnActivateLicense_Click(sender As Object, e As EventArgs) Handles btnActivateLicense.Click
        'Check if email has ben entered
        Dim email As String = txtUserEmail.Text.Trim
        Dim key As String = txtLicKey.Text.Trim
        If String.IsNullOrEmpty(email) OrElse String.IsNullOrEmpty(key) Then
            MsgBox("Please Enter both License Key and the user Email assoiated with this license key!", MsgBoxStyle.MsgBoxSetForeground, "User Email")
            Return
        End If
        LogonId = txtUserEmail.Text.Trim
        ourAppSettings.SetProperty("LogonId", LogonId) 'Save the user email
        ourAppSettings.Save()

        Using client As LicSvcClient = GetClient()
            Try
                Dim archive = New P2ALicMgr.LicenseValidator With
                    {.LicKey = key,
                    .ProdCode = ProdCode,
                    .User = email,
                    .HdweId = CurrHardwareId
                }
                Dim cryptoSt = client.UserActivateLicenseKey(MachineId, ClientEncryption.EncryptObject(archive))
                Dim res = ClientEncryption.DecryptObjectBytes(Of RegistrationStatus)(cryptoSt)
                If res = RegistrationStatus.Success OrElse res = RegistrationStatus.AlreadyActivatedOnThisMachine Then
                    ' Storing the hardware id here is what lets deactivation fall back to it if
                    ' the computed id changes later.
                    ourAppSettings.SetProperty("HardwareId", CurrHardwareId)
                    ourAppSettings.SetProperty("LicKey", key)
                    ourAppSettings.Save()
                    LicKey = key
                    lblStatusMessage.Text = "Thank you for registering."
                    DialogResult = DialogResult.OK 'exit to run P2A2021.EXE
                    Me.Close()
                Else
                    lblStatusMessage.Text = "Could not activate this license : " & System.Enum.GetName(GetType(RegistrationStatus), res)
                End If
            Catch ex As Exception
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message = "Sequence contains no matching element" Then
                    ' Unlike the other handlers, errors here go to the status label instead of a
                    ' message box, so the form stays open for another try.
                    lblStatusMessage.Text = "The license server is current down." & vbCrLf & " Try again later." & vbCrLf & ex.ToString
                Else
                    lblStatusMessage.Text = "Error encountered validating license key :" & vbCrLf & ex.ToString
                End If
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' An empty email box falls back to the saved LogonId, and only when both are empty does it
    ''' stop. A typed email replaces the saved LogonId.
    ''' </summary>
    Private Sub btnStartTrial_Click(sender As Object, e As EventArgs) Handles btnStartTrial.Click
        Dim email As String = txtUserEMailTrial.Text.Trim()
        If String.IsNullOrEmpty(email) Then
            If String.IsNullOrEmpty(LogonId) Then
                MsgBox("Please enter a valid email address for progress reporting", MsgBoxStyle.MsgBoxSetForeground, "User Email")
                Return
            End If
        End If

        If String.IsNullOrEmpty(email) Then
            txtUserEMailTrial.Text = LogonId
            email = LogonId
        Else
            ourAppSettings.SetProperty("LogonId", email) 'Save the user email
            ourAppSettings.Save()
        End If
        Using client As LicSvcClient = GetClient()
            Try
                Dim agent = New P2ALicMgr.LicenseValidator With {
                     .LicKey = TrialLicKey,
                     .ProdCode = ProdCode,
                     .User = email,
                     .HdweId = CurrHardwareId
                }
                Dim cryptoRes = client.UserStartTrial(MachineId, ClientEncryption.EncryptObject(agent))
                Dim TrialRes = ClientEncryption.DecryptObjectBytes(Of RegistrationStatus)(cryptoRes)
                ' The end date is fetched before the result is checked so the expired branch can
                ' show it; Date.MinValue means none was returned.
                Dim trialEndDate = GetTrialEndDate(agent)
                If TrialRes = RegistrationStatus.Success OrElse TrialRes = RegistrationStatus.TrialStarted Then
                    lblStatusMessage.Text = "Trial successfully started- no timer is set"
                    ' Saving the trial key as LicKey is what makes the next Load take the trial
                    ' branch instead of asking again.
                    ourAppSettings.SetProperty("LicKey", TrialLicKey)
                    ourAppSettings.Save()
                    If Not (trialEndDate = Date.MinValue) Then
                        'get days left and reset screen
                        Dim tempDays As Double = trialEndDate.Subtract(Date.Now).TotalDays
                        Dim tempVal As Double = Math.Truncate(tempDays)
                        ' Same rounding as ReportTrialTime: 2.5 days left becomes 3, 2.4 becomes
                        ' 2.
                        If tempDays - tempVal >= 0.5 Then tempVal += 1
                        Me.lblTrialMsg.Text = "You have : " & tempVal.ToString & " day(s) left in your trial period."
                    End If
                    DialogResult = DialogResult.OK 'exit to run P2A2021.EXE
                    Me.Close()
                ElseIf TrialRes = RegistrationStatus.TrialExpired Then
                    ' An expired trial hides the start button and shows the machine id, so the
                    ' user cannot retry from this dialog.
                    Me.lblTrialMsg.Text = "You have : 0 day(s) left in your trial period."
                    If Not (trialEndDate = Date.MinValue) Then
                        lblTrialMsg.Text &= " Trial ended on " & trialEndDate.ToShortDateString
                    End If

                    lblTrialMsg.Text &= vbCrLf & "Please register or contact P2A support at support@licensing.example with this machine id as subject: " & CurrHardwareId
                    btnStartTrial.Visible = False
                Else
                    lblTrialMsg.Text = "Trial error encountered : " & System.Enum.GetName(GetType(RegistrationStatus), TrialRes)
                End If
            Catch ex As Exception
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message = "Sequence contains no matching element" Then
                    Dim result = MsgBox("The license server is current down." & vbCrLf & " Try again later." & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "Problem encountered")
                Else
                    Dim explain = MsgBox("Error encountered Registering License :" & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground)
                End If
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns Date.MinValue on any failure. Only the server-down case is shown to the user and
    ''' other errors pass silently, so every caller must test for MinValue before using the date.
    ''' </summary>
    Private Function GetTrialEndDate(nLic As P2ALicMgr.LicenseValidator) As Date
        Using client As LicSvcClient = GetClient()
            Try
                Dim cryptoRes = client.UserGetTrialEndDate(MachineId, ClientEncryption.EncryptObject(nLic))
                Return ClientEncryption.DecryptObjectBytes(Of DateTime)(cryptoRes)
            Catch ex As Exception
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message = "Sequence contains no matching element" Then
                    Dim result = MsgBox("The license server is current down." & vbCrLf & " Try again later." & vbCrLf & ex.ToString, MsgBoxStyle.MsgBoxSetForeground, "Problem encountered")
                End If
            End Try
        End Using
        Return Date.MinValue
    End Function

    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
        'enable user email entry and Key entry/Activate/Deactivate buttons
        gbActivate.Visible = True
        gbTrial.Visible = False
    End Sub

    Private Sub lblHwdeId_Click(sender As Object, e As EventArgs)
        ' Copies the hardware id so the user can paste it where the trial messages ask for the
        ' machine id.
        Clipboard.SetText(CurrHardwareId)
    End Sub
End Class
