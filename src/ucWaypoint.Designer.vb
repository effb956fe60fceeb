Imports P2A2021
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucWaypoint
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSpeedTitle = New System.Windows.Forms.Label()
        Me.lblAltTitle = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblICAO = New System.Windows.Forms.Label()
        Me.bsFPWpt = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblTrack = New System.Windows.Forms.Label()
        Me.lblDistance = New System.Windows.Forms.Label()
        Me.lblAltitude = New System.Windows.Forms.Label()
        Me.pic1 = New System.Windows.Forms.PictureBox()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.labelFreq = New System.Windows.Forms.Label()
        Me.lblFreq = New System.Windows.Forms.Label()
        Me.lblViaTitle = New System.Windows.Forms.Label()
        Me.lblVia = New System.Windows.Forms.Label()
        Me.lblETE = New System.Windows.Forms.Label()
        Me.lblPlanGS = New System.Windows.Forms.Label()
        Me.UcWaypointBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.bsFPWpt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UcWaypointBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 9
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 8, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSpeedTitle, 7, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAltTitle, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblICAO, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblName, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTrack, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDistance, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAltitude, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pic1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnEdit, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.labelFreq, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFreq, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblViaTitle, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblVia, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblETE, 8, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPlanGS, 7, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(813, 57)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(736, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 20)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "ETE"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSpeedTitle
        '
        Me.lblSpeedTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSpeedTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpeedTitle.Location = New System.Drawing.Point(646, 0)
        Me.lblSpeedTitle.Name = "lblSpeedTitle"
        Me.lblSpeedTitle.Size = New System.Drawing.Size(84, 20)
        Me.lblSpeedTitle.TabIndex = 18
        Me.lblSpeedTitle.Text = "SPEED"
        Me.lblSpeedTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAltTitle
        '
        Me.lblAltTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAltTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltTitle.Location = New System.Drawing.Point(556, 0)
        Me.lblAltTitle.Name = "lblAltTitle"
        Me.lblAltTitle.Size = New System.Drawing.Size(84, 20)
        Me.lblAltTitle.TabIndex = 13
        Me.lblAltTitle.Text = "ALTITUDE"
        Me.lblAltTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(466, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 20)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "DISTANCE"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(401, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 20)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "DTK"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblICAO
        '
        Me.lblICAO.AutoSize = True
        Me.lblICAO.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "Identifier", True))
        Me.lblICAO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblICAO.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblICAO.Location = New System.Drawing.Point(28, 0)
        Me.lblICAO.Name = "lblICAO"
        Me.lblICAO.Size = New System.Drawing.Size(212, 20)
        Me.lblICAO.TabIndex = 1
        Me.lblICAO.Text = "XXXX"
        Me.lblICAO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'bsFPWpt
        '
        Me.bsFPWpt.DataSource = GetType(FPWpt)
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "Name", True))
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(28, 20)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(212, 37)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "----"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTrack
        '
        Me.lblTrack.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "DirectBearingFrom", True))
        Me.lblTrack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTrack.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrack.Location = New System.Drawing.Point(401, 20)
        Me.lblTrack.Name = "lblTrack"
        Me.lblTrack.Size = New System.Drawing.Size(59, 37)
        Me.lblTrack.TabIndex = 4
        Me.lblTrack.Text = "---"
        Me.lblTrack.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDistance
        '
        Me.lblDistance.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "DistanceFmFrom", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, "---", "0.0"))
        Me.lblDistance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDistance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDistance.Location = New System.Drawing.Point(466, 20)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(84, 37)
        Me.lblDistance.TabIndex = 6
        Me.lblDistance.Text = "---"
        Me.lblDistance.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAltitude
        '
        Me.lblAltitude.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "TargetAltitude", True))
        Me.lblAltitude.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAltitude.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltitude.Location = New System.Drawing.Point(556, 20)
        Me.lblAltitude.Name = "lblAltitude"
        Me.lblAltitude.Size = New System.Drawing.Size(84, 37)
        Me.lblAltitude.TabIndex = 5
        Me.lblAltitude.Text = "---"
        Me.lblAltitude.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pic1
        '
        Me.pic1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pic1.Location = New System.Drawing.Point(3, 23)
        Me.pic1.Name = "pic1"
        Me.pic1.Size = New System.Drawing.Size(19, 31)
        Me.pic1.TabIndex = 0
        Me.pic1.TabStop = False
        '
        'btnEdit
        '
        Me.btnEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEdit.Image = Global.P2A2021.My.Resources.Resources.btnInsertNew1
        Me.btnEdit.Location = New System.Drawing.Point(3, 3)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(19, 14)
        Me.btnEdit.TabIndex = 9
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'labelFreq
        '
        Me.labelFreq.AutoSize = True
        Me.labelFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelFreq.Location = New System.Drawing.Point(246, 0)
        Me.labelFreq.Name = "labelFreq"
        Me.labelFreq.Size = New System.Drawing.Size(69, 20)
        Me.labelFreq.TabIndex = 8
        Me.labelFreq.Text = "FREQ"
        Me.labelFreq.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblFreq
        '
        Me.lblFreq.AutoSize = True
        Me.lblFreq.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "FREQ", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "---"))
        Me.lblFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreq.Location = New System.Drawing.Point(246, 20)
        Me.lblFreq.Name = "lblFreq"
        Me.lblFreq.Size = New System.Drawing.Size(69, 37)
        Me.lblFreq.TabIndex = 3
        Me.lblFreq.Text = "---"
        Me.lblFreq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblViaTitle
        '
        Me.lblViaTitle.AutoSize = True
        Me.lblViaTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblViaTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViaTitle.Location = New System.Drawing.Point(321, 0)
        Me.lblViaTitle.Name = "lblViaTitle"
        Me.lblViaTitle.Size = New System.Drawing.Size(74, 20)
        Me.lblViaTitle.TabIndex = 16
        Me.lblViaTitle.Text = "Via"
        Me.lblViaTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblVia
        '
        Me.lblVia.AutoSize = True
        Me.lblVia.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "Via", True))
        Me.lblVia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVia.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVia.Location = New System.Drawing.Point(321, 20)
        Me.lblVia.Name = "lblVia"
        Me.lblVia.Size = New System.Drawing.Size(74, 37)
        Me.lblVia.TabIndex = 17
        Me.lblVia.Text = "---"
        Me.lblVia.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblETE
        '
        Me.lblETE.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "ETE", True))
        Me.lblETE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblETE.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblETE.Location = New System.Drawing.Point(736, 20)
        Me.lblETE.Name = "lblETE"
        Me.lblETE.Size = New System.Drawing.Size(74, 37)
        Me.lblETE.TabIndex = 15
        Me.lblETE.Text = "---"
        Me.lblETE.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPlanGS
        '
        Me.lblPlanGS.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFPWpt, "PlanGS", True))
        Me.lblPlanGS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPlanGS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlanGS.Location = New System.Drawing.Point(646, 20)
        Me.lblPlanGS.Name = "lblPlanGS"
        Me.lblPlanGS.Size = New System.Drawing.Size(84, 37)
        Me.lblPlanGS.TabIndex = 20
        Me.lblPlanGS.Text = "---"
        Me.lblPlanGS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UcWaypointBindingSource
        '
        Me.UcWaypointBindingSource.DataSource = GetType(ucWaypoint)
        '
        'ucWaypoint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.ForeColor = System.Drawing.Color.Aqua
        Me.Name = "ucWaypoint"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(819, 63)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.bsFPWpt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UcWaypointBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents pic1 As PictureBox
    Friend WithEvents lblICAO As Label
    Friend WithEvents lblName As Label
    Friend WithEvents lblFreq As Label
    Friend WithEvents lblDistance As Label
    Friend WithEvents lblTrack As Label
    Friend WithEvents lblAltitude As Label
    Friend WithEvents UcWaypointBindingSource As BindingSource
    Friend WithEvents labelFreq As Label
    Friend WithEvents btnEdit As Button
    Friend WithEvents lblAltTitle As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblETE As Label
    Friend WithEvents bsFPWpt As BindingSource
    Friend WithEvents lblVia As Label
    Friend WithEvents lblViaTitle As Label
    Friend WithEvents lblSpeedTitle As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblPlanGS As Label
End Class
