Partial Class frmAptInfo
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.bsRunway = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsAirport = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblSurface = New System.Windows.Forms.Label()
        Me.lblRwyName = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.tableFreqs = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabAirport = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dispDepRwys = New Display2Column()
        Me.lblCountryCode = New System.Windows.Forms.Label()
        Me.lblTransLvl = New System.Windows.Forms.Label()
        Me.lblTransAlt = New System.Windows.Forms.Label()
        Me.dispArrivalRW = New Display2Column()
        Me.lblMagVar = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.dispBearing = New Display2Column()
        Me.dispDistance = New Display2Column()
        Me.lblElev = New System.Windows.Forms.Label()
        Me.txtIdentifier = New System.Windows.Forms.TextBox()
        Me.tabRunways = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.lbGateAirlines = New System.Windows.Forms.ListBox()
        Me.chkAutoAssignGate = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.chkGateTypeFilter = New System.Windows.Forms.CheckBox()
        Me.comboGateTypes = New System.Windows.Forms.ComboBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.chkGateAirlineFilter = New System.Windows.Forms.CheckBox()
        Me.comboAirlines = New System.Windows.Forms.ComboBox()
        Me.bsGateAirlines = New System.Windows.Forms.BindingSource(Me.components)
        Me.cbGates = New System.Windows.Forms.ComboBox()
        Me.bsGates = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dgvILSs = New System.Windows.Forms.DataGridView()
        Me.bsILSs = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnRunwayPrev = New System.Windows.Forms.Button()
        Me.btnRunwayNext = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Display2Column2 = New Display2Column()
        Me.Display2Column4 = New Display2Column()
        Me.Display2Column1 = New Display2Column()
        Me.dispBrg = New Display2Column()
        Me.Display2Column3 = New Display2Column()
        Me.tabWX = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtTAFStr = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.lblMETARStr = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.dispWX = New Display2Column()
        Me.bsFinalApproaches = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsGateTypes = New System.Windows.Forms.BindingSource(Me.components)
        Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
        Me.NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FrequencyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BearingDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IdentifierDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LocalizerOnlyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.bsRunway, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabAirport.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabRunways.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.bsGateAirlines, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsGates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvILSs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsILSs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tabWX.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.bsFinalApproaches, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsGateTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bsRunway
        '
        Me.bsRunway.DataMember = "Runways"
        Me.bsRunway.DataSource = Me.bsAirport
        '
        'bsAirport
        '
        Me.bsAirport.DataSource = GetType(P2A2021.Airport)
        '
        'lblSurface
        '
        Me.lblSurface.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "SurfaceType", True))
        Me.lblSurface.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSurface.ForeColor = System.Drawing.Color.Aqua
        Me.lblSurface.Location = New System.Drawing.Point(74, 13)
        Me.lblSurface.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSurface.Name = "lblSurface"
        Me.lblSurface.Size = New System.Drawing.Size(93, 18)
        Me.lblSurface.TabIndex = 5
        Me.lblSurface.Text = "landfall"
        '
        'lblRwyName
        '
        Me.lblRwyName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "Name", True))
        Me.lblRwyName.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRwyName.ForeColor = System.Drawing.SystemColors.Control
        Me.lblRwyName.Location = New System.Drawing.Point(8, 11)
        Me.lblRwyName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblRwyName.Name = "lblRwyName"
        Me.lblRwyName.Size = New System.Drawing.Size(62, 19)
        Me.lblRwyName.TabIndex = 0
        Me.lblRwyName.Text = "VA31"
        Me.lblRwyName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.tableFreqs)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Right
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Location = New System.Drawing.Point(366, 2)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(162, 301)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Radio Frequencies:"
        '
        'tableFreqs
        '
        Me.tableFreqs.AutoScroll = True
        Me.tableFreqs.AutoScrollMargin = New System.Drawing.Size(50, 0)
        Me.tableFreqs.BackColor = System.Drawing.Color.Black
        Me.tableFreqs.ColumnCount = 1
        Me.tableFreqs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableFreqs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableFreqs.Location = New System.Drawing.Point(2, 15)
        Me.tableFreqs.Margin = New System.Windows.Forms.Padding(2)
        Me.tableFreqs.Name = "tableFreqs"
        Me.tableFreqs.RowCount = 8
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableFreqs.Size = New System.Drawing.Size(158, 284)
        Me.tableFreqs.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(538, 331)
        Me.Panel1.TabIndex = 5
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabAirport)
        Me.TabControl1.Controls.Add(Me.tabRunways)
        Me.TabControl1.Controls.Add(Me.tabWX)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(538, 331)
        Me.TabControl1.TabIndex = 6
        '
        'tabAirport
        '
        Me.tabAirport.BackColor = System.Drawing.Color.Black
        Me.tabAirport.Controls.Add(Me.GroupBox3)
        Me.tabAirport.Controls.Add(Me.GroupBox1)
        Me.tabAirport.Location = New System.Drawing.Point(4, 22)
        Me.tabAirport.Margin = New System.Windows.Forms.Padding(2)
        Me.tabAirport.Name = "tabAirport"
        Me.tabAirport.Padding = New System.Windows.Forms.Padding(2)
        Me.tabAirport.Size = New System.Drawing.Size(530, 305)
        Me.tabAirport.TabIndex = 0
        Me.tabAirport.Text = "Airport"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dispDepRwys)
        Me.GroupBox1.Controls.Add(Me.lblCountryCode)
        Me.GroupBox1.Controls.Add(Me.lblTransLvl)
        Me.GroupBox1.Controls.Add(Me.lblTransAlt)
        Me.GroupBox1.Controls.Add(Me.dispArrivalRW)
        Me.GroupBox1.Controls.Add(Me.lblMagVar)
        Me.GroupBox1.Controls.Add(Me.lblName)
        Me.GroupBox1.Controls.Add(Me.dispBearing)
        Me.GroupBox1.Controls.Add(Me.dispDistance)
        Me.GroupBox1.Controls.Add(Me.lblElev)
        Me.GroupBox1.Controls.Add(Me.txtIdentifier)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(526, 301)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Airport Info:"
        '
        'dispDepRwys
        '
        Me.dispDepRwys.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDepRwys.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispDepRwys.LeftFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDepRwys.LeftText = "Departure RW:"
        Me.dispDepRwys.LeftTextColor = System.Drawing.SystemColors.Control
        Me.dispDepRwys.LeftWidthPercent = 30
        Me.dispDepRwys.Location = New System.Drawing.Point(12, 167)
        Me.dispDepRwys.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dispDepRwys.Name = "dispDepRwys"
        Me.dispDepRwys.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispDepRwys.RightFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDepRwys.RightText = ""
        Me.dispDepRwys.RightTextColor = System.Drawing.Color.Aqua
        Me.dispDepRwys.RightWidthPercent = 70
        Me.dispDepRwys.Size = New System.Drawing.Size(304, 20)
        Me.dispDepRwys.TabIndex = 9
        '
        'lblCountryCode
        '
        Me.lblCountryCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsAirport, "CountryCode", True))
        Me.lblCountryCode.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCountryCode.ForeColor = System.Drawing.Color.Aqua
        Me.lblCountryCode.Location = New System.Drawing.Point(14, 51)
        Me.lblCountryCode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCountryCode.Name = "lblCountryCode"
        Me.lblCountryCode.Size = New System.Drawing.Size(146, 19)
        Me.lblCountryCode.TabIndex = 8
        Me.lblCountryCode.Text = "SK-73"
        '
        'lblTransLvl
        '
        Me.lblTransLvl.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsAirport, "TransitionLevel", True))
        Me.lblTransLvl.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransLvl.ForeColor = System.Drawing.Color.Aqua
        Me.lblTransLvl.Location = New System.Drawing.Point(12, 110)
        Me.lblTransLvl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTransLvl.Name = "lblTransLvl"
        Me.lblTransLvl.Size = New System.Drawing.Size(124, 19)
        Me.lblTransLvl.TabIndex = 7
        Me.lblTransLvl.Text = "340"
        '
        'lblTransAlt
        '
        Me.lblTransAlt.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsAirport, "TransitionAltitude", True))
        Me.lblTransAlt.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransAlt.ForeColor = System.Drawing.Color.Aqua
        Me.lblTransAlt.Location = New System.Drawing.Point(141, 110)
        Me.lblTransAlt.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTransAlt.Name = "lblTransAlt"
        Me.lblTransAlt.Size = New System.Drawing.Size(124, 19)
        Me.lblTransAlt.TabIndex = 6
        Me.lblTransAlt.Text = "18 000"
        '
        'dispArrivalRW
        '
        Me.dispArrivalRW.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispArrivalRW.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispArrivalRW.LeftFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispArrivalRW.LeftText = "Arrival RW:"
        Me.dispArrivalRW.LeftTextColor = System.Drawing.SystemColors.Control
        Me.dispArrivalRW.LeftWidthPercent = 30
        Me.dispArrivalRW.Location = New System.Drawing.Point(12, 143)
        Me.dispArrivalRW.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dispArrivalRW.Name = "dispArrivalRW"
        Me.dispArrivalRW.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispArrivalRW.RightFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispArrivalRW.RightText = ""
        Me.dispArrivalRW.RightTextColor = System.Drawing.Color.Aqua
        Me.dispArrivalRW.RightWidthPercent = 70
        Me.dispArrivalRW.Size = New System.Drawing.Size(304, 20)
        Me.dispArrivalRW.TabIndex = 6
        '
        'lblMagVar
        '
        Me.lblMagVar.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsAirport, "MagVar", True))
        Me.lblMagVar.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMagVar.ForeColor = System.Drawing.Color.Aqua
        Me.lblMagVar.Location = New System.Drawing.Point(143, 78)
        Me.lblMagVar.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMagVar.Name = "lblMagVar"
        Me.lblMagVar.Size = New System.Drawing.Size(108, 19)
        Me.lblMagVar.TabIndex = 5
        Me.lblMagVar.Text = "-7.7"
        '
        'lblName
        '
        Me.lblName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsAirport, "Name", True))
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.Aqua
        Me.lblName.Location = New System.Drawing.Point(66, 17)
        Me.lblName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(158, 20)
        Me.lblName.TabIndex = 4
        Me.lblName.Text = "Frederikshavn"
        '
        'dispBearing
        '
        Me.dispBearing.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBearing.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispBearing.LeftFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBearing.LeftText = "Bearing:"
        Me.dispBearing.LeftTextColor = System.Drawing.SystemColors.Control
        Me.dispBearing.LeftWidthPercent = 30
        Me.dispBearing.Location = New System.Drawing.Point(12, 220)
        Me.dispBearing.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dispBearing.Name = "dispBearing"
        Me.dispBearing.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispBearing.RightFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBearing.RightText = ""
        Me.dispBearing.RightTextColor = System.Drawing.Color.Aqua
        Me.dispBearing.RightWidthPercent = 70
        Me.dispBearing.Size = New System.Drawing.Size(304, 20)
        Me.dispBearing.TabIndex = 3
        '
        'dispDistance
        '
        Me.dispDistance.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDistance.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispDistance.LeftFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDistance.LeftText = "Distance:"
        Me.dispDistance.LeftTextColor = System.Drawing.SystemColors.Control
        Me.dispDistance.LeftWidthPercent = 30
        Me.dispDistance.Location = New System.Drawing.Point(12, 190)
        Me.dispDistance.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dispDistance.Name = "dispDistance"
        Me.dispDistance.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispDistance.RightFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDistance.RightText = ""
        Me.dispDistance.RightTextColor = System.Drawing.Color.Aqua
        Me.dispDistance.RightWidthPercent = 70
        Me.dispDistance.Size = New System.Drawing.Size(304, 20)
        Me.dispDistance.TabIndex = 2
        '
        'lblElev
        '
        Me.lblElev.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsAirport, "Elevation", True))
        Me.lblElev.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblElev.ForeColor = System.Drawing.Color.Aqua
        Me.lblElev.Location = New System.Drawing.Point(14, 78)
        Me.lblElev.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblElev.Name = "lblElev"
        Me.lblElev.Size = New System.Drawing.Size(124, 19)
        Me.lblElev.TabIndex = 1
        Me.lblElev.Text = "12 m"
        '
        'txtIdentifier
        '
        Me.txtIdentifier.BackColor = System.Drawing.Color.Black
        Me.txtIdentifier.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIdentifier.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsAirport, "Identifier", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.txtIdentifier.Font = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIdentifier.ForeColor = System.Drawing.Color.Aqua
        Me.txtIdentifier.Location = New System.Drawing.Point(10, 15)
        Me.txtIdentifier.Margin = New System.Windows.Forms.Padding(2)
        Me.txtIdentifier.Name = "txtIdentifier"
        Me.txtIdentifier.Size = New System.Drawing.Size(51, 23)
        Me.txtIdentifier.TabIndex = 0
        '
        'tabRunways
        '
        Me.tabRunways.BackColor = System.Drawing.Color.Black
        Me.tabRunways.Controls.Add(Me.GroupBox8)
        Me.tabRunways.Controls.Add(Me.GroupBox2)
        Me.tabRunways.Location = New System.Drawing.Point(4, 22)
        Me.tabRunways.Margin = New System.Windows.Forms.Padding(2)
        Me.tabRunways.Name = "tabRunways"
        Me.tabRunways.Padding = New System.Windows.Forms.Padding(2)
        Me.tabRunways.Size = New System.Drawing.Size(530, 305)
        Me.tabRunways.TabIndex = 1
        Me.tabRunways.Text = "Runways"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.GroupBox12)
        Me.GroupBox8.Controls.Add(Me.chkAutoAssignGate)
        Me.GroupBox8.Controls.Add(Me.GroupBox9)
        Me.GroupBox8.Controls.Add(Me.cbGates)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox8.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox8.Location = New System.Drawing.Point(2, 167)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(526, 141)
        Me.GroupBox8.TabIndex = 2
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Gates:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.lbGateAirlines)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(9, 59)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Size = New System.Drawing.Size(176, 76)
        Me.GroupBox12.TabIndex = 4
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Possible Airlines"
        '
        'lbGateAirlines
        '
        Me.lbGateAirlines.BackColor = System.Drawing.Color.Black
        Me.lbGateAirlines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbGateAirlines.ForeColor = System.Drawing.Color.Aqua
        Me.lbGateAirlines.FormattingEnabled = True
        Me.lbGateAirlines.Location = New System.Drawing.Point(2, 15)
        Me.lbGateAirlines.Margin = New System.Windows.Forms.Padding(2)
        Me.lbGateAirlines.Name = "lbGateAirlines"
        Me.lbGateAirlines.Size = New System.Drawing.Size(172, 59)
        Me.lbGateAirlines.TabIndex = 0
        '
        'chkAutoAssignGate
        '
        Me.chkAutoAssignGate.AutoSize = True
        Me.chkAutoAssignGate.Location = New System.Drawing.Point(10, 13)
        Me.chkAutoAssignGate.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAutoAssignGate.Name = "chkAutoAssignGate"
        Me.chkAutoAssignGate.Size = New System.Drawing.Size(108, 17)
        Me.chkAutoAssignGate.TabIndex = 3
        Me.chkAutoAssignGate.Text = "Auto Assign Gate"
        Me.chkAutoAssignGate.UseVisualStyleBackColor = True
        Me.chkAutoAssignGate.Visible = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.GroupBox11)
        Me.GroupBox9.Controls.Add(Me.GroupBox10)
        Me.GroupBox9.ForeColor = System.Drawing.Color.White
        Me.GroupBox9.Location = New System.Drawing.Point(225, 16)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Size = New System.Drawing.Size(231, 119)
        Me.GroupBox9.TabIndex = 2
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Manual Gate Assignment"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.chkGateTypeFilter)
        Me.GroupBox11.Controls.Add(Me.comboGateTypes)
        Me.GroupBox11.ForeColor = System.Drawing.Color.White
        Me.GroupBox11.Location = New System.Drawing.Point(8, 65)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Size = New System.Drawing.Size(219, 43)
        Me.GroupBox11.TabIndex = 8
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Select Gate Type"
        '
        'chkGateTypeFilter
        '
        Me.chkGateTypeFilter.AutoSize = True
        Me.chkGateTypeFilter.Location = New System.Drawing.Point(7, 15)
        Me.chkGateTypeFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.chkGateTypeFilter.Name = "chkGateTypeFilter"
        Me.chkGateTypeFilter.Size = New System.Drawing.Size(15, 14)
        Me.chkGateTypeFilter.TabIndex = 8
        Me.chkGateTypeFilter.UseVisualStyleBackColor = True
        '
        'comboGateTypes
        '
        Me.comboGateTypes.Dock = System.Windows.Forms.DockStyle.Right
        Me.comboGateTypes.FormattingEnabled = True
        Me.comboGateTypes.Items.AddRange(New Object() {"Any", "Gate", "Pier", "Remote Stand", "Hangar", "Helipad", "Cargo"})
        Me.comboGateTypes.Location = New System.Drawing.Point(24, 15)
        Me.comboGateTypes.Margin = New System.Windows.Forms.Padding(2)
        Me.comboGateTypes.Name = "comboGateTypes"
        Me.comboGateTypes.Size = New System.Drawing.Size(193, 21)
        Me.comboGateTypes.TabIndex = 7
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.chkGateAirlineFilter)
        Me.GroupBox10.Controls.Add(Me.comboAirlines)
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(8, 17)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Size = New System.Drawing.Size(219, 43)
        Me.GroupBox10.TabIndex = 7
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Select Airline"
        '
        'chkGateAirlineFilter
        '
        Me.chkGateAirlineFilter.AutoSize = True
        Me.chkGateAirlineFilter.Location = New System.Drawing.Point(7, 15)
        Me.chkGateAirlineFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.chkGateAirlineFilter.Name = "chkGateAirlineFilter"
        Me.chkGateAirlineFilter.Size = New System.Drawing.Size(15, 14)
        Me.chkGateAirlineFilter.TabIndex = 8
        Me.chkGateAirlineFilter.UseVisualStyleBackColor = True
        '
        'comboAirlines
        '
        Me.comboAirlines.DataSource = Me.bsGateAirlines
        Me.comboAirlines.DisplayMember = "Identifier"
        Me.comboAirlines.Dock = System.Windows.Forms.DockStyle.Right
        Me.comboAirlines.FormattingEnabled = True
        Me.comboAirlines.Location = New System.Drawing.Point(24, 15)
        Me.comboAirlines.Margin = New System.Windows.Forms.Padding(2)
        Me.comboAirlines.Name = "comboAirlines"
        Me.comboAirlines.Size = New System.Drawing.Size(193, 21)
        Me.comboAirlines.TabIndex = 7
        '
        'cbGates
        '
        Me.cbGates.BackColor = System.Drawing.Color.Black
        Me.cbGates.DataSource = Me.bsGates
        Me.cbGates.DisplayMember = "GateName"
        Me.cbGates.ForeColor = System.Drawing.Color.Aqua
        Me.cbGates.FormattingEnabled = True
        Me.cbGates.Location = New System.Drawing.Point(9, 35)
        Me.cbGates.Margin = New System.Windows.Forms.Padding(2)
        Me.cbGates.Name = "cbGates"
        Me.cbGates.Size = New System.Drawing.Size(176, 21)
        Me.cbGates.TabIndex = 0
        '
        'bsGates
        '
        Me.bsGates.DataMember = "Gates"
        Me.bsGates.DataSource = Me.bsAirport
        Me.bsGates.Sort = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox2.Controls.Add(Me.dgvILSs)
        Me.GroupBox2.Controls.Add(Me.GroupBox14)
        Me.GroupBox2.Controls.Add(Me.GroupBox13)
        Me.GroupBox2.Controls.Add(Me.btnRunwayPrev)
        Me.GroupBox2.Controls.Add(Me.btnRunwayNext)
        Me.GroupBox2.Controls.Add(Me.GroupBox5)
        Me.GroupBox2.Controls.Add(Me.Display2Column1)
        Me.GroupBox2.Controls.Add(Me.dispBrg)
        Me.GroupBox2.Controls.Add(Me.lblSurface)
        Me.GroupBox2.Controls.Add(Me.Display2Column3)
        Me.GroupBox2.Controls.Add(Me.lblRwyName)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(526, 165)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Runway Info:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 43)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(497, 25)
        Me.TableLayoutPanel1.TabIndex = 21
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(440, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 25)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Glide"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.Location = New System.Drawing.Point(380, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 25)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "VASI"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(317, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 25)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Range"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Location = New System.Drawing.Point(246, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 25)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Freq"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(237, 25)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "ILS && Approach Lights"
        '
        'dgvILSs
        '
        Me.dgvILSs.AllowUserToAddRows = False
        Me.dgvILSs.AllowUserToDeleteRows = False
        Me.dgvILSs.AllowUserToResizeRows = False
        Me.dgvILSs.AutoGenerateColumns = False
        Me.dgvILSs.BackgroundColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Gold
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvILSs.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvILSs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvILSs.ColumnHeadersVisible = False
        Me.dgvILSs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameDataGridViewTextBoxColumn, Me.FrequencyDataGridViewTextBoxColumn, Me.BearingDataGridViewTextBoxColumn, Me.IdentifierDataGridViewTextBoxColumn, Me.LocalizerOnlyDataGridViewTextBoxColumn})
        Me.dgvILSs.DataSource = Me.bsILSs
        Me.dgvILSs.GridColor = System.Drawing.Color.Black
        Me.dgvILSs.Location = New System.Drawing.Point(11, 66)
        Me.dgvILSs.Name = "dgvILSs"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Gold
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvILSs.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvILSs.RowHeadersVisible = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Aqua
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Gold
        Me.dgvILSs.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvILSs.Size = New System.Drawing.Size(498, 57)
        Me.dgvILSs.TabIndex = 20
        '
        'bsILSs
        '
        Me.bsILSs.DataMember = "ILSs"
        Me.bsILSs.DataSource = Me.bsRunway
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label2)
        Me.GroupBox14.ForeColor = System.Drawing.Color.White
        Me.GroupBox14.Location = New System.Drawing.Point(130, 127)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Size = New System.Drawing.Size(125, 33)
        Me.GroupBox14.TabIndex = 19
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Magnetic Variation"
        '
        'Label2
        '
        Me.Label2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "RunwayVariation", True))
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(2, 15)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label2"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label1)
        Me.GroupBox13.ForeColor = System.Drawing.Color.White
        Me.GroupBox13.Location = New System.Drawing.Point(11, 127)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Size = New System.Drawing.Size(107, 33)
        Me.GroupBox13.TabIndex = 18
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Length (ft)"
        '
        'Label1
        '
        Me.Label1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "Length", True))
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(2, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'btnRunwayPrev
        '
        Me.btnRunwayPrev.BackColor = System.Drawing.Color.Black
        Me.btnRunwayPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRunwayPrev.ForeColor = System.Drawing.Color.Transparent
        Me.btnRunwayPrev.Image = Global.P2A2021.My.Resources.Resources.LeftArrow16TransLtBlue
        Me.btnRunwayPrev.Location = New System.Drawing.Point(446, 11)
        Me.btnRunwayPrev.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRunwayPrev.Name = "btnRunwayPrev"
        Me.btnRunwayPrev.Size = New System.Drawing.Size(30, 21)
        Me.btnRunwayPrev.TabIndex = 17
        Me.btnRunwayPrev.UseVisualStyleBackColor = False
        '
        'btnRunwayNext
        '
        Me.btnRunwayNext.BackColor = System.Drawing.Color.Black
        Me.btnRunwayNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRunwayNext.ForeColor = System.Drawing.Color.Transparent
        Me.btnRunwayNext.Image = Global.P2A2021.My.Resources.Resources.RightArrow16TransLtBlue
        Me.btnRunwayNext.Location = New System.Drawing.Point(479, 11)
        Me.btnRunwayNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRunwayNext.Name = "btnRunwayNext"
        Me.btnRunwayNext.Size = New System.Drawing.Size(30, 21)
        Me.btnRunwayNext.TabIndex = 16
        Me.btnRunwayNext.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Display2Column2)
        Me.GroupBox5.Controls.Add(Me.Display2Column4)
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox5.Location = New System.Drawing.Point(267, 128)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(209, 32)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "P.Retro.Flight Rules"
        '
        'Display2Column2
        '
        Me.Display2Column2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "PrimaryFRA", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "0;Un;De"))
        Me.Display2Column2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Display2Column2.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Display2Column2.LeftFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column2.LeftText = "Prim."
        Me.Display2Column2.LeftTextColor = System.Drawing.SystemColors.Control
        Me.Display2Column2.LeftWidthPercent = 35
        Me.Display2Column2.Location = New System.Drawing.Point(92, 15)
        Me.Display2Column2.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Display2Column2.Name = "Display2Column2"
        Me.Display2Column2.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Display2Column2.RightFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column2.RightText = ""
        Me.Display2Column2.RightTextColor = System.Drawing.Color.Aqua
        Me.Display2Column2.RightWidthPercent = 65
        Me.Display2Column2.Size = New System.Drawing.Size(115, 15)
        Me.Display2Column2.TabIndex = 14
        '
        'Display2Column4
        '
        Me.Display2Column4.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "SecondaryFRA", True))
        Me.Display2Column4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Display2Column4.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Display2Column4.LeftFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column4.LeftText = "Sec."
        Me.Display2Column4.LeftTextColor = System.Drawing.SystemColors.Control
        Me.Display2Column4.LeftWidthPercent = 40
        Me.Display2Column4.Location = New System.Drawing.Point(2, 15)
        Me.Display2Column4.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Display2Column4.Name = "Display2Column4"
        Me.Display2Column4.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Display2Column4.RightFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column4.RightText = ""
        Me.Display2Column4.RightTextColor = System.Drawing.Color.Aqua
        Me.Display2Column4.RightWidthPercent = 60
        Me.Display2Column4.Size = New System.Drawing.Size(90, 15)
        Me.Display2Column4.TabIndex = 10
        '
        'Display2Column1
        '
        Me.Display2Column1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "PrimaryFRA", True))
        Me.Display2Column1.DataBindings.Add(New System.Windows.Forms.Binding("Visible", Me.bsRunway, "FRA", True))
        Me.Display2Column1.LeftAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Display2Column1.LeftFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column1.LeftText = "Retro:"
        Me.Display2Column1.LeftTextColor = System.Drawing.SystemColors.Control
        Me.Display2Column1.LeftWidthPercent = 38
        Me.Display2Column1.Location = New System.Drawing.Point(314, 13)
        Me.Display2Column1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Display2Column1.Name = "Display2Column1"
        Me.Display2Column1.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Display2Column1.RightFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column1.RightText = "FRA"
        Me.Display2Column1.RightTextColor = System.Drawing.Color.Aqua
        Me.Display2Column1.RightWidthPercent = 62
        Me.Display2Column1.Size = New System.Drawing.Size(77, 19)
        Me.Display2Column1.TabIndex = 13
        Me.Display2Column1.Visible = False
        '
        'dispBrg
        '
        Me.dispBrg.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "Bearing", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "0;Un;De"))
        Me.dispBrg.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispBrg.LeftFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBrg.LeftText = "Brg:"
        Me.dispBrg.LeftTextColor = System.Drawing.SystemColors.Control
        Me.dispBrg.LeftWidthPercent = 50
        Me.dispBrg.Location = New System.Drawing.Point(395, 13)
        Me.dispBrg.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dispBrg.Name = "dispBrg"
        Me.dispBrg.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispBrg.RightFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBrg.RightText = "00.0"
        Me.dispBrg.RightTextColor = System.Drawing.Color.Aqua
        Me.dispBrg.RightWidthPercent = 50
        Me.dispBrg.Size = New System.Drawing.Size(46, 19)
        Me.dispBrg.TabIndex = 12
        Me.dispBrg.Visible = False
        '
        'Display2Column3
        '
        Me.Display2Column3.DataBindings.Add(New System.Windows.Forms.Binding("Visible", Me.bsRunway, "Length", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "0;Un;De"))
        Me.Display2Column3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsRunway, "Length", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "0;Un;De"))
        Me.Display2Column3.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Display2Column3.LeftFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column3.LeftText = "Length:"
        Me.Display2Column3.LeftTextColor = System.Drawing.Color.Aqua
        Me.Display2Column3.LeftWidthPercent = 45
        Me.Display2Column3.Location = New System.Drawing.Point(172, 11)
        Me.Display2Column3.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Display2Column3.Name = "Display2Column3"
        Me.Display2Column3.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Display2Column3.RightFont = New System.Drawing.Font("Tahoma", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display2Column3.RightText = "3000"
        Me.Display2Column3.RightTextColor = System.Drawing.Color.Aqua
        Me.Display2Column3.RightWidthPercent = 55
        Me.Display2Column3.Size = New System.Drawing.Size(160, 19)
        Me.Display2Column3.TabIndex = 2
        '
        'tabWX
        '
        Me.tabWX.BackColor = System.Drawing.Color.Black
        Me.tabWX.Controls.Add(Me.GroupBox7)
        Me.tabWX.Controls.Add(Me.GroupBox6)
        Me.tabWX.Controls.Add(Me.GroupBox4)
        Me.tabWX.Location = New System.Drawing.Point(4, 22)
        Me.tabWX.Margin = New System.Windows.Forms.Padding(2)
        Me.tabWX.Name = "tabWX"
        Me.tabWX.Size = New System.Drawing.Size(530, 305)
        Me.tabWX.TabIndex = 2
        Me.tabWX.Text = "Wx"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtTAFStr)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox7.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox7.Location = New System.Drawing.Point(0, 165)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(530, 140)
        Me.GroupBox7.TabIndex = 8
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "TAF Forecast"
        '
        'txtTAFStr
        '
        Me.txtTAFStr.BackColor = System.Drawing.Color.Black
        Me.txtTAFStr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtTAFStr.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtTAFStr.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTAFStr.ForeColor = System.Drawing.Color.White
        Me.txtTAFStr.Location = New System.Drawing.Point(2, 15)
        Me.txtTAFStr.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTAFStr.Multiline = True
        Me.txtTAFStr.Name = "txtTAFStr"
        Me.txtTAFStr.ReadOnly = True
        Me.txtTAFStr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTAFStr.Size = New System.Drawing.Size(526, 114)
        Me.txtTAFStr.TabIndex = 0
        Me.txtTAFStr.Text = "TAFSTR"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lblMETARStr)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox6.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox6.Location = New System.Drawing.Point(0, 102)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(530, 63)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Metar:"
        '
        'lblMETARStr
        '
        Me.lblMETARStr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMETARStr.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMETARStr.Location = New System.Drawing.Point(2, 15)
        Me.lblMETARStr.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMETARStr.Name = "lblMETARStr"
        Me.lblMETARStr.Size = New System.Drawing.Size(526, 46)
        Me.lblMETARStr.TabIndex = 0
        Me.lblMETARStr.Text = "METAR goes here"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.dispWX)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(530, 102)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "METAR:"
        '
        'dispWX
        '
        Me.dispWX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispWX.ForeColor = System.Drawing.Color.Aqua
        Me.dispWX.LeftAlign = System.Drawing.ContentAlignment.TopLeft
        Me.dispWX.LeftFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispWX.LeftText = "Label1"
        Me.dispWX.LeftTextColor = System.Drawing.Color.Aqua
        Me.dispWX.LeftWidthPercent = 45
        Me.dispWX.Location = New System.Drawing.Point(2, 15)
        Me.dispWX.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.dispWX.Name = "dispWX"
        Me.dispWX.RightAlign = System.Drawing.ContentAlignment.TopLeft
        Me.dispWX.RightFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispWX.RightText = "Label2"
        Me.dispWX.RightTextColor = System.Drawing.Color.Aqua
        Me.dispWX.RightWidthPercent = 55
        Me.dispWX.Size = New System.Drawing.Size(526, 85)
        Me.dispWX.TabIndex = 0
        '
        'bsFinalApproaches
        '
        Me.bsFinalApproaches.DataMember = "FinalApproaches"
        Me.bsFinalApproaches.DataSource = Me.bsRunway
        '
        'GMap1
        '
        Me.GMap1.Bearing = 0!
        Me.GMap1.CanDragMap = True
        Me.GMap1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GMap1.GrayScaleMode = False
        Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap1.Location = New System.Drawing.Point(0, 295)
        Me.GMap1.Margin = New System.Windows.Forms.Padding(2)
        Me.GMap1.MarkersEnabled = True
        Me.GMap1.MaxZoom = 16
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
        Me.GMap1.Size = New System.Drawing.Size(538, 335)
        Me.GMap1.TabIndex = 6
        Me.GMap1.Zoom = 0R
        '
        'NameDataGridViewTextBoxColumn
        '
        Me.NameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NameDataGridViewTextBoxColumn.DataPropertyName = "Name"
        Me.NameDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.NameDataGridViewTextBoxColumn.Name = "NameDataGridViewTextBoxColumn"
        '
        'FrequencyDataGridViewTextBoxColumn
        '
        Me.FrequencyDataGridViewTextBoxColumn.DataPropertyName = "Frequency"
        Me.FrequencyDataGridViewTextBoxColumn.HeaderText = "Frequency"
        Me.FrequencyDataGridViewTextBoxColumn.Name = "FrequencyDataGridViewTextBoxColumn"
        Me.FrequencyDataGridViewTextBoxColumn.Width = 80
        '
        'BearingDataGridViewTextBoxColumn
        '
        Me.BearingDataGridViewTextBoxColumn.DataPropertyName = "Range"
        Me.BearingDataGridViewTextBoxColumn.HeaderText = "Range"
        Me.BearingDataGridViewTextBoxColumn.Name = "BearingDataGridViewTextBoxColumn"
        Me.BearingDataGridViewTextBoxColumn.Width = 60
        '
        'IdentifierDataGridViewTextBoxColumn
        '
        Me.IdentifierDataGridViewTextBoxColumn.DataPropertyName = "VASI"
        Me.IdentifierDataGridViewTextBoxColumn.HeaderText = "VASI"
        Me.IdentifierDataGridViewTextBoxColumn.Name = "IdentifierDataGridViewTextBoxColumn"
        Me.IdentifierDataGridViewTextBoxColumn.Width = 60
        '
        'LocalizerOnlyDataGridViewTextBoxColumn
        '
        Me.LocalizerOnlyDataGridViewTextBoxColumn.DataPropertyName = "LocalizerOnly"
        Me.LocalizerOnlyDataGridViewTextBoxColumn.HeaderText = "LocalizerOnly"
        Me.LocalizerOnlyDataGridViewTextBoxColumn.Name = "LocalizerOnlyDataGridViewTextBoxColumn"
        Me.LocalizerOnlyDataGridViewTextBoxColumn.ReadOnly = True
        Me.LocalizerOnlyDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LocalizerOnlyDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.LocalizerOnlyDataGridViewTextBoxColumn.Width = 60
        '
        'frmAptInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(538, 630)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GMap1)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmAptInfo"
        Me.Text = "Airport Detail - Pilot2ATC.com"
        CType(Me.bsRunway, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsAirport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabAirport.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabRunways.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.bsGateAirlines, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsGates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.dgvILSs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsILSs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.tabWX.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.bsFinalApproaches, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsGateTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
