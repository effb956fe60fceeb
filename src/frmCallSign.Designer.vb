<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCallSign
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox62 = New System.Windows.Forms.GroupBox()
        Me.rbCST_Military = New System.Windows.Forms.RadioButton()
        Me.rbCST_Airline = New System.Windows.Forms.RadioButton()
        Me.rbCST_GA = New System.Windows.Forms.RadioButton()
        Me.btnSaveCallSign = New System.Windows.Forms.Button()
        Me.txtFlightTailNumber = New System.Windows.Forms.TextBox()
        Me.txtAirlineMfg = New System.Windows.Forms.TextBox()
        Me.lblFlightTailNumber = New System.Windows.Forms.Label()
        Me.lblAirlineMfg = New System.Windows.Forms.Label()
        Me.chkHeavy = New System.Windows.Forms.CheckBox()
        Me.gbAirlineLookup = New System.Windows.Forms.GroupBox()
        Me.chklistAirlineSelect = New System.Windows.Forms.CheckedListBox()
        Me.txtAirlineCode = New System.Windows.Forms.TextBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.GroupBox62.SuspendLayout()
        Me.gbAirlineLookup.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox62
        '
        Me.GroupBox62.Controls.Add(Me.rbCST_Military)
        Me.GroupBox62.Controls.Add(Me.rbCST_Airline)
        Me.GroupBox62.Controls.Add(Me.rbCST_GA)
        Me.GroupBox62.ForeColor = System.Drawing.Color.White
        Me.GroupBox62.Location = New System.Drawing.Point(14, 6)
        Me.GroupBox62.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox62.Name = "GroupBox62"
        Me.GroupBox62.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox62.Size = New System.Drawing.Size(223, 33)
        Me.GroupBox62.TabIndex = 14
        Me.GroupBox62.TabStop = False
        Me.GroupBox62.Text = "Call Sign Type"
        '
        'rbCST_Military
        '
        Me.rbCST_Military.AutoSize = True
        Me.rbCST_Military.Location = New System.Drawing.Point(159, 12)
        Me.rbCST_Military.Margin = New System.Windows.Forms.Padding(2)
        Me.rbCST_Military.Name = "rbCST_Military"
        Me.rbCST_Military.Size = New System.Drawing.Size(57, 17)
        Me.rbCST_Military.TabIndex = 2
        Me.rbCST_Military.TabStop = True
        Me.rbCST_Military.Text = "Military"
        Me.rbCST_Military.UseVisualStyleBackColor = True
        '
        'rbCST_Airline
        '
        Me.rbCST_Airline.AutoSize = True
        Me.rbCST_Airline.Location = New System.Drawing.Point(77, 12)
        Me.rbCST_Airline.Margin = New System.Windows.Forms.Padding(2)
        Me.rbCST_Airline.Name = "rbCST_Airline"
        Me.rbCST_Airline.Size = New System.Drawing.Size(53, 17)
        Me.rbCST_Airline.TabIndex = 1
        Me.rbCST_Airline.TabStop = True
        Me.rbCST_Airline.Text = "Airline"
        Me.rbCST_Airline.UseVisualStyleBackColor = True
        '
        'rbCST_GA
        '
        Me.rbCST_GA.AutoSize = True
        Me.rbCST_GA.Location = New System.Drawing.Point(10, 12)
        Me.rbCST_GA.Margin = New System.Windows.Forms.Padding(2)
        Me.rbCST_GA.Name = "rbCST_GA"
        Me.rbCST_GA.Size = New System.Drawing.Size(40, 17)
        Me.rbCST_GA.TabIndex = 0
        Me.rbCST_GA.TabStop = True
        Me.rbCST_GA.Text = "G.A."
        Me.rbCST_GA.UseVisualStyleBackColor = True
        '
        'btnSaveCallSign
        '
        Me.btnSaveCallSign.BackColor = System.Drawing.Color.SlateGray
        Me.btnSaveCallSign.ForeColor = System.Drawing.Color.Black
        Me.btnSaveCallSign.Location = New System.Drawing.Point(161, 104)
        Me.btnSaveCallSign.Name = "btnSaveCallSign"
        Me.btnSaveCallSign.Size = New System.Drawing.Size(74, 21)
        Me.btnSaveCallSign.TabIndex = 13
        Me.btnSaveCallSign.Text = "Save"
        Me.btnSaveCallSign.UseVisualStyleBackColor = False
        '
        'txtFlightTailNumber
        '
        Me.txtFlightTailNumber.BackColor = System.Drawing.Color.SlateGray
        Me.txtFlightTailNumber.ForeColor = System.Drawing.Color.White
        Me.txtFlightTailNumber.Location = New System.Drawing.Point(124, 78)
        Me.txtFlightTailNumber.Name = "txtFlightTailNumber"
        Me.txtFlightTailNumber.Size = New System.Drawing.Size(111, 20)
        Me.txtFlightTailNumber.TabIndex = 12
        '
        'txtAirlineMfg
        '
        Me.txtAirlineMfg.BackColor = System.Drawing.Color.SlateGray
        Me.txtAirlineMfg.ForeColor = System.Drawing.Color.White
        Me.txtAirlineMfg.Location = New System.Drawing.Point(124, 52)
        Me.txtAirlineMfg.Name = "txtAirlineMfg"
        Me.txtAirlineMfg.Size = New System.Drawing.Size(111, 20)
        Me.txtAirlineMfg.TabIndex = 11
        '
        'lblFlightTailNumber
        '
        Me.lblFlightTailNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFlightTailNumber.ForeColor = System.Drawing.Color.White
        Me.lblFlightTailNumber.Location = New System.Drawing.Point(1, 81)
        Me.lblFlightTailNumber.Name = "lblFlightTailNumber"
        Me.lblFlightTailNumber.Size = New System.Drawing.Size(116, 13)
        Me.lblFlightTailNumber.TabIndex = 10
        Me.lblFlightTailNumber.Text = "Tail #"
        Me.lblFlightTailNumber.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAirlineMfg
        '
        Me.lblAirlineMfg.ForeColor = System.Drawing.Color.White
        Me.lblAirlineMfg.Location = New System.Drawing.Point(2, 55)
        Me.lblAirlineMfg.Name = "lblAirlineMfg"
        Me.lblAirlineMfg.Size = New System.Drawing.Size(116, 15)
        Me.lblAirlineMfg.TabIndex = 9
        Me.lblAirlineMfg.Text = "Mfg. & Flt. # / Call"
        Me.lblAirlineMfg.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkHeavy
        '
        Me.chkHeavy.AutoSize = True
        Me.chkHeavy.ForeColor = System.Drawing.Color.White
        Me.chkHeavy.Location = New System.Drawing.Point(60, 108)
        Me.chkHeavy.Name = "chkHeavy"
        Me.chkHeavy.Size = New System.Drawing.Size(57, 17)
        Me.chkHeavy.TabIndex = 15
        Me.chkHeavy.Text = "Heavy"
        Me.chkHeavy.UseVisualStyleBackColor = True
        '
        'gbAirlineLookup
        '
        Me.gbAirlineLookup.Controls.Add(Me.chklistAirlineSelect)
        Me.gbAirlineLookup.Controls.Add(Me.txtAirlineCode)
        Me.gbAirlineLookup.Controls.Add(Me.Label90)
        Me.gbAirlineLookup.ForeColor = System.Drawing.Color.White
        Me.gbAirlineLookup.Location = New System.Drawing.Point(91, 151)
        Me.gbAirlineLookup.Margin = New System.Windows.Forms.Padding(2)
        Me.gbAirlineLookup.Name = "gbAirlineLookup"
        Me.gbAirlineLookup.Padding = New System.Windows.Forms.Padding(2)
        Me.gbAirlineLookup.Size = New System.Drawing.Size(146, 118)
        Me.gbAirlineLookup.TabIndex = 16
        Me.gbAirlineLookup.TabStop = False
        Me.gbAirlineLookup.Text = "ICAO Code"
        '
        'chklistAirlineSelect
        '
        Me.chklistAirlineSelect.BackColor = System.Drawing.Color.SlateGray
        Me.chklistAirlineSelect.FormattingEnabled = True
        Me.chklistAirlineSelect.Location = New System.Drawing.Point(14, 44)
        Me.chklistAirlineSelect.Margin = New System.Windows.Forms.Padding(2)
        Me.chklistAirlineSelect.Name = "chklistAirlineSelect"
        Me.chklistAirlineSelect.Size = New System.Drawing.Size(123, 64)
        Me.chklistAirlineSelect.TabIndex = 2
        '
        'txtAirlineCode
        '
        Me.txtAirlineCode.BackColor = System.Drawing.Color.SlateGray
        Me.txtAirlineCode.Location = New System.Drawing.Point(50, 21)
        Me.txtAirlineCode.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAirlineCode.Name = "txtAirlineCode"
        Me.txtAirlineCode.Size = New System.Drawing.Size(87, 20)
        Me.txtAirlineCode.TabIndex = 1
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Location = New System.Drawing.Point(11, 22)
        Me.Label90.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(35, 13)
        Me.Label90.TabIndex = 0
        Me.Label90.Text = "Code:"
        '
        'frmCallSign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(250, 289)
        Me.Controls.Add(Me.gbAirlineLookup)
        Me.Controls.Add(Me.chkHeavy)
        Me.Controls.Add(Me.GroupBox62)
        Me.Controls.Add(Me.btnSaveCallSign)
        Me.Controls.Add(Me.txtFlightTailNumber)
        Me.Controls.Add(Me.txtAirlineMfg)
        Me.Controls.Add(Me.lblFlightTailNumber)
        Me.Controls.Add(Me.lblAirlineMfg)
        Me.Name = "frmCallSign"
        Me.Text = "frmCallSign"
        Me.GroupBox62.ResumeLayout(False)
        Me.GroupBox62.PerformLayout()
        Me.gbAirlineLookup.ResumeLayout(False)
        Me.gbAirlineLookup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox62 As GroupBox
    Friend WithEvents rbCST_Military As RadioButton
    Friend WithEvents rbCST_Airline As RadioButton
    Friend WithEvents rbCST_GA As RadioButton
    Friend WithEvents btnSaveCallSign As Button
    Friend WithEvents txtFlightTailNumber As TextBox
    Friend WithEvents txtAirlineMfg As TextBox
    Friend WithEvents lblFlightTailNumber As Label
    Friend WithEvents lblAirlineMfg As Label
    Friend WithEvents chkHeavy As CheckBox
    Friend WithEvents gbAirlineLookup As GroupBox
    Friend WithEvents chklistAirlineSelect As CheckedListBox
    Friend WithEvents txtAirlineCode As TextBox
    Friend WithEvents Label90 As Label
End Class
