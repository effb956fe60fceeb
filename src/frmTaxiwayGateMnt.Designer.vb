Partial Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tabsFunctionSelect = New System.Windows.Forms.TabControl()
        Me.tabTaxiways = New System.Windows.Forms.TabPage()
        Me.btnDisplayRoute = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.bsTaxiPoints = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsAirports = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbTaxiPointType = New System.Windows.Forms.ComboBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chkHightlightTaxiway = New System.Windows.Forms.CheckBox()
        Me.txtTaxiPathID = New System.Windows.Forms.TextBox()
        Me.bsTaxiPaths = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtTaxiPathWidth = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtTaxiPathWeightLimit = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbSurfaceType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbTaxiPathType = New System.Windows.Forms.ComboBox()
        Me.txtTaxiPathName = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tabGates = New System.Windows.Forms.TabPage()
        Me.btnDisplayRouteToGate = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.chkGateNameFilter = New System.Windows.Forms.CheckBox()
        Me.ComboGates = New System.Windows.Forms.ComboBox()
        Me.bsGates = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.chkGateTypeFilter = New System.Windows.Forms.CheckBox()
        Me.comboGateTypes = New System.Windows.Forms.ComboBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.chkShowAssignedGates = New System.Windows.Forms.CheckBox()
        Me.comboAirlines = New System.Windows.Forms.ComboBox()
        Me.bsGateAirlines = New System.Windows.Forms.BindingSource(Me.components)
        Me.chkGateAirlineFilter = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chklbGateAirlines = New System.Windows.Forms.CheckedListBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnClearGateAirlineFilter = New System.Windows.Forms.Button()
        Me.txtGateAirlineSearchTerm = New System.Windows.Forms.TextBox()
        Me.chkSearchAllAirlines = New System.Windows.Forms.CheckBox()
        Me.cbGateType = New System.Windows.Forms.ComboBox()
        Me.txtGateName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtGateId = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tabRunways = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.dgvRunwayTakeoffLandingAllowed = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Takeoff = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Landing = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.PreferredRunwayNoWind = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.CurrentPatternDirection = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.bsRunways = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblRwyDesc = New System.Windows.Forms.Label()
        Me.GroupBox62 = New System.Windows.Forms.GroupBox()
        Me.numPrefRwyTailwind = New System.Windows.Forms.NumericUpDown()
        Me.numPrefRwyCrosswind = New System.Windows.Forms.NumericUpDown()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.tabAirspace = New System.Windows.Forms.TabPage()
        Me.dgvARTCCCtlrs = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bsARTCCtlrs = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnSaveARTCC = New System.Windows.Forms.Button()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.lblCentersDone = New System.Windows.Forms.Label()
        Me.lblCentersPercentDone = New System.Windows.Forms.Label()
        Me.btnImportARTCCs = New System.Windows.Forms.Button()
        Me.btnShowAirportAirspace = New System.Windows.Forms.Button()
        Me.btnShowARTCCAirspace = New System.Windows.Forms.Button()
        Me.tabCtlrs = New System.Windows.Forms.TabPage()
        Me.dgCtlrs = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Frequency = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bsAptCtlrs = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnDeleteCtlr = New System.Windows.Forms.Button()
        Me.btnSaveCtlrs = New System.Windows.Forms.Button()
        Me.btnAddCtlr = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnOnTop = New System.Windows.Forms.Button()
        Me.cbTaxiMntMapSource = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.btnUndoChanges = New System.Windows.Forms.Button()
        Me.btnShowRwyNames = New System.Windows.Forms.Button()
        Me.btnShowHideGates = New System.Windows.Forms.Button()
        Me.btnShowHideTaxiways = New System.Windows.Forms.Button()
        Me.btnSaveTaxiway = New System.Windows.Forms.Button()
        Me.txtICAO = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabsMain = New System.Windows.Forms.TabControl()
        Me.tabMap = New System.Windows.Forms.TabPage()
        Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
        Me.cmMap = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MoveAircraftToHereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetActiveRunwayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetTaxiToPosition_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddTaxiPathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddTaxiPath_SelectFirstPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddTaxiPath_SelectSecondPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddGateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRouteToRwyPosition = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRouteToGate = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabAirline = New System.Windows.Forms.TabPage()
        Me.adgvAirlines = New Zuby.ADGV.AdvancedDataGridView()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bsAirlines = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.adgAirlineToolbar = New Zuby.ADGV.AdvancedDataGridViewSearchToolBar()
        Me.panelAirlines = New System.Windows.Forms.Panel()
        Me.btnClearFilter = New System.Windows.Forms.Button()
        Me.btnApplyFilter = New System.Windows.Forms.Button()
        Me.txtFilterStr = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnDeleteAirline = New System.Windows.Forms.Button()
        Me.btnAddAirline = New System.Windows.Forms.Button()
        Me.btnClearFavorites = New System.Windows.Forms.Button()
        Me.btnSaveAirlines = New System.Windows.Forms.Button()
        Me.btnAddSelectedToFavorites = New System.Windows.Forms.Button()
        Me.tabImportScenery = New System.Windows.Forms.TabPage()
        Me.chkImportMkRWNewAirports = New System.Windows.Forms.CheckBox()
        Me.chkMarkAirportsAsUnmodified = New System.Windows.Forms.CheckBox()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.lbModifiedAirports = New System.Windows.Forms.ListBox()
        Me.bsModifiedAirports = New System.Windows.Forms.BindingSource(Me.components)
        Me.chkOverwriteTaxiwaysAtModifiedAirports = New System.Windows.Forms.CheckBox()
        Me.chkOverwriteGatesAtModifiedAirports = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.txtMSFSImportFolder = New System.Windows.Forms.TextBox()
        Me.btnMSFSRootFolder = New System.Windows.Forms.Button()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.rbImportFromMSFS = New System.Windows.Forms.RadioButton()
        Me.rbImportFromXPlane = New System.Windows.Forms.RadioButton()
        Me.rbImportFromFSX = New System.Windows.Forms.RadioButton()
        Me.rbImportFromP3D = New System.Windows.Forms.RadioButton()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.txtXPlaneRootFolder = New System.Windows.Forms.TextBox()
        Me.btnXPlaneRootWxFolder = New System.Windows.Forms.Button()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.txtFSXRootFolder = New System.Windows.Forms.TextBox()
        Me.btnFSXRootWxFolder = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.txtP3DRootFolder = New System.Windows.Forms.TextBox()
        Me.btnP3DRootFolder = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblGatesProcessed = New System.Windows.Forms.Label()
        Me.lblGatesPercentDone = New System.Windows.Forms.Label()
        Me.btnImportGatesAllAirports = New System.Windows.Forms.Button()
        Me.btnImportAptGates = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnImportNewMakeRwysAirports = New System.Windows.Forms.Button()
        Me.lblTaxiwaysProcessed = New System.Windows.Forms.Label()
        Me.lblTaxiwayPercentDone = New System.Windows.Forms.Label()
        Me.btnImportTaxiwaysFromAllAirports = New System.Windows.Forms.Button()
        Me.btnImportSingleAptTaxiways = New System.Windows.Forms.Button()
        Me.tabSaveLoad = New System.Windows.Forms.TabPage()
        Me.btnReverseChanges = New System.Windows.Forms.Button()
        Me.btnLoadAirportTaxiways = New System.Windows.Forms.Button()
        Me.btnLoadAirportGates = New System.Windows.Forms.Button()
        Me.btnSaveAptTaxiways = New System.Windows.Forms.Button()
        Me.btnSaveAptGates = New System.Windows.Forms.Button()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.dlgFolders = New System.Windows.Forms.FolderBrowserDialog()
        Me.bkgwkrReadAllGates = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadAptGates = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadAptTaxiways = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadAllTaxiways = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadAllRunways = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadXPAptGates = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadXPAllGates = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadXPAllTaxiways = New System.ComponentModel.BackgroundWorker()
        Me.bkgwkrReadXPAptTaxiways = New System.ComponentModel.BackgroundWorker()
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.bkgwkrReadCenters = New System.ComponentModel.BackgroundWorker()
        Me.cmTaxiPt = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiDeleteTaxiPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiHoldShortPtType = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiILSHoldShortPtType = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiNormalPtType = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiParkingPtType = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddTaxiPathToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiAddPathFirstTaxiPt = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiAddTaxiPathSecondTaxiPt = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmTaxiPath = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiDeleteTaxiPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiAddNewTaxiPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiRenamePath = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSetTaxiPathTypeToParking = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSetPathTypeToTaxi = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSetPathTypeToRunway = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParkingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmGate = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiDeleteGate = New System.Windows.Forms.ToolStripMenuItem()
        Me.bkgwkrReadMakeRwysXMLAirports = New System.ComponentModel.BackgroundWorker()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.tabsFunctionSelect.SuspendLayout()
        Me.tabTaxiways.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.bsTaxiPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAirports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.bsTaxiPaths, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabGates.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.bsGates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        CType(Me.bsGateAirlines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tabRunways.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        CType(Me.dgvRunwayTakeoffLandingAllowed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox62.SuspendLayout()
        CType(Me.numPrefRwyTailwind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPrefRwyCrosswind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAirspace.SuspendLayout()
        CType(Me.dgvARTCCCtlrs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsARTCCtlrs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox21.SuspendLayout()
        Me.tabCtlrs.SuspendLayout()
        CType(Me.dgCtlrs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAptCtlrs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tabsMain.SuspendLayout()
        Me.tabMap.SuspendLayout()
        Me.cmMap.SuspendLayout()
        Me.tabAirline.SuspendLayout()
        CType(Me.adgvAirlines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAirlines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.panelAirlines.SuspendLayout()
        Me.tabImportScenery.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        CType(Me.bsModifiedAirports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox23.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tabSaveLoad.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.cmTaxiPt.SuspendLayout()
        Me.cmTaxiPath.SuspendLayout()
        Me.cmGate.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Black
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tabsFunctionSelect)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tabsMain)
        Me.SplitContainer1.Size = New System.Drawing.Size(1061, 738)
        Me.SplitContainer1.SplitterDistance = 363
        Me.SplitContainer1.TabIndex = 6
        '
        'tabsFunctionSelect
        '
        Me.tabsFunctionSelect.Controls.Add(Me.tabTaxiways)
        Me.tabsFunctionSelect.Controls.Add(Me.tabGates)
        Me.tabsFunctionSelect.Controls.Add(Me.tabRunways)
        Me.tabsFunctionSelect.Controls.Add(Me.tabAirspace)
        Me.tabsFunctionSelect.Controls.Add(Me.tabCtlrs)
        Me.tabsFunctionSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsFunctionSelect.Location = New System.Drawing.Point(0, 114)
        Me.tabsFunctionSelect.Margin = New System.Windows.Forms.Padding(2)
        Me.tabsFunctionSelect.Name = "tabsFunctionSelect"
        Me.tabsFunctionSelect.SelectedIndex = 0
        Me.tabsFunctionSelect.Size = New System.Drawing.Size(359, 620)
        Me.tabsFunctionSelect.TabIndex = 25
        '
        'tabTaxiways
        '
        Me.tabTaxiways.BackColor = System.Drawing.Color.Black
        Me.tabTaxiways.Controls.Add(Me.btnDisplayRoute)
        Me.tabTaxiways.Controls.Add(Me.GroupBox7)
        Me.tabTaxiways.Controls.Add(Me.GroupBox8)
        Me.tabTaxiways.Location = New System.Drawing.Point(4, 22)
        Me.tabTaxiways.Margin = New System.Windows.Forms.Padding(2)
        Me.tabTaxiways.Name = "tabTaxiways"
        Me.tabTaxiways.Padding = New System.Windows.Forms.Padding(2)
        Me.tabTaxiways.Size = New System.Drawing.Size(351, 594)
        Me.tabTaxiways.TabIndex = 0
        Me.tabTaxiways.Text = "Taxiways"
        '
        'btnDisplayRoute
        '
        Me.btnDisplayRoute.Location = New System.Drawing.Point(5, 6)
        Me.btnDisplayRoute.Name = "btnDisplayRoute"
        Me.btnDisplayRoute.Size = New System.Drawing.Size(114, 21)
        Me.btnDisplayRoute.TabIndex = 12
        Me.btnDisplayRoute.Text = "Display Taxi Route"
        Me.btnDisplayRoute.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.CadetBlue
        Me.GroupBox7.Controls.Add(Me.TextBox1)
        Me.GroupBox7.Controls.Add(Me.Label2)
        Me.GroupBox7.Controls.Add(Me.TextBox2)
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Controls.Add(Me.Label11)
        Me.GroupBox7.Controls.Add(Me.cbTaxiPointType)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 291)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(239, 125)
        Me.GroupBox7.TabIndex = 19
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Taxi Route Point Properties"
        '
        'TextBox1
        '
        Me.TextBox1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsTaxiPoints, "Name", True))
        Me.TextBox1.Location = New System.Drawing.Point(6, 26)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(85, 20)
        Me.TextBox1.TabIndex = 23
        '
        'bsTaxiPoints
        '
        Me.bsTaxiPoints.DataMember = "TaxiPoints"
        Me.bsTaxiPoints.DataSource = Me.bsAirports
        '
        'bsAirports
        '
        Me.bsAirports.DataSource = GetType(P2A2021.Airport)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox2
        '
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsTaxiPoints, "ID", True))
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(10, 98)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(81, 20)
        Me.TextBox2.TabIndex = 21
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(10, 84)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(21, 13)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Id:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 46)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(34, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Type:"
        '
        'cbTaxiPointType
        '
        Me.cbTaxiPointType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedItem", Me.bsTaxiPoints, "Type", True))
        Me.cbTaxiPointType.DisplayMember = "Type"
        Me.cbTaxiPointType.FormattingEnabled = True
        Me.cbTaxiPointType.Location = New System.Drawing.Point(6, 61)
        Me.cbTaxiPointType.Name = "cbTaxiPointType"
        Me.cbTaxiPointType.Size = New System.Drawing.Size(85, 21)
        Me.cbTaxiPointType.TabIndex = 9
        Me.cbTaxiPointType.ValueMember = "Type"
        '
        'GroupBox8
        '
        Me.GroupBox8.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox8.Controls.Add(Me.chkHightlightTaxiway)
        Me.GroupBox8.Controls.Add(Me.txtTaxiPathID)
        Me.GroupBox8.Controls.Add(Me.txtTaxiPathWidth)
        Me.GroupBox8.Controls.Add(Me.Label12)
        Me.GroupBox8.Controls.Add(Me.Label8)
        Me.GroupBox8.Controls.Add(Me.txtTaxiPathWeightLimit)
        Me.GroupBox8.Controls.Add(Me.Label7)
        Me.GroupBox8.Controls.Add(Me.Label6)
        Me.GroupBox8.Controls.Add(Me.cbSurfaceType)
        Me.GroupBox8.Controls.Add(Me.Label4)
        Me.GroupBox8.Controls.Add(Me.cbTaxiPathType)
        Me.GroupBox8.Controls.Add(Me.txtTaxiPathName)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Location = New System.Drawing.Point(5, 33)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(240, 253)
        Me.GroupBox8.TabIndex = 18
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Taxi Path Properties"
        '
        'chkHightlightTaxiway
        '
        Me.chkHightlightTaxiway.AutoSize = True
        Me.chkHightlightTaxiway.Location = New System.Drawing.Point(132, 32)
        Me.chkHightlightTaxiway.Margin = New System.Windows.Forms.Padding(2)
        Me.chkHightlightTaxiway.Name = "chkHightlightTaxiway"
        Me.chkHightlightTaxiway.Size = New System.Drawing.Size(109, 17)
        Me.chkHightlightTaxiway.TabIndex = 20
        Me.chkHightlightTaxiway.Text = "Highlight Taxiway"
        Me.chkHightlightTaxiway.UseVisualStyleBackColor = True
        '
        'txtTaxiPathID
        '
        Me.txtTaxiPathID.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsTaxiPaths, "ID", True))
        Me.txtTaxiPathID.Location = New System.Drawing.Point(11, 227)
        Me.txtTaxiPathID.Name = "txtTaxiPathID"
        Me.txtTaxiPathID.ReadOnly = True
        Me.txtTaxiPathID.Size = New System.Drawing.Size(108, 20)
        Me.txtTaxiPathID.TabIndex = 19
        '
        'bsTaxiPaths
        '
        Me.bsTaxiPaths.DataMember = "TaxiPaths"
        Me.bsTaxiPaths.DataSource = Me.bsAirports
        '
        'txtTaxiPathWidth
        '
        Me.txtTaxiPathWidth.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsTaxiPaths, "Width", True))
        Me.txtTaxiPathWidth.Location = New System.Drawing.Point(14, 193)
        Me.txtTaxiPathWidth.Name = "txtTaxiPathWidth"
        Me.txtTaxiPathWidth.Size = New System.Drawing.Size(104, 20)
        Me.txtTaxiPathWidth.TabIndex = 17
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 213)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(21, 13)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Id:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 179)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Width:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTaxiPathWeightLimit
        '
        Me.txtTaxiPathWeightLimit.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsTaxiPaths, "WeightLimit", True))
        Me.txtTaxiPathWeightLimit.Location = New System.Drawing.Point(14, 156)
        Me.txtTaxiPathWeightLimit.Name = "txtTaxiPathWeightLimit"
        Me.txtTaxiPathWeightLimit.Size = New System.Drawing.Size(104, 20)
        Me.txtTaxiPathWeightLimit.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(14, 132)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(76, 21)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Weight Limit:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 92)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Surface:"
        '
        'cbSurfaceType
        '
        Me.cbSurfaceType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedItem", Me.bsTaxiPaths, "SurfaceType", True) With {.DataSourceNullValue = Nothing})
        Me.cbSurfaceType.DisplayMember = "Surface"
        Me.cbSurfaceType.FormattingEnabled = True
        Me.cbSurfaceType.Location = New System.Drawing.Point(14, 108)
        Me.cbSurfaceType.Name = "cbSurfaceType"
        Me.cbSurfaceType.Size = New System.Drawing.Size(104, 21)
        Me.cbSurfaceType.TabIndex = 12
        Me.cbSurfaceType.ValueMember = "Surface"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Type:"
        '
        'cbTaxiPathType
        '
        Me.cbTaxiPathType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedItem", Me.bsTaxiPaths, "Type", True))
        Me.cbTaxiPathType.DisplayMember = "PathTypeName"
        Me.cbTaxiPathType.FormattingEnabled = True
        Me.cbTaxiPathType.Location = New System.Drawing.Point(14, 68)
        Me.cbTaxiPathType.Name = "cbTaxiPathType"
        Me.cbTaxiPathType.Size = New System.Drawing.Size(104, 21)
        Me.cbTaxiPathType.TabIndex = 7
        Me.cbTaxiPathType.ValueMember = "PathTypeName"
        '
        'txtTaxiPathName
        '
        Me.txtTaxiPathName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtTaxiPathName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsTaxiPaths, "Name", True))
        ' An empty box leaves an unnamed path unnamed (Nothing), as the taxi router reads it, instead of marking it changed.
        AddHandler Me.txtTaxiPathName.DataBindings("Text").Parse, Sub(s, ev) If "".Equals(ev.Value) Then ev.Value = Nothing
        Me.txtTaxiPathName.Location = New System.Drawing.Point(14, 32)
        Me.txtTaxiPathName.Name = "txtTaxiPathName"
        Me.txtTaxiPathName.Size = New System.Drawing.Size(104, 20)
        Me.txtTaxiPathName.TabIndex = 4
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(14, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(38, 13)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Name:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tabGates
        '
        Me.tabGates.BackColor = System.Drawing.Color.Black
        Me.tabGates.Controls.Add(Me.btnDisplayRouteToGate)
        Me.tabGates.Controls.Add(Me.GroupBox1)
        Me.tabGates.Location = New System.Drawing.Point(4, 22)
        Me.tabGates.Margin = New System.Windows.Forms.Padding(2)
        Me.tabGates.Name = "tabGates"
        Me.tabGates.Padding = New System.Windows.Forms.Padding(2)
        Me.tabGates.Size = New System.Drawing.Size(351, 594)
        Me.tabGates.TabIndex = 1
        Me.tabGates.Text = "Gates"
        '
        'btnDisplayRouteToGate
        '
        Me.btnDisplayRouteToGate.Location = New System.Drawing.Point(5, 6)
        Me.btnDisplayRouteToGate.Name = "btnDisplayRouteToGate"
        Me.btnDisplayRouteToGate.Size = New System.Drawing.Size(118, 21)
        Me.btnDisplayRouteToGate.TabIndex = 27
        Me.btnDisplayRouteToGate.Text = "Route To Gate"
        Me.btnDisplayRouteToGate.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.MediumSlateBlue
        Me.GroupBox1.Controls.Add(Me.GroupBox15)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.cbGateType)
        Me.GroupBox1.Controls.Add(Me.txtGateName)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtGateId)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(5, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(245, 564)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Gate"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.GroupBox18)
        Me.GroupBox15.Controls.Add(Me.GroupBox16)
        Me.GroupBox15.Controls.Add(Me.GroupBox17)
        Me.GroupBox15.ForeColor = System.Drawing.Color.White
        Me.GroupBox15.Location = New System.Drawing.Point(4, 61)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Size = New System.Drawing.Size(236, 159)
        Me.GroupBox15.TabIndex = 28
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Gate Search/Filter"
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.chkGateNameFilter)
        Me.GroupBox18.Controls.Add(Me.ComboGates)
        Me.GroupBox18.ForeColor = System.Drawing.Color.White
        Me.GroupBox18.Location = New System.Drawing.Point(8, 11)
        Me.GroupBox18.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox18.Size = New System.Drawing.Size(224, 43)
        Me.GroupBox18.TabIndex = 9
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Gate Name"
        '
        'chkGateNameFilter
        '
        Me.chkGateNameFilter.AutoSize = True
        Me.chkGateNameFilter.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkGateNameFilter.Location = New System.Drawing.Point(2, 15)
        Me.chkGateNameFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.chkGateNameFilter.Name = "chkGateNameFilter"
        Me.chkGateNameFilter.Size = New System.Drawing.Size(15, 26)
        Me.chkGateNameFilter.TabIndex = 8
        Me.chkGateNameFilter.UseVisualStyleBackColor = True
        '
        'ComboGates
        '
        Me.ComboGates.DataSource = Me.bsGates
        Me.ComboGates.DisplayMember = "Name"
        Me.ComboGates.Dock = System.Windows.Forms.DockStyle.Right
        Me.ComboGates.FormattingEnabled = True
        Me.ComboGates.Location = New System.Drawing.Point(29, 15)
        Me.ComboGates.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboGates.Name = "ComboGates"
        Me.ComboGates.Size = New System.Drawing.Size(193, 21)
        Me.ComboGates.TabIndex = 7
        '
        'bsGates
        '
        Me.bsGates.DataMember = "Gates"
        Me.bsGates.DataSource = Me.bsAirports
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.chkGateTypeFilter)
        Me.GroupBox16.Controls.Add(Me.comboGateTypes)
        Me.GroupBox16.ForeColor = System.Drawing.Color.White
        Me.GroupBox16.Location = New System.Drawing.Point(8, 112)
        Me.GroupBox16.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox16.Size = New System.Drawing.Size(224, 43)
        Me.GroupBox16.TabIndex = 8
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Gate Type"
        '
        'chkGateTypeFilter
        '
        Me.chkGateTypeFilter.AutoSize = True
        Me.chkGateTypeFilter.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkGateTypeFilter.Location = New System.Drawing.Point(2, 15)
        Me.chkGateTypeFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.chkGateTypeFilter.Name = "chkGateTypeFilter"
        Me.chkGateTypeFilter.Size = New System.Drawing.Size(15, 26)
        Me.chkGateTypeFilter.TabIndex = 8
        Me.chkGateTypeFilter.UseVisualStyleBackColor = True
        '
        'comboGateTypes
        '
        Me.comboGateTypes.Dock = System.Windows.Forms.DockStyle.Right
        Me.comboGateTypes.FormattingEnabled = True
        Me.comboGateTypes.Items.AddRange(New Object() {"Any", "Gate", "Leased", "Ramp Factilities", "Hangar", "Cargo Terminal"})
        Me.comboGateTypes.Location = New System.Drawing.Point(29, 15)
        Me.comboGateTypes.Margin = New System.Windows.Forms.Padding(2)
        Me.comboGateTypes.Name = "comboGateTypes"
        Me.comboGateTypes.Size = New System.Drawing.Size(193, 21)
        Me.comboGateTypes.TabIndex = 7
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.chkShowAssignedGates)
        Me.GroupBox17.Controls.Add(Me.comboAirlines)
        Me.GroupBox17.Controls.Add(Me.chkGateAirlineFilter)
        Me.GroupBox17.ForeColor = System.Drawing.Color.White
        Me.GroupBox17.Location = New System.Drawing.Point(8, 50)
        Me.GroupBox17.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox17.Size = New System.Drawing.Size(224, 63)
        Me.GroupBox17.TabIndex = 7
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Airline Filter:"
        '
        'chkShowAssignedGates
        '
        Me.chkShowAssignedGates.AutoSize = True
        Me.chkShowAssignedGates.Location = New System.Drawing.Point(2, 41)
        Me.chkShowAssignedGates.Margin = New System.Windows.Forms.Padding(2)
        Me.chkShowAssignedGates.Name = "chkShowAssignedGates"
        Me.chkShowAssignedGates.Size = New System.Drawing.Size(113, 17)
        Me.chkShowAssignedGates.TabIndex = 10
        Me.chkShowAssignedGates.Text = "Assigned Gates  "
        Me.chkShowAssignedGates.UseVisualStyleBackColor = True
        '
        'comboAirlines
        '
        Me.comboAirlines.DataSource = Me.bsGateAirlines
        Me.comboAirlines.Dock = System.Windows.Forms.DockStyle.Right
        Me.comboAirlines.FormattingEnabled = True
        Me.comboAirlines.Location = New System.Drawing.Point(29, 15)
        Me.comboAirlines.Margin = New System.Windows.Forms.Padding(2)
        Me.comboAirlines.Name = "comboAirlines"
        Me.comboAirlines.Size = New System.Drawing.Size(193, 21)
        Me.comboAirlines.TabIndex = 9
        '
        'chkGateAirlineFilter
        '
        Me.chkGateAirlineFilter.AutoSize = True
        Me.chkGateAirlineFilter.Location = New System.Drawing.Point(2, 18)
        Me.chkGateAirlineFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.chkGateAirlineFilter.Name = "chkGateAirlineFilter"
        Me.chkGateAirlineFilter.Size = New System.Drawing.Size(15, 14)
        Me.chkGateAirlineFilter.TabIndex = 8
        Me.chkGateAirlineFilter.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chklbGateAirlines)
        Me.GroupBox4.Controls.Add(Me.Panel2)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(9, 221)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(231, 335)
        Me.GroupBox4.TabIndex = 27
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Allowed At Gate"
        '
        'chklbGateAirlines
        '
        Me.chklbGateAirlines.BackColor = System.Drawing.Color.Black
        Me.chklbGateAirlines.CheckOnClick = True
        Me.chklbGateAirlines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chklbGateAirlines.ForeColor = System.Drawing.Color.Gold
        Me.chklbGateAirlines.FormattingEnabled = True
        Me.chklbGateAirlines.Location = New System.Drawing.Point(2, 63)
        Me.chklbGateAirlines.Margin = New System.Windows.Forms.Padding(2)
        Me.chklbGateAirlines.Name = "chklbGateAirlines"
        Me.chklbGateAirlines.Size = New System.Drawing.Size(227, 270)
        Me.chklbGateAirlines.TabIndex = 0
        Me.chklbGateAirlines.ThreeDCheckBoxes = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label22)
        Me.Panel2.Controls.Add(Me.btnClearGateAirlineFilter)
        Me.Panel2.Controls.Add(Me.txtGateAirlineSearchTerm)
        Me.Panel2.Controls.Add(Me.chkSearchAllAirlines)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(2, 15)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(227, 48)
        Me.Panel2.TabIndex = 0
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(49, 28)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(71, 13)
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "Search Term:"
        '
        'btnClearGateAirlineFilter
        '
        Me.btnClearGateAirlineFilter.FlatAppearance.BorderSize = 2
        Me.btnClearGateAirlineFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearGateAirlineFilter.Location = New System.Drawing.Point(136, 2)
        Me.btnClearGateAirlineFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClearGateAirlineFilter.Name = "btnClearGateAirlineFilter"
        Me.btnClearGateAirlineFilter.Size = New System.Drawing.Size(85, 24)
        Me.btnClearGateAirlineFilter.TabIndex = 2
        Me.btnClearGateAirlineFilter.Text = "Clear Filter"
        Me.btnClearGateAirlineFilter.UseVisualStyleBackColor = True
        '
        'txtGateAirlineSearchTerm
        '
        Me.txtGateAirlineSearchTerm.Location = New System.Drawing.Point(123, 28)
        Me.txtGateAirlineSearchTerm.Margin = New System.Windows.Forms.Padding(2)
        Me.txtGateAirlineSearchTerm.Name = "txtGateAirlineSearchTerm"
        Me.txtGateAirlineSearchTerm.Size = New System.Drawing.Size(100, 20)
        Me.txtGateAirlineSearchTerm.TabIndex = 1
        '
        'chkSearchAllAirlines
        '
        Me.chkSearchAllAirlines.AutoSize = True
        Me.chkSearchAllAirlines.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSearchAllAirlines.Location = New System.Drawing.Point(0, 0)
        Me.chkSearchAllAirlines.Margin = New System.Windows.Forms.Padding(2)
        Me.chkSearchAllAirlines.Name = "chkSearchAllAirlines"
        Me.chkSearchAllAirlines.Size = New System.Drawing.Size(227, 17)
        Me.chkSearchAllAirlines.TabIndex = 0
        Me.chkSearchAllAirlines.Text = "Include All Airlines Not In Gate Filter When Searching"
        Me.chkSearchAllAirlines.UseVisualStyleBackColor = True
        '
        'cbGateType
        '
        Me.cbGateType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedItem", Me.bsGates, "Type", True))
        Me.cbGateType.DisplayMember = "Type"
        Me.cbGateType.FormattingEnabled = True
        Me.cbGateType.Location = New System.Drawing.Point(41, 36)
        Me.cbGateType.Name = "cbGateType"
        Me.cbGateType.Size = New System.Drawing.Size(90, 21)
        Me.cbGateType.TabIndex = 26
        Me.cbGateType.ValueMember = "PathTypeName"
        '
        'txtGateName
        '
        Me.txtGateName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtGateName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsGates, "Name", True))
        Me.txtGateName.Location = New System.Drawing.Point(41, 11)
        Me.txtGateName.Name = "txtGateName"
        Me.txtGateName.Size = New System.Drawing.Size(90, 20)
        Me.txtGateName.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Name:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtGateId
        '
        Me.txtGateId.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsGates, "ID", True))
        Me.txtGateId.Enabled = False
        Me.txtGateId.Location = New System.Drawing.Point(159, 9)
        Me.txtGateId.Name = "txtGateId"
        Me.txtGateId.ReadOnly = True
        Me.txtGateId.Size = New System.Drawing.Size(82, 20)
        Me.txtGateId.TabIndex = 21
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(134, 11)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Id:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 36)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(34, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Type:"
        '
        'tabRunways
        '
        Me.tabRunways.BackColor = System.Drawing.Color.Black
        Me.tabRunways.Controls.Add(Me.SplitContainer2)
        Me.tabRunways.Location = New System.Drawing.Point(4, 22)
        Me.tabRunways.Margin = New System.Windows.Forms.Padding(2)
        Me.tabRunways.Name = "tabRunways"
        Me.tabRunways.Size = New System.Drawing.Size(351, 594)
        Me.tabRunways.TabIndex = 3
        Me.tabRunways.Text = "Runways"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(2)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox19)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox62)
        Me.SplitContainer2.Size = New System.Drawing.Size(351, 594)
        Me.SplitContainer2.SplitterDistance = 330
        Me.SplitContainer2.SplitterWidth = 3
        Me.SplitContainer2.TabIndex = 43
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.dgvRunwayTakeoffLandingAllowed)
        Me.GroupBox19.Controls.Add(Me.lblRwyDesc)
        Me.GroupBox19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox19.ForeColor = System.Drawing.Color.White
        Me.GroupBox19.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox19.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox19.Size = New System.Drawing.Size(351, 330)
        Me.GroupBox19.TabIndex = 0
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Runways"
        '
        'dgvRunwayTakeoffLandingAllowed
        '
        Me.dgvRunwayTakeoffLandingAllowed.AllowUserToAddRows = False
        Me.dgvRunwayTakeoffLandingAllowed.AllowUserToDeleteRows = False
        Me.dgvRunwayTakeoffLandingAllowed.AutoGenerateColumns = False
        Me.dgvRunwayTakeoffLandingAllowed.BackgroundColor = System.Drawing.Color.Black
        Me.dgvRunwayTakeoffLandingAllowed.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRunwayTakeoffLandingAllowed.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.Takeoff, Me.Landing, Me.PreferredRunwayNoWind, Me.CurrentPatternDirection})
        Me.dgvRunwayTakeoffLandingAllowed.DataSource = Me.bsRunways
        Me.dgvRunwayTakeoffLandingAllowed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRunwayTakeoffLandingAllowed.Location = New System.Drawing.Point(2, 93)
        Me.dgvRunwayTakeoffLandingAllowed.Margin = New System.Windows.Forms.Padding(2)
        Me.dgvRunwayTakeoffLandingAllowed.Name = "dgvRunwayTakeoffLandingAllowed"
        Me.dgvRunwayTakeoffLandingAllowed.RowTemplate.Height = 24
        Me.dgvRunwayTakeoffLandingAllowed.Size = New System.Drawing.Size(347, 235)
        Me.dgvRunwayTakeoffLandingAllowed.TabIndex = 1
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "Name"
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Gold
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'Takeoff
        '
        Me.Takeoff.DataPropertyName = "Takeoff"
        Me.Takeoff.HeaderText = "Takeoff"
        Me.Takeoff.Name = "Takeoff"
        Me.Takeoff.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Takeoff.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Takeoff.Width = 50
        '
        'Landing
        '
        Me.Landing.DataPropertyName = "Landing"
        Me.Landing.HeaderText = "Landing"
        Me.Landing.Name = "Landing"
        Me.Landing.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Landing.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Landing.Width = 50
        '
        'PreferredRunwayNoWind
        '
        Me.PreferredRunwayNoWind.DataPropertyName = "PreferredRunwayNoWind"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.Gold
        DataGridViewCellStyle12.NullValue = CType(False, Object)
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.Color.Black
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.Color.Gold
        Me.PreferredRunwayNoWind.DefaultCellStyle = DataGridViewCellStyle12
        Me.PreferredRunwayNoWind.HeaderText = "Pref Rwy*"
        Me.PreferredRunwayNoWind.Name = "PreferredRunwayNoWind"
        Me.PreferredRunwayNoWind.Width = 50
        '
        'CurrentPatternDirection
        '
        Me.CurrentPatternDirection.DataPropertyName = "CurrentPatternDirection"
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Gold
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Red
        Me.CurrentPatternDirection.DefaultCellStyle = DataGridViewCellStyle3
        Me.CurrentPatternDirection.HeaderText = "Pattern Direction"
        Me.CurrentPatternDirection.Items.AddRange(New Object() {"L", "R"})
        Me.CurrentPatternDirection.Name = "CurrentPatternDirection"
        Me.CurrentPatternDirection.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CurrentPatternDirection.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.CurrentPatternDirection.Width = 60
        '
        'bsRunways
        '
        Me.bsRunways.DataMember = "Runways"
        Me.bsRunways.DataSource = Me.bsAirports
        '
        'lblRwyDesc
        '
        Me.lblRwyDesc.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRwyDesc.Location = New System.Drawing.Point(2, 15)
        Me.lblRwyDesc.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRwyDesc.Name = "lblRwyDesc"
        Me.lblRwyDesc.Size = New System.Drawing.Size(347, 78)
        Me.lblRwyDesc.TabIndex = 0
        Me.lblRwyDesc.Text = "Runway Takeoff and Landing Allowed Selection. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Tailwind imposes restrictions on both T" & _
    "akeoff and Landing." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Crosswind applies to Takeoff only."
        '
        'GroupBox62
        '
        Me.GroupBox62.BackColor = System.Drawing.Color.Black
        Me.GroupBox62.Controls.Add(Me.numPrefRwyTailwind)
        Me.GroupBox62.Controls.Add(Me.numPrefRwyCrosswind)
        Me.GroupBox62.Controls.Add(Me.Label96)
        Me.GroupBox62.Controls.Add(Me.Label97)
        Me.GroupBox62.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox62.ForeColor = System.Drawing.Color.White
        Me.GroupBox62.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox62.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox62.Name = "GroupBox62"
        Me.GroupBox62.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox62.Size = New System.Drawing.Size(351, 81)
        Me.GroupBox62.TabIndex = 42
        Me.GroupBox62.TabStop = False
        Me.GroupBox62.Text = "Preferred Runway Wind Thresholds When Wind Data Selected"
        '
        'numPrefRwyTailwind
        '
        Me.numPrefRwyTailwind.Location = New System.Drawing.Point(137, 54)
        Me.numPrefRwyTailwind.Margin = New System.Windows.Forms.Padding(2)
        Me.numPrefRwyTailwind.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numPrefRwyTailwind.Name = "numPrefRwyTailwind"
        Me.numPrefRwyTailwind.Size = New System.Drawing.Size(52, 20)
        Me.numPrefRwyTailwind.TabIndex = 4
        Me.numPrefRwyTailwind.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'numPrefRwyCrosswind
        '
        Me.numPrefRwyCrosswind.Location = New System.Drawing.Point(137, 27)
        Me.numPrefRwyCrosswind.Margin = New System.Windows.Forms.Padding(2)
        Me.numPrefRwyCrosswind.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numPrefRwyCrosswind.Name = "numPrefRwyCrosswind"
        Me.numPrefRwyCrosswind.Size = New System.Drawing.Size(52, 20)
        Me.numPrefRwyCrosswind.TabIndex = 3
        Me.numPrefRwyCrosswind.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label96
        '
        Me.Label96.AutoSize = True
        Me.Label96.Location = New System.Drawing.Point(34, 55)
        Me.Label96.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label96.Name = "Label96"
        Me.Label96.Size = New System.Drawing.Size(73, 13)
        Me.Label96.TabIndex = 2
        Me.Label96.Text = "Tailwind (kts):"
        '
        'Label97
        '
        Me.Label97.AutoSize = True
        Me.Label97.Location = New System.Drawing.Point(25, 27)
        Me.Label97.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label97.Name = "Label97"
        Me.Label97.Size = New System.Drawing.Size(82, 13)
        Me.Label97.TabIndex = 0
        Me.Label97.Text = "Crosswind (kts):"
        '
        'tabAirspace
        '
        Me.tabAirspace.BackColor = System.Drawing.Color.Black
        Me.tabAirspace.Controls.Add(Me.dgvARTCCCtlrs)
        Me.tabAirspace.Controls.Add(Me.btnSaveARTCC)
        Me.tabAirspace.Controls.Add(Me.GroupBox21)
        Me.tabAirspace.Controls.Add(Me.btnShowAirportAirspace)
        Me.tabAirspace.Controls.Add(Me.btnShowARTCCAirspace)
        Me.tabAirspace.Location = New System.Drawing.Point(4, 22)
        Me.tabAirspace.Margin = New System.Windows.Forms.Padding(2)
        Me.tabAirspace.Name = "tabAirspace"
        Me.tabAirspace.Size = New System.Drawing.Size(351, 594)
        Me.tabAirspace.TabIndex = 4
        Me.tabAirspace.Text = "Airspace"
        '
        'dgvARTCCCtlrs
        '
        Me.dgvARTCCCtlrs.AutoGenerateColumns = False
        Me.dgvARTCCCtlrs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvARTCCCtlrs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn9})
        Me.dgvARTCCCtlrs.DataSource = Me.bsARTCCtlrs
        Me.dgvARTCCCtlrs.Location = New System.Drawing.Point(15, 174)
        Me.dgvARTCCCtlrs.Name = "dgvARTCCCtlrs"
        Me.dgvARTCCCtlrs.Size = New System.Drawing.Size(298, 112)
        Me.dgvARTCCCtlrs.TabIndex = 40
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "Name"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "Frequency"
        Me.DataGridViewTextBoxColumn9.HeaderText = "Frequency"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        '
        'bsARTCCtlrs
        '
        Me.bsARTCCtlrs.DataSource = GetType(P2A2021.ATCController)
        '
        'btnSaveARTCC
        '
        Me.btnSaveARTCC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveARTCC.ForeColor = System.Drawing.Color.White
        Me.btnSaveARTCC.Location = New System.Drawing.Point(243, 145)
        Me.btnSaveARTCC.Name = "btnSaveARTCC"
        Me.btnSaveARTCC.Size = New System.Drawing.Size(70, 23)
        Me.btnSaveARTCC.TabIndex = 39
        Me.btnSaveARTCC.Text = "Save"
        Me.btnSaveARTCC.UseVisualStyleBackColor = True
        '
        'GroupBox21
        '
        Me.GroupBox21.BackColor = System.Drawing.Color.Green
        Me.GroupBox21.Controls.Add(Me.lblCentersDone)
        Me.GroupBox21.Controls.Add(Me.lblCentersPercentDone)
        Me.GroupBox21.Controls.Add(Me.btnImportARTCCs)
        Me.GroupBox21.ForeColor = System.Drawing.Color.White
        Me.GroupBox21.Location = New System.Drawing.Point(15, 12)
        Me.GroupBox21.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox21.Size = New System.Drawing.Size(121, 115)
        Me.GroupBox21.TabIndex = 34
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "Import ARTCCs"
        '
        'lblCentersDone
        '
        Me.lblCentersDone.AutoSize = True
        Me.lblCentersDone.Location = New System.Drawing.Point(4, 38)
        Me.lblCentersDone.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCentersDone.Name = "lblCentersDone"
        Me.lblCentersDone.Size = New System.Drawing.Size(46, 13)
        Me.lblCentersDone.TabIndex = 27
        Me.lblCentersDone.Text = "Serving "
        '
        'lblCentersPercentDone
        '
        Me.lblCentersPercentDone.AutoSize = True
        Me.lblCentersPercentDone.Location = New System.Drawing.Point(4, 17)
        Me.lblCentersPercentDone.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCentersPercentDone.Name = "lblCentersPercentDone"
        Me.lblCentersPercentDone.Size = New System.Drawing.Size(47, 13)
        Me.lblCentersPercentDone.TabIndex = 26
        Me.lblCentersPercentDone.Text = "0 % done"
        '
        'btnImportARTCCs
        '
        Me.btnImportARTCCs.FlatAppearance.BorderSize = 2
        Me.btnImportARTCCs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportARTCCs.Location = New System.Drawing.Point(10, 63)
        Me.btnImportARTCCs.Name = "btnImportARTCCs"
        Me.btnImportARTCCs.Size = New System.Drawing.Size(100, 43)
        Me.btnImportARTCCs.TabIndex = 25
        Me.btnImportARTCCs.Text = "Import and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Update All ARTCCs"
        Me.btnImportARTCCs.UseVisualStyleBackColor = True
        '
        'btnShowAirportAirspace
        '
        Me.btnShowAirportAirspace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowAirportAirspace.ForeColor = System.Drawing.Color.White
        Me.btnShowAirportAirspace.Location = New System.Drawing.Point(154, 44)
        Me.btnShowAirportAirspace.Name = "btnShowAirportAirspace"
        Me.btnShowAirportAirspace.Size = New System.Drawing.Size(88, 23)
        Me.btnShowAirportAirspace.TabIndex = 24
        Me.btnShowAirportAirspace.Text = "Show Apt Air."
        Me.btnShowAirportAirspace.UseVisualStyleBackColor = True
        Me.btnShowAirportAirspace.Visible = False
        '
        'btnShowARTCCAirspace
        '
        Me.btnShowARTCCAirspace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowARTCCAirspace.ForeColor = System.Drawing.Color.White
        Me.btnShowARTCCAirspace.Location = New System.Drawing.Point(15, 145)
        Me.btnShowARTCCAirspace.Name = "btnShowARTCCAirspace"
        Me.btnShowARTCCAirspace.Size = New System.Drawing.Size(136, 23)
        Me.btnShowARTCCAirspace.TabIndex = 23
        Me.btnShowARTCCAirspace.Text = "Show ARTCC Airspace"
        Me.btnShowARTCCAirspace.UseVisualStyleBackColor = True
        '
        'tabCtlrs
        '
        Me.tabCtlrs.BackColor = System.Drawing.Color.Black
        Me.tabCtlrs.Controls.Add(Me.dgCtlrs)
        Me.tabCtlrs.Controls.Add(Me.Panel4)
        Me.tabCtlrs.ForeColor = System.Drawing.Color.AliceBlue
        Me.tabCtlrs.Location = New System.Drawing.Point(4, 22)
        Me.tabCtlrs.Name = "tabCtlrs"
        Me.tabCtlrs.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCtlrs.Size = New System.Drawing.Size(351, 594)
        Me.tabCtlrs.TabIndex = 5
        Me.tabCtlrs.Text = "Ctlrs."
        '
        'dgCtlrs
        '
        Me.dgCtlrs.AllowUserToAddRows = False
        Me.dgCtlrs.AutoGenerateColumns = False
        Me.dgCtlrs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgCtlrs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn13, Me.colType, Me.Frequency})
        Me.dgCtlrs.DataSource = Me.bsAptCtlrs
        Me.dgCtlrs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgCtlrs.Location = New System.Drawing.Point(3, 78)
        Me.dgCtlrs.Name = "dgCtlrs"
        Me.dgCtlrs.Size = New System.Drawing.Size(345, 513)
        Me.dgCtlrs.TabIndex = 1
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.DataPropertyName = "Name"
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        Me.DataGridViewTextBoxColumn13.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn13.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        '
        'colType
        '
        Me.colType.DataPropertyName = "Type"
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Blue
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        Me.colType.DefaultCellStyle = DataGridViewCellStyle2
        Me.colType.HeaderText = "Type"
        Me.colType.Name = "colType"
        '
        'Frequency
        '
        Me.Frequency.DataPropertyName = "Frequency"
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        Me.Frequency.DefaultCellStyle = DataGridViewCellStyle4
        Me.Frequency.HeaderText = "Frequency"
        Me.Frequency.Name = "Frequency"
        '
        'bsAptCtlrs
        '
        Me.bsAptCtlrs.DataMember = "ATCctlrs"
        Me.bsAptCtlrs.DataSource = Me.bsAirports
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnDeleteCtlr)
        Me.Panel4.Controls.Add(Me.btnSaveCtlrs)
        Me.Panel4.Controls.Add(Me.btnAddCtlr)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(345, 75)
        Me.Panel4.TabIndex = 0
        '
        'btnDeleteCtlr
        '
        Me.btnDeleteCtlr.BackColor = System.Drawing.Color.Transparent
        Me.btnDeleteCtlr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteCtlr.Location = New System.Drawing.Point(99, 37)
        Me.btnDeleteCtlr.Name = "btnDeleteCtlr"
        Me.btnDeleteCtlr.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteCtlr.TabIndex = 3
        Me.btnDeleteCtlr.Text = "Delete"
        Me.btnDeleteCtlr.UseVisualStyleBackColor = False
        '
        'btnSaveCtlrs
        '
        Me.btnSaveCtlrs.BackColor = System.Drawing.Color.Transparent
        Me.btnSaveCtlrs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveCtlrs.Location = New System.Drawing.Point(253, 37)
        Me.btnSaveCtlrs.Name = "btnSaveCtlrs"
        Me.btnSaveCtlrs.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveCtlrs.TabIndex = 2
        Me.btnSaveCtlrs.Text = "Save"
        Me.btnSaveCtlrs.UseVisualStyleBackColor = False
        '
        'btnAddCtlr
        '
        Me.btnAddCtlr.BackColor = System.Drawing.Color.Transparent
        Me.btnAddCtlr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddCtlr.Location = New System.Drawing.Point(12, 37)
        Me.btnAddCtlr.Name = "btnAddCtlr"
        Me.btnAddCtlr.Size = New System.Drawing.Size(75, 23)
        Me.btnAddCtlr.TabIndex = 0
        Me.btnAddCtlr.Text = "Add"
        Me.btnAddCtlr.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.btnOnTop)
        Me.Panel1.Controls.Add(Me.cbTaxiMntMapSource)
        Me.Panel1.Controls.Add(Me.Label23)
        Me.Panel1.Controls.Add(Me.btnUndoChanges)
        Me.Panel1.Controls.Add(Me.btnShowRwyNames)
        Me.Panel1.Controls.Add(Me.btnShowHideGates)
        Me.Panel1.Controls.Add(Me.btnShowHideTaxiways)
        Me.Panel1.Controls.Add(Me.btnSaveTaxiway)
        Me.Panel1.Controls.Add(Me.txtICAO)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(359, 114)
        Me.Panel1.TabIndex = 24
        '
        'btnOnTop
        '
        Me.btnOnTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOnTop.ForeColor = System.Drawing.Color.White
        Me.btnOnTop.Location = New System.Drawing.Point(260, 59)
        Me.btnOnTop.Name = "btnOnTop"
        Me.btnOnTop.Size = New System.Drawing.Size(61, 24)
        Me.btnOnTop.TabIndex = 27
        Me.btnOnTop.Text = "On Top"
        Me.btnOnTop.UseVisualStyleBackColor = True
        '
        'cbTaxiMntMapSource
        '
        Me.cbTaxiMntMapSource.FormattingEnabled = True
        Me.cbTaxiMntMapSource.Items.AddRange(New Object() {"Bing", "GoogleSatellite", "ReleasedNavOSM"})
        Me.cbTaxiMntMapSource.Location = New System.Drawing.Point(207, 5)
        Me.cbTaxiMntMapSource.Name = "cbTaxiMntMapSource"
        Me.cbTaxiMntMapSource.Size = New System.Drawing.Size(121, 21)
        Me.cbTaxiMntMapSource.TabIndex = 26
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.White
        Me.Label23.Location = New System.Drawing.Point(138, 7)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(68, 13)
        Me.Label23.TabIndex = 25
        Me.Label23.Text = "Map Source:"
        '
        'btnUndoChanges
        '
        Me.btnUndoChanges.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUndoChanges.ForeColor = System.Drawing.Color.White
        Me.btnUndoChanges.Location = New System.Drawing.Point(140, 32)
        Me.btnUndoChanges.Name = "btnUndoChanges"
        Me.btnUndoChanges.Size = New System.Drawing.Size(106, 23)
        Me.btnUndoChanges.TabIndex = 24
        Me.btnUndoChanges.Text = "Reset Changes"
        Me.btnUndoChanges.UseVisualStyleBackColor = True
        Me.btnUndoChanges.Visible = False
        '
        'btnShowRwyNames
        '
        Me.btnShowRwyNames.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowRwyNames.ForeColor = System.Drawing.Color.White
        Me.btnShowRwyNames.Location = New System.Drawing.Point(140, 87)
        Me.btnShowRwyNames.Name = "btnShowRwyNames"
        Me.btnShowRwyNames.Size = New System.Drawing.Size(106, 23)
        Me.btnShowRwyNames.TabIndex = 23
        Me.btnShowRwyNames.Text = "Show Rwy Names"
        Me.btnShowRwyNames.UseVisualStyleBackColor = True
        '
        'btnShowHideGates
        '
        Me.btnShowHideGates.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowHideGates.ForeColor = System.Drawing.Color.White
        Me.btnShowHideGates.Location = New System.Drawing.Point(140, 59)
        Me.btnShowHideGates.Name = "btnShowHideGates"
        Me.btnShowHideGates.Size = New System.Drawing.Size(106, 23)
        Me.btnShowHideGates.TabIndex = 22
        Me.btnShowHideGates.Text = "Show/Hide Gates"
        Me.btnShowHideGates.UseVisualStyleBackColor = True
        '
        'btnShowHideTaxiways
        '
        Me.btnShowHideTaxiways.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowHideTaxiways.ForeColor = System.Drawing.Color.White
        Me.btnShowHideTaxiways.Location = New System.Drawing.Point(10, 60)
        Me.btnShowHideTaxiways.Name = "btnShowHideTaxiways"
        Me.btnShowHideTaxiways.Size = New System.Drawing.Size(106, 23)
        Me.btnShowHideTaxiways.TabIndex = 0
        Me.btnShowHideTaxiways.Text = "Show/Hide Taxiways"
        Me.btnShowHideTaxiways.UseVisualStyleBackColor = True
        '
        'btnSaveTaxiway
        '
        Me.btnSaveTaxiway.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveTaxiway.ForeColor = System.Drawing.Color.White
        Me.btnSaveTaxiway.Location = New System.Drawing.Point(10, 32)
        Me.btnSaveTaxiway.Name = "btnSaveTaxiway"
        Me.btnSaveTaxiway.Size = New System.Drawing.Size(106, 23)
        Me.btnSaveTaxiway.TabIndex = 11
        Me.btnSaveTaxiway.Text = "Save Taxiways"
        Me.btnSaveTaxiway.UseVisualStyleBackColor = True
        '
        'txtICAO
        '
        Me.txtICAO.BackColor = System.Drawing.Color.Aqua
        Me.txtICAO.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtICAO.Location = New System.Drawing.Point(37, 5)
        Me.txtICAO.Margin = New System.Windows.Forms.Padding(2)
        Me.txtICAO.Name = "txtICAO"
        Me.txtICAO.Size = New System.Drawing.Size(90, 20)
        Me.txtICAO.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(7, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "ICAO:"
        '
        'tabsMain
        '
        Me.tabsMain.Controls.Add(Me.tabMap)
        Me.tabsMain.Controls.Add(Me.tabAirline)
        Me.tabsMain.Controls.Add(Me.tabImportScenery)
        Me.tabsMain.Controls.Add(Me.tabSaveLoad)
        Me.tabsMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabsMain.Location = New System.Drawing.Point(0, 0)
        Me.tabsMain.Margin = New System.Windows.Forms.Padding(2)
        Me.tabsMain.Name = "tabsMain"
        Me.tabsMain.SelectedIndex = 0
        Me.tabsMain.Size = New System.Drawing.Size(690, 734)
        Me.tabsMain.TabIndex = 5
        '
        'tabMap
        '
        Me.tabMap.Controls.Add(Me.GMap1)
        Me.tabMap.Location = New System.Drawing.Point(4, 22)
        Me.tabMap.Margin = New System.Windows.Forms.Padding(2)
        Me.tabMap.Name = "tabMap"
        Me.tabMap.Padding = New System.Windows.Forms.Padding(2)
        Me.tabMap.Size = New System.Drawing.Size(682, 708)
        Me.tabMap.TabIndex = 0
        Me.tabMap.Text = "Taxiway Mnt Map"
        Me.tabMap.UseVisualStyleBackColor = True
        '
        'GMap1
        '
        Me.GMap1.Bearing = 0!
        Me.GMap1.CanDragMap = True
        Me.GMap1.ContextMenuStrip = Me.cmMap
        Me.GMap1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap1.GrayScaleMode = False
        Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap1.LevelsKeepInMemmory = 5
        Me.GMap1.Location = New System.Drawing.Point(2, 2)
        Me.GMap1.MarkersEnabled = True
        Me.GMap1.MaxZoom = 24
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
        Me.GMap1.Size = New System.Drawing.Size(678, 704)
        Me.GMap1.TabIndex = 4
        Me.GMap1.Zoom = 2.0R
        '
        'cmMap
        '
        Me.cmMap.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.cmMap.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MoveAircraftToHereToolStripMenuItem, Me.SetActiveRunwayToolStripMenuItem, Me.SetTaxiToPosition_ToolStripMenuItem, Me.ToolStripMenuItem2, Me.AddTaxiPathToolStripMenuItem, Me.ToolStripMenuItem4, Me.AddGateToolStripMenuItem, Me.ToolStripMenuItem7, Me.tsmiRouteToRwyPosition, Me.tsmiRouteToGate})
        Me.cmMap.Name = "cmMap"
        Me.cmMap.Size = New System.Drawing.Size(193, 224)
        '
        'MoveAircraftToHereToolStripMenuItem
        '
        Me.MoveAircraftToHereToolStripMenuItem.Name = "MoveAircraftToHereToolStripMenuItem"
        Me.MoveAircraftToHereToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.MoveAircraftToHereToolStripMenuItem.Text = "Move Aircraft To Here"
        '
        'SetActiveRunwayToolStripMenuItem
        '
        Me.SetActiveRunwayToolStripMenuItem.Name = "SetActiveRunwayToolStripMenuItem"
        Me.SetActiveRunwayToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.SetActiveRunwayToolStripMenuItem.Text = "Set Active Runway Here"
        '
        'SetTaxiToPosition_ToolStripMenuItem
        '
        Me.SetTaxiToPosition_ToolStripMenuItem.Name = "SetTaxiToPosition_ToolStripMenuItem"
        Me.SetTaxiToPosition_ToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.SetTaxiToPosition_ToolStripMenuItem.Text = "Set Taxi To Position Here"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(192, 22)
        Me.ToolStripMenuItem2.Text = "---------"
        '
        'AddTaxiPathToolStripMenuItem
        '
        Me.AddTaxiPathToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddTaxiPath_SelectFirstPoint, Me.AddTaxiPath_SelectSecondPoint})
        Me.AddTaxiPathToolStripMenuItem.Name = "AddTaxiPathToolStripMenuItem"
        Me.AddTaxiPathToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.AddTaxiPathToolStripMenuItem.Text = "Add Taxi Path..."
        '
        'AddTaxiPath_SelectFirstPoint
        '
        Me.AddTaxiPath_SelectFirstPoint.Name = "AddTaxiPath_SelectFirstPoint"
        Me.AddTaxiPath_SelectFirstPoint.Size = New System.Drawing.Size(167, 22)
        Me.AddTaxiPath_SelectFirstPoint.Text = "Select First Point"
        '
        'AddTaxiPath_SelectSecondPoint
        '
        Me.AddTaxiPath_SelectSecondPoint.Name = "AddTaxiPath_SelectSecondPoint"
        Me.AddTaxiPath_SelectSecondPoint.Size = New System.Drawing.Size(167, 22)
        Me.AddTaxiPath_SelectSecondPoint.Text = "Select Second Point"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(192, 22)
        Me.ToolStripMenuItem4.Text = "---------"
        '
        'AddGateToolStripMenuItem
        '
        Me.AddGateToolStripMenuItem.Name = "AddGateToolStripMenuItem"
        Me.AddGateToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.AddGateToolStripMenuItem.Text = "Add Gate Here.."
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(192, 22)
        Me.ToolStripMenuItem7.Text = "---------"
        '
        'tsmiRouteToRwyPosition
        '
        Me.tsmiRouteToRwyPosition.Name = "tsmiRouteToRwyPosition"
        Me.tsmiRouteToRwyPosition.Size = New System.Drawing.Size(192, 22)
        Me.tsmiRouteToRwyPosition.Text = "Route To Runway Here"
        '
        'tsmiRouteToGate
        '
        Me.tsmiRouteToGate.Name = "tsmiRouteToGate"
        Me.tsmiRouteToGate.Size = New System.Drawing.Size(192, 22)
        Me.tsmiRouteToGate.Text = "Route To Gate"
        '
        'tabAirline
        '
        Me.tabAirline.BackColor = System.Drawing.Color.Black
        Me.tabAirline.Controls.Add(Me.adgvAirlines)
        Me.tabAirline.Controls.Add(Me.Panel3)
        Me.tabAirline.Controls.Add(Me.panelAirlines)
        Me.tabAirline.ForeColor = System.Drawing.Color.White
        Me.tabAirline.Location = New System.Drawing.Point(4, 22)
        Me.tabAirline.Margin = New System.Windows.Forms.Padding(2)
        Me.tabAirline.Name = "tabAirline"
        Me.tabAirline.Padding = New System.Windows.Forms.Padding(2)
        Me.tabAirline.Size = New System.Drawing.Size(682, 708)
        Me.tabAirline.TabIndex = 1
        Me.tabAirline.Text = "Airlines"
        '
        'adgvAirlines
        '
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Gold
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.Blue
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.White
        Me.adgvAirlines.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.adgvAirlines.AutoGenerateColumns = False
        Me.adgvAirlines.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.adgvAirlines.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewCheckBoxColumn1, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        Me.adgvAirlines.DataSource = Me.bsAirlines
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.adgvAirlines.DefaultCellStyle = DataGridViewCellStyle6
        Me.adgvAirlines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.adgvAirlines.FilterAndSortEnabled = True
        Me.adgvAirlines.Location = New System.Drawing.Point(2, 110)
        Me.adgvAirlines.Name = "adgvAirlines"
        Me.adgvAirlines.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.adgvAirlines.Size = New System.Drawing.Size(678, 596)
        Me.adgvAirlines.TabIndex = 2
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Selected"
        Me.DataGridViewCheckBoxColumn1.MinimumWidth = 22
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewCheckBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ICAO_Code"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Code_Icao"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 22
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "Name"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 22
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "Website"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Website"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 22
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.DataGridViewTextBoxColumn4.Width = 120
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "NumGates"
        Me.DataGridViewTextBoxColumn5.HeaderText = "NumGates"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 22
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'bsAirlines
        '
        Me.bsAirlines.DataSource = GetType(P2A2021.Airline)
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.adgAirlineToolbar)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(2, 79)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(678, 31)
        Me.Panel3.TabIndex = 1
        '
        'adgAirlineToolbar
        '
        Me.adgAirlineToolbar.AllowMerge = False
        Me.adgAirlineToolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.adgAirlineToolbar.Location = New System.Drawing.Point(0, 0)
        Me.adgAirlineToolbar.MaximumSize = New System.Drawing.Size(0, 27)
        Me.adgAirlineToolbar.MinimumSize = New System.Drawing.Size(0, 27)
        Me.adgAirlineToolbar.Name = "adgAirlineToolbar"
        Me.adgAirlineToolbar.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.adgAirlineToolbar.Size = New System.Drawing.Size(678, 27)
        Me.adgAirlineToolbar.TabIndex = 0
        Me.adgAirlineToolbar.Text = "AdvancedDataGridViewSearchToolBar1"
        '
        'panelAirlines
        '
        Me.panelAirlines.Controls.Add(Me.btnClearFilter)
        Me.panelAirlines.Controls.Add(Me.btnApplyFilter)
        Me.panelAirlines.Controls.Add(Me.txtFilterStr)
        Me.panelAirlines.Controls.Add(Me.Label10)
        Me.panelAirlines.Controls.Add(Me.btnDeleteAirline)
        Me.panelAirlines.Controls.Add(Me.btnAddAirline)
        Me.panelAirlines.Controls.Add(Me.btnClearFavorites)
        Me.panelAirlines.Controls.Add(Me.btnSaveAirlines)
        Me.panelAirlines.Controls.Add(Me.btnAddSelectedToFavorites)
        Me.panelAirlines.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelAirlines.Location = New System.Drawing.Point(2, 2)
        Me.panelAirlines.Margin = New System.Windows.Forms.Padding(2)
        Me.panelAirlines.Name = "panelAirlines"
        Me.panelAirlines.Size = New System.Drawing.Size(678, 77)
        Me.panelAirlines.TabIndex = 0
        '
        'btnClearFilter
        '
        Me.btnClearFilter.FlatAppearance.BorderSize = 2
        Me.btnClearFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearFilter.Location = New System.Drawing.Point(374, 49)
        Me.btnClearFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClearFilter.Name = "btnClearFilter"
        Me.btnClearFilter.Size = New System.Drawing.Size(85, 24)
        Me.btnClearFilter.TabIndex = 15
        Me.btnClearFilter.Text = "Clear Filter"
        Me.btnClearFilter.UseVisualStyleBackColor = True
        '
        'btnApplyFilter
        '
        Me.btnApplyFilter.FlatAppearance.BorderSize = 2
        Me.btnApplyFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApplyFilter.Location = New System.Drawing.Point(275, 49)
        Me.btnApplyFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.btnApplyFilter.Name = "btnApplyFilter"
        Me.btnApplyFilter.Size = New System.Drawing.Size(85, 24)
        Me.btnApplyFilter.TabIndex = 14
        Me.btnApplyFilter.Text = "Apply Filter"
        Me.btnApplyFilter.UseVisualStyleBackColor = True
        '
        'txtFilterStr
        '
        Me.txtFilterStr.Location = New System.Drawing.Point(163, 50)
        Me.txtFilterStr.Name = "txtFilterStr"
        Me.txtFilterStr.Size = New System.Drawing.Size(100, 20)
        Me.txtFilterStr.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(124, 53)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Filter:"
        '
        'btnDeleteAirline
        '
        Me.btnDeleteAirline.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnDeleteAirline.FlatAppearance.BorderSize = 2
        Me.btnDeleteAirline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteAirline.Image = Global.P2A2021.My.Resources.Resources.delete
        Me.btnDeleteAirline.Location = New System.Drawing.Point(193, 14)
        Me.btnDeleteAirline.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeleteAirline.Name = "btnDeleteAirline"
        Me.btnDeleteAirline.Size = New System.Drawing.Size(69, 29)
        Me.btnDeleteAirline.TabIndex = 11
        Me.btnDeleteAirline.Text = "Delete"
        Me.btnDeleteAirline.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDeleteAirline.UseVisualStyleBackColor = True
        '
        'btnAddAirline
        '
        Me.btnAddAirline.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnAddAirline.FlatAppearance.BorderSize = 2
        Me.btnAddAirline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddAirline.Image = Global.P2A2021.My.Resources.Resources.add
        Me.btnAddAirline.Location = New System.Drawing.Point(116, 14)
        Me.btnAddAirline.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddAirline.Name = "btnAddAirline"
        Me.btnAddAirline.Size = New System.Drawing.Size(69, 29)
        Me.btnAddAirline.TabIndex = 10
        Me.btnAddAirline.Text = "Add"
        Me.btnAddAirline.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAddAirline.UseVisualStyleBackColor = True
        '
        'btnClearFavorites
        '
        Me.btnClearFavorites.FlatAppearance.BorderSize = 2
        Me.btnClearFavorites.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearFavorites.Location = New System.Drawing.Point(2, 16)
        Me.btnClearFavorites.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClearFavorites.Name = "btnClearFavorites"
        Me.btnClearFavorites.Size = New System.Drawing.Size(103, 24)
        Me.btnClearFavorites.TabIndex = 9
        Me.btnClearFavorites.Text = "Clear Favorites"
        Me.btnClearFavorites.UseVisualStyleBackColor = True
        '
        'btnSaveAirlines
        '
        Me.btnSaveAirlines.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnSaveAirlines.FlatAppearance.BorderSize = 2
        Me.btnSaveAirlines.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAirlines.Image = Global.P2A2021.My.Resources.Resources.disk
        Me.btnSaveAirlines.Location = New System.Drawing.Point(275, 14)
        Me.btnSaveAirlines.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveAirlines.Name = "btnSaveAirlines"
        Me.btnSaveAirlines.Size = New System.Drawing.Size(69, 29)
        Me.btnSaveAirlines.TabIndex = 0
        Me.btnSaveAirlines.Text = "Save"
        Me.btnSaveAirlines.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSaveAirlines.UseVisualStyleBackColor = True
        '
        'btnAddSelectedToFavorites
        '
        Me.btnAddSelectedToFavorites.FlatAppearance.BorderSize = 2
        Me.btnAddSelectedToFavorites.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddSelectedToFavorites.Location = New System.Drawing.Point(2, 47)
        Me.btnAddSelectedToFavorites.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddSelectedToFavorites.Name = "btnAddSelectedToFavorites"
        Me.btnAddSelectedToFavorites.Size = New System.Drawing.Size(103, 24)
        Me.btnAddSelectedToFavorites.TabIndex = 8
        Me.btnAddSelectedToFavorites.Text = "Add Selected"
        Me.btnAddSelectedToFavorites.UseVisualStyleBackColor = True
        '
        'tabImportScenery
        '
        Me.tabImportScenery.BackColor = System.Drawing.Color.Black
        Me.tabImportScenery.Controls.Add(Me.chkImportMkRWNewAirports)
        Me.tabImportScenery.Controls.Add(Me.chkMarkAirportsAsUnmodified)
        Me.tabImportScenery.Controls.Add(Me.GroupBox20)
        Me.tabImportScenery.Controls.Add(Me.chkOverwriteTaxiwaysAtModifiedAirports)
        Me.tabImportScenery.Controls.Add(Me.chkOverwriteGatesAtModifiedAirports)
        Me.tabImportScenery.Controls.Add(Me.GroupBox14)
        Me.tabImportScenery.Controls.Add(Me.GroupBox9)
        Me.tabImportScenery.Controls.Add(Me.GroupBox2)
        Me.tabImportScenery.Controls.Add(Me.GroupBox3)
        Me.tabImportScenery.Location = New System.Drawing.Point(4, 22)
        Me.tabImportScenery.Margin = New System.Windows.Forms.Padding(2)
        Me.tabImportScenery.Name = "tabImportScenery"
        Me.tabImportScenery.Size = New System.Drawing.Size(682, 708)
        Me.tabImportScenery.TabIndex = 2
        Me.tabImportScenery.Text = "Import Afcad Data"
        '
        'chkImportMkRWNewAirports
        '
        Me.chkImportMkRWNewAirports.AutoSize = True
        Me.chkImportMkRWNewAirports.BackColor = System.Drawing.Color.Transparent
        Me.chkImportMkRWNewAirports.ForeColor = System.Drawing.Color.White
        Me.chkImportMkRWNewAirports.Location = New System.Drawing.Point(320, 390)
        Me.chkImportMkRWNewAirports.Margin = New System.Windows.Forms.Padding(2)
        Me.chkImportMkRWNewAirports.Name = "chkImportMkRWNewAirports"
        Me.chkImportMkRWNewAirports.Size = New System.Drawing.Size(197, 17)
        Me.chkImportMkRWNewAirports.TabIndex = 34
        Me.chkImportMkRWNewAirports.Text = "Import New Airports From MkRWS XML"
        Me.chkImportMkRWNewAirports.UseVisualStyleBackColor = False
        '
        'chkMarkAirportsAsUnmodified
        '
        Me.chkMarkAirportsAsUnmodified.AutoSize = True
        Me.chkMarkAirportsAsUnmodified.BackColor = System.Drawing.Color.Transparent
        Me.chkMarkAirportsAsUnmodified.ForeColor = System.Drawing.Color.White
        Me.chkMarkAirportsAsUnmodified.Location = New System.Drawing.Point(320, 366)
        Me.chkMarkAirportsAsUnmodified.Margin = New System.Windows.Forms.Padding(2)
        Me.chkMarkAirportsAsUnmodified.Name = "chkMarkAirportsAsUnmodified"
        Me.chkMarkAirportsAsUnmodified.Size = New System.Drawing.Size(158, 17)
        Me.chkMarkAirportsAsUnmodified.TabIndex = 33
        Me.chkMarkAirportsAsUnmodified.Text = "Mark Airports As Unmodified"
        Me.chkMarkAirportsAsUnmodified.UseVisualStyleBackColor = False
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.lbModifiedAirports)
        Me.GroupBox20.ForeColor = System.Drawing.Color.White
        Me.GroupBox20.Location = New System.Drawing.Point(320, 441)
        Me.GroupBox20.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox20.Size = New System.Drawing.Size(139, 246)
        Me.GroupBox20.TabIndex = 32
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Modified Airports: "
        '
        'lbModifiedAirports
        '
        Me.lbModifiedAirports.BackColor = System.Drawing.Color.Black
        Me.lbModifiedAirports.DataSource = Me.bsModifiedAirports
        Me.lbModifiedAirports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbModifiedAirports.ForeColor = System.Drawing.Color.Khaki
        Me.lbModifiedAirports.FormattingEnabled = True
        Me.lbModifiedAirports.Location = New System.Drawing.Point(2, 15)
        Me.lbModifiedAirports.Margin = New System.Windows.Forms.Padding(2)
        Me.lbModifiedAirports.Name = "lbModifiedAirports"
        Me.lbModifiedAirports.Size = New System.Drawing.Size(135, 229)
        Me.lbModifiedAirports.TabIndex = 0
        '
        'bsModifiedAirports
        '
        Me.bsModifiedAirports.DataSource = Me.bsAirports
        Me.bsModifiedAirports.Filter = "Modified = True"
        '
        'chkOverwriteTaxiwaysAtModifiedAirports
        '
        Me.chkOverwriteTaxiwaysAtModifiedAirports.AutoSize = True
        Me.chkOverwriteTaxiwaysAtModifiedAirports.BackColor = System.Drawing.Color.Transparent
        Me.chkOverwriteTaxiwaysAtModifiedAirports.ForeColor = System.Drawing.Color.White
        Me.chkOverwriteTaxiwaysAtModifiedAirports.Location = New System.Drawing.Point(320, 314)
        Me.chkOverwriteTaxiwaysAtModifiedAirports.Margin = New System.Windows.Forms.Padding(2)
        Me.chkOverwriteTaxiwaysAtModifiedAirports.Name = "chkOverwriteTaxiwaysAtModifiedAirports"
        Me.chkOverwriteTaxiwaysAtModifiedAirports.Size = New System.Drawing.Size(212, 17)
        Me.chkOverwriteTaxiwaysAtModifiedAirports.TabIndex = 31
        Me.chkOverwriteTaxiwaysAtModifiedAirports.Text = "Overwrite Taxiways At Modified Airports"
        Me.chkOverwriteTaxiwaysAtModifiedAirports.UseVisualStyleBackColor = False
        '
        'chkOverwriteGatesAtModifiedAirports
        '
        Me.chkOverwriteGatesAtModifiedAirports.AutoSize = True
        Me.chkOverwriteGatesAtModifiedAirports.BackColor = System.Drawing.Color.Transparent
        Me.chkOverwriteGatesAtModifiedAirports.ForeColor = System.Drawing.Color.White
        Me.chkOverwriteGatesAtModifiedAirports.Location = New System.Drawing.Point(320, 340)
        Me.chkOverwriteGatesAtModifiedAirports.Margin = New System.Windows.Forms.Padding(2)
        Me.chkOverwriteGatesAtModifiedAirports.Name = "chkOverwriteGatesAtModifiedAirports"
        Me.chkOverwriteGatesAtModifiedAirports.Size = New System.Drawing.Size(196, 17)
        Me.chkOverwriteGatesAtModifiedAirports.TabIndex = 30
        Me.chkOverwriteGatesAtModifiedAirports.Text = "Overwrite Gates At Modified Airports"
        Me.chkOverwriteGatesAtModifiedAirports.UseVisualStyleBackColor = False
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label30)
        Me.GroupBox14.Controls.Add(Me.Label21)
        Me.GroupBox14.Controls.Add(Me.Label20)
        Me.GroupBox14.Controls.Add(Me.Label16)
        Me.GroupBox14.Controls.Add(Me.Label19)
        Me.GroupBox14.Controls.Add(Me.Label18)
        Me.GroupBox14.Controls.Add(Me.Label17)
        Me.GroupBox14.Location = New System.Drawing.Point(20, 196)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Size = New System.Drawing.Size(500, 111)
        Me.GroupBox14.TabIndex = 29
        Me.GroupBox14.TabStop = False
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label30.ForeColor = System.Drawing.Color.Aqua
        Me.Label30.Location = New System.Drawing.Point(2, 93)
        Me.Label30.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(245, 13)
        Me.Label30.TabIndex = 7
        Me.Label30.Text = "Scroll (Shift Scroll) Airport Modification List Right"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(2, 80)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(340, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Add New Airports From Revised Afcad File To List of Modified Airports"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label20.ForeColor = System.Drawing.Color.White
        Me.Label20.Location = New System.Drawing.Point(2, 67)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(471, 13)
        Me.Label20.TabIndex = 5
        Me.Label20.Text = "AirportModified flag is on at the Airport when existing gates are updated or Gate" & "s added/modified."
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(2, 54)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(359, 13)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "AirportModified flag is on at the Airport when existing Taxi Points, Paths, and/o" & "r Runways are updated..."
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label19.ForeColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(2, 41)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(423, 13)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "AirportModified flag is on at the Airports modified during taxiway node network c" & "onstruction and updated from the MAKERwys XML..."
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(2, 28)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(393, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "When Taxiways are constructed from the Afcad xml, the Airports are flagged as '" &
    "Modified'"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label17.ForeColor = System.Drawing.Color.Aqua
        Me.Label17.Location = New System.Drawing.Point(2, 15)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(489, 13)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "AirportModified flag is on at the Airports where new Gates are added and saved fr" & "om the Map."
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.GroupBox23)
        Me.GroupBox9.Controls.Add(Me.GroupBox13)
        Me.GroupBox9.Controls.Add(Me.GroupBox12)
        Me.GroupBox9.Controls.Add(Me.GroupBox11)
        Me.GroupBox9.Controls.Add(Me.GroupBox10)
        Me.GroupBox9.ForeColor = System.Drawing.Color.White
        Me.GroupBox9.Location = New System.Drawing.Point(20, 11)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Size = New System.Drawing.Size(500, 185)
        Me.GroupBox9.TabIndex = 28
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Airport,Runway, Taxiway Data Import Source Folders"
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.txtMSFSImportFolder)
        Me.GroupBox23.Controls.Add(Me.btnMSFSRootFolder)
        Me.GroupBox23.ForeColor = System.Drawing.Color.White
        Me.GroupBox23.Location = New System.Drawing.Point(78, 58)
        Me.GroupBox23.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox23.Size = New System.Drawing.Size(416, 40)
        Me.GroupBox23.TabIndex = 3
        Me.GroupBox23.TabStop = False
        Me.GroupBox23.Text = "MSFS XML Root Folder: (Community-Default Install)"
        '
        'txtMSFSImportFolder
        '
        Me.txtMSFSImportFolder.BackColor = System.Drawing.Color.DarkGray
        Me.txtMSFSImportFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMSFSImportFolder.Location = New System.Drawing.Point(2, 15)
        Me.txtMSFSImportFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.txtMSFSImportFolder.Name = "txtMSFSImportFolder"
        Me.txtMSFSImportFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtMSFSImportFolder.TabIndex = 2
        '
        'btnMSFSRootFolder
        '
        Me.btnMSFSRootFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnMSFSRootFolder.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnMSFSRootFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMSFSRootFolder.Location = New System.Drawing.Point(382, 15)
        Me.btnMSFSRootFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMSFSRootFolder.Name = "btnMSFSRootFolder"
        Me.btnMSFSRootFolder.Size = New System.Drawing.Size(32, 23)
        Me.btnMSFSRootFolder.TabIndex = 1
        Me.btnMSFSRootFolder.Text = "..."
        Me.btnMSFSRootFolder.UseVisualStyleBackColor = False
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.rbImportFromMSFS)
        Me.GroupBox13.Controls.Add(Me.rbImportFromXPlane)
        Me.GroupBox13.Controls.Add(Me.rbImportFromFSX)
        Me.GroupBox13.Controls.Add(Me.rbImportFromP3D)
        Me.GroupBox13.ForeColor = System.Drawing.Color.White
        Me.GroupBox13.Location = New System.Drawing.Point(7, 15)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Size = New System.Drawing.Size(65, 161)
        Me.GroupBox13.TabIndex = 3
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Import From:"
        '
        'rbImportFromMSFS
        '
        Me.rbImportFromMSFS.AutoSize = True
        Me.rbImportFromMSFS.Location = New System.Drawing.Point(18, 62)
        Me.rbImportFromMSFS.Margin = New System.Windows.Forms.Padding(2)
        Me.rbImportFromMSFS.Name = "rbImportFromMSFS"
        Me.rbImportFromMSFS.Size = New System.Drawing.Size(14, 13)
        Me.rbImportFromMSFS.TabIndex = 3
        Me.rbImportFromMSFS.TabStop = True
        Me.rbImportFromMSFS.UseVisualStyleBackColor = True
        '
        'rbImportFromXPlane
        '
        Me.rbImportFromXPlane.AutoSize = True
        Me.rbImportFromXPlane.Location = New System.Drawing.Point(18, 143)
        Me.rbImportFromXPlane.Margin = New System.Windows.Forms.Padding(2)
        Me.rbImportFromXPlane.Name = "rbImportFromXPlane"
        Me.rbImportFromXPlane.Size = New System.Drawing.Size(14, 13)
        Me.rbImportFromXPlane.TabIndex = 2
        Me.rbImportFromXPlane.TabStop = True
        Me.rbImportFromXPlane.UseVisualStyleBackColor = True
        '
        'rbImportFromFSX
        '
        Me.rbImportFromFSX.AutoSize = True
        Me.rbImportFromFSX.Location = New System.Drawing.Point(18, 102)
        Me.rbImportFromFSX.Margin = New System.Windows.Forms.Padding(2)
        Me.rbImportFromFSX.Name = "rbImportFromFSX"
        Me.rbImportFromFSX.Size = New System.Drawing.Size(14, 13)
        Me.rbImportFromFSX.TabIndex = 1
        Me.rbImportFromFSX.TabStop = True
        Me.rbImportFromFSX.UseVisualStyleBackColor = True
        '
        'rbImportFromP3D
        '
        Me.rbImportFromP3D.AutoSize = True
        Me.rbImportFromP3D.Location = New System.Drawing.Point(18, 17)
        Me.rbImportFromP3D.Margin = New System.Windows.Forms.Padding(2)
        Me.rbImportFromP3D.Name = "rbImportFromP3D"
        Me.rbImportFromP3D.Size = New System.Drawing.Size(14, 13)
        Me.rbImportFromP3D.TabIndex = 0
        Me.rbImportFromP3D.TabStop = True
        Me.rbImportFromP3D.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.txtXPlaneRootFolder)
        Me.GroupBox12.Controls.Add(Me.btnXPlaneRootWxFolder)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(78, 137)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Size = New System.Drawing.Size(416, 39)
        Me.GroupBox12.TabIndex = 2
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "XPlane Root Folder:"
        '
        'txtXPlaneRootFolder
        '
        Me.txtXPlaneRootFolder.BackColor = System.Drawing.Color.DarkGray
        Me.txtXPlaneRootFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtXPlaneRootFolder.Location = New System.Drawing.Point(2, 15)
        Me.txtXPlaneRootFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.txtXPlaneRootFolder.Name = "txtXPlaneRootFolder"
        Me.txtXPlaneRootFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtXPlaneRootFolder.TabIndex = 2
        '
        'btnXPlaneRootWxFolder
        '
        Me.btnXPlaneRootWxFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnXPlaneRootWxFolder.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnXPlaneRootWxFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnXPlaneRootWxFolder.Location = New System.Drawing.Point(382, 15)
        Me.btnXPlaneRootWxFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.btnXPlaneRootWxFolder.Name = "btnXPlaneRootWxFolder"
        Me.btnXPlaneRootWxFolder.Size = New System.Drawing.Size(32, 22)
        Me.btnXPlaneRootWxFolder.TabIndex = 1
        Me.btnXPlaneRootWxFolder.Text = "..."
        Me.btnXPlaneRootWxFolder.UseVisualStyleBackColor = False
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.txtFSXRootFolder)
        Me.GroupBox11.Controls.Add(Me.btnFSXRootWxFolder)
        Me.GroupBox11.ForeColor = System.Drawing.Color.White
        Me.GroupBox11.Location = New System.Drawing.Point(78, 99)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Size = New System.Drawing.Size(416, 40)
        Me.GroupBox11.TabIndex = 1
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "FSX XML Files Root Folder: (Community-Default Install)"
        '
        'txtFSXRootFolder
        '
        Me.txtFSXRootFolder.BackColor = System.Drawing.Color.DarkGray
        Me.txtFSXRootFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFSXRootFolder.Location = New System.Drawing.Point(2, 15)
        Me.txtFSXRootFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.txtFSXRootFolder.Name = "txtFSXRootFolder"
        Me.txtFSXRootFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtFSXRootFolder.TabIndex = 2
        '
        'btnFSXRootWxFolder
        '
        Me.btnFSXRootWxFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnFSXRootWxFolder.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFSXRootWxFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFSXRootWxFolder.Location = New System.Drawing.Point(382, 15)
        Me.btnFSXRootWxFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFSXRootWxFolder.Name = "btnFSXRootWxFolder"
        Me.btnFSXRootWxFolder.Size = New System.Drawing.Size(32, 23)
        Me.btnFSXRootWxFolder.TabIndex = 1
        Me.btnFSXRootWxFolder.Text = "..."
        Me.btnFSXRootWxFolder.UseVisualStyleBackColor = False
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.txtP3DRootFolder)
        Me.GroupBox10.Controls.Add(Me.btnP3DRootFolder)
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(79, 15)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Size = New System.Drawing.Size(416, 40)
        Me.GroupBox10.TabIndex = 0
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "P3D Scenery Root Folder: (Community-Default Install)"
        '
        'txtP3DRootFolder
        '
        Me.txtP3DRootFolder.BackColor = System.Drawing.Color.DarkGray
        Me.txtP3DRootFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtP3DRootFolder.Location = New System.Drawing.Point(2, 15)
        Me.txtP3DRootFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.txtP3DRootFolder.Name = "txtP3DRootFolder"
        Me.txtP3DRootFolder.Size = New System.Drawing.Size(380, 20)
        Me.txtP3DRootFolder.TabIndex = 2
        '
        'btnP3DRootFolder
        '
        Me.btnP3DRootFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnP3DRootFolder.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnP3DRootFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnP3DRootFolder.Location = New System.Drawing.Point(382, 15)
        Me.btnP3DRootFolder.Margin = New System.Windows.Forms.Padding(2)
        Me.btnP3DRootFolder.Name = "btnP3DRootFolder"
        Me.btnP3DRootFolder.Size = New System.Drawing.Size(32, 23)
        Me.btnP3DRootFolder.TabIndex = 1
        Me.btnP3DRootFolder.Text = "..."
        Me.btnP3DRootFolder.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.MediumSlateBlue
        Me.GroupBox2.Controls.Add(Me.lblGatesProcessed)
        Me.GroupBox2.Controls.Add(Me.lblGatesPercentDone)
        Me.GroupBox2.Controls.Add(Me.btnImportGatesAllAirports)
        Me.GroupBox2.Controls.Add(Me.btnImportAptGates)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(161, 317)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(121, 174)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Gates"
        '
        'lblGatesProcessed
        '
        Me.lblGatesProcessed.AutoSize = True
        Me.lblGatesProcessed.Location = New System.Drawing.Point(16, 40)
        Me.lblGatesProcessed.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblGatesProcessed.Name = "lblGatesProcessed"
        Me.lblGatesProcessed.Size = New System.Drawing.Size(38, 13)
        Me.lblGatesProcessed.TabIndex = 28
        Me.lblGatesProcessed.Text = "Label3"
        '
        'lblGatesPercentDone
        '
        Me.lblGatesPercentDone.AutoSize = True
        Me.lblGatesPercentDone.Location = New System.Drawing.Point(7, 20)
        Me.lblGatesPercentDone.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblGatesPercentDone.Name = "lblGatesPercentDone"
        Me.lblGatesPercentDone.Size = New System.Drawing.Size(47, 13)
        Me.lblGatesPercentDone.TabIndex = 27
        Me.lblGatesPercentDone.Text = "0 % done"
        '
        'btnImportGatesAllAirports
        '
        Me.btnImportGatesAllAirports.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnImportGatesAllAirports.Location = New System.Drawing.Point(9, 118)
        Me.btnImportGatesAllAirports.Name = "btnImportGatesAllAirports"
        Me.btnImportGatesAllAirports.Size = New System.Drawing.Size(100, 43)
        Me.btnImportGatesAllAirports.TabIndex = 25
        Me.btnImportGatesAllAirports.Text = "Import and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Update All Gates"
        Me.btnImportGatesAllAirports.UseVisualStyleBackColor = True
        '
        'btnImportAptGates
        '
        Me.btnImportAptGates.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnImportAptGates.Location = New System.Drawing.Point(9, 67)
        Me.btnImportAptGates.Name = "btnImportAptGates"
        Me.btnImportAptGates.Size = New System.Drawing.Size(100, 43)
        Me.btnImportAptGates.TabIndex = 24
        Me.btnImportAptGates.Text = "Open and Import Apt Gates"
        Me.btnImportAptGates.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Green
        Me.GroupBox3.Controls.Add(Me.btnImportNewMakeRwysAirports)
        Me.GroupBox3.Controls.Add(Me.lblTaxiwaysProcessed)
        Me.GroupBox3.Controls.Add(Me.lblTaxiwayPercentDone)
        Me.GroupBox3.Controls.Add(Me.btnImportTaxiwaysFromAllAirports)
        Me.GroupBox3.Controls.Add(Me.btnImportSingleAptTaxiways)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(19, 317)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(121, 236)
        Me.GroupBox3.TabIndex = 27
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Taxiways"
        '
        'btnImportNewMakeRwysAirports
        '
        Me.btnImportNewMakeRwysAirports.FlatAppearance.BorderSize = 2
        Me.btnImportNewMakeRwysAirports.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportNewMakeRwysAirports.Location = New System.Drawing.Point(7, 176)
        Me.btnImportNewMakeRwysAirports.Name = "btnImportNewMakeRwysAirports"
        Me.btnImportNewMakeRwysAirports.Size = New System.Drawing.Size(100, 55)
        Me.btnImportNewMakeRwysAirports.TabIndex = 28
        Me.btnImportNewMakeRwysAirports.Text = "IMPORT NEW MAKERWYS AIRPORTS "
        Me.btnImportNewMakeRwysAirports.UseVisualStyleBackColor = True
        '
        'lblTaxiwaysProcessed
        '
        Me.lblTaxiwaysProcessed.AutoSize = True
        Me.lblTaxiwaysProcessed.Location = New System.Drawing.Point(4, 40)
        Me.lblTaxiwaysProcessed.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTaxiwaysProcessed.Name = "lblTaxiwaysProcessed"
        Me.lblTaxiwaysProcessed.Size = New System.Drawing.Size(54, 13)
        Me.lblTaxiwaysProcessed.TabIndex = 27
        Me.lblTaxiwaysProcessed.Text = "Groupings"
        '
        'lblTaxiwayPercentDone
        '
        Me.lblTaxiwayPercentDone.AutoSize = True
        Me.lblTaxiwayPercentDone.Location = New System.Drawing.Point(10, 19)
        Me.lblTaxiwayPercentDone.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTaxiwayPercentDone.Name = "lblTaxiwayPercentDone"
        Me.lblTaxiwayPercentDone.Size = New System.Drawing.Size(47, 13)
        Me.lblTaxiwayPercentDone.TabIndex = 26
        Me.lblTaxiwayPercentDone.Text = "0 % done"
        '
        'btnImportTaxiwaysFromAllAirports
        '
        Me.btnImportTaxiwaysFromAllAirports.FlatAppearance.BorderSize = 2
        Me.btnImportTaxiwaysFromAllAirports.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportTaxiwaysFromAllAirports.Location = New System.Drawing.Point(7, 118)
        Me.btnImportTaxiwaysFromAllAirports.Name = "btnImportTaxiwaysFromAllAirports"
        Me.btnImportTaxiwaysFromAllAirports.Size = New System.Drawing.Size(100, 43)
        Me.btnImportTaxiwaysFromAllAirports.TabIndex = 25
        Me.btnImportTaxiwaysFromAllAirports.Text = "Import and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Update All Taxiways"
        Me.btnImportTaxiwaysFromAllAirports.UseVisualStyleBackColor = True
        '
        'btnImportSingleAptTaxiways
        '
        Me.btnImportSingleAptTaxiways.FlatAppearance.BorderSize = 2
        Me.btnImportSingleAptTaxiways.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportSingleAptTaxiways.Location = New System.Drawing.Point(7, 67)
        Me.btnImportSingleAptTaxiways.Name = "btnImportSingleAptTaxiways"
        Me.btnImportSingleAptTaxiways.Size = New System.Drawing.Size(100, 43)
        Me.btnImportSingleAptTaxiways.TabIndex = 24
        Me.btnImportSingleAptTaxiways.Text = "Open And Import Apt Taxiways"
        Me.btnImportSingleAptTaxiways.UseVisualStyleBackColor = True
        '
        'tabSaveLoad
        '
        Me.tabSaveLoad.BackColor = System.Drawing.Color.Black
        Me.tabSaveLoad.Controls.Add(Me.btnReverseChanges)
        Me.tabSaveLoad.Controls.Add(Me.btnLoadAirportTaxiways)
        Me.tabSaveLoad.Controls.Add(Me.btnLoadAirportGates)
        Me.tabSaveLoad.Controls.Add(Me.btnSaveAptTaxiways)
        Me.tabSaveLoad.Controls.Add(Me.btnSaveAptGates)
        Me.tabSaveLoad.Controls.Add(Me.GroupBox22)
        Me.tabSaveLoad.Location = New System.Drawing.Point(4, 22)
        Me.tabSaveLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.tabSaveLoad.Name = "tabSaveLoad"
        Me.tabSaveLoad.Size = New System.Drawing.Size(682, 708)
        Me.tabSaveLoad.TabIndex = 3
        Me.tabSaveLoad.Text = "Save-Load Taxiway Data"
        '
        'btnReverseChanges
        '
        Me.btnReverseChanges.BackColor = System.Drawing.Color.Red
        Me.btnReverseChanges.FlatAppearance.BorderSize = 2
        Me.btnReverseChanges.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReverseChanges.ForeColor = System.Drawing.Color.White
        Me.btnReverseChanges.Location = New System.Drawing.Point(68, 279)
        Me.btnReverseChanges.Name = "btnReverseChanges"
        Me.btnReverseChanges.Size = New System.Drawing.Size(100, 43)
        Me.btnReverseChanges.TabIndex = 35
        Me.btnReverseChanges.Text = "Reverse Modifications" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " Since Last Saved"
        Me.btnReverseChanges.UseVisualStyleBackColor = False
        Me.btnReverseChanges.Visible = False
        '
        'btnLoadAirportTaxiways
        '
        Me.btnLoadAirportTaxiways.BackColor = System.Drawing.Color.Green
        Me.btnLoadAirportTaxiways.FlatAppearance.BorderSize = 2
        Me.btnLoadAirportTaxiways.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadAirportTaxiways.ForeColor = System.Drawing.Color.White
        Me.btnLoadAirportTaxiways.Location = New System.Drawing.Point(16, 210)
        Me.btnLoadAirportTaxiways.Name = "btnLoadAirportTaxiways"
        Me.btnLoadAirportTaxiways.Size = New System.Drawing.Size(100, 43)
        Me.btnLoadAirportTaxiways.TabIndex = 33
        Me.btnLoadAirportTaxiways.Text = "Load Apt " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Taxiways"
        Me.btnLoadAirportTaxiways.UseVisualStyleBackColor = False
        '
        'btnLoadAirportGates
        '
        Me.btnLoadAirportGates.BackColor = System.Drawing.Color.MediumSlateBlue
        Me.btnLoadAirportGates.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoadAirportGates.ForeColor = System.Drawing.Color.White
        Me.btnLoadAirportGates.Location = New System.Drawing.Point(137, 210)
        Me.btnLoadAirportGates.Name = "btnLoadAirportGates"
        Me.btnLoadAirportGates.Size = New System.Drawing.Size(100, 43)
        Me.btnLoadAirportGates.TabIndex = 34
        Me.btnLoadAirportGates.Text = "Load Apt " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Gates"
        Me.btnLoadAirportGates.UseVisualStyleBackColor = False
        '
        'btnSaveAptTaxiways
        '
        Me.btnSaveAptTaxiways.BackColor = System.Drawing.Color.Green
        Me.btnSaveAptTaxiways.FlatAppearance.BorderSize = 2
        Me.btnSaveAptTaxiways.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAptTaxiways.ForeColor = System.Drawing.Color.White
        Me.btnSaveAptTaxiways.Location = New System.Drawing.Point(16, 154)
        Me.btnSaveAptTaxiways.Name = "btnSaveAptTaxiways"
        Me.btnSaveAptTaxiways.Size = New System.Drawing.Size(100, 43)
        Me.btnSaveAptTaxiways.TabIndex = 31
        Me.btnSaveAptTaxiways.Text = "Save Apt Taxiways"
        Me.btnSaveAptTaxiways.UseVisualStyleBackColor = False
        '
        'btnSaveAptGates
        '
        Me.btnSaveAptGates.BackColor = System.Drawing.Color.MediumSlateBlue
        Me.btnSaveAptGates.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAptGates.ForeColor = System.Drawing.Color.White
        Me.btnSaveAptGates.Location = New System.Drawing.Point(137, 154)
        Me.btnSaveAptGates.Name = "btnSaveAptGates"
        Me.btnSaveAptGates.Size = New System.Drawing.Size(100, 43)
        Me.btnSaveAptGates.TabIndex = 32
        Me.btnSaveAptGates.Text = "Save Apt Gates"
        Me.btnSaveAptGates.UseVisualStyleBackColor = False
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.Label24)
        Me.GroupBox22.Controls.Add(Me.Label25)
        Me.GroupBox22.Controls.Add(Me.Label26)
        Me.GroupBox22.Controls.Add(Me.Label27)
        Me.GroupBox22.Controls.Add(Me.Label28)
        Me.GroupBox22.Controls.Add(Me.Label29)
        Me.GroupBox22.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox22.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox22.Size = New System.Drawing.Size(500, 129)
        Me.GroupBox22.TabIndex = 30
        Me.GroupBox22.TabStop = False
        '
        'Label24
        '
        Me.Label24.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label24.ForeColor = System.Drawing.Color.Aqua
        Me.Label24.Location = New System.Drawing.Point(2, 80)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(496, 32)
        Me.Label24.TabIndex = 6
        Me.Label24.Text = "* A 'Modified' Flag is set each time an Airport is loaded from XML with taxi node" &
    "s, paths, rwy definitions, gates (MSFS).  During editing, the 'Modified' property" &
    " of an Airport is set when new Paths, Points, Runways and Gates are added."
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(2, 67)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(232, 13)
        Me.Label25.TabIndex = 5
        Me.Label25.Text = "* Gates are stored in a separate Sqlite database."
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label26.ForeColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(2, 54)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(252, 13)
        Me.Label26.TabIndex = 4
        Me.Label26.Text = "To save modified airports into an XML, use -ExportToXML."
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label27.ForeColor = System.Drawing.Color.White
        Me.Label27.Location = New System.Drawing.Point(2, 41)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(359, 13)
        Me.Label27.TabIndex = 3
        Me.Label27.Text = "* Each Taxiway Dataset is a single XML file.  There will be a folder for each ICA" &
    "O."
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label28.ForeColor = System.Drawing.Color.White
        Me.Label28.Location = New System.Drawing.Point(2, 28)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(408, 13)
        Me.Label28.TabIndex = 2
        Me.Label28.Text = "* After saving revised taxiway network is complete, update database with -Process" &
    "Delta."
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label29.ForeColor = System.Drawing.Color.Aqua
        Me.Label29.Location = New System.Drawing.Point(2, 15)
        Me.Label29.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(419, 13)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "* Starting Map Taxiway Node Construction:  Load Apt Taxiway data and draw network" &
    "."
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.FileName = "OpenFileDialog1"
        '
        'cmTaxiPt
        '
        Me.cmTaxiPt.BackColor = System.Drawing.Color.CadetBlue
        Me.cmTaxiPt.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDeleteTaxiPoint, Me.ToolStripMenuItem5, Me.SetTypeToolStripMenuItem, Me.ToolStripMenuItem3, Me.AddTaxiPathToolStripMenuItem1})
        Me.cmTaxiPt.Name = "cmTaxiPt"
        Me.cmTaxiPt.Size = New System.Drawing.Size(147, 114)
        '
        'tsmiDeleteTaxiPoint
        '
        Me.tsmiDeleteTaxiPoint.Name = "tsmiDeleteTaxiPoint"
        Me.tsmiDeleteTaxiPoint.Size = New System.Drawing.Size(146, 22)
        Me.tsmiDeleteTaxiPoint.Text = "Delete"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem5.Text = "Properties"
        '
        'SetTypeToolStripMenuItem
        '
        Me.SetTypeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiHoldShortPtType, Me.tsmiILSHoldShortPtType, Me.tsmiNormalPtType, Me.tsmiParkingPtType})
        Me.SetTypeToolStripMenuItem.Name = "SetTypeToolStripMenuItem"
        Me.SetTypeToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.SetTypeToolStripMenuItem.Text = "Set Type..."
        '
        'tsmiHoldShortPtType
        '
        Me.tsmiHoldShortPtType.Name = "tsmiHoldShortPtType"
        Me.tsmiHoldShortPtType.Size = New System.Drawing.Size(153, 22)
        Me.tsmiHoldShortPtType.Text = "Hold Short"
        '
        'tsmiILSHoldShortPtType
        '
        Me.tsmiILSHoldShortPtType.Name = "tsmiILSHoldShortPtType"
        Me.tsmiILSHoldShortPtType.Size = New System.Drawing.Size(153, 22)
        Me.tsmiILSHoldShortPtType.Text = "ILS Hold Short"
        '
        'tsmiNormalPtType
        '
        Me.tsmiNormalPtType.Name = "tsmiNormalPtType"
        Me.tsmiNormalPtType.Size = New System.Drawing.Size(153, 22)
        Me.tsmiNormalPtType.Text = "Normal"
        '
        'tsmiParkingPtType
        '
        Me.tsmiParkingPtType.Name = "tsmiParkingPtType"
        Me.tsmiParkingPtType.Size = New System.Drawing.Size(153, 22)
        Me.tsmiParkingPtType.Text = "Parking"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(146, 22)
        Me.ToolStripMenuItem3.Text = "----------"
        '
        'AddTaxiPathToolStripMenuItem1
        '
        Me.AddTaxiPathToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiAddPathFirstTaxiPt, Me.tsmiAddTaxiPathSecondTaxiPt})
        Me.AddTaxiPathToolStripMenuItem1.Name = "AddTaxiPathToolStripMenuItem1"
        Me.AddTaxiPathToolStripMenuItem1.Size = New System.Drawing.Size(146, 22)
        Me.AddTaxiPathToolStripMenuItem1.Text = "Add Taxi Path..."
        '
        'tsmiAddPathFirstTaxiPt
        '
        Me.tsmiAddPathFirstTaxiPt.Name = "tsmiAddPathFirstTaxiPt"
        Me.tsmiAddPathFirstTaxiPt.Size = New System.Drawing.Size(150, 22)
        Me.tsmiAddPathFirstTaxiPt.Text = "Select First Point"
        '
        'tsmiAddTaxiPathSecondTaxiPt
        '
        Me.tsmiAddTaxiPathSecondTaxiPt.Name = "tsmiAddTaxiPathSecondTaxiPt"
        Me.tsmiAddTaxiPathSecondTaxiPt.Size = New System.Drawing.Size(150, 22)
        Me.tsmiAddTaxiPathSecondTaxiPt.Text = "Select Second Point"
        '
        'cmTaxiPath
        '
        Me.cmTaxiPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmTaxiPath.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDeleteTaxiPath, Me.ToolStripMenuItem6, Me.tsmiAddNewTaxiPoint, Me.tsmiRenamePath, Me.tsmiSetTaxiPathTypeToParking})
        Me.cmTaxiPath.Name = "cmTaxiPath"
        Me.cmTaxiPath.Size = New System.Drawing.Size(178, 114)
        '
        'tsmiDeleteTaxiPath
        '
        Me.tsmiDeleteTaxiPath.Name = "tsmiDeleteTaxiPath"
        Me.tsmiDeleteTaxiPath.Size = New System.Drawing.Size(177, 22)
        Me.tsmiDeleteTaxiPath.Text = "Delete"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(177, 22)
        Me.ToolStripMenuItem6.Text = "Properties"
        '
        'tsmiAddNewTaxiPoint
        '
        Me.tsmiAddNewTaxiPoint.Name = "tsmiAddNewTaxiPoint"
        Me.tsmiAddNewTaxiPoint.Size = New System.Drawing.Size(177, 22)
        Me.tsmiAddNewTaxiPoint.Text = "Add New Taxi Point"
        '
        'tsmiRenamePath
        '
        Me.tsmiRenamePath.Name = "tsmiRenamePath"
        Me.tsmiRenamePath.Size = New System.Drawing.Size(177, 22)
        Me.tsmiRenamePath.Text = "Rename..."
        '
        'tsmiSetTaxiPathTypeToParking
        '
        Me.tsmiSetTaxiPathTypeToParking.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSetPathTypeToTaxi, Me.tsmiSetPathTypeToRunway, Me.ParkingToolStripMenuItem})
        Me.tsmiSetTaxiPathTypeToParking.Name = "tsmiSetTaxiPathTypeToParking"
        Me.tsmiSetTaxiPathTypeToParking.Size = New System.Drawing.Size(177, 22)
        Me.tsmiSetTaxiPathTypeToParking.Text = "Set Type..."
        '
        'tsmiSetPathTypeToTaxi
        '
        Me.tsmiSetPathTypeToTaxi.Name = "tsmiSetPathTypeToTaxi"
        Me.tsmiSetPathTypeToTaxi.Size = New System.Drawing.Size(116, 22)
        Me.tsmiSetPathTypeToTaxi.Text = "Taxi"
        '
        'tsmiSetPathTypeToRunway
        '
        Me.tsmiSetPathTypeToRunway.Name = "tsmiSetPathTypeToRunway"
        Me.tsmiSetPathTypeToRunway.Size = New System.Drawing.Size(116, 22)
        Me.tsmiSetPathTypeToRunway.Text = "Runway"
        '
        'ParkingToolStripMenuItem
        '
        Me.ParkingToolStripMenuItem.Name = "ParkingToolStripMenuItem"
        Me.ParkingToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ParkingToolStripMenuItem.Text = "Parking"
        '
        'cmGate
        '
        Me.cmGate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDeleteGate})
        Me.cmGate.Name = "cmGate"
        Me.cmGate.Size = New System.Drawing.Size(135, 26)
        '
        'tsmiDeleteGate
        '
        Me.tsmiDeleteGate.Name = "tsmiDeleteGate"
        Me.tsmiDeleteGate.Size = New System.Drawing.Size(134, 22)
        Me.tsmiDeleteGate.Text = "Delete Gate"
        '
        'frmTaxiwayGateMnt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1061, 738)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmTaxiwayGateMnt"
        Me.Text = "Taxiway and Gate Network Construction"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.tabsFunctionSelect.ResumeLayout(False)
        Me.tabTaxiways.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.bsTaxiPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAirports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.bsTaxiPaths, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabGates.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        CType(Me.bsGates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        CType(Me.bsGateAirlines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tabRunways.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        CType(Me.dgvRunwayTakeoffLandingAllowed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsRunways, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox62.ResumeLayout(False)
        Me.GroupBox62.PerformLayout()
        CType(Me.numPrefRwyTailwind, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPrefRwyCrosswind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAirspace.ResumeLayout(False)
        CType(Me.dgvARTCCCtlrs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsARTCCtlrs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox21.PerformLayout()
        Me.tabCtlrs.ResumeLayout(False)
        CType(Me.dgCtlrs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAptCtlrs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tabsMain.ResumeLayout(False)
        Me.tabMap.ResumeLayout(False)
        Me.cmMap.ResumeLayout(False)
        Me.tabAirline.ResumeLayout(False)
        CType(Me.adgvAirlines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAirlines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.panelAirlines.ResumeLayout(False)
        Me.panelAirlines.PerformLayout()
        Me.tabImportScenery.ResumeLayout(False)
        Me.tabImportScenery.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        CType(Me.bsModifiedAirports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox23.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tabSaveLoad.ResumeLayout(False)
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.cmTaxiPt.ResumeLayout(False)
        Me.cmTaxiPath.ResumeLayout(False)
        Me.cmGate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
