<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLicense
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnStartTrial = New System.Windows.Forms.Button()
        Me.btnActivateLicense = New System.Windows.Forms.Button()
        Me.btnDeactivateLicense = New System.Windows.Forms.Button()
        Me.txtLicKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblTrialMsg = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblStatusMessage = New System.Windows.Forms.Label()
        Me.btnExitApplication = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUserEMailTrial = New System.Windows.Forms.TextBox()
        Me.lblTrialEmailWarning = New System.Windows.Forms.Label()
        Me.gbActivate = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtUserEmail = New System.Windows.Forms.TextBox()
        Me.btnRegister = New System.Windows.Forms.Button()
        Me.gbTrial = New System.Windows.Forms.GroupBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbActivate.SuspendLayout()
        Me.gbTrial.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.P2A2021.My.Resources.Resources.P2ALogo
        Me.PictureBox1.Location = New System.Drawing.Point(216, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 38)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'btnStartTrial
        '
        Me.btnStartTrial.Location = New System.Drawing.Point(103, 113)
        Me.btnStartTrial.Name = "btnStartTrial"
        Me.btnStartTrial.Size = New System.Drawing.Size(116, 23)
        Me.btnStartTrial.TabIndex = 1
        Me.btnStartTrial.Text = "Start Trial"
        Me.btnStartTrial.UseVisualStyleBackColor = True
        '
        'btnActivateLicense
        '
        Me.btnActivateLicense.Location = New System.Drawing.Point(77, 10)
        Me.btnActivateLicense.Name = "btnActivateLicense"
        Me.btnActivateLicense.Size = New System.Drawing.Size(75, 23)
        Me.btnActivateLicense.TabIndex = 2
        Me.btnActivateLicense.Text = "Activate"
        Me.btnActivateLicense.UseVisualStyleBackColor = True
        '
        'btnDeactivateLicense
        '
        Me.btnDeactivateLicense.Location = New System.Drawing.Point(184, 10)
        Me.btnDeactivateLicense.Name = "btnDeactivateLicense"
        Me.btnDeactivateLicense.Size = New System.Drawing.Size(75, 23)
        Me.btnDeactivateLicense.TabIndex = 3
        Me.btnDeactivateLicense.Text = "Deactivate"
        Me.btnDeactivateLicense.UseVisualStyleBackColor = True
        '
        'txtLicKey
        '
        Me.txtLicKey.Location = New System.Drawing.Point(77, 39)
        Me.txtLicKey.Name = "txtLicKey"
        Me.txtLicKey.Size = New System.Drawing.Size(228, 20)
        Me.txtLicKey.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "License Key"
        '
        'lblTrialMsg
        '
        Me.lblTrialMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrialMsg.Location = New System.Drawing.Point(11, 16)
        Me.lblTrialMsg.Name = "lblTrialMsg"
        Me.lblTrialMsg.Size = New System.Drawing.Size(281, 58)
        Me.lblTrialMsg.TabIndex = 6
        Me.lblTrialMsg.Text = "Trial Message"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Message :"
        '
        'lblStatusMessage
        '
        Me.lblStatusMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusMessage.Location = New System.Drawing.Point(85, 88)
        Me.lblStatusMessage.Name = "lblStatusMessage"
        Me.lblStatusMessage.Size = New System.Drawing.Size(225, 60)
        Me.lblStatusMessage.TabIndex = 8
        '
        'btnExitApplication
        '
        Me.btnExitApplication.Location = New System.Drawing.Point(28, 99)
        Me.btnExitApplication.Name = "btnExitApplication"
        Me.btnExitApplication.Size = New System.Drawing.Size(116, 23)
        Me.btnExitApplication.TabIndex = 9
        Me.btnExitApplication.Text = "Exit Application"
        Me.btnExitApplication.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(228, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 17)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Activate App."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Email"
        '
        'txtUserEMailTrial
        '
        Me.txtUserEMailTrial.Location = New System.Drawing.Point(55, 91)
        Me.txtUserEMailTrial.Name = "txtUserEMailTrial"
        Me.txtUserEMailTrial.Size = New System.Drawing.Size(237, 20)
        Me.txtUserEMailTrial.TabIndex = 11
        '
        'lblTrialEmailWarning
        '
        Me.lblTrialEmailWarning.AutoSize = True
        Me.lblTrialEmailWarning.Location = New System.Drawing.Point(86, 75)
        Me.lblTrialEmailWarning.Name = "lblTrialEmailWarning"
        Me.lblTrialEmailWarning.Size = New System.Drawing.Size(173, 13)
        Me.lblTrialEmailWarning.TabIndex = 13
        Me.lblTrialEmailWarning.Text = "Start trial - enter email for progress"
        '
        'gbActivate
        '
        Me.gbActivate.Controls.Add(Me.Label7)
        Me.gbActivate.Controls.Add(Me.txtUserEmail)
        Me.gbActivate.Controls.Add(Me.txtLicKey)
        Me.gbActivate.Controls.Add(Me.btnActivateLicense)
        Me.gbActivate.Controls.Add(Me.btnDeactivateLicense)
        Me.gbActivate.Controls.Add(Me.Label1)
        Me.gbActivate.Controls.Add(Me.lblStatusMessage)
        Me.gbActivate.Controls.Add(Me.Label3)
        Me.gbActivate.Location = New System.Drawing.Point(177, 73)
        Me.gbActivate.Name = "gbActivate"
        Me.gbActivate.Size = New System.Drawing.Size(326, 161)
        Me.gbActivate.TabIndex = 14
        Me.gbActivate.TabStop = False
        Me.gbActivate.Text = "License Key Activation"
        Me.gbActivate.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(38, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(35, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Email"
        '
        'txtUserEmail
        '
        Me.txtUserEmail.Location = New System.Drawing.Point(79, 65)
        Me.txtUserEmail.Name = "txtUserEmail"
        Me.txtUserEmail.Size = New System.Drawing.Size(225, 20)
        Me.txtUserEmail.TabIndex = 13
        '
        'btnRegister
        '
        Me.btnRegister.Location = New System.Drawing.Point(28, 128)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(116, 23)
        Me.btnRegister.TabIndex = 15
        Me.btnRegister.Text = "Register a License"
        Me.btnRegister.UseVisualStyleBackColor = True
        '
        'gbTrial
        '
        Me.gbTrial.Controls.Add(Me.btnStartTrial)
        Me.gbTrial.Controls.Add(Me.lblTrialEmailWarning)
        Me.gbTrial.Controls.Add(Me.lblTrialMsg)
        Me.gbTrial.Controls.Add(Me.Label4)
        Me.gbTrial.Controls.Add(Me.txtUserEMailTrial)
        Me.gbTrial.Location = New System.Drawing.Point(177, 77)
        Me.gbTrial.Name = "gbTrial"
        Me.gbTrial.Size = New System.Drawing.Size(298, 144)
        Me.gbTrial.TabIndex = 16
        Me.gbTrial.TabStop = False
        Me.gbTrial.Text = "Trial Version"
        '
        'frmLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ClientSize = New System.Drawing.Size(532, 241)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.gbTrial)
        Me.Controls.Add(Me.gbActivate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnExitApplication)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "frmLicense"
        Me.Text = "Activate "
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbActivate.ResumeLayout(False)
        Me.gbActivate.PerformLayout()
        Me.gbTrial.ResumeLayout(False)
        Me.gbTrial.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents btnStartTrial As Button
    Friend WithEvents btnActivateLicense As Button
    Friend WithEvents btnDeactivateLicense As Button
    Friend WithEvents txtLicKey As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lblTrialMsg As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblStatusMessage As Label
    Friend WithEvents btnExitApplication As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtUserEMailTrial As TextBox
    Friend WithEvents lblTrialEmailWarning As Label
    Friend WithEvents gbActivate As GroupBox
    Friend WithEvents btnRegister As Button
    Friend WithEvents gbTrial As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtUserEmail As TextBox
End Class
