<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFreq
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
        Me.components = New System.ComponentModel.Container()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnSaveClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.bsCtlrAirports = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtAptIdentifier = New System.Windows.Forms.TextBox()
        Me.cbTypes = New System.Windows.Forms.ComboBox()
        Me.bsCtlrTypes = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.bsControllers = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAddController = New System.Windows.Forms.Button()
        Me.btnDeleteController = New System.Windows.Forms.Button()
        Me.cbControllers = New System.Windows.Forms.ComboBox()
        Me.btnSaveController = New System.Windows.Forms.Button()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.bsCtlrAirports, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsCtlrTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsControllers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnSaveClose)
        Me.GroupBox6.Controls.Add(Me.GroupBox1)
        Me.GroupBox6.Controls.Add(Me.cbTypes)
        Me.GroupBox6.Controls.Add(Me.Label4)
        Me.GroupBox6.Controls.Add(Me.TextBox4)
        Me.GroupBox6.Controls.Add(Me.Label3)
        Me.GroupBox6.Controls.Add(Me.TextBox3)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.TextBox2)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Controls.Add(Me.txtName)
        Me.GroupBox6.Controls.Add(Me.lblName)
        Me.GroupBox6.Controls.Add(Me.btnCancel)
        Me.GroupBox6.Controls.Add(Me.btnAddController)
        Me.GroupBox6.Controls.Add(Me.btnDeleteController)
        Me.GroupBox6.Controls.Add(Me.cbControllers)
        Me.GroupBox6.Controls.Add(Me.btnSaveController)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(36, 12)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(528, 378)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Controlling Service"
        '
        'btnSaveClose
        '
        Me.btnSaveClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveClose.Location = New System.Drawing.Point(274, 338)
        Me.btnSaveClose.Name = "btnSaveClose"
        Me.btnSaveClose.Size = New System.Drawing.Size(136, 33)
        Me.btnSaveClose.TabIndex = 20
        Me.btnSaveClose.Text = "Update All Airports"
        Me.btnSaveClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtAptIdentifier)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(4, 19)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(520, 49)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Airport"
        '
        'Label5
        '
        Me.Label5.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsCtlrAirports, "Name", True))
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Aqua
        Me.Label5.Location = New System.Drawing.Point(123, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(211, 25)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Label5"
        '
        'bsCtlrAirports
        '
        Me.bsCtlrAirports.DataSource = GetType(P2A2021.Airport)
        '
        'txtAptIdentifier
        '
        Me.txtAptIdentifier.BackColor = System.Drawing.Color.Aqua
        Me.txtAptIdentifier.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAptIdentifier.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAptIdentifier.ForeColor = System.Drawing.Color.Black
        Me.txtAptIdentifier.Location = New System.Drawing.Point(28, 16)
        Me.txtAptIdentifier.Name = "txtAptIdentifier"
        Me.txtAptIdentifier.Size = New System.Drawing.Size(67, 27)
        Me.txtAptIdentifier.TabIndex = 5
        '
        'cbTypes
        '
        Me.cbTypes.DataSource = Me.bsCtlrTypes
        Me.cbTypes.FormattingEnabled = True
        Me.cbTypes.Location = New System.Drawing.Point(110, 209)
        Me.cbTypes.Name = "cbTypes"
        Me.cbTypes.Size = New System.Drawing.Size(173, 24)
        Me.cbTypes.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(55, 212)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 17)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Type:"
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.Color.Black
        Me.TextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsControllers, "Position", True))
        Me.TextBox4.ForeColor = System.Drawing.Color.Lime
        Me.TextBox4.Location = New System.Drawing.Point(110, 300)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(173, 22)
        Me.TextBox4.TabIndex = 16
        '
        'bsControllers
        '
        Me.bsControllers.DataMember = "ATCControllers"
        Me.bsControllers.DataSource = Me.bsCtlrAirports
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 300)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 17)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Position km:"
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.Color.Black
        Me.TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsControllers, "Frequency", True))
        Me.TextBox3.ForeColor = System.Drawing.Color.Lime
        Me.TextBox3.Location = New System.Drawing.Point(110, 262)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(173, 22)
        Me.TextBox3.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(47, 262)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 17)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Frequency:"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.Black
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsControllers, "ICAO_Code", True))
        Me.TextBox2.ForeColor = System.Drawing.Color.Lime
        Me.TextBox2.Location = New System.Drawing.Point(110, 169)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(173, 22)
        Me.TextBox2.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 169)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 17)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "ICAO Code:"
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.Color.Black
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsControllers, "Name", True))
        Me.txtName.ForeColor = System.Drawing.Color.Lime
        Me.txtName.Location = New System.Drawing.Point(110, 131)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(173, 22)
        Me.txtName.TabIndex = 10
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(55, 131)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(49, 17)
        Me.lblName.TabIndex = 9
        Me.lblName.Text = "Name:"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Location = New System.Drawing.Point(431, 338)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 33)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAddController
        '
        Me.btnAddController.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddController.Image = Global.P2A2021.My.Resources.Resources.add
        Me.btnAddController.Location = New System.Drawing.Point(296, 79)
        Me.btnAddController.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddController.Name = "btnAddController"
        Me.btnAddController.Size = New System.Drawing.Size(105, 32)
        Me.btnAddController.TabIndex = 5
        Me.btnAddController.Text = "Add"
        Me.btnAddController.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddController.UseVisualStyleBackColor = True
        '
        'btnDeleteController
        '
        Me.btnDeleteController.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteController.Image = Global.P2A2021.My.Resources.Resources.delete
        Me.btnDeleteController.Location = New System.Drawing.Point(410, 79)
        Me.btnDeleteController.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDeleteController.Name = "btnDeleteController"
        Me.btnDeleteController.Size = New System.Drawing.Size(105, 32)
        Me.btnDeleteController.TabIndex = 6
        Me.btnDeleteController.Text = "Delete"
        Me.btnDeleteController.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDeleteController.UseVisualStyleBackColor = True
        '
        'cbControllers
        '
        Me.cbControllers.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbControllers.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbControllers.DataSource = Me.bsControllers
        Me.cbControllers.DisplayMember = "Name"
        Me.cbControllers.FormattingEnabled = True
        Me.cbControllers.Location = New System.Drawing.Point(8, 83)
        Me.cbControllers.Margin = New System.Windows.Forms.Padding(4)
        Me.cbControllers.Name = "cbControllers"
        Me.cbControllers.Size = New System.Drawing.Size(275, 24)
        Me.cbControllers.TabIndex = 1
        '
        'btnSaveController
        '
        Me.btnSaveController.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveController.Location = New System.Drawing.Point(174, 338)
        Me.btnSaveController.Name = "btnSaveController"
        Me.btnSaveController.Size = New System.Drawing.Size(84, 33)
        Me.btnSaveController.TabIndex = 7
        Me.btnSaveController.Text = "Save"
        Me.btnSaveController.UseVisualStyleBackColor = True
        '
        'frmEditFreq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(585, 420)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmEditFreq"
        Me.Text = "Edit Airport ATC/CTAF Frequencies"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.bsCtlrAirports, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsCtlrTypes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsControllers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents cbControllers As ComboBox
    Friend WithEvents btnAddController As Button
    Friend WithEvents btnDeleteController As Button
    Friend WithEvents btnSaveController As Button
    Friend WithEvents bsCtlrAirports As BindingSource
    Friend WithEvents bsControllers As BindingSource
    Friend WithEvents bsCtlrTypes As BindingSource
    Friend WithEvents lblName As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents cbTypes As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtName As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtAptIdentifier As TextBox
    Friend WithEvents btnSaveClose As Button
End Class
