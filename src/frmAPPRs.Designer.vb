<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAPPRs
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
    Me.bsPossibleTransPts = New System.Windows.Forms.BindingSource(Me.components)
    Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.UcMapInfo1 = New P2A2021.ucMapInfo()
    Me.btnUnload = New System.Windows.Forms.Button()
    Me.cbTransitions = New System.Windows.Forms.ComboBox()
    Me.bsTransitions = New System.Windows.Forms.BindingSource(Me.components)
    Me.bsApproaches = New System.Windows.Forms.BindingSource(Me.components)
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.btnSelectRecommendedApproach = New System.Windows.Forms.Button()
    Me.lblRecommendedApproach = New System.Windows.Forms.Label()
    Me.GroupBox6 = New System.Windows.Forms.GroupBox()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.btnSetRwy = New System.Windows.Forms.Button()
    Me.chkForceArrRwy = New System.Windows.Forms.CheckBox()
    Me.btnBack = New System.Windows.Forms.Button()
    Me.GroupBox5 = New System.Windows.Forms.GroupBox()
    Me.tableRoute = New System.Windows.Forms.TableLayoutPanel()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.cbRunways = New System.Windows.Forms.ComboBox()
    Me.bsRunways = New System.Windows.Forms.BindingSource(Me.components)
    Me.btnLoad = New System.Windows.Forms.Button()
    Me.GroupBox4 = New System.Windows.Forms.GroupBox()
    Me.cbApproaches = New System.Windows.Forms.ComboBox()
    Me.bsAirport = New System.Windows.Forms.BindingSource(Me.components)
    CType(Me.bsPossibleTransPts, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox1.SuspendLayout()
    CType(Me.bsTransitions, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.bsApproaches, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox6.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.GroupBox5.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox4.SuspendLayout()
    CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'bsPossibleTransPts
    '
    Me.bsPossibleTransPts.DataSource = GetType(P2A2021.TERP_Leg)
    '
    'GMap1
    '
    Me.GMap1.Bearing = 0!
    Me.GMap1.CanDragMap = True
    Me.GMap1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
    Me.GMap1.GrayScaleMode = False
    Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
    Me.GMap1.LevelsKeepInMemmory = 5
    Me.GMap1.Location = New System.Drawing.Point(0, 210)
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
    Me.GMap1.Size = New System.Drawing.Size(486, 299)
    Me.GMap1.TabIndex = 17
    Me.GMap1.Zoom = 10.0R
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.UcMapInfo1)
    Me.GroupBox1.ForeColor = System.Drawing.SystemColors.Control
    Me.GroupBox1.Location = New System.Drawing.Point(4, 2)
    Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
    Me.GroupBox1.Size = New System.Drawing.Size(217, 86)
    Me.GroupBox1.TabIndex = 16
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Airport Info"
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
    Me.UcMapInfo1.Size = New System.Drawing.Size(213, 69)
    Me.UcMapInfo1.TabIndex = 2
    '
    'btnUnload
    '
    Me.btnUnload.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
    Me.btnUnload.FlatAppearance.BorderSize = 3
    Me.btnUnload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnUnload.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnUnload.ForeColor = System.Drawing.Color.Aqua
    Me.btnUnload.Image = Global.P2A2021.My.Resources.Resources.XDeleteTrans16
    Me.btnUnload.Location = New System.Drawing.Point(230, 56)
    Me.btnUnload.Margin = New System.Windows.Forms.Padding(2)
    Me.btnUnload.Name = "btnUnload"
    Me.btnUnload.Size = New System.Drawing.Size(85, 32)
    Me.btnUnload.TabIndex = 14
    Me.btnUnload.Text = "Unload"
    Me.btnUnload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.btnUnload.UseVisualStyleBackColor = True
    '
    'cbTransitions
    '
    Me.cbTransitions.BackColor = System.Drawing.Color.Black
    Me.cbTransitions.DataSource = Me.bsTransitions
    Me.cbTransitions.DisplayMember = "Identifier"
    Me.cbTransitions.Dock = System.Windows.Forms.DockStyle.Fill
    Me.cbTransitions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.cbTransitions.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbTransitions.ForeColor = System.Drawing.Color.Aqua
    Me.cbTransitions.FormattingEnabled = True
    Me.cbTransitions.Location = New System.Drawing.Point(2, 14)
    Me.cbTransitions.Margin = New System.Windows.Forms.Padding(2)
    Me.cbTransitions.Name = "cbTransitions"
    Me.cbTransitions.Size = New System.Drawing.Size(174, 23)
    Me.cbTransitions.TabIndex = 5
    '
    'bsTransitions
    '
    Me.bsTransitions.DataSource = Me.bsApproaches
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.cbTransitions)
    Me.GroupBox2.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox2.ForeColor = System.Drawing.Color.LightGray
    Me.GroupBox2.Location = New System.Drawing.Point(295, 166)
    Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
    Me.GroupBox2.Size = New System.Drawing.Size(178, 41)
    Me.GroupBox2.TabIndex = 17
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Transition"
    '
    'btnSelectRecommendedApproach
    '
    Me.btnSelectRecommendedApproach.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnSelectRecommendedApproach.Image = Global.P2A2021.My.Resources.Resources.accept
    Me.btnSelectRecommendedApproach.Location = New System.Drawing.Point(187, 14)
    Me.btnSelectRecommendedApproach.Margin = New System.Windows.Forms.Padding(2)
    Me.btnSelectRecommendedApproach.Name = "btnSelectRecommendedApproach"
    Me.btnSelectRecommendedApproach.Size = New System.Drawing.Size(28, 25)
    Me.btnSelectRecommendedApproach.TabIndex = 1
    Me.btnSelectRecommendedApproach.UseVisualStyleBackColor = True
    '
    'lblRecommendedApproach
    '
    Me.lblRecommendedApproach.Dock = System.Windows.Forms.DockStyle.Left
    Me.lblRecommendedApproach.Location = New System.Drawing.Point(2, 14)
    Me.lblRecommendedApproach.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblRecommendedApproach.Name = "lblRecommendedApproach"
    Me.lblRecommendedApproach.Size = New System.Drawing.Size(185, 25)
    Me.lblRecommendedApproach.TabIndex = 0
    Me.lblRecommendedApproach.Text = "ILS"
    '
    'GroupBox6
    '
    Me.GroupBox6.Controls.Add(Me.btnSelectRecommendedApproach)
    Me.GroupBox6.Controls.Add(Me.lblRecommendedApproach)
    Me.GroupBox6.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox6.ForeColor = System.Drawing.Color.LightGray
    Me.GroupBox6.Location = New System.Drawing.Point(5, 88)
    Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
    Me.GroupBox6.Name = "GroupBox6"
    Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
    Me.GroupBox6.Size = New System.Drawing.Size(217, 41)
    Me.GroupBox6.TabIndex = 19
    Me.GroupBox6.TabStop = False
    Me.GroupBox6.Text = "Recommended Approach"
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.btnSetRwy)
    Me.Panel1.Controls.Add(Me.chkForceArrRwy)
    Me.Panel1.Controls.Add(Me.btnBack)
    Me.Panel1.Controls.Add(Me.GroupBox6)
    Me.Panel1.Controls.Add(Me.GroupBox2)
    Me.Panel1.Controls.Add(Me.GroupBox1)
    Me.Panel1.Controls.Add(Me.btnUnload)
    Me.Panel1.Controls.Add(Me.GroupBox5)
    Me.Panel1.Controls.Add(Me.btnCancel)
    Me.Panel1.Controls.Add(Me.GroupBox3)
    Me.Panel1.Controls.Add(Me.btnLoad)
    Me.Panel1.Controls.Add(Me.GroupBox4)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(486, 210)
    Me.Panel1.TabIndex = 16
    '
    'btnSetRwy
    '
    Me.btnSetRwy.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
    Me.btnSetRwy.FlatAppearance.BorderSize = 3
    Me.btnSetRwy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSetRwy.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSetRwy.ForeColor = System.Drawing.Color.Aqua
    Me.btnSetRwy.Location = New System.Drawing.Point(230, 131)
    Me.btnSetRwy.Margin = New System.Windows.Forms.Padding(2)
    Me.btnSetRwy.Name = "btnSetRwy"
    Me.btnSetRwy.Size = New System.Drawing.Size(85, 32)
    Me.btnSetRwy.TabIndex = 23
    Me.btnSetRwy.Text = "Set Rwy"
    Me.btnSetRwy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.btnSetRwy.UseVisualStyleBackColor = True
    '
    'chkForceArrRwy
    '
    Me.chkForceArrRwy.AutoSize = True
    Me.chkForceArrRwy.Location = New System.Drawing.Point(12, 140)
    Me.chkForceArrRwy.Name = "chkForceArrRwy"
    Me.chkForceArrRwy.Size = New System.Drawing.Size(93, 17)
    Me.chkForceArrRwy.TabIndex = 22
    Me.chkForceArrRwy.Text = "Force Arr Rwy"
    Me.chkForceArrRwy.UseVisualStyleBackColor = True
    '
    'btnBack
    '
    Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnBack.Image = Global.P2A2021.My.Resources.Resources.btnUndo
    Me.btnBack.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnBack.Location = New System.Drawing.Point(261, 171)
    Me.btnBack.Margin = New System.Windows.Forms.Padding(2)
    Me.btnBack.Name = "btnBack"
    Me.btnBack.Size = New System.Drawing.Size(30, 34)
    Me.btnBack.TabIndex = 21
    Me.btnBack.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnBack.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnBack.UseVisualStyleBackColor = True
    '
    'GroupBox5
    '
    Me.GroupBox5.Controls.Add(Me.tableRoute)
    Me.GroupBox5.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox5.ForeColor = System.Drawing.Color.LightGray
    Me.GroupBox5.Location = New System.Drawing.Point(328, 2)
    Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
    Me.GroupBox5.Name = "GroupBox5"
    Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
    Me.GroupBox5.Size = New System.Drawing.Size(148, 161)
    Me.GroupBox5.TabIndex = 13
    Me.GroupBox5.TabStop = False
    Me.GroupBox5.Text = "Route"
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
    Me.tableRoute.Size = New System.Drawing.Size(144, 145)
    Me.tableRoute.TabIndex = 0
    '
    'btnCancel
    '
    Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
    Me.btnCancel.FlatAppearance.BorderSize = 3
    Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCancel.ForeColor = System.Drawing.Color.Aqua
    Me.btnCancel.Location = New System.Drawing.Point(230, 93)
    Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(85, 32)
    Me.btnCancel.TabIndex = 5
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.cbRunways)
    Me.GroupBox3.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox3.ForeColor = System.Drawing.Color.LightGray
    Me.GroupBox3.Location = New System.Drawing.Point(2, 165)
    Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
    Me.GroupBox3.Size = New System.Drawing.Size(100, 41)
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
    Me.cbRunways.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbRunways.ForeColor = System.Drawing.Color.Aqua
    Me.cbRunways.FormattingEnabled = True
    Me.cbRunways.Location = New System.Drawing.Point(2, 14)
    Me.cbRunways.Margin = New System.Windows.Forms.Padding(2)
    Me.cbRunways.Name = "cbRunways"
    Me.cbRunways.Size = New System.Drawing.Size(96, 23)
    Me.cbRunways.TabIndex = 1
    '
    'btnLoad
    '
    Me.btnLoad.AccessibleName = "btnApply"
    Me.btnLoad.FlatAppearance.BorderColor = System.Drawing.Color.Aqua
    Me.btnLoad.FlatAppearance.BorderSize = 3
    Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnLoad.ForeColor = System.Drawing.Color.Aqua
    Me.btnLoad.Image = Global.P2A2021.My.Resources.Resources.Checkmark16
    Me.btnLoad.Location = New System.Drawing.Point(230, 9)
    Me.btnLoad.Margin = New System.Windows.Forms.Padding(2)
    Me.btnLoad.Name = "btnLoad"
    Me.btnLoad.Size = New System.Drawing.Size(85, 32)
    Me.btnLoad.TabIndex = 3
    Me.btnLoad.Text = "Load"
    Me.btnLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
    Me.btnLoad.UseVisualStyleBackColor = True
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.cbApproaches)
    Me.GroupBox4.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox4.ForeColor = System.Drawing.Color.LightGray
    Me.GroupBox4.Location = New System.Drawing.Point(106, 166)
    Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
    Me.GroupBox4.Size = New System.Drawing.Size(150, 41)
    Me.GroupBox4.TabIndex = 12
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Approach"
    '
    'cbApproaches
    '
    Me.cbApproaches.BackColor = System.Drawing.Color.Black
    Me.cbApproaches.DataSource = Me.bsApproaches
    Me.cbApproaches.DisplayMember = "FullName"
    Me.cbApproaches.Dock = System.Windows.Forms.DockStyle.Fill
    Me.cbApproaches.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.cbApproaches.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbApproaches.ForeColor = System.Drawing.Color.Aqua
    Me.cbApproaches.FormattingEnabled = True
    Me.cbApproaches.Location = New System.Drawing.Point(2, 14)
    Me.cbApproaches.Margin = New System.Windows.Forms.Padding(2)
    Me.cbApproaches.Name = "cbApproaches"
    Me.cbApproaches.Size = New System.Drawing.Size(146, 23)
    Me.cbApproaches.TabIndex = 5
    '
    'bsAirport
    '
    Me.bsAirport.DataSource = GetType(P2A2021.Airport)
    '
    'frmAPPRs
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.Black
    Me.ClientSize = New System.Drawing.Size(486, 509)
    Me.Controls.Add(Me.GMap1)
    Me.Controls.Add(Me.Panel1)
    Me.ForeColor = System.Drawing.Color.White
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    Me.Margin = New System.Windows.Forms.Padding(2)
    Me.Name = "frmAPPRs"
    Me.Text = "Approach"
    CType(Me.bsPossibleTransPts, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox1.ResumeLayout(False)
    CType(Me.bsTransitions, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.bsApproaches, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox6.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.GroupBox5.ResumeLayout(False)
    Me.GroupBox3.ResumeLayout(False)
    CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox4.ResumeLayout(False)
    CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents bsPossibleTransPts As System.Windows.Forms.BindingSource
  Friend WithEvents GMap1 As GMap.NET.WindowsForms.GMapControl
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents UcMapInfo1 As ucMapInfo
  Friend WithEvents btnUnload As System.Windows.Forms.Button
  Friend WithEvents cbTransitions As System.Windows.Forms.ComboBox
  Friend WithEvents bsTransitions As System.Windows.Forms.BindingSource
  Friend WithEvents bsApproaches As System.Windows.Forms.BindingSource
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents btnSelectRecommendedApproach As System.Windows.Forms.Button
  Friend WithEvents lblRecommendedApproach As System.Windows.Forms.Label
  Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
  Friend WithEvents tableRoute As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents cbRunways As System.Windows.Forms.ComboBox
  Friend WithEvents bsRunways As System.Windows.Forms.BindingSource
  Friend WithEvents btnLoad As System.Windows.Forms.Button
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents cbApproaches As System.Windows.Forms.ComboBox
  Friend WithEvents bsAirport As System.Windows.Forms.BindingSource
  Friend WithEvents btnBack As System.Windows.Forms.Button
  Friend WithEvents chkForceArrRwy As System.Windows.Forms.CheckBox
  Friend WithEvents btnSetRwy As System.Windows.Forms.Button
End Class
