<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRandomVoiceEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblVoice = New System.Windows.Forms.Label()
        Me.cbVoiceName = New System.Windows.Forms.ComboBox()
        Me.lblRate = New System.Windows.Forms.Label()
        Me.numRate = New System.Windows.Forms.NumericUpDown()
        Me.lblVolume = New System.Windows.Forms.Label()
        Me.numVolume = New System.Windows.Forms.NumericUpDown()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.numRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name:"
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(90, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(220, 20)
        Me.txtName.TabIndex = 1
        '
        'lblVoice
        '
        Me.lblVoice.AutoSize = True
        Me.lblVoice.Location = New System.Drawing.Point(12, 45)
        Me.lblVoice.Name = "lblVoice"
        Me.lblVoice.TabIndex = 2
        Me.lblVoice.Text = "Voice:"
        '
        'cbVoiceName
        '
        Me.cbVoiceName.Location = New System.Drawing.Point(90, 42)
        Me.cbVoiceName.Name = "cbVoiceName"
        Me.cbVoiceName.Size = New System.Drawing.Size(220, 20)
        Me.cbVoiceName.TabIndex = 3
        '
        'lblRate
        '
        Me.lblRate.AutoSize = True
        Me.lblRate.Location = New System.Drawing.Point(12, 75)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.TabIndex = 4
        Me.lblRate.Text = "Rate:"
        '
        'numRate
        '
        Me.numRate.Location = New System.Drawing.Point(90, 72)
        Me.numRate.Name = "numRate"
        Me.numRate.Size = New System.Drawing.Size(220, 20)
        Me.numRate.TabIndex = 5
        Me.numRate.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.numRate.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblVolume
        '
        Me.lblVolume.AutoSize = True
        Me.lblVolume.Location = New System.Drawing.Point(12, 105)
        Me.lblVolume.Name = "lblVolume"
        Me.lblVolume.TabIndex = 6
        Me.lblVolume.Text = "Volume:"
        '
        'numVolume
        '
        Me.numVolume.Location = New System.Drawing.Point(90, 102)
        Me.numVolume.Name = "numVolume"
        Me.numVolume.Size = New System.Drawing.Size(220, 20)
        Me.numVolume.TabIndex = 7
        Me.numVolume.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(154, 138)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(235, 138)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmRandomVoiceEdit
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 174)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblVoice)
        Me.Controls.Add(Me.cbVoiceName)
        Me.Controls.Add(Me.lblRate)
        Me.Controls.Add(Me.numRate)
        Me.Controls.Add(Me.lblVolume)
        Me.Controls.Add(Me.numVolume)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRandomVoiceEdit"
        Me.ShowInTaskbar = False
        Me.Text = "Random Voice"
        CType(Me.numRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numVolume, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblVoice As System.Windows.Forms.Label
    Friend WithEvents cbVoiceName As System.Windows.Forms.ComboBox
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents numRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblVolume As System.Windows.Forms.Label
    Friend WithEvents numVolume As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
