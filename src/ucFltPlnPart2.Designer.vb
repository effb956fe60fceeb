Partial Class ucFltPln
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFltPln))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dispClimbRate = New P2A2021.Btn2LineDisplay()
        Me.bsFltPln = New System.Windows.Forms.BindingSource(Me.components)
        Me.dispCruiseAlt = New P2A2021.Btn2LineDisplay()
        Me.dispPlanGS = New P2A2021.Btn2LineDisplay()
        Me.dispDescentRate = New P2A2021.Btn2LineDisplay()
        Me.dispETE = New P2A2021.Btn2LineDisplay()
        Me.dispPlanDistance = New P2A2021.Btn2LineDisplay()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbFltPlnVFR = New System.Windows.Forms.RadioButton()
        Me.rbFltPlnIFR = New System.Windows.Forms.RadioButton()
        Me.btnFPLNew = New System.Windows.Forms.Button()
        Me.btnFPLValidate = New System.Windows.Forms.Button()
        Me.btnFPLAutoPlan = New System.Windows.Forms.Button()
        Me.dispTOD = New P2A2021.Btn2LineDisplay()
        Me.btnFPLFile = New System.Windows.Forms.Button()
        Me.btnPrintFPL = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnExportATCFltPln = New System.Windows.Forms.Button()
        Me.btnShowATCFltPln = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnFPLSave = New System.Windows.Forms.Button()
        Me.btnFPLLoad = New System.Windows.Forms.Button()
        Me.btnFPLImport = New System.Windows.Forms.Button()
        Me.btnFPLExport = New System.Windows.Forms.Button()
        Me.btnAPPRAdd = New System.Windows.Forms.Button()
        Me.btnSTARAdd = New System.Windows.Forms.Button()
        Me.btnSIDAdd = New System.Windows.Forms.Button()
        Me.btnWptUp = New System.Windows.Forms.Button()
        Me.btnWptDn = New System.Windows.Forms.Button()
        Me.btnWptAdd = New System.Windows.Forms.Button()
        Me.btnWptDelete = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.dgvFltPln = New System.Windows.Forms.DataGridView()
        Me.FPIcon = New System.Windows.Forms.DataGridViewImageColumn()
        Me.IdentifierDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViaDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrackStringDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrackDistanceDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetSpeedStringDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TrackETEStringDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AltitudeConstraintStringDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TargetAltitudeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bsRoute = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.bsFltPln, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.dgvFltPln, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsRoute, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(630, 81)
        Me.Panel1.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dispClimbRate, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dispCruiseAlt, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dispPlanGS, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dispDescentRate, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dispETE, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dispPlanDistance, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnFPLNew, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnFPLValidate, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnFPLAutoPlan, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.dispTOD, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnFPLFile, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnPrintFPL, 5, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(630, 81)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'dispClimbRate
        '
        Me.dispClimbRate.AccessibleName = "ClmbRat"
        Me.dispClimbRate.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispClimbRate.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispClimbRate.BotHeightPercent = 50
        Me.dispClimbRate.BotText = " "
        Me.dispClimbRate.BotTextColor = System.Drawing.Color.Aqua
        Me.dispClimbRate.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsFltPln, "ClimbRate", True))
        Me.dispClimbRate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispClimbRate.Location = New System.Drawing.Point(2, 2)
        Me.dispClimbRate.Margin = New System.Windows.Forms.Padding(2)
        Me.dispClimbRate.Name = "dispClimbRate"
        Me.dispClimbRate.Size = New System.Drawing.Size(96, 36)
        Me.dispClimbRate.TabIndex = 1
        Me.dispClimbRate.ToolTipHint = ""
        Me.dispClimbRate.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispClimbRate.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispClimbRate.TopHeightPercent = 50
        Me.dispClimbRate.TopText = "ccc"
        Me.dispClimbRate.TopTextColor = System.Drawing.Color.White
        '
        'bsFltPln
        '
        Me.bsFltPln.DataSource = GetType(P2A2021.FltPlan)
        '
        'dispCruiseAlt
        '
        Me.dispCruiseAlt.AccessibleName = "CruAlt"
        Me.dispCruiseAlt.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispCruiseAlt.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispCruiseAlt.BotHeightPercent = 50
        Me.dispCruiseAlt.BotText = " "
        Me.dispCruiseAlt.BotTextColor = System.Drawing.Color.Aqua
        Me.dispCruiseAlt.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsFltPln, "CruiseAltitudeString", True))
        Me.dispCruiseAlt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispCruiseAlt.Location = New System.Drawing.Point(102, 2)
        Me.dispCruiseAlt.Margin = New System.Windows.Forms.Padding(2)
        Me.dispCruiseAlt.Name = "dispCruiseAlt"
        Me.dispCruiseAlt.Size = New System.Drawing.Size(56, 36)
        Me.dispCruiseAlt.TabIndex = 2
        Me.dispCruiseAlt.ToolTipHint = ""
        Me.dispCruiseAlt.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispCruiseAlt.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispCruiseAlt.TopHeightPercent = 50
        Me.dispCruiseAlt.TopText = "Alt"
        Me.dispCruiseAlt.TopTextColor = System.Drawing.Color.White
        '
        'dispPlanGS
        '
        Me.dispPlanGS.AccessibleName = "GrndSp"
        Me.dispPlanGS.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispPlanGS.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispPlanGS.BotHeightPercent = 50
        Me.dispPlanGS.BotText = " "
        Me.dispPlanGS.BotTextColor = System.Drawing.Color.Aqua
        Me.dispPlanGS.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsFltPln, "PlanGrndSpeed", True))
        Me.dispPlanGS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispPlanGS.Location = New System.Drawing.Point(162, 2)
        Me.dispPlanGS.Margin = New System.Windows.Forms.Padding(2)
        Me.dispPlanGS.Name = "dispPlanGS"
        Me.dispPlanGS.Size = New System.Drawing.Size(56, 36)
        Me.dispPlanGS.TabIndex = 3
        Me.dispPlanGS.ToolTipHint = ""
        Me.dispPlanGS.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispPlanGS.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispPlanGS.TopHeightPercent = 50
        Me.dispPlanGS.TopText = "GS"
        Me.dispPlanGS.TopTextColor = System.Drawing.Color.White
        '
        'dispDescentRate
        '
        Me.dispDescentRate.AccessibleName = "Desnt"
        Me.dispDescentRate.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispDescentRate.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDescentRate.BotHeightPercent = 50
        Me.dispDescentRate.BotText = " "
        Me.dispDescentRate.BotTextColor = System.Drawing.Color.Aqua
        Me.dispDescentRate.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsFltPln, "FormatedDescentRate", True))
        Me.dispDescentRate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispDescentRate.Location = New System.Drawing.Point(332, 2)
        Me.dispDescentRate.Margin = New System.Windows.Forms.Padding(2)
        Me.dispDescentRate.Name = "dispDescentRate"
        Me.dispDescentRate.Size = New System.Drawing.Size(51, 36)
        Me.dispDescentRate.TabIndex = 6
        Me.dispDescentRate.ToolTipHint = ""
        Me.dispDescentRate.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispDescentRate.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDescentRate.TopHeightPercent = 50
        Me.dispDescentRate.TopText = "Dist"
        Me.dispDescentRate.TopTextColor = System.Drawing.Color.White
        '
        'dispETE
        '
        Me.dispETE.AccessibleName = "Time ETE"
        Me.dispETE.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispETE.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispETE.BotHeightPercent = 50
        Me.dispETE.BotText = " "
        Me.dispETE.BotTextColor = System.Drawing.Color.Aqua
        Me.dispETE.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsFltPln, "PlanETEString", True))
        Me.dispETE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispETE.Location = New System.Drawing.Point(277, 2)
        Me.dispETE.Margin = New System.Windows.Forms.Padding(2)
        Me.dispETE.Name = "dispETE"
        Me.dispETE.Size = New System.Drawing.Size(51, 36)
        Me.dispETE.TabIndex = 5
        Me.dispETE.ToolTipHint = ""
        Me.dispETE.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispETE.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispETE.TopHeightPercent = 50
        Me.dispETE.TopText = "ETE"
        Me.dispETE.TopTextColor = System.Drawing.Color.White
        '
        'dispPlanDistance
        '
        Me.dispPlanDistance.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispPlanDistance.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispPlanDistance.BotHeightPercent = 50
        Me.dispPlanDistance.BotText = " "
        Me.dispPlanDistance.BotTextColor = System.Drawing.Color.Aqua
        Me.dispPlanDistance.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsFltPln, "PlanDistanceString", True))
        Me.dispPlanDistance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispPlanDistance.Location = New System.Drawing.Point(222, 2)
        Me.dispPlanDistance.Margin = New System.Windows.Forms.Padding(2)
        Me.dispPlanDistance.Name = "dispPlanDistance"
        Me.dispPlanDistance.Size = New System.Drawing.Size(51, 36)
        Me.dispPlanDistance.TabIndex = 4
        Me.dispPlanDistance.ToolTipHint = ""
        Me.dispPlanDistance.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispPlanDistance.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispPlanDistance.TopHeightPercent = 50
        Me.dispPlanDistance.TopText = "Dist"
        Me.dispPlanDistance.TopTextColor = System.Drawing.Color.White
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbFltPlnVFR)
        Me.GroupBox1.Controls.Add(Me.rbFltPlnIFR)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Aqua
        Me.GroupBox1.Location = New System.Drawing.Point(3, 43)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(94, 35)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rules"
        '
        'rbFltPlnVFR
        '
        Me.rbFltPlnVFR.AccessibleName = "VFR"
        Me.rbFltPlnVFR.AutoSize = True
        Me.rbFltPlnVFR.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbFltPlnVFR.Location = New System.Drawing.Point(3, 16)
        Me.rbFltPlnVFR.Name = "rbFltPlnVFR"
        Me.rbFltPlnVFR.Size = New System.Drawing.Size(46, 16)
        Me.rbFltPlnVFR.TabIndex = 8
        Me.rbFltPlnVFR.Text = "VFR"
        Me.rbFltPlnVFR.UseVisualStyleBackColor = True
        '
        'rbFltPlnIFR
        '
        Me.rbFltPlnIFR.AccessibleName = "IFR"
        Me.rbFltPlnIFR.AutoSize = True
        Me.rbFltPlnIFR.Checked = True
        Me.rbFltPlnIFR.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbFltPlnIFR.Location = New System.Drawing.Point(49, 16)
        Me.rbFltPlnIFR.Name = "rbFltPlnIFR"
        Me.rbFltPlnIFR.Size = New System.Drawing.Size(42, 16)
        Me.rbFltPlnIFR.TabIndex = 9
        Me.rbFltPlnIFR.TabStop = True
        Me.rbFltPlnIFR.Text = "IFR"
        Me.rbFltPlnIFR.UseVisualStyleBackColor = True
        '
        'btnFPLNew
        '
        Me.btnFPLNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLNew.ForeColor = System.Drawing.Color.White
        Me.btnFPLNew.Image = CType(resources.GetObject("btnFPLNew.Image"), System.Drawing.Image)
        Me.btnFPLNew.Location = New System.Drawing.Point(102, 42)
        Me.btnFPLNew.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLNew.Name = "btnFPLNew"
        Me.btnFPLNew.Size = New System.Drawing.Size(56, 37)
        Me.btnFPLNew.TabIndex = 10
        Me.btnFPLNew.Text = "New"
        Me.btnFPLNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFPLNew.UseVisualStyleBackColor = True
        '
        'btnFPLValidate
        '
        Me.btnFPLValidate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLValidate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLValidate.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLValidate.ForeColor = System.Drawing.Color.White
        Me.btnFPLValidate.Image = CType(resources.GetObject("btnFPLValidate.Image"), System.Drawing.Image)
        Me.btnFPLValidate.Location = New System.Drawing.Point(162, 42)
        Me.btnFPLValidate.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLValidate.Name = "btnFPLValidate"
        Me.btnFPLValidate.Size = New System.Drawing.Size(56, 37)
        Me.btnFPLValidate.TabIndex = 11
        Me.btnFPLValidate.Text = "Validate"
        Me.btnFPLValidate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFPLValidate.UseVisualStyleBackColor = True
        '
        'btnFPLAutoPlan
        '
        Me.btnFPLAutoPlan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLAutoPlan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLAutoPlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLAutoPlan.ForeColor = System.Drawing.Color.White
        Me.btnFPLAutoPlan.Image = CType(resources.GetObject("btnFPLAutoPlan.Image"), System.Drawing.Image)
        Me.btnFPLAutoPlan.Location = New System.Drawing.Point(387, 42)
        Me.btnFPLAutoPlan.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLAutoPlan.Name = "btnFPLAutoPlan"
        Me.btnFPLAutoPlan.Size = New System.Drawing.Size(241, 37)
        Me.btnFPLAutoPlan.TabIndex = 15
        Me.btnFPLAutoPlan.Text = "Actions"
        Me.btnFPLAutoPlan.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFPLAutoPlan.UseVisualStyleBackColor = True
        '
        'dispTOD
        '
        Me.dispTOD.AccessibleName = "Elapsed OR Local Time"
        Me.dispTOD.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispTOD.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispTOD.BotHeightPercent = 50
        Me.dispTOD.BotText = " "
        Me.dispTOD.BotTextColor = System.Drawing.Color.Aqua
        Me.dispTOD.DataBindings.Add(New System.Windows.Forms.Binding("BotText", Me.bsFltPln, "FormatedTODDistance", True))
        Me.dispTOD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispTOD.Location = New System.Drawing.Point(387, 2)
        Me.dispTOD.Margin = New System.Windows.Forms.Padding(2)
        Me.dispTOD.Name = "dispTOD"
        Me.dispTOD.Size = New System.Drawing.Size(241, 36)
        Me.dispTOD.TabIndex = 7
        Me.dispTOD.ToolTipHint = ""
        Me.dispTOD.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dispTOD.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispTOD.TopHeightPercent = 50
        Me.dispTOD.TopText = "Time"
        Me.dispTOD.TopTextColor = System.Drawing.Color.White
        '
        'btnFPLFile
        '
        Me.btnFPLFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnFPLFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLFile.ForeColor = System.Drawing.Color.White
        Me.btnFPLFile.Image = CType(resources.GetObject("btnFPLFile.Image"), System.Drawing.Image)
        Me.btnFPLFile.Location = New System.Drawing.Point(222, 42)
        Me.btnFPLFile.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLFile.Name = "btnFPLFile"
        Me.btnFPLFile.Size = New System.Drawing.Size(51, 37)
        Me.btnFPLFile.TabIndex = 12
        Me.btnFPLFile.Text = "File"
        Me.btnFPLFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnFPLFile.UseVisualStyleBackColor = True
        '
        'btnPrintFPL
        '
        Me.btnPrintFPL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnPrintFPL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrintFPL.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrintFPL.ForeColor = System.Drawing.Color.White
        Me.btnPrintFPL.Image = CType(resources.GetObject("btnPrintFPL.Image"), System.Drawing.Image)
        Me.btnPrintFPL.Location = New System.Drawing.Point(332, 42)
        Me.btnPrintFPL.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrintFPL.Name = "btnPrintFPL"
        Me.btnPrintFPL.Size = New System.Drawing.Size(51, 37)
        Me.btnPrintFPL.TabIndex = 14
        Me.btnPrintFPL.Text = "Print"
        Me.btnPrintFPL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnPrintFPL.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 433)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(630, 78)
        Me.Panel2.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 8
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.9673!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.9673!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.97028!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.97028!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 0.1248423!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnExportATCFltPln, 7, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnShowATCFltPln, 7, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 4, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 3, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnFPLSave, 5, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnFPLLoad, 5, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnFPLImport, 6, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnFPLExport, 6, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnAPPRAdd, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnSTARAdd, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnSIDAdd, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnWptUp, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnWptDn, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnWptAdd, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnWptDelete, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 2, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(630, 78)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'btnExportATCFltPln
        '
        Me.btnExportATCFltPln.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnExportATCFltPln.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExportATCFltPln.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportATCFltPln.ForeColor = System.Drawing.Color.White
        Me.btnExportATCFltPln.Location = New System.Drawing.Point(628, 41)
        Me.btnExportATCFltPln.Margin = New System.Windows.Forms.Padding(2)
        Me.btnExportATCFltPln.Name = "btnExportATCFltPln"
        Me.btnExportATCFltPln.Size = New System.Drawing.Size(1, 35)
        Me.btnExportATCFltPln.TabIndex = 27
        Me.btnExportATCFltPln.Text = "Export to ATC"
        Me.btnExportATCFltPln.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExportATCFltPln.UseVisualStyleBackColor = True
        Me.btnExportATCFltPln.Visible = False
        '
        'btnShowATCFltPln
        '
        Me.btnShowATCFltPln.BackColor = System.Drawing.Color.Black
        Me.btnShowATCFltPln.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnShowATCFltPln.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShowATCFltPln.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowATCFltPln.ForeColor = System.Drawing.Color.White
        Me.btnShowATCFltPln.Location = New System.Drawing.Point(628, 2)
        Me.btnShowATCFltPln.Margin = New System.Windows.Forms.Padding(2)
        Me.btnShowATCFltPln.Name = "btnShowATCFltPln"
        Me.btnShowATCFltPln.Size = New System.Drawing.Size(1, 35)
        Me.btnShowATCFltPln.TabIndex = 26
        Me.btnShowATCFltPln.Text = "Show ATC Fpln"
        Me.btnShowATCFltPln.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnShowATCFltPln.UseVisualStyleBackColor = False
        Me.btnShowATCFltPln.Visible = False
        '
        'Label3
        '
        Me.Label3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFltPln, "ActiveApproachName", True))
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.ForeColor = System.Drawing.Color.Aqua
        Me.Label3.Location = New System.Drawing.Point(356, 39)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 39)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = " "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFltPln, "ActiveSTARNameFull", True))
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.ForeColor = System.Drawing.Color.Aqua
        Me.Label2.Location = New System.Drawing.Point(274, 39)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 39)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = " "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnFPLSave
        '
        Me.btnFPLSave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLSave.ForeColor = System.Drawing.Color.White
        Me.btnFPLSave.Image = CType(resources.GetObject("btnFPLSave.Image"), System.Drawing.Image)
        Me.btnFPLSave.Location = New System.Drawing.Point(438, 41)
        Me.btnFPLSave.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLSave.Name = "btnFPLSave"
        Me.btnFPLSave.Size = New System.Drawing.Size(91, 35)
        Me.btnFPLSave.TabIndex = 29
        Me.btnFPLSave.Text = "Save FPL"
        Me.btnFPLSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFPLSave.UseVisualStyleBackColor = True
        '
        'btnFPLLoad
        '
        Me.btnFPLLoad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLLoad.ForeColor = System.Drawing.Color.White
        Me.btnFPLLoad.Image = CType(resources.GetObject("btnFPLLoad.Image"), System.Drawing.Image)
        Me.btnFPLLoad.Location = New System.Drawing.Point(438, 2)
        Me.btnFPLLoad.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLLoad.Name = "btnFPLLoad"
        Me.btnFPLLoad.Size = New System.Drawing.Size(91, 35)
        Me.btnFPLLoad.TabIndex = 22
        Me.btnFPLLoad.Text = "Load"
        Me.btnFPLLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFPLLoad.UseVisualStyleBackColor = True
        '
        'btnFPLImport
        '
        Me.btnFPLImport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLImport.ForeColor = System.Drawing.Color.White
        Me.btnFPLImport.Image = CType(resources.GetObject("btnFPLImport.Image"), System.Drawing.Image)
        Me.btnFPLImport.Location = New System.Drawing.Point(533, 2)
        Me.btnFPLImport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLImport.Name = "btnFPLImport"
        Me.btnFPLImport.Size = New System.Drawing.Size(91, 35)
        Me.btnFPLImport.TabIndex = 23
        Me.btnFPLImport.Text = "Import XML"
        Me.btnFPLImport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFPLImport.UseVisualStyleBackColor = True
        '
        'btnFPLExport
        '
        Me.btnFPLExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFPLExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFPLExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFPLExport.ForeColor = System.Drawing.Color.White
        Me.btnFPLExport.Image = CType(resources.GetObject("btnFPLExport.Image"), System.Drawing.Image)
        Me.btnFPLExport.Location = New System.Drawing.Point(533, 41)
        Me.btnFPLExport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFPLExport.Name = "btnFPLExport"
        Me.btnFPLExport.Size = New System.Drawing.Size(91, 35)
        Me.btnFPLExport.TabIndex = 30
        Me.btnFPLExport.Text = "Export XML"
        Me.btnFPLExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFPLExport.UseVisualStyleBackColor = True
        '
        'btnAPPRAdd
        '
        Me.btnAPPRAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAPPRAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAPPRAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAPPRAdd.ForeColor = System.Drawing.Color.White
        Me.btnAPPRAdd.Image = CType(resources.GetObject("btnAPPRAdd.Image"), System.Drawing.Image)
        Me.btnAPPRAdd.Location = New System.Drawing.Point(356, 2)
        Me.btnAPPRAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAPPRAdd.Name = "btnAPPRAdd"
        Me.btnAPPRAdd.Size = New System.Drawing.Size(78, 35)
        Me.btnAPPRAdd.TabIndex = 21
        Me.btnAPPRAdd.Text = "Appr"
        Me.btnAPPRAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAPPRAdd.UseVisualStyleBackColor = True
        '
        'btnSTARAdd
        '
        Me.btnSTARAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSTARAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSTARAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSTARAdd.ForeColor = System.Drawing.Color.White
        Me.btnSTARAdd.Image = CType(resources.GetObject("btnSTARAdd.Image"), System.Drawing.Image)
        Me.btnSTARAdd.Location = New System.Drawing.Point(274, 2)
        Me.btnSTARAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSTARAdd.Name = "btnSTARAdd"
        Me.btnSTARAdd.Size = New System.Drawing.Size(78, 35)
        Me.btnSTARAdd.TabIndex = 20
        Me.btnSTARAdd.Text = "STAR"
        Me.btnSTARAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSTARAdd.UseVisualStyleBackColor = True
        '
        'btnSIDAdd
        '
        Me.btnSIDAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSIDAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSIDAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSIDAdd.ForeColor = System.Drawing.Color.White
        Me.btnSIDAdd.Image = CType(resources.GetObject("btnSIDAdd.Image"), System.Drawing.Image)
        Me.btnSIDAdd.Location = New System.Drawing.Point(192, 2)
        Me.btnSIDAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSIDAdd.Name = "btnSIDAdd"
        Me.btnSIDAdd.Size = New System.Drawing.Size(78, 35)
        Me.btnSIDAdd.TabIndex = 19
        Me.btnSIDAdd.Text = "SID"
        Me.btnSIDAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSIDAdd.UseVisualStyleBackColor = True
        '
        'btnWptUp
        '
        Me.btnWptUp.AccessibleName = "RoutUP"
        Me.btnWptUp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWptUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWptUp.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWptUp.ForeColor = System.Drawing.Color.White
        Me.btnWptUp.Image = CType(resources.GetObject("btnWptUp.Image"), System.Drawing.Image)
        Me.btnWptUp.Location = New System.Drawing.Point(97, 2)
        Me.btnWptUp.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWptUp.Name = "btnWptUp"
        Me.btnWptUp.Size = New System.Drawing.Size(91, 35)
        Me.btnWptUp.TabIndex = 18
        Me.btnWptUp.Text = "Up"
        Me.btnWptUp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnWptUp.UseVisualStyleBackColor = True
        '
        'btnWptDn
        '
        Me.btnWptDn.AccessibleName = "RoutDN"
        Me.btnWptDn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWptDn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWptDn.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWptDn.ForeColor = System.Drawing.Color.White
        Me.btnWptDn.Image = CType(resources.GetObject("btnWptDn.Image"), System.Drawing.Image)
        Me.btnWptDn.Location = New System.Drawing.Point(97, 41)
        Me.btnWptDn.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWptDn.Name = "btnWptDn"
        Me.btnWptDn.Size = New System.Drawing.Size(91, 35)
        Me.btnWptDn.TabIndex = 25
        Me.btnWptDn.Text = "Dn"
        Me.btnWptDn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnWptDn.UseVisualStyleBackColor = True
        '
        'btnWptAdd
        '
        Me.btnWptAdd.AccessibleName = "RoutAdd"
        Me.btnWptAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWptAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWptAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWptAdd.ForeColor = System.Drawing.Color.White
        Me.btnWptAdd.Image = CType(resources.GetObject("btnWptAdd.Image"), System.Drawing.Image)
        Me.btnWptAdd.Location = New System.Drawing.Point(2, 2)
        Me.btnWptAdd.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWptAdd.Name = "btnWptAdd"
        Me.btnWptAdd.Size = New System.Drawing.Size(91, 35)
        Me.btnWptAdd.TabIndex = 17
        Me.btnWptAdd.Text = "RoutAdd"
        Me.btnWptAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnWptAdd.UseVisualStyleBackColor = True
        '
        'btnWptDelete
        '
        Me.btnWptDelete.AccessibleName = "RoutDEL"
        Me.btnWptDelete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWptDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWptDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWptDelete.ForeColor = System.Drawing.Color.White
        Me.btnWptDelete.Image = CType(resources.GetObject("btnWptDelete.Image"), System.Drawing.Image)
        Me.btnWptDelete.Location = New System.Drawing.Point(2, 41)
        Me.btnWptDelete.Margin = New System.Windows.Forms.Padding(2)
        Me.btnWptDelete.Name = "btnWptDelete"
        Me.btnWptDelete.Size = New System.Drawing.Size(91, 35)
        Me.btnWptDelete.TabIndex = 24
        Me.btnWptDelete.Text = "Del"
        Me.btnWptDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnWptDelete.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsFltPln, "ActiveSIDPlanNameFull", True))
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.ForeColor = System.Drawing.Color.Aqua
        Me.Label1.Location = New System.Drawing.Point(192, 39)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 39)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = " "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = "FltPln"
        '
        'dgvFltPln
        '
        Me.dgvFltPln.AllowUserToAddRows = False
        Me.dgvFltPln.AllowUserToDeleteRows = False
        Me.dgvFltPln.AllowUserToOrderColumns = True
        Me.dgvFltPln.AllowUserToResizeColumns = False
        Me.dgvFltPln.AllowUserToResizeRows = False
        Me.dgvFltPln.AutoGenerateColumns = False
        Me.dgvFltPln.BackgroundColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFltPln.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvFltPln.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFltPln.ColumnHeadersVisible = False
        Me.dgvFltPln.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FPIcon, Me.IdentifierDataGridViewTextBoxColumn, Me.ViaDataGridViewTextBoxColumn, Me.TrackStringDataGridViewTextBoxColumn, Me.TrackDistanceDataGridViewTextBoxColumn, Me.TargetSpeedStringDataGridViewTextBoxColumn, Me.TrackETEStringDataGridViewTextBoxColumn, Me.AltitudeConstraintStringDataGridViewTextBoxColumn, Me.TargetAltitudeDataGridViewTextBoxColumn})
        Me.dgvFltPln.Cursor = System.Windows.Forms.Cursors.Default
        Me.dgvFltPln.DataSource = Me.bsRoute
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Aqua
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Aqua
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvFltPln.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvFltPln.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFltPln.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvFltPln.Location = New System.Drawing.Point(0, 81)
        Me.dgvFltPln.Margin = New System.Windows.Forms.Padding(2)
        Me.dgvFltPln.MultiSelect = False
        Me.dgvFltPln.Name = "dgvFltPln"
        Me.dgvFltPln.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFltPln.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvFltPln.RowHeadersVisible = False
        Me.dgvFltPln.RowHeadersWidth = 30
        Me.dgvFltPln.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Aqua
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Aqua
        Me.dgvFltPln.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvFltPln.RowTemplate.Height = 48
        Me.dgvFltPln.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvFltPln.Size = New System.Drawing.Size(630, 352)
        Me.dgvFltPln.TabIndex = 16
        '
        'FPIcon
        '
        Me.FPIcon.DataPropertyName = "FPIcon"
        Me.FPIcon.HeaderText = "FPIcon"
        Me.FPIcon.MinimumWidth = 6
        Me.FPIcon.Name = "FPIcon"
        Me.FPIcon.ReadOnly = True
        Me.FPIcon.Width = 25
        '
        'IdentifierDataGridViewTextBoxColumn
        '
        Me.IdentifierDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.IdentifierDataGridViewTextBoxColumn.DataPropertyName = "StringDisplayIdent"
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.IdentifierDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle5
        Me.IdentifierDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.IdentifierDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.IdentifierDataGridViewTextBoxColumn.Name = "IdentifierDataGridViewTextBoxColumn"
        Me.IdentifierDataGridViewTextBoxColumn.ReadOnly = True
        '
        'ViaDataGridViewTextBoxColumn
        '
        Me.ViaDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ViaDataGridViewTextBoxColumn.DataPropertyName = "StringWptViaAirway"
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViaDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle6
        Me.ViaDataGridViewTextBoxColumn.HeaderText = "Via"
        Me.ViaDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.ViaDataGridViewTextBoxColumn.Name = "ViaDataGridViewTextBoxColumn"
        Me.ViaDataGridViewTextBoxColumn.ReadOnly = True
        Me.ViaDataGridViewTextBoxColumn.Width = 90
        '
        'TrackStringDataGridViewTextBoxColumn
        '
        Me.TrackStringDataGridViewTextBoxColumn.DataPropertyName = "TrackString"
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TrackStringDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle7
        Me.TrackStringDataGridViewTextBoxColumn.HeaderText = "Trk"
        Me.TrackStringDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.TrackStringDataGridViewTextBoxColumn.Name = "TrackStringDataGridViewTextBoxColumn"
        Me.TrackStringDataGridViewTextBoxColumn.ReadOnly = True
        Me.TrackStringDataGridViewTextBoxColumn.Width = 50
        '
        'TrackDistanceDataGridViewTextBoxColumn
        '
        Me.TrackDistanceDataGridViewTextBoxColumn.DataPropertyName = "TrackDistance"
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TrackDistanceDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle8
        Me.TrackDistanceDataGridViewTextBoxColumn.HeaderText = "Dist"
        Me.TrackDistanceDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.TrackDistanceDataGridViewTextBoxColumn.Name = "TrackDistanceDataGridViewTextBoxColumn"
        Me.TrackDistanceDataGridViewTextBoxColumn.ReadOnly = True
        Me.TrackDistanceDataGridViewTextBoxColumn.Width = 60
        '
        'TargetSpeedStringDataGridViewTextBoxColumn
        '
        Me.TargetSpeedStringDataGridViewTextBoxColumn.DataPropertyName = "TargetSpeedString"
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TargetSpeedStringDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle9
        Me.TargetSpeedStringDataGridViewTextBoxColumn.HeaderText = "Spd"
        Me.TargetSpeedStringDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.TargetSpeedStringDataGridViewTextBoxColumn.Name = "TargetSpeedStringDataGridViewTextBoxColumn"
        Me.TargetSpeedStringDataGridViewTextBoxColumn.ReadOnly = True
        Me.TargetSpeedStringDataGridViewTextBoxColumn.Width = 50
        '
        'TrackETEStringDataGridViewTextBoxColumn
        '
        Me.TrackETEStringDataGridViewTextBoxColumn.DataPropertyName = "TrackETEString"
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TrackETEStringDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle10
        Me.TrackETEStringDataGridViewTextBoxColumn.HeaderText = "ETE"
        Me.TrackETEStringDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.TrackETEStringDataGridViewTextBoxColumn.Name = "TrackETEStringDataGridViewTextBoxColumn"
        Me.TrackETEStringDataGridViewTextBoxColumn.ReadOnly = True
        Me.TrackETEStringDataGridViewTextBoxColumn.Width = 80
        '
        'AltitudeConstraintStringDataGridViewTextBoxColumn
        '
        Me.AltitudeConstraintStringDataGridViewTextBoxColumn.DataPropertyName = "AltitudeConstraintString"
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AltitudeConstraintStringDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle11
        Me.AltitudeConstraintStringDataGridViewTextBoxColumn.HeaderText = "Constraint"
        Me.AltitudeConstraintStringDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.AltitudeConstraintStringDataGridViewTextBoxColumn.Name = "AltitudeConstraintStringDataGridViewTextBoxColumn"
        Me.AltitudeConstraintStringDataGridViewTextBoxColumn.Width = 70
        '
        'TargetAltitudeDataGridViewTextBoxColumn
        '
        Me.TargetAltitudeDataGridViewTextBoxColumn.DataPropertyName = "TargetAltitude"
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TargetAltitudeDataGridViewTextBoxColumn.DefaultCellStyle = DataGridViewCellStyle12
        Me.TargetAltitudeDataGridViewTextBoxColumn.HeaderText = "Targ Alt"
        Me.TargetAltitudeDataGridViewTextBoxColumn.MinimumWidth = 6
        Me.TargetAltitudeDataGridViewTextBoxColumn.Name = "TargetAltitudeDataGridViewTextBoxColumn"
        Me.TargetAltitudeDataGridViewTextBoxColumn.ReadOnly = True
        Me.TargetAltitudeDataGridViewTextBoxColumn.Width = 80
        '
        'bsRoute
        '
        Me.bsRoute.DataMember = "Route"
        Me.bsRoute.DataSource = Me.bsFltPln
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.DataPropertyName = "Images"
        Me.DataGridViewImageColumn1.HeaderText = "Images"
        Me.DataGridViewImageColumn1.MinimumWidth = 6
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewImageColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewImageColumn1.Width = 125
        '
        'ucFltPln
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.dgvFltPln)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MinimumSize = New System.Drawing.Size(630, 341)
        Me.Name = "ucFltPln"
        Me.Size = New System.Drawing.Size(630, 511)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.bsFltPln, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.dgvFltPln, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsRoute, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
