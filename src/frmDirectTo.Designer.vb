<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDirectTo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.bgWkrDisplayAirports = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
        Me.dispDist = New P2A2021.Display2Column()
        Me.dispBRG = New P2A2021.Display2Column()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtIdentifier = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cbAptType = New System.Windows.Forms.ComboBox()
        Me.lblFPLN = New System.Windows.Forms.Label()
        Me.cbIdentifiers = New System.Windows.Forms.ComboBox()
        Me.lblAPT = New System.Windows.Forms.Label()
        Me.lblVOR = New System.Windows.Forms.Label()
        Me.btnLoad = New P2A2021.BtnRoundCorner()
        Me.btnCancel = New P2A2021.BtnRoundCorner()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblNDB = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dispFPL_NRST = New P2A2021.Display2Column()
        Me.lblINT = New System.Windows.Forms.Label()
        Me.lblFacility = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bgWkrDisplayAirports
        '
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GMap1)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Font = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GroupBox3.Location = New System.Drawing.Point(0, 258)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(555, 319)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "MAP"
        '
        'GMap1
        '
        Me.GMap1.Bearing = 0!
        Me.GMap1.CanDragMap = True
        Me.GMap1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GMap1.GrayScaleMode = False
        Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap1.Location = New System.Drawing.Point(3, 18)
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
        Me.GMap1.ScaleMode = GMap.NET.WindowsForms.ScaleModes.Integer
        Me.GMap1.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.GMap1.ShowTileGridLines = False
        Me.GMap1.Size = New System.Drawing.Size(549, 298)
        Me.GMap1.TabIndex = 2
        Me.GMap1.Zoom = 0R
        '
        'dispDist
        '
        Me.dispDist.Font = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDist.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispDist.LeftFont = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDist.LeftText = "DIST:"
        Me.dispDist.LeftTextColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dispDist.LeftWidthPercent = 25
        Me.dispDist.Location = New System.Drawing.Point(264, 21)
        Me.dispDist.Margin = New System.Windows.Forms.Padding(6)
        Me.dispDist.Name = "dispDist"
        Me.dispDist.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispDist.RightFont = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispDist.RightText = ""
        Me.dispDist.RightTextColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dispDist.RightWidthPercent = 75
        Me.dispDist.Size = New System.Drawing.Size(240, 28)
        Me.dispDist.TabIndex = 1
        '
        'dispBRG
        '
        Me.dispBRG.Font = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBRG.LeftAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispBRG.LeftFont = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBRG.LeftText = "BRG:"
        Me.dispBRG.LeftTextColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dispBRG.LeftWidthPercent = 25
        Me.dispBRG.Location = New System.Drawing.Point(3, 20)
        Me.dispBRG.Margin = New System.Windows.Forms.Padding(4)
        Me.dispBRG.Name = "dispBRG"
        Me.dispBRG.RightAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispBRG.RightFont = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispBRG.RightText = ""
        Me.dispBRG.RightTextColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dispBRG.RightWidthPercent = 75
        Me.dispBRG.Size = New System.Drawing.Size(232, 29)
        Me.dispBRG.TabIndex = 0
        '
        'btnClear
        '
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClear.ForeColor = System.Drawing.Color.White
        Me.btnClear.Location = New System.Drawing.Point(438, 22)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 41)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = "CLEAR"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtIdentifier)
        Me.GroupBox5.ForeColor = System.Drawing.Color.Orange
        Me.GroupBox5.Location = New System.Drawing.Point(153, -3)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(127, 58)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "IDENT"
        '
        'txtIdentifier
        '
        Me.txtIdentifier.BackColor = System.Drawing.Color.Aqua
        Me.txtIdentifier.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIdentifier.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtIdentifier.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIdentifier.ForeColor = System.Drawing.Color.Black
        Me.txtIdentifier.Location = New System.Drawing.Point(3, 18)
        Me.txtIdentifier.Name = "txtIdentifier"
        Me.txtIdentifier.Size = New System.Drawing.Size(121, 26)
        Me.txtIdentifier.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.dispDist)
        Me.GroupBox4.Controls.Add(Me.dispBRG)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Font = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(0, 199)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(555, 59)
        Me.GroupBox4.TabIndex = 13
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "RMI"
        '
        'cbAptType
        '
        Me.cbAptType.BackColor = System.Drawing.Color.Black
        Me.cbAptType.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbAptType.ForeColor = System.Drawing.Color.Aqua
        Me.cbAptType.FormattingEnabled = True
        Me.cbAptType.Items.AddRange(New Object() {"LAND", "WATER", "BOTH", "CLOSEST"})
        Me.cbAptType.Location = New System.Drawing.Point(3, 38)
        Me.cbAptType.Name = "cbAptType"
        Me.cbAptType.Size = New System.Drawing.Size(143, 28)
        Me.cbAptType.TabIndex = 0
        '
        'lblFPLN
        '
        Me.lblFPLN.AutoSize = True
        Me.lblFPLN.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblFPLN.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFPLN.ForeColor = System.Drawing.Color.Aqua
        Me.lblFPLN.Location = New System.Drawing.Point(311, 0)
        Me.lblFPLN.Name = "lblFPLN"
        Me.lblFPLN.Size = New System.Drawing.Size(56, 20)
        Me.lblFPLN.TabIndex = 9
        Me.lblFPLN.Text = "FPLN"
        '
        'cbIdentifiers
        '
        Me.cbIdentifiers.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbIdentifiers.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbIdentifiers.BackColor = System.Drawing.Color.Black
        Me.cbIdentifiers.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbIdentifiers.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cbIdentifiers.FormattingEnabled = True
        Me.cbIdentifiers.Location = New System.Drawing.Point(3, 3)
        Me.cbIdentifiers.Name = "cbIdentifiers"
        Me.cbIdentifiers.Size = New System.Drawing.Size(143, 28)
        Me.cbIdentifiers.TabIndex = 4
        '
        'lblAPT
        '
        Me.lblAPT.AutoSize = True
        Me.lblAPT.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblAPT.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAPT.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblAPT.Location = New System.Drawing.Point(367, 0)
        Me.lblAPT.Name = "lblAPT"
        Me.lblAPT.Size = New System.Drawing.Size(44, 20)
        Me.lblAPT.TabIndex = 8
        Me.lblAPT.Text = "APT"
        '
        'lblVOR
        '
        Me.lblVOR.AutoSize = True
        Me.lblVOR.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblVOR.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVOR.Location = New System.Drawing.Point(411, 0)
        Me.lblVOR.Name = "lblVOR"
        Me.lblVOR.Size = New System.Drawing.Size(48, 20)
        Me.lblVOR.TabIndex = 7
        Me.lblVOR.Text = "●"
        '
        'btnLoad
        '
        Me.btnLoad.BorderColor = System.Drawing.Color.Teal
        Me.btnLoad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnLoad.BorderWidth = 2.0!
        Me.btnLoad.CornerRadius = 12
        Me.btnLoad.DrawBorder = False
        Me.btnLoad.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.ForeColor = System.Drawing.Color.White
        Me.btnLoad.GradientBackColor = False
        Me.btnLoad.HelpText = Nothing
        Me.btnLoad.Image = Global.P2A2021.My.Resources.Resources.Checkmark16
        Me.btnLoad.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnLoad.Location = New System.Drawing.Point(329, 3)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.RepeatEnabled = False
        Me.btnLoad.RepeatInterval = 200
        Me.btnLoad.RepeatIntervalInitial = 400
        Me.btnLoad.ShadeColor = System.Drawing.Color.Empty
        Me.btnLoad.Size = New System.Drawing.Size(99, 57)
        Me.btnLoad.TabIndex = 26
        Me.btnLoad.Text = "LOAD & ACTIVATE"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnLoad.TextColor = System.Drawing.Color.White
        Me.btnLoad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnLoad.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnLoad.TopFont = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.TopText = Nothing
        Me.btnLoad.TopTextColor = System.Drawing.Color.White
        '
        'btnCancel
        '
        Me.btnCancel.BorderColor = System.Drawing.Color.Teal
        Me.btnCancel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnCancel.BorderWidth = 2.0!
        Me.btnCancel.CornerRadius = 12
        Me.btnCancel.DrawBorder = False
        Me.btnCancel.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.GradientBackColor = False
        Me.btnCancel.HelpText = Nothing
        Me.btnCancel.Image = Global.P2A2021.My.Resources.Resources.XDeleteTrans16
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.Location = New System.Drawing.Point(35, 1)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RepeatEnabled = False
        Me.btnCancel.RepeatInterval = 200
        Me.btnCancel.RepeatIntervalInitial = 400
        Me.btnCancel.ShadeColor = System.Drawing.Color.Empty
        Me.btnCancel.Size = New System.Drawing.Size(99, 57)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "CANCEL"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.TextColor = System.Drawing.Color.White
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.TopAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.TopFont = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.TopText = Nothing
        Me.btnCancel.TopTextColor = System.Drawing.Color.White
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnLoad)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 577)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(555, 61)
        Me.Panel1.TabIndex = 12
        '
        'lblNDB
        '
        Me.lblNDB.AutoSize = True
        Me.lblNDB.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblNDB.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNDB.Location = New System.Drawing.Point(459, 0)
        Me.lblNDB.Name = "lblNDB"
        Me.lblNDB.Size = New System.Drawing.Size(49, 20)
        Me.lblNDB.TabIndex = 6
        Me.lblNDB.Text = "◌"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dispFPL_NRST)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 149)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(555, 50)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "FPL / NRST"
        '
        'dispFPL_NRST
        '
        Me.dispFPL_NRST.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dispFPL_NRST.Font = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispFPL_NRST.LeftAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.dispFPL_NRST.LeftFont = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispFPL_NRST.LeftText = "FPL:"
        Me.dispFPL_NRST.LeftTextColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dispFPL_NRST.LeftWidthPercent = 50
        Me.dispFPL_NRST.Location = New System.Drawing.Point(3, 18)
        Me.dispFPL_NRST.Margin = New System.Windows.Forms.Padding(4)
        Me.dispFPL_NRST.Name = "dispFPL_NRST"
        Me.dispFPL_NRST.RightAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.dispFPL_NRST.RightFont = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dispFPL_NRST.RightText = ""
        Me.dispFPL_NRST.RightTextColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dispFPL_NRST.RightWidthPercent = 50
        Me.dispFPL_NRST.Size = New System.Drawing.Size(549, 29)
        Me.dispFPL_NRST.TabIndex = 0
        '
        'lblINT
        '
        Me.lblINT.AutoSize = True
        Me.lblINT.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblINT.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblINT.Location = New System.Drawing.Point(508, 0)
        Me.lblINT.Name = "lblINT"
        Me.lblINT.Size = New System.Drawing.Size(38, 20)
        Me.lblINT.TabIndex = 5
        Me.lblINT.Text = "INT"
        '
        'lblFacility
        '
        Me.lblFacility.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblFacility.Font = New System.Drawing.Font("Trebuchet MS", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFacility.ForeColor = System.Drawing.Color.Aqua
        Me.lblFacility.Location = New System.Drawing.Point(3, 87)
        Me.lblFacility.Name = "lblFacility"
        Me.lblFacility.Size = New System.Drawing.Size(546, 34)
        Me.lblFacility.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnClear)
        Me.Panel2.Controls.Add(Me.GroupBox5)
        Me.Panel2.Controls.Add(Me.cbAptType)
        Me.Panel2.Controls.Add(Me.lblFPLN)
        Me.Panel2.Controls.Add(Me.cbIdentifiers)
        Me.Panel2.Controls.Add(Me.lblAPT)
        Me.Panel2.Controls.Add(Me.lblVOR)
        Me.Panel2.Controls.Add(Me.lblNDB)
        Me.Panel2.Controls.Add(Me.lblINT)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(546, 66)
        Me.Panel2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblFacility)
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Font = New System.Drawing.Font("Trebuchet MS", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 3, 6, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(555, 124)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "DIRECT TO"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(555, 25)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "AIRCRAFT STATE"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmDirectTo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(555, 638)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmDirectTo"
        Me.Text = "DIRECT TO"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents bgWkrDisplayAirports As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GMap1 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents dispDist As P2A2021.Display2Column
    Friend WithEvents dispBRG As P2A2021.Display2Column
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtIdentifier As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbAptType As System.Windows.Forms.ComboBox
    Friend WithEvents lblFPLN As System.Windows.Forms.Label
    Friend WithEvents cbIdentifiers As System.Windows.Forms.ComboBox
    Friend WithEvents lblAPT As System.Windows.Forms.Label
    Friend WithEvents lblVOR As System.Windows.Forms.Label
    Friend WithEvents btnLoad As P2A2021.BtnRoundCorner
    Friend WithEvents btnCancel As P2A2021.BtnRoundCorner
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblNDB As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents dispFPL_NRST As P2A2021.Display2Column
    Friend WithEvents lblINT As System.Windows.Forms.Label
    Friend WithEvents lblFacility As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
