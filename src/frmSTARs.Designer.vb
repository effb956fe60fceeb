<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSTARs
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
        Dim SynchronizationContextWrapper1 As System.Windows.Forms.WindowsFormsSynchronizationContext = New System.Windows.Forms.WindowsFormsSynchronizationContext()
        Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
        Me.UcMapInfo1 = New P2A2021.ucMapInfo()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.tableRoute = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSelectRecommendedSTAR = New System.Windows.Forms.Button()
        Me.lblRecommendedSTAR = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnSetRwy = New System.Windows.Forms.Button()
        Me.chkForceArrRwy = New System.Windows.Forms.CheckBox()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbPossibleTransPts = New System.Windows.Forms.ComboBox()
        Me.bsPossibleTransPts = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnUnload = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbRunways = New System.Windows.Forms.ComboBox()
        Me.bsRunways = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cbSTARs = New System.Windows.Forms.ComboBox()
        Me.bsSTARs = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsAirport = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.bsPossibleTransPts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.bsSTARs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GMap1
        '
        Me.GMap1.Bearing = 0!
        Me.GMap1.CanDragMap = True
        Me.GMap1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap1.GrayScaleMode = False
        Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap1.Location = New System.Drawing.Point(0, 206)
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
        Me.GMap1.Size = New System.Drawing.Size(490, 314)
        Me.GMap1.TabIndex = 5
        Me.GMap1.Zoom = 0R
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
        Me.UcMapInfo1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.UcMapInfo1.Name = "UcMapInfo1"
        Me.UcMapInfo1.RightTextColor = System.Drawing.Color.Aqua
        Me.UcMapInfo1.Size = New System.Drawing.Size(218, 67)
        Me.UcMapInfo1.SynchContext = SynchronizationContextWrapper1
        Me.UcMapInfo1.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UcMapInfo1)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Location = New System.Drawing.Point(7, 2)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(222, 84)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Airport Information"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.tableRoute)
        Me.GroupBox5.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox5.Location = New System.Drawing.Point(332, 2)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(149, 152)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "STAR Route"
        '
        'tableRoute
        '
        Me.tableRoute.AutoScroll = True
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
        Me.tableRoute.Size = New System.Drawing.Size(145, 136)
        Me.tableRoute.TabIndex = 0
        '
        'btnSelectRecommendedSTAR
        '
        Me.btnSelectRecommendedSTAR.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSelectRecommendedSTAR.Image = Global.P2A2021.My.Resources.Resources2.accept
        Me.btnSelectRecommendedSTAR.Location = New System.Drawing.Point(188, 14)
        Me.btnSelectRecommendedSTAR.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSelectRecommendedSTAR.Name = "btnSelectRecommendedSTAR"
        Me.btnSelectRecommendedSTAR.Size = New System.Drawing.Size(30, 19)
        Me.btnSelectRecommendedSTAR.TabIndex = 1
        Me.btnSelectRecommendedSTAR.UseVisualStyleBackColor = True
        '
        'lblRecommendedSTAR
        '
        Me.lblRecommendedSTAR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRecommendedSTAR.Location = New System.Drawing.Point(2, 14)
        Me.lblRecommendedSTAR.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRecommendedSTAR.Name = "lblRecommendedSTAR"
        Me.lblRecommendedSTAR.Size = New System.Drawing.Size(216, 19)
        Me.lblRecommendedSTAR.TabIndex = 0
        Me.lblRecommendedSTAR.Text = "Recommended STAR"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnSelectRecommendedSTAR)
        Me.GroupBox6.Controls.Add(Me.lblRecommendedSTAR)
        Me.GroupBox6.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox6.Location = New System.Drawing.Point(8, 90)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(220, 35)
        Me.GroupBox6.TabIndex = 19
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "SIA's STAR"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnSetRwy)
        Me.Panel2.Controls.Add(Me.chkForceArrRwy)
        Me.Panel2.Controls.Add(Me.btnBack)
        Me.Panel2.Controls.Add(Me.GroupBox6)
        Me.Panel2.Controls.Add(Me.GroupBox4)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnUnload)
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Controls.Add(Me.btnLoad)
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(490, 206)
        Me.Panel2.TabIndex = 4
        '
        'btnSetRwy
        '
        Me.btnSetRwy.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnSetRwy.FlatAppearance.BorderSize = 3
        Me.btnSetRwy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetRwy.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetRwy.ForeColor = System.Drawing.Color.Aqua
        Me.btnSetRwy.Location = New System.Drawing.Point(232, 124)
        Me.btnSetRwy.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSetRwy.Name = "btnSetRwy"
        Me.btnSetRwy.Size = New System.Drawing.Size(85, 32)
        Me.btnSetRwy.TabIndex = 24
        Me.btnSetRwy.Text = "Set Runway"
        Me.btnSetRwy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSetRwy.UseVisualStyleBackColor = True
        '
        'chkForceArrRwy
        '
        Me.chkForceArrRwy.AutoSize = True
        Me.chkForceArrRwy.Location = New System.Drawing.Point(9, 135)
        Me.chkForceArrRwy.Name = "chkForceArrRwy"
        Me.chkForceArrRwy.Size = New System.Drawing.Size(93, 17)
        Me.chkForceArrRwy.TabIndex = 21
        Me.chkForceArrRwy.Text = "Force Arr Rwy"
        Me.chkForceArrRwy.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.Image = Global.P2A2021.My.Resources.Resources2.btnUndo
        Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBack.Location = New System.Drawing.Point(287, 163)
        Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(30, 34)
        Me.btnBack.TabIndex = 20
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cbPossibleTransPts)
        Me.GroupBox4.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox4.Location = New System.Drawing.Point(326, 158)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(153, 41)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Transition Point"
        '
        'cbPossibleTransPts
        '
        Me.cbPossibleTransPts.BackColor = System.Drawing.Color.Black
        Me.cbPossibleTransPts.DataSource = Me.bsPossibleTransPts
        Me.cbPossibleTransPts.DisplayMember = "TransitionName"
        Me.cbPossibleTransPts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbPossibleTransPts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbPossibleTransPts.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbPossibleTransPts.ForeColor = System.Drawing.Color.Aqua
        Me.cbPossibleTransPts.FormattingEnabled = True
        Me.cbPossibleTransPts.Location = New System.Drawing.Point(2, 14)
        Me.cbPossibleTransPts.Margin = New System.Windows.Forms.Padding(2)
        Me.cbPossibleTransPts.Name = "cbPossibleTransPts"
        Me.cbPossibleTransPts.Size = New System.Drawing.Size(149, 23)
        Me.cbPossibleTransPts.TabIndex = 5
        '
        'btnCancel
        '
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnCancel.FlatAppearance.BorderSize = 3
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Aqua
        Me.btnCancel.Image = Global.P2A2021.My.Resources.Resources2.Checkmark16
        Me.btnCancel.Location = New System.Drawing.Point(233, 86)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 27)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnUnload
        '
        Me.btnUnload.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnUnload.FlatAppearance.BorderSize = 3
        Me.btnUnload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnload.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUnload.ForeColor = System.Drawing.Color.Aqua
        Me.btnUnload.Image = Global.P2A2021.My.Resources.Resources2.XDeleteTrans16
        Me.btnUnload.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnUnload.Location = New System.Drawing.Point(233, 48)
        Me.btnUnload.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUnload.Name = "btnUnload"
        Me.btnUnload.Size = New System.Drawing.Size(84, 27)
        Me.btnUnload.TabIndex = 6
        Me.btnUnload.Text = "Close"
        Me.btnUnload.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnUnload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnUnload.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbRunways)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox3.Location = New System.Drawing.Point(7, 158)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(86, 41)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Runway"
        '
        'cbRunways
        '
        Me.cbRunways.BackColor = System.Drawing.Color.Black
        Me.cbRunways.DataSource = Me.bsRunways
        Me.cbRunways.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbRunways.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbRunways.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbRunways.ForeColor = System.Drawing.Color.Aqua
        Me.cbRunways.FormattingEnabled = True
        Me.cbRunways.Location = New System.Drawing.Point(2, 14)
        Me.cbRunways.Margin = New System.Windows.Forms.Padding(2)
        Me.cbRunways.Name = "cbRunways"
        Me.cbRunways.Size = New System.Drawing.Size(82, 23)
        Me.cbRunways.TabIndex = 1
        '
        'btnLoad
        '
        Me.btnLoad.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
        Me.btnLoad.FlatAppearance.BorderSize = 3
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.ForeColor = System.Drawing.Color.Aqua
        Me.btnLoad.Image = Global.P2A2021.My.Resources.Resources2.Checkmark16
        Me.btnLoad.Location = New System.Drawing.Point(234, 10)
        Me.btnLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(83, 27)
        Me.btnLoad.TabIndex = 3
        Me.btnLoad.Text = "Select"
        Me.btnLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbSTARs)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.LightGray
        Me.GroupBox2.Location = New System.Drawing.Point(107, 158)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(170, 41)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "STAR Name"
        '
        'cbSTARs
        '
        Me.cbSTARs.BackColor = System.Drawing.Color.Black
        Me.cbSTARs.DataSource = Me.bsSTARs
        Me.cbSTARs.DisplayMember = "Name"
        Me.cbSTARs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbSTARs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cbSTARs.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbSTARs.ForeColor = System.Drawing.Color.Aqua
        Me.cbSTARs.FormattingEnabled = True
        Me.cbSTARs.Location = New System.Drawing.Point(2, 14)
        Me.cbSTARs.Margin = New System.Windows.Forms.Padding(2)
        Me.cbSTARs.Name = "cbSTARs"
        Me.cbSTARs.Size = New System.Drawing.Size(166, 23)
        Me.cbSTARs.TabIndex = 2
        '
        'bsAirport
        '
        Me.bsAirport.DataSource = GetType(P2A2021.Airport)
        '
        'frmSTARs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(490, 520)
        Me.Controls.Add(Me.GMap1)
        Me.Controls.Add(Me.Panel2)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmSTARs"
        Me.Text = "STAR Assignment to Selected RWY"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.bsPossibleTransPts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.bsSTARs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GMap1 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents UcMapInfo1 As P2A2021.ucMapInfo
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents tableRoute As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSelectRecommendedSTAR As System.Windows.Forms.Button
    Friend WithEvents lblRecommendedSTAR As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbPossibleTransPts As System.Windows.Forms.ComboBox
    Friend WithEvents bsPossibleTransPts As System.Windows.Forms.BindingSource
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnUnload As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbRunways As System.Windows.Forms.ComboBox
    Friend WithEvents bsRunways As System.Windows.Forms.BindingSource
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbSTARs As System.Windows.Forms.ComboBox
    Friend WithEvents bsSTARs As System.Windows.Forms.BindingSource
    Friend WithEvents bsAirport As System.Windows.Forms.BindingSource
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents chkForceArrRwy As System.Windows.Forms.CheckBox
    Friend WithEvents btnSetRwy As System.Windows.Forms.Button
End Class
