Partial Class ucMap
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucMap))
        Dim WindowsFormsSynchronizationContext1 As System.Windows.Forms.WindowsFormsSynchronizationContext = New System.Windows.Forms.WindowsFormsSynchronizationContext()
        Me.panelTopHeader = New System.Windows.Forms.Panel()
        Me.layoutTopPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.btnMapMode = New P2A2021.Btn2LineDisplay()
        Me.btnZoomIn = New System.Windows.Forms.Button()
        Me.btnZoomOut = New System.Windows.Forms.Button()
        Me.btnSearch = New P2A2021.Btn2LineDisplay()
        Me.UcMapInfo1 = New P2A2021.ucMapInfo()
        Me.ContextMenu_GMap1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.bgWkrLoadForm = New System.ComponentModel.BackgroundWorker()
        Me.bgWkrDisplayAirports = New System.ComponentModel.BackgroundWorker()
        Me.panelBottom = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnVORs = New System.Windows.Forms.Button()
        Me.btnIntersection = New System.Windows.Forms.Button()
        Me.btnNDBs = New System.Windows.Forms.Button()
        Me.btnApts = New System.Windows.Forms.Button()
        Me.btnCenterAcft = New System.Windows.Forms.Button()
        Me.btnCenterRte = New System.Windows.Forms.Button()
        Me.btnCenterApt = New System.Windows.Forms.Button()
        Me.btnShowAirborneTraffic = New System.Windows.Forms.Button()
        Me.btnShowGndTraffic = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSatMap = New System.Windows.Forms.Button()
        Me.btnHiIFRMap = New System.Windows.Forms.Button()
        Me.btnRlfMap = New System.Windows.Forms.Button()
        Me.btnStrMap = New System.Windows.Forms.Button()
        Me.btnTerMap = New System.Windows.Forms.Button()
        Me.btnChtMap = New System.Windows.Forms.Button()
        Me.btnLOIFRMap = New System.Windows.Forms.Button()
        Me.panelRight = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnShowAirspace = New System.Windows.Forms.Button()
        Me.btnHideShowHeader = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnFreq = New System.Windows.Forms.Button()
        Me.btnTaxi = New System.Windows.Forms.Button()
        Me.btnWx = New System.Windows.Forms.Button()
        Me.btnShowAppr = New System.Windows.Forms.Button()
        Me.btnRwys = New System.Windows.Forms.Button()
        Me.panelLeft = New System.Windows.Forms.Panel()
        Me.panelLocationInfo = New System.Windows.Forms.Panel()
        Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
        Me.bsFltPlanRoute = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsFlightPlan = New System.Windows.Forms.BindingSource(Me.components)
        Me.myToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.bkgndRefreshAITrafficDisplay = New System.ComponentModel.BackgroundWorker()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.panelTopHeader.SuspendLayout()
        Me.layoutTopPanel.SuspendLayout()
        Me.panelBottom.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.panelRight.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.bsFltPlanRoute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsFlightPlan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelTopHeader
        '
        Me.panelTopHeader.BackColor = System.Drawing.Color.Black
        Me.panelTopHeader.Controls.Add(Me.layoutTopPanel)
        Me.panelTopHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTopHeader.Location = New System.Drawing.Point(0, 0)
        Me.panelTopHeader.Name = "panelTopHeader"
        Me.panelTopHeader.Size = New System.Drawing.Size(569, 90)
        Me.panelTopHeader.TabIndex = 0
        '
        'layoutTopPanel
        '
        Me.layoutTopPanel.ColumnCount = 8
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.36726!))
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.36724!))
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.36724!))
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.36724!))
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.36724!))
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.36868!))
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.898798!))
        Me.layoutTopPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.89628!))
        Me.layoutTopPanel.Controls.Add(Me.btnMapMode, 1, 0)
        Me.layoutTopPanel.Controls.Add(Me.btnZoomIn, 6, 0)
        Me.layoutTopPanel.Controls.Add(Me.btnZoomOut, 7, 0)
        Me.layoutTopPanel.Controls.Add(Me.btnSearch, 0, 0)
        Me.layoutTopPanel.Controls.Add(Me.UcMapInfo1, 2, 0)
        Me.layoutTopPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.layoutTopPanel.Location = New System.Drawing.Point(0, 0)
        Me.layoutTopPanel.Name = "layoutTopPanel"
        Me.layoutTopPanel.RowCount = 1
        Me.layoutTopPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutTopPanel.Size = New System.Drawing.Size(569, 90)
        Me.layoutTopPanel.TabIndex = 0
        '
        'btnMapMode
        '
        Me.btnMapMode.AccessibleName = "btnMapMode"
        Me.btnMapMode.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMapMode.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMapMode.BotHeightPercent = 50
        Me.btnMapMode.BotText = "F-plan"
        Me.btnMapMode.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnMapMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMapMode.Location = New System.Drawing.Point(83, 2)
        Me.btnMapMode.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMapMode.Name = "btnMapMode"
        Me.btnMapMode.Size = New System.Drawing.Size(77, 86)
        Me.btnMapMode.TabIndex = 2
        Me.myToolTips.SetToolTip(Me.btnMapMode, "Map Mode")
        Me.btnMapMode.ToolTipHint = ""
        Me.btnMapMode.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMapMode.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMapMode.TopHeightPercent = 50
        Me.btnMapMode.TopText = "Map"
        Me.btnMapMode.TopTextColor = System.Drawing.Color.White
        '
        'btnZoomIn
        '
        Me.btnZoomIn.AccessibleName = "btnZoomIn"
        Me.btnZoomIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomIn.Image = CType(resources.GetObject("btnZoomIn.Image"), System.Drawing.Image)
        Me.btnZoomIn.Location = New System.Drawing.Point(488, 2)
        Me.btnZoomIn.Margin = New System.Windows.Forms.Padding(2)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(35, 86)
        Me.btnZoomIn.TabIndex = 4
        Me.myToolTips.SetToolTip(Me.btnZoomIn, "Map Zoom +/- ")
        Me.btnZoomIn.UseVisualStyleBackColor = True
        '
        'btnZoomOut
        '
        Me.btnZoomOut.AccessibleName = "btnZoomOut"
        Me.btnZoomOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnZoomOut.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
        Me.btnZoomOut.Location = New System.Drawing.Point(527, 2)
        Me.btnZoomOut.Margin = New System.Windows.Forms.Padding(2)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(40, 86)
        Me.btnZoomOut.TabIndex = 5
        Me.myToolTips.SetToolTip(Me.btnZoomOut, "Map Zoom +/-")
        Me.btnZoomOut.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.AccessibleName = "btnSearch"
        Me.btnSearch.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSearch.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.BotHeightPercent = 50
        Me.btnSearch.BotText = "Offline"
        Me.btnSearch.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSearch.Location = New System.Drawing.Point(2, 2)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(77, 86)
        Me.btnSearch.TabIndex = 1
        Me.myToolTips.SetToolTip(Me.btnSearch, "Find Online Traffic EX: ARR/DEP G-BLCL")
        Me.btnSearch.ToolTipHint = ""
        Me.btnSearch.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSearch.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.TopHeightPercent = 50
        Me.btnSearch.TopText = "Search"
        Me.btnSearch.TopTextColor = System.Drawing.Color.White
        '
        'UcMapInfo1
        '
        Me.UcMapInfo1.BackColor = System.Drawing.Color.Black
        Me.layoutTopPanel.SetColumnSpan(Me.UcMapInfo1, 4)
        Me.UcMapInfo1.InfoObject = Nothing
        Me.UcMapInfo1.LeftTextColor = System.Drawing.SystemColors.Control
        Me.UcMapInfo1.Location = New System.Drawing.Point(164, 2)
        Me.UcMapInfo1.Margin = New System.Windows.Forms.Padding(2)
        Me.UcMapInfo1.Name = "UcMapInfo1"
        Me.UcMapInfo1.RightTextColor = System.Drawing.SystemColors.Control
        Me.UcMapInfo1.Size = New System.Drawing.Size(320, 86)
        Me.UcMapInfo1.SynchContext = WindowsFormsSynchronizationContext1
        Me.UcMapInfo1.TabIndex = 6
        '
        'ContextMenu_GMap1
        '
        Me.ContextMenu_GMap1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenu_GMap1.Name = "ContextMenuStrip1"
        Me.ContextMenu_GMap1.Size = New System.Drawing.Size(61, 4)
        '
        'bgWkrLoadForm
        '
        '
        'bgWkrDisplayAirports
        '
        '
        'panelBottom
        '
        Me.panelBottom.BackColor = System.Drawing.Color.Black
        Me.panelBottom.Controls.Add(Me.TableLayoutPanel2)
        Me.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelBottom.Location = New System.Drawing.Point(0, 489)
        Me.panelBottom.Margin = New System.Windows.Forms.Padding(2)
        Me.panelBottom.Name = "panelBottom"
        Me.panelBottom.Size = New System.Drawing.Size(569, 32)
        Me.panelBottom.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 46.83544!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 53.16456!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(569, 32)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel5, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(2, 2)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(262, 28)
        Me.TableLayoutPanel4.TabIndex = 1
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 10
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.btnVORs, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnIntersection, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnNDBs, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnApts, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnCenterAcft, 3, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnCenterRte, 6, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnCenterApt, 5, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnShowAirborneTraffic, 7, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnShowGndTraffic, 8, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(17, 2)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(243, 24)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'btnVORs
        '
        Me.btnVORs.AccessibleName = "btnVORs"
        Me.btnVORs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnVORs.FlatAppearance.BorderSize = 0
        Me.btnVORs.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnVORs.ForeColor = System.Drawing.Color.White
        Me.btnVORs.Image = CType(resources.GetObject("btnVORs.Image"), System.Drawing.Image)
        Me.btnVORs.Location = New System.Drawing.Point(28, 2)
        Me.btnVORs.Margin = New System.Windows.Forms.Padding(2)
        Me.btnVORs.Name = "btnVORs"
        Me.btnVORs.Size = New System.Drawing.Size(22, 20)
        Me.btnVORs.TabIndex = 15
        Me.btnVORs.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnVORs, "btnVORs")
        Me.btnVORs.UseVisualStyleBackColor = True
        '
        'btnIntersection
        '
        Me.btnIntersection.AccessibleName = "btnIntersection"
        Me.btnIntersection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnIntersection.FlatAppearance.BorderSize = 0
        Me.btnIntersection.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnIntersection.ForeColor = System.Drawing.Color.White
        Me.btnIntersection.Image = CType(resources.GetObject("btnIntersection.Image"), System.Drawing.Image)
        Me.btnIntersection.Location = New System.Drawing.Point(80, 2)
        Me.btnIntersection.Margin = New System.Windows.Forms.Padding(2)
        Me.btnIntersection.Name = "btnIntersection"
        Me.btnIntersection.Size = New System.Drawing.Size(22, 20)
        Me.btnIntersection.TabIndex = 17
        Me.btnIntersection.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnIntersection, "'Intersections'")
        Me.btnIntersection.UseVisualStyleBackColor = True
        '
        'btnNDBs
        '
        Me.btnNDBs.AccessibleName = "btnNDBs"
        Me.btnNDBs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnNDBs.FlatAppearance.BorderSize = 0
        Me.btnNDBs.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnNDBs.ForeColor = System.Drawing.Color.White
        Me.btnNDBs.Image = CType(resources.GetObject("btnNDBs.Image"), System.Drawing.Image)
        Me.btnNDBs.Location = New System.Drawing.Point(54, 2)
        Me.btnNDBs.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNDBs.Name = "btnNDBs"
        Me.btnNDBs.Size = New System.Drawing.Size(22, 20)
        Me.btnNDBs.TabIndex = 16
        Me.btnNDBs.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnNDBs, "btnNDBs")
        Me.btnNDBs.UseVisualStyleBackColor = True
        '
        'btnApts
        '
        Me.btnApts.AccessibleName = "btnApts"
        Me.btnApts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnApts.FlatAppearance.BorderSize = 0
        Me.btnApts.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnApts.ForeColor = System.Drawing.Color.White
        Me.btnApts.Image = CType(resources.GetObject("btnApts.Image"), System.Drawing.Image)
        Me.btnApts.Location = New System.Drawing.Point(2, 2)
        Me.btnApts.Margin = New System.Windows.Forms.Padding(2)
        Me.btnApts.Name = "btnApts"
        Me.btnApts.Size = New System.Drawing.Size(22, 20)
        Me.btnApts.TabIndex = 14
        Me.btnApts.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnApts, "btnApts")
        Me.btnApts.UseVisualStyleBackColor = True
        '
        'btnCenterAcft
        '
        Me.btnCenterAcft.AccessibleName = "btnCenterAcft"
        Me.btnCenterAcft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCenterAcft.FlatAppearance.BorderSize = 0
        Me.btnCenterAcft.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCenterAcft.ForeColor = System.Drawing.Color.White
        Me.btnCenterAcft.Image = CType(resources.GetObject("btnCenterAcft.Image"), System.Drawing.Image)
        Me.btnCenterAcft.Location = New System.Drawing.Point(106, 2)
        Me.btnCenterAcft.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCenterAcft.Name = "btnCenterAcft"
        Me.btnCenterAcft.Size = New System.Drawing.Size(22, 20)
        Me.btnCenterAcft.TabIndex = 18
        Me.btnCenterAcft.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnCenterAcft, "Center Aircraft")
        Me.btnCenterAcft.UseVisualStyleBackColor = True
        '
        'btnCenterRte
        '
        Me.btnCenterRte.AccessibleName = "btnCenterRte"
        Me.btnCenterRte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCenterRte.FlatAppearance.BorderSize = 0
        Me.btnCenterRte.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCenterRte.ForeColor = System.Drawing.Color.White
        Me.btnCenterRte.Image = CType(resources.GetObject("btnCenterRte.Image"), System.Drawing.Image)
        Me.btnCenterRte.Location = New System.Drawing.Point(158, 2)
        Me.btnCenterRte.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCenterRte.Name = "btnCenterRte"
        Me.btnCenterRte.Size = New System.Drawing.Size(22, 20)
        Me.btnCenterRte.TabIndex = 20
        Me.btnCenterRte.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnCenterRte, "btnCenterRte")
        Me.btnCenterRte.UseVisualStyleBackColor = True
        '
        'btnCenterApt
        '
        Me.btnCenterApt.AccessibleName = "btnCenterApt"
        Me.btnCenterApt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCenterApt.FlatAppearance.BorderSize = 0
        Me.btnCenterApt.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCenterApt.ForeColor = System.Drawing.Color.White
        Me.btnCenterApt.Image = CType(resources.GetObject("btnCenterApt.Image"), System.Drawing.Image)
        Me.btnCenterApt.Location = New System.Drawing.Point(132, 2)
        Me.btnCenterApt.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCenterApt.Name = "btnCenterApt"
        Me.btnCenterApt.Size = New System.Drawing.Size(22, 20)
        Me.btnCenterApt.TabIndex = 19
        Me.btnCenterApt.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnCenterApt, "Center Destination")
        Me.btnCenterApt.UseVisualStyleBackColor = True
        '
        'btnShowAirborneTraffic
        '
        Me.btnShowAirborneTraffic.AccessibleName = "btnShowAirborneTraffic"
        Me.btnShowAirborneTraffic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShowAirborneTraffic.FlatAppearance.BorderSize = 0
        Me.btnShowAirborneTraffic.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnShowAirborneTraffic.ForeColor = System.Drawing.Color.White
        Me.btnShowAirborneTraffic.Image = CType(resources.GetObject("btnShowAirborneTraffic.Image"), System.Drawing.Image)
        Me.btnShowAirborneTraffic.Location = New System.Drawing.Point(184, 2)
        Me.btnShowAirborneTraffic.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowAirborneTraffic.Name = "btnShowAirborneTraffic"
        Me.btnShowAirborneTraffic.Size = New System.Drawing.Size(22, 20)
        Me.btnShowAirborneTraffic.TabIndex = 21
        Me.btnShowAirborneTraffic.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnShowAirborneTraffic, "btnShowAirborneTraffic")
        Me.btnShowAirborneTraffic.BackColor = System.Drawing.Color.DarkGoldenrod
        '
        'btnShowGndTraffic
        '
        Me.btnShowGndTraffic.AccessibleName = "btnShowGndTraffic"
        Me.btnShowGndTraffic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShowGndTraffic.FlatAppearance.BorderSize = 0
        Me.btnShowGndTraffic.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnShowGndTraffic.ForeColor = System.Drawing.Color.White
        Me.btnShowGndTraffic.Image = CType(resources.GetObject("btnShowGndTraffic.Image"), System.Drawing.Image)
        Me.btnShowGndTraffic.Location = New System.Drawing.Point(210, 2)
        Me.btnShowGndTraffic.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowGndTraffic.Name = "btnShowGndTraffic"
        Me.btnShowGndTraffic.Size = New System.Drawing.Size(22, 20)
        Me.btnShowGndTraffic.TabIndex = 22
        Me.btnShowGndTraffic.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnShowGndTraffic, "btnShowGndTraffic")
        Me.btnShowGndTraffic.BackColor = System.Drawing.Color.DarkGoldenrod
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 7
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel3.Controls.Add(Me.btnSatMap, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnHiIFRMap, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnRlfMap, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnStrMap, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnTerMap, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnChtMap, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnLOIFRMap, 6, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(268, 2)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(299, 28)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'btnSatMap
        '
        Me.btnSatMap.AccessibleName = "btnSatMap"
        Me.btnSatMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSatMap.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSatMap.ForeColor = System.Drawing.Color.White
        Me.btnSatMap.Location = New System.Drawing.Point(44, 2)
        Me.btnSatMap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSatMap.Name = "btnSatMap"
        Me.btnSatMap.Size = New System.Drawing.Size(38, 24)
        Me.btnSatMap.TabIndex = 31
        Me.btnSatMap.Text = "Sat"
        Me.btnSatMap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnSatMap, "btnSatMap")
        Me.btnSatMap.UseVisualStyleBackColor = True
        '
        'btnHiIFRMap
        '
        Me.btnHiIFRMap.AccessibleName = "btnHiIFRMap"
        Me.btnHiIFRMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHiIFRMap.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnHiIFRMap.ForeColor = System.Drawing.Color.White
        Me.btnHiIFRMap.Location = New System.Drawing.Point(212, 2)
        Me.btnHiIFRMap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnHiIFRMap.Name = "btnHiIFRMap"
        Me.btnHiIFRMap.Size = New System.Drawing.Size(38, 24)
        Me.btnHiIFRMap.TabIndex = 35
        Me.btnHiIFRMap.Text = "Hi-IFR"
        Me.btnHiIFRMap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnHiIFRMap, "Hi-IFR")
        Me.btnHiIFRMap.UseVisualStyleBackColor = True
        '
        'btnRlfMap
        '
        Me.btnRlfMap.AccessibleName = "btnRlfMap"
        Me.btnRlfMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnRlfMap.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRlfMap.ForeColor = System.Drawing.Color.White
        Me.btnRlfMap.Location = New System.Drawing.Point(170, 2)
        Me.btnRlfMap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRlfMap.Name = "btnRlfMap"
        Me.btnRlfMap.Size = New System.Drawing.Size(38, 24)
        Me.btnRlfMap.TabIndex = 34
        Me.btnRlfMap.Text = "Rlf"
        Me.btnRlfMap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnRlfMap, "btnRlfMap")
        Me.btnRlfMap.UseVisualStyleBackColor = True
        '
        'btnStrMap
        '
        Me.btnStrMap.AccessibleName = "btnStrMap"
        Me.btnStrMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnStrMap.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnStrMap.ForeColor = System.Drawing.Color.White
        Me.btnStrMap.Location = New System.Drawing.Point(128, 2)
        Me.btnStrMap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStrMap.Name = "btnStrMap"
        Me.btnStrMap.Size = New System.Drawing.Size(38, 24)
        Me.btnStrMap.TabIndex = 33
        Me.btnStrMap.Text = "Str"
        Me.btnStrMap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnStrMap, "btnStrMap")
        Me.btnStrMap.UseVisualStyleBackColor = True
        '
        'btnTerMap
        '
        Me.btnTerMap.AccessibleName = "btnTerMap"
        Me.btnTerMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnTerMap.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnTerMap.ForeColor = System.Drawing.Color.White
        Me.btnTerMap.Location = New System.Drawing.Point(86, 2)
        Me.btnTerMap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTerMap.Name = "btnTerMap"
        Me.btnTerMap.Size = New System.Drawing.Size(38, 24)
        Me.btnTerMap.TabIndex = 32
        Me.btnTerMap.Text = "Ter"
        Me.btnTerMap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnTerMap, "btnTerMap")
        Me.btnTerMap.UseVisualStyleBackColor = True
        '
        'btnChtMap
        '
        Me.btnChtMap.AccessibleName = "btnChtMap"
        Me.btnChtMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnChtMap.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnChtMap.ForeColor = System.Drawing.Color.White
        Me.btnChtMap.Location = New System.Drawing.Point(2, 2)
        Me.btnChtMap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnChtMap.Name = "btnChtMap"
        Me.btnChtMap.Size = New System.Drawing.Size(38, 24)
        Me.btnChtMap.TabIndex = 30
        Me.btnChtMap.Text = "Cht"
        Me.btnChtMap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnChtMap, "btnChtMap")
        Me.btnChtMap.UseVisualStyleBackColor = True
        '
        'btnLOIFRMap
        '
        Me.btnLOIFRMap.AccessibleName = "btnLOIFRMap"
        Me.btnLOIFRMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnLOIFRMap.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnLOIFRMap.ForeColor = System.Drawing.Color.White
        Me.btnLOIFRMap.Location = New System.Drawing.Point(254, 2)
        Me.btnLOIFRMap.Margin = New System.Windows.Forms.Padding(2)
        Me.btnLOIFRMap.Name = "btnLOIFRMap"
        Me.btnLOIFRMap.Size = New System.Drawing.Size(43, 24)
        Me.btnLOIFRMap.TabIndex = 36
        Me.btnLOIFRMap.Text = "LO-IFR"
        Me.btnLOIFRMap.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.myToolTips.SetToolTip(Me.btnLOIFRMap, "LO-IFR")
        Me.btnLOIFRMap.UseVisualStyleBackColor = True
        '
        'panelRight
        '
        Me.panelRight.BackColor = System.Drawing.Color.Black
        Me.panelRight.Controls.Add(Me.TableLayoutPanel6)
        Me.panelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panelRight.Location = New System.Drawing.Point(517, 90)
        Me.panelRight.Margin = New System.Windows.Forms.Padding(2)
        Me.panelRight.Name = "panelRight"
        Me.panelRight.Size = New System.Drawing.Size(52, 399)
        Me.panelRight.TabIndex = 2
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.btnShowAirspace, 0, 7)
        Me.TableLayoutPanel6.Controls.Add(Me.btnHideShowHeader, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.btnInfo, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.btnFreq, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.btnTaxi, 0, 4)
        Me.TableLayoutPanel6.Controls.Add(Me.btnWx, 0, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.btnShowAppr, 0, 6)
        Me.TableLayoutPanel6.Controls.Add(Me.btnRwys, 0, 5)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 8
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(52, 399)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'btnShowAirspace
        '
        Me.btnShowAirspace.AccessibleName = "btnShowAirspace"
        Me.btnShowAirspace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShowAirspace.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnShowAirspace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowAirspace.ForeColor = System.Drawing.Color.White
        Me.btnShowAirspace.Location = New System.Drawing.Point(2, 345)
        Me.btnShowAirspace.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowAirspace.Name = "btnShowAirspace"
        Me.btnShowAirspace.Size = New System.Drawing.Size(48, 52)
        Me.btnShowAirspace.TabIndex = 14
        Me.btnShowAirspace.Text = "AirSp"
        Me.btnShowAirspace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnShowAirspace, "btnShowAppr")
        Me.btnShowAirspace.UseVisualStyleBackColor = True
        Me.btnShowAirspace.Visible = False
        '
        'btnHideShowHeader
        '
        Me.btnHideShowHeader.AccessibleName = "btnHideShowHeader"
        Me.btnHideShowHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHideShowHeader.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnHideShowHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHideShowHeader.ForeColor = System.Drawing.Color.White
        Me.btnHideShowHeader.Image = My.Resources.Resources.add
        Me.btnHideShowHeader.Location = New System.Drawing.Point(2, 2)
        Me.btnHideShowHeader.Margin = New System.Windows.Forms.Padding(2)
        Me.btnHideShowHeader.Name = "btnHideShowHeader"
        Me.btnHideShowHeader.Size = New System.Drawing.Size(48, 45)
        Me.btnHideShowHeader.TabIndex = 7
        Me.btnHideShowHeader.Text = "Tool"
        Me.btnHideShowHeader.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnHideShowHeader, "Toggles Visibility of Header Panel")
        Me.btnHideShowHeader.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        Me.btnInfo.AccessibleName = "btnInfo"
        Me.btnInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInfo.ForeColor = System.Drawing.Color.White
        Me.btnInfo.Image = CType(resources.GetObject("btnInfo.Image"), System.Drawing.Image)
        Me.btnInfo.Location = New System.Drawing.Point(2, 51)
        Me.btnInfo.Margin = New System.Windows.Forms.Padding(2)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(48, 45)
        Me.btnInfo.TabIndex = 8
        Me.btnInfo.Text = "Info"
        Me.btnInfo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnInfo, "btnInfo")
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnFreq
        '
        Me.btnFreq.AccessibleName = "btnFreq"
        Me.btnFreq.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFreq.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFreq.ForeColor = System.Drawing.Color.White
        Me.btnFreq.Image = CType(resources.GetObject("btnFreq.Image"), System.Drawing.Image)
        Me.btnFreq.Location = New System.Drawing.Point(2, 100)
        Me.btnFreq.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFreq.Name = "btnFreq"
        Me.btnFreq.Size = New System.Drawing.Size(48, 45)
        Me.btnFreq.TabIndex = 9
        Me.btnFreq.Text = "Comms"
        Me.btnFreq.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnFreq, "Frequencies")
        Me.btnFreq.UseVisualStyleBackColor = True
        '
        'btnTaxi
        '
        Me.btnTaxi.AccessibleName = "btnTaxi"
        Me.btnTaxi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnTaxi.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnTaxi.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTaxi.ForeColor = System.Drawing.Color.White
        Me.btnTaxi.Image = CType(resources.GetObject("btnTaxi.Image"), System.Drawing.Image)
        Me.btnTaxi.Location = New System.Drawing.Point(2, 198)
        Me.btnTaxi.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTaxi.Name = "btnTaxi"
        Me.btnTaxi.Size = New System.Drawing.Size(48, 45)
        Me.btnTaxi.TabIndex = 11
        Me.btnTaxi.Text = "Taxi"
        Me.btnTaxi.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnTaxi, "btnTaxi")
        Me.btnTaxi.UseVisualStyleBackColor = True
        '
        'btnWx
        '
        Me.btnWx.AccessibleName = "btnWx"
        Me.btnWx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWx.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnWx.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWx.ForeColor = System.Drawing.Color.White
        Me.btnWx.Image = CType(resources.GetObject("btnWx.Image"), System.Drawing.Image)
        Me.btnWx.Location = New System.Drawing.Point(2, 149)
        Me.btnWx.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWx.Name = "btnWx"
        Me.btnWx.Size = New System.Drawing.Size(48, 45)
        Me.btnWx.TabIndex = 10
        Me.btnWx.Text = "Wx"
        Me.btnWx.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnWx, "btnWx")
        Me.btnWx.UseVisualStyleBackColor = True
        '
        'btnShowAppr
        '
        Me.btnShowAppr.AccessibleName = "btnShowAirspace"
        Me.btnShowAppr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShowAppr.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnShowAppr.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowAppr.ForeColor = System.Drawing.Color.White
        Me.btnShowAppr.Image = CType(resources.GetObject("btnShowAppr.Image"), System.Drawing.Image)
        Me.btnShowAppr.Location = New System.Drawing.Point(2, 296)
        Me.btnShowAppr.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowAppr.Name = "btnShowAppr"
        Me.btnShowAppr.Size = New System.Drawing.Size(48, 45)
        Me.btnShowAppr.TabIndex = 13
        Me.btnShowAppr.Text = "Appr"
        Me.btnShowAppr.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnShowAppr, "btnShowAppr")
        Me.btnShowAppr.UseVisualStyleBackColor = True
        '
        'btnRwys
        '
        Me.btnRwys.AccessibleName = "btnRwys"
        Me.btnRwys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnRwys.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRwys.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRwys.ForeColor = System.Drawing.Color.White
        Me.btnRwys.Image = CType(resources.GetObject("btnRwys.Image"), System.Drawing.Image)
        Me.btnRwys.Location = New System.Drawing.Point(2, 247)
        Me.btnRwys.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRwys.Name = "btnRwys"
        Me.btnRwys.Size = New System.Drawing.Size(48, 45)
        Me.btnRwys.TabIndex = 12
        Me.btnRwys.Text = "Rwys"
        Me.btnRwys.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.myToolTips.SetToolTip(Me.btnRwys, "btnRwys")
        Me.btnRwys.UseVisualStyleBackColor = True
        '
        'panelLeft
        '
        Me.panelLeft.BackColor = System.Drawing.Color.Black
        Me.panelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.panelLeft.Location = New System.Drawing.Point(0, 90)
        Me.panelLeft.Margin = New System.Windows.Forms.Padding(2)
        Me.panelLeft.Name = "panelLeft"
        Me.panelLeft.Size = New System.Drawing.Size(38, 399)
        Me.panelLeft.TabIndex = 3
        Me.panelLeft.Visible = False
        '
        'panelLocationInfo
        '
        Me.panelLocationInfo.BackColor = System.Drawing.Color.Black
        Me.panelLocationInfo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelLocationInfo.Location = New System.Drawing.Point(38, 460)
        Me.panelLocationInfo.Margin = New System.Windows.Forms.Padding(2)
        Me.panelLocationInfo.Name = "panelLocationInfo"
        Me.panelLocationInfo.Size = New System.Drawing.Size(479, 29)
        Me.panelLocationInfo.TabIndex = 4
        Me.panelLocationInfo.Visible = False
        '
        'GMap1
        '
        Me.GMap1.BackColor = System.Drawing.SystemColors.Control
        Me.GMap1.Bearing = 0!
        Me.GMap1.CanDragMap = True
        Me.GMap1.ContextMenuStrip = Me.ContextMenu_GMap1
        Me.GMap1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap1.GrayScaleMode = False
        Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap1.LevelsKeepInMemmory = 5
        Me.GMap1.Location = New System.Drawing.Point(0, 0)
        Me.GMap1.Margin = New System.Windows.Forms.Padding(2)
        Me.GMap1.MarkersEnabled = True
        Me.GMap1.MaxZoom = 18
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
        Me.GMap1.Size = New System.Drawing.Size(477, 368)
        Me.GMap1.TabIndex = 6
        Me.GMap1.TabStop = False
        Me.GMap1.Zoom = 2R
        '
        'bsFltPlanRoute
        '
        Me.bsFltPlanRoute.DataMember = "RouteNavaids"
        Me.bsFltPlanRoute.DataSource = Me.bsFlightPlan
        '
        'bsFlightPlan
        '
        Me.bsFlightPlan.DataSource = GetType(P2A2021.FltPlan)
        '
        'myToolTips
        '
        Me.myToolTips.IsBalloon = True
        '
        'bkgndRefreshAITrafficDisplay
        '
        '
        'splitMain
        '
        Me.splitMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(38, 90)
        Me.splitMain.Margin = New System.Windows.Forms.Padding(2)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.GMap1)
        Me.splitMain.Panel2Collapsed = True
        Me.splitMain.Size = New System.Drawing.Size(479, 370)
        Me.splitMain.SplitterDistance = 344
        Me.splitMain.SplitterWidth = 3
        Me.splitMain.TabIndex = 7
        '
        'ucMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.panelLocationInfo)
        Me.Controls.Add(Me.panelLeft)
        Me.Controls.Add(Me.panelRight)
        Me.Controls.Add(Me.panelBottom)
        Me.Controls.Add(Me.panelTopHeader)
        Me.Name = "ucMap"
        Me.Size = New System.Drawing.Size(569, 521)
        Me.panelTopHeader.ResumeLayout(False)
        Me.layoutTopPanel.ResumeLayout(False)
        Me.panelBottom.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.panelRight.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        CType(Me.bsFltPlanRoute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsFlightPlan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.Panel1.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
