Imports GMap.NET
Imports GMap.NET.WindowsForms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSIDs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SynchronizationContext1 As System.Windows.Forms.WindowsFormsSynchronizationContext = New System.Windows.Forms.WindowsFormsSynchronizationContext()
        Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.UcMapInfo1 = New P2A2021.ucMapInfo()
        Me.btnSelectRecommendedSID = New System.Windows.Forms.Button()
        Me.lblRecommendedSID = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnSetRwy = New System.Windows.Forms.Button()
        Me.chkForceDepRwy = New System.Windows.Forms.CheckBox()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbPossibleTransPts = New System.Windows.Forms.ComboBox()
        Me.bsPossibleTransPts = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbRunways = New System.Windows.Forms.ComboBox()
        Me.bsRunways = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsAirport = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnUnload = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.tableRoute = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbSIDs = New System.Windows.Forms.ComboBox()
        Me.bsSIDs = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.bsPossibleTransPts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.bsSIDs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GMap1
        '
        Me.GMap1.Bearing = 0.0!
        Me.GMap1.CanDragMap = True
        Me.GMap1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap1.GrayScaleMode = False
        Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap1.LevelsKeepInMemmory = 5
        Me.GMap1.Location = New System.Drawing.Point(0, 213)
        Me.GMap1.Margin = New System.Windows.Forms.Padding(2)
        Me.GMap1.MarkersEnabled = True
        Me.GMap1.MaxZoom = 12
        Me.GMap1.MinZoom = 2
        Me.GMap1.MouseWheelZoomEnabled = True
        Me.GMap1.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter
        Me.GMap1.Name = "GMap1"
        Me.GMap1.NegativeMode = False
        Me.GMap1.PolygonsEnabled = True
        Me.GMap1.RetryLoadTile = 0
        Me.GMap1.RoutesEnabled = True
        Me.GMap1.ScaleMode = GMap.NET.WindowsForms.ScaleModes.[Integer]
        Me.GMap1.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.GMap1.ShowTileGridLines = False
        Me.GMap1.Size = New System.Drawing.Size(482, 323)
        Me.GMap1.TabIndex = 5
        Me.GMap1.Zoom = 0.0R
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UcMapInfo1)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Location = New System.Drawing.Point(4, 6)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(224, 86)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Departure Airport"
        '
        'UcMapInfo1
        '
        Me.UcMapInfo1.BackColor = System.Drawing.Color.Black
        Me.UcMapInfo1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UcMapInfo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcMapInfo1.ForeColor = System.Drawing.SystemColors.Control
        Me.UcMapInfo1.InfoObject = Nothing
        Me.UcMapInfo1.LeftTextColor = System.Drawing.Color.Aqua
        Me.UcMapInfo1.Location = New System.Drawing.Point(2, 15)
        Me.UcMapInfo1.Margin = New System.Windows.Forms.Padding(2)
        Me.UcMapInfo1.Name = "UcMapInfo1"
        Me.UcMapInfo1.RightTextColor = System.Drawing.Color.Aqua
        Me.UcMapInfo1.Size = New System.Drawing.Size(220, 69)
        Me.UcMapInfo1.SynchContext = SynchronizationContext1
        Me.UcMapInfo1.TabIndex = 2
        '
        'btnSelectRecommendedSID
        '
        Me.btnSelectRecommendedSID.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSelectRecommendedSID.Image = Global.P2A2021.My.Resources.accept
        Me.btnSelectRecommendedSID.Location = New System.Drawing.Point(190, 14)
        Me.btnSelectRecommendedSID.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectRecommendedSID.Name = "btnSelectRecommendedSID"
        Me.btnSelectRecommendedSID.Size = New System.Drawing.Size(30, 25)
        Me.btnSelectRecommendedSID.TabIndex = 1
        Me.btnSelectRecommendedSID.UseVisualStyleBackColor = True
        '
        'lblRecommendedSID
        '
        Me.lblRecommendedSID.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblRecommendedSID.Location = New System.Drawing.Point(2, 14)
        Me.lblRecommendedSID.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRecommendedSID.Name = "lblRecommendedSID"
        Me.lblRecommendedSID.Size = New System.Drawing.Size(188, 25)
        Me.lblRecommendedSID.TabIndex = 0
        Me.lblRecommendedSID.Text = "--.--"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnSelectRecommendedSID)
        Me.GroupBox6.Controls.Add(Me.lblRecommendedSID)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox6.Location = New System.Drawing.Point(6, 92)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(222, 41)
        Me.GroupBox6.TabIndex = 18
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Recommended SID"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnSetRwy)
        Me.Panel2.Controls.Add(Me.chkForceDepRwy)
        Me.Panel2.Controls.Add(Me.btnBack)
        Me.Panel2.Controls.Add(Me.GroupBox6)
        Me.Panel2.Controls.Add(Me.GroupBox4)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Controls.Add(Me.btnLoad)
        Me.Panel2.Controls.Add(Me.btnUnload)
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(482, 213)
        Me.Panel2.TabIndex = 4
        '
        'btnSetRwy
        '
        Me.btnSetRwy.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnSetRwy.FlatAppearance.BorderSize = 3
        Me.btnSetRwy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetRwy.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetRwy.ForeColor = System.Drawing.Color.Aqua
        Me.btnSetRwy.Location = New System.Drawing.Point(231, 136)
        Me.btnSetRwy.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSetRwy.Name = "btnSetRwy"
        Me.btnSetRwy.Size = New System.Drawing.Size(85, 32)
        Me.btnSetRwy.TabIndex = 24
        Me.btnSetRwy.Text = "Set Runway"
        Me.btnSetRwy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSetRwy.UseVisualStyleBackColor = True
        '
        'chkForceDepRwy
        '
        Me.chkForceDepRwy.AutoSize = True
        Me.chkForceDepRwy.Location = New System.Drawing.Point(9, 140)
        Me.chkForceDepRwy.Name = "chkForceDepRwy"
        Me.chkForceDepRwy.Size = New System.Drawing.Size(100, 17)
        Me.chkForceDepRwy.TabIndex = 22
        Me.chkForceDepRwy.Text = "Force DEP RWY"
        Me.chkForceDepRwy.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.Image = Global.P2A2021.My.Resources.btnUndo
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBack.Location = New System.Drawing.Point(282, 174)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(30, 34)
        Me.btnBack.TabIndex = 21
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbPossibleTransPts)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox4.Location = New System.Drawing.Point(320, 169)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(156, 40)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Enroute Point"
        '
        'cbPossibleTransPts
        '
        Me.cbPossibleTransPts.BackColor = System.Drawing.Color.Black
        Me.cbPossibleTransPts.DataSource = Me.bsPossibleTransPts
        Me.cbPossibleTransPts.DisplayMember = "Name"
        Me.cbPossibleTransPts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbPossibleTransPts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbPossibleTransPts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbPossibleTransPts.ForeColor = System.Drawing.Color.Aqua
        Me.cbPossibleTransPts.FormattingEnabled = True
        Me.cbPossibleTransPts.Location = New System.Drawing.Point(2, 14)
        Me.cbPossibleTransPts.Margin = New System.Windows.Forms.Padding(2)
        Me.cbPossibleTransPts.Name = "cbPossibleTransPts"
        Me.cbPossibleTransPts.Size = New System.Drawing.Size(152, 23)
        Me.cbPossibleTransPts.TabIndex = 5
        '
        'bsPossibleTransPts
        '
        Me.bsPossibleTransPts.DataSource = GetType(P2A2021.TERP_Leg)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbRunways)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox3.Location = New System.Drawing.Point(6, 169)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(72, 41)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Runway"
        '
        'cbRunways
        '
        Me.cbRunways.BackColor = System.Drawing.Color.Black
        Me.cbRunways.DataSource = Me.bsRunways
        Me.cbRunways.DisplayMember = "Name"
        Me.cbRunways.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbRunways.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbRunways.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbRunways.ForeColor = System.Drawing.Color.Aqua
        Me.cbRunways.FormattingEnabled = True
        Me.cbRunways.Location = New System.Drawing.Point(2, 14)
        Me.cbRunways.Margin = New System.Windows.Forms.Padding(2)
        Me.cbRunways.Name = "cbRunways"
        Me.cbRunways.Size = New System.Drawing.Size(68, 23)
        Me.cbRunways.TabIndex = 1
        '
        'bsRunways
        '
        Me.bsRunways.DataMember = "Runways"
        Me.bsRunways.DataSource = Me.bsAirport
        '
        'bsAirport
        '
        Me.bsAirport.DataSource = GetType(P2A2021.Airport)
        '
        'btnLoad
        '
        Me.btnLoad.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnLoad.FlatAppearance.BorderSize = 3
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.ForeColor = System.Drawing.Color.Aqua
        Me.btnLoad.Image = Global.P2A2021.My.Resources.Checkmark16
        Me.btnLoad.Location = New System.Drawing.Point(234, 10)
        Me.btnLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(82, 33)
        Me.btnLoad.TabIndex = 3
        Me.btnLoad.Text = " Load"
        Me.btnLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'btnUnload
        '
        Me.btnUnload.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnUnload.FlatAppearance.BorderSize = 3
        Me.btnUnload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnload.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUnload.ForeColor = System.Drawing.Color.Aqua
        Me.btnUnload.Image = Global.P2A2021.My.Resources.XDeleteTrans16
        Me.btnUnload.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUnload.Location = New System.Drawing.Point(233, 52)
        Me.btnUnload.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUnload.Name = "btnUnload"
        Me.btnUnload.Size = New System.Drawing.Size(82, 33)
        Me.btnUnload.TabIndex = 6
        Me.btnUnload.Text = " Unload"
        Me.btnUnload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnUnload.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tableRoute)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox5.Location = New System.Drawing.Point(322, 2)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(154, 153)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Departure Route"
        '
        'tableRoute
        '
        Me.tableRoute.AutoScroll = True
        Me.tableRoute.AutoScrollMargin = New System.Drawing.Size(20, 20)
        Me.tableRoute.ColumnCount = 1
        Me.tableRoute.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableRoute.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableRoute.Location = New System.Drawing.Point(2, 14)
        Me.tableRoute.Margin = New System.Windows.Forms.Padding(2)
        Me.tableRoute.Name = "tableRoute"
        Me.tableRoute.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.tableRoute.RowCount = 2
        Me.tableRoute.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tableRoute.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.tableRoute.Size = New System.Drawing.Size(150, 137)
        Me.tableRoute.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnCancel.FlatAppearance.BorderSize = 3
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Aqua
        Me.btnCancel.Location = New System.Drawing.Point(234, 94)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(82, 33)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = " Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbSIDs)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox2.Location = New System.Drawing.Point(82, 169)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(192, 41)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "SID"
        '
        'cbSIDs
        '
        Me.cbSIDs.BackColor = System.Drawing.Color.Black
        Me.cbSIDs.DataSource = Me.bsSIDs
        Me.cbSIDs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbSIDs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbSIDs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSIDs.ForeColor = System.Drawing.Color.Aqua
        Me.cbSIDs.FormattingEnabled = True
        Me.cbSIDs.Location = New System.Drawing.Point(2, 14)
        Me.cbSIDs.Margin = New System.Windows.Forms.Padding(2)
        Me.cbSIDs.Name = "cbSIDs"
        Me.cbSIDs.Size = New System.Drawing.Size(188, 23)
        Me.cbSIDs.TabIndex = 2
        '
        'frmSIDs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(482, 536)
        Me.Controls.Add(Me.GMap1)
        Me.Controls.Add(Me.Panel2)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmSIDs"
        Me.Text = "Over All SIDs To Display"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.bsPossibleTransPts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.bsSIDs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GMap1 As GMapControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UcMapInfo1 As P2A2021.ucMapInfo
    Friend WithEvents btnSelectRecommendedSID As System.Windows.Forms.Button
    Friend WithEvents lblRecommendedSID As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPossibleTransPts As ComboBox
    Friend WithEvents bsPossibleTransPts As BindingSource
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRunways As ComboBox
    Friend WithEvents bsRunways As BindingSource
    Friend WithEvents bsAirport As BindingSource
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnUnload As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tableRoute As TableLayoutPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbSIDs As ComboBox
    Friend WithEvents bsSIDs As BindingSource
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents chkForceDepRwy As CheckBox
    Friend WithEvents btnSetRwy As System.Windows.Forms.Button
End Class
