Partial Class frmFPExport
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.lbliFlyRoutePath = New System.Windows.Forms.Label()
        Me.btniFlyRoutePath = New System.Windows.Forms.Button()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.lblFlt1FltPlanPath = New System.Windows.Forms.Label()
        Me.btnFlt1FltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.lblFS9FltPlanPath = New System.Windows.Forms.Label()
        Me.btnFS9FLtPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.lblFFA320NAVFltPlanPath = New System.Windows.Forms.Label()
        Me.btnFFA3320NAVFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.lblFFA320FltPlanPath = New System.Windows.Forms.Label()
        Me.btnFFA3320FltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.lblPMDGFltPlanPath = New System.Windows.Forms.Label()
        Me.btnPMDGFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.lblTFDiFltPlanPath = New System.Windows.Forms.Label()
        Me.btnTFDiFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblTextLineFltPlanPath = New System.Windows.Forms.Label()
        Me.btnTextLineFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.lblxFMCFltPlanPath = New System.Windows.Forms.Label()
        Me.btnxFMCFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.lblUFMCFltPlanPath = New System.Windows.Forms.Label()
        Me.btnUFMCFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkGTNExcludeLatLon = New System.Windows.Forms.CheckBox()
        Me.lblGTNFltPlanPath = New System.Windows.Forms.Label()
        Me.btnGTNFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblFlightFactorFltPlanPath = New System.Windows.Forms.Label()
        Me.btnFlightFactorFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblAerosoftFltPlanPath = New System.Windows.Forms.Label()
        Me.btnAerosoftFltPlanPath = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblXPlane11FltPlanPath = New System.Windows.Forms.Label()
        Me.btnXPlane11FltPlnPath = New System.Windows.Forms.Button()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.lblXPlane10FltPlanPath = New System.Windows.Forms.Label()
        Me.btnXPlane10FltPlnPath = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblMSFSFltPlanPath = New System.Windows.Forms.Label()
        Me.btnMSFSFltPlnPath = New System.Windows.Forms.Button()
        Me.GroupBox43 = New System.Windows.Forms.GroupBox()
        Me.lblP3DFltPlanPath = New System.Windows.Forms.Label()
        Me.btnP3DFltPlnPath = New System.Windows.Forms.Button()
        Me.GroupBox44 = New System.Windows.Forms.GroupBox()
        Me.lblFSXFltPlanPath = New System.Windows.Forms.Label()
        Me.btnFSXFltPlnPath = New System.Windows.Forms.Button()
        Me.chkiFlyRoute = New System.Windows.Forms.CheckBox()
        Me.chkFlt1Export = New System.Windows.Forms.CheckBox()
        Me.chkFFA320NavExport = New System.Windows.Forms.CheckBox()
        Me.chkFS9Export = New System.Windows.Forms.CheckBox()
        Me.chkFFA320Export = New System.Windows.Forms.CheckBox()
        Me.chkPMDGExport = New System.Windows.Forms.CheckBox()
        Me.chkGTNExport = New System.Windows.Forms.CheckBox()
        Me.chkFltFactorExport = New System.Windows.Forms.CheckBox()
        Me.chkTFDiExport = New System.Windows.Forms.CheckBox()
        Me.chkTextLineExport = New System.Windows.Forms.CheckBox()
        Me.chkxFMCExport = New System.Windows.Forms.CheckBox()
        Me.chkUFMCExport = New System.Windows.Forms.CheckBox()
        Me.chkAerosoftExport = New System.Windows.Forms.CheckBox()
        Me.chkXP11Export = New System.Windows.Forms.CheckBox()
        Me.chkFSXExport = New System.Windows.Forms.CheckBox()
        Me.chkMSFSExport = New System.Windows.Forms.CheckBox()
        Me.chkXP10Export = New System.Windows.Forms.CheckBox()
        Me.chkP3DExport = New System.Windows.Forms.CheckBox()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.dlgFolders = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkOverwriteExistingFiles = New System.Windows.Forms.CheckBox()
        Me.txtBaseFileName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.chkExportSIDSTARAppr = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox43.SuspendLayout()
        Me.GroupBox44.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.lbliFlyRoutePath)
        Me.GroupBox15.Controls.Add(Me.btniFlyRoutePath)
        Me.GroupBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox15.ForeColor = System.Drawing.Color.White
        Me.GroupBox15.Location = New System.Drawing.Point(27, 542)
        Me.GroupBox15.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox15.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox15.TabIndex = 25
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "iFlyRoute File Path"
        '
        'lbliFlyRoutePath
        '
        Me.lbliFlyRoutePath.BackColor = System.Drawing.Color.Black
        Me.lbliFlyRoutePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbliFlyRoutePath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbliFlyRoutePath.ForeColor = System.Drawing.Color.Gold
        Me.lbliFlyRoutePath.Location = New System.Drawing.Point(2, 15)
        Me.lbliFlyRoutePath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbliFlyRoutePath.Name = "lbliFlyRoutePath"
        Me.lbliFlyRoutePath.Size = New System.Drawing.Size(548, 24)
        Me.lbliFlyRoutePath.TabIndex = 3
        '
        'btniFlyRoutePath
        '
        Me.btniFlyRoutePath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btniFlyRoutePath.ForeColor = System.Drawing.Color.Black
        Me.btniFlyRoutePath.Location = New System.Drawing.Point(550, 15)
        Me.btniFlyRoutePath.Margin = New System.Windows.Forms.Padding(2)
        Me.btniFlyRoutePath.Name = "btniFlyRoutePath"
        Me.btniFlyRoutePath.Size = New System.Drawing.Size(41, 24)
        Me.btniFlyRoutePath.TabIndex = 2
        Me.btniFlyRoutePath.Text = "..."
        Me.btniFlyRoutePath.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.lblFlt1FltPlanPath)
        Me.GroupBox14.Controls.Add(Me.btnFlt1FltPlanPath)
        Me.GroupBox14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox14.ForeColor = System.Drawing.Color.White
        Me.GroupBox14.Location = New System.Drawing.Point(27, 452)
        Me.GroupBox14.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox14.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox14.TabIndex = 21
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "FLT1 File Path"
        '
        'lblFlt1FltPlanPath
        '
        Me.lblFlt1FltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblFlt1FltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFlt1FltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFlt1FltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblFlt1FltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblFlt1FltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFlt1FltPlanPath.Name = "lblFlt1FltPlanPath"
        Me.lblFlt1FltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblFlt1FltPlanPath.TabIndex = 3
        '
        'btnFlt1FltPlanPath
        '
        Me.btnFlt1FltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFlt1FltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnFlt1FltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnFlt1FltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFlt1FltPlanPath.Name = "btnFlt1FltPlanPath"
        Me.btnFlt1FltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnFlt1FltPlanPath.TabIndex = 2
        Me.btnFlt1FltPlanPath.Text = "..."
        Me.btnFlt1FltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.lblFS9FltPlanPath)
        Me.GroupBox12.Controls.Add(Me.btnFS9FLtPlanPath)
        Me.GroupBox12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(27, 227)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox12.TabIndex = 11
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "FS9 File Path"
        '
        'lblFS9FltPlanPath
        '
        Me.lblFS9FltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblFS9FltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFS9FltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFS9FltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblFS9FltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblFS9FltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFS9FltPlanPath.Name = "lblFS9FltPlanPath"
        Me.lblFS9FltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblFS9FltPlanPath.TabIndex = 1
        '
        'btnFS9FLtPlanPath
        '
        Me.btnFS9FLtPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFS9FLtPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnFS9FLtPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnFS9FLtPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFS9FLtPlanPath.Name = "btnFS9FLtPlanPath"
        Me.btnFS9FLtPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnFS9FLtPlanPath.TabIndex = 2
        Me.btnFS9FLtPlanPath.Text = "..."
        Me.btnFS9FLtPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.lblFFA320NAVFltPlanPath)
        Me.GroupBox13.Controls.Add(Me.btnFFA3320NAVFltPlanPath)
        Me.GroupBox13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox13.ForeColor = System.Drawing.Color.White
        Me.GroupBox13.Location = New System.Drawing.Point(27, 362)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox13.TabIndex = 17
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "FFA320 NAV File Path"
        '
        'lblFFA320NAVFltPlanPath
        '
        Me.lblFFA320NAVFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblFFA320NAVFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFFA320NAVFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFFA320NAVFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblFFA320NAVFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblFFA320NAVFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFFA320NAVFltPlanPath.Name = "lblFFA320NAVFltPlanPath"
        Me.lblFFA320NAVFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblFFA320NAVFltPlanPath.TabIndex = 3
        '
        'btnFFA3320NAVFltPlanPath
        '
        Me.btnFFA3320NAVFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFFA3320NAVFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnFFA3320NAVFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnFFA3320NAVFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFFA3320NAVFltPlanPath.Name = "btnFFA3320NAVFltPlanPath"
        Me.btnFFA3320NAVFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnFFA3320NAVFltPlanPath.TabIndex = 2
        Me.btnFFA3320NAVFltPlanPath.Text = "..."
        Me.btnFFA3320NAVFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.lblFFA320FltPlanPath)
        Me.GroupBox11.Controls.Add(Me.btnFFA3320FltPlanPath)
        Me.GroupBox11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox11.ForeColor = System.Drawing.Color.White
        Me.GroupBox11.Location = New System.Drawing.Point(27, 407)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox11.TabIndex = 19
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "FFA320 File Path"
        '
        'lblFFA320FltPlanPath
        '
        Me.lblFFA320FltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblFFA320FltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFFA320FltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFFA320FltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblFFA320FltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblFFA320FltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFFA320FltPlanPath.Name = "lblFFA320FltPlanPath"
        Me.lblFFA320FltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblFFA320FltPlanPath.TabIndex = 3
        '
        'btnFFA3320FltPlanPath
        '
        Me.btnFFA3320FltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFFA3320FltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnFFA3320FltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnFFA3320FltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFFA3320FltPlanPath.Name = "btnFFA3320FltPlanPath"
        Me.btnFFA3320FltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnFFA3320FltPlanPath.TabIndex = 2
        Me.btnFFA3320FltPlanPath.Text = "..."
        Me.btnFFA3320FltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.lblPMDGFltPlanPath)
        Me.GroupBox10.Controls.Add(Me.btnPMDGFltPlanPath)
        Me.GroupBox10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(27, 587)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox10.TabIndex = 27
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "PMDG/QPAC File Path"
        '
        'lblPMDGFltPlanPath
        '
        Me.lblPMDGFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblPMDGFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPMDGFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPMDGFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblPMDGFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblPMDGFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPMDGFltPlanPath.Name = "lblPMDGFltPlanPath"
        Me.lblPMDGFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblPMDGFltPlanPath.TabIndex = 3
        '
        'btnPMDGFltPlanPath
        '
        Me.btnPMDGFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPMDGFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnPMDGFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnPMDGFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPMDGFltPlanPath.Name = "btnPMDGFltPlanPath"
        Me.btnPMDGFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnPMDGFltPlanPath.TabIndex = 2
        Me.btnPMDGFltPlanPath.Text = "..."
        Me.btnPMDGFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.lblTFDiFltPlanPath)
        Me.GroupBox9.Controls.Add(Me.btnTFDiFltPlanPath)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox9.ForeColor = System.Drawing.Color.White
        Me.GroupBox9.Location = New System.Drawing.Point(27, 677)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox9.TabIndex = 31
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Tailwind Design Instruments (Global) File Path"
        '
        'lblTFDiFltPlanPath
        '
        Me.lblTFDiFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblTFDiFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTFDiFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTFDiFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblTFDiFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblTFDiFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTFDiFltPlanPath.Name = "lblTFDiFltPlanPath"
        Me.lblTFDiFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblTFDiFltPlanPath.TabIndex = 3
        '
        'btnTFDiFltPlanPath
        '
        Me.btnTFDiFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnTFDiFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnTFDiFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnTFDiFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTFDiFltPlanPath.Name = "btnTFDiFltPlanPath"
        Me.btnTFDiFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnTFDiFltPlanPath.TabIndex = 2
        Me.btnTFDiFltPlanPath.Text = "..."
        Me.btnTFDiFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblTextLineFltPlanPath)
        Me.GroupBox8.Controls.Add(Me.btnTextLineFltPlanPath)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(27, 632)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox8.TabIndex = 29
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Flight1 TextLine File Path"
        '
        'lblTextLineFltPlanPath
        '
        Me.lblTextLineFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblTextLineFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTextLineFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTextLineFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblTextLineFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblTextLineFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTextLineFltPlanPath.Name = "lblTextLineFltPlanPath"
        Me.lblTextLineFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblTextLineFltPlanPath.TabIndex = 3
        '
        'btnTextLineFltPlanPath
        '
        Me.btnTextLineFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnTextLineFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnTextLineFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnTextLineFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnTextLineFltPlanPath.Name = "btnTextLineFltPlanPath"
        Me.btnTextLineFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnTextLineFltPlanPath.TabIndex = 2
        Me.btnTextLineFltPlanPath.Text = "..."
        Me.btnTextLineFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lblxFMCFltPlanPath)
        Me.GroupBox7.Controls.Add(Me.btnxFMCFltPlanPath)
        Me.GroupBox7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(27, 767)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox7.TabIndex = 35
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "xFMC File Path"
        '
        'lblxFMCFltPlanPath
        '
        Me.lblxFMCFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblxFMCFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblxFMCFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblxFMCFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblxFMCFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblxFMCFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblxFMCFltPlanPath.Name = "lblxFMCFltPlanPath"
        Me.lblxFMCFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblxFMCFltPlanPath.TabIndex = 3
        '
        'btnxFMCFltPlanPath
        '
        Me.btnxFMCFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnxFMCFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnxFMCFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnxFMCFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnxFMCFltPlanPath.Name = "btnxFMCFltPlanPath"
        Me.btnxFMCFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnxFMCFltPlanPath.TabIndex = 2
        Me.btnxFMCFltPlanPath.Text = "..."
        Me.btnxFMCFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lblUFMCFltPlanPath)
        Me.GroupBox6.Controls.Add(Me.btnUFMCFltPlanPath)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(27, 722)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox6.TabIndex = 33
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "UFMC File Path"
        '
        'lblUFMCFltPlanPath
        '
        Me.lblUFMCFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblUFMCFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUFMCFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblUFMCFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblUFMCFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblUFMCFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblUFMCFltPlanPath.Name = "lblUFMCFltPlanPath"
        Me.lblUFMCFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblUFMCFltPlanPath.TabIndex = 3
        '
        'btnUFMCFltPlanPath
        '
        Me.btnUFMCFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnUFMCFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnUFMCFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnUFMCFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUFMCFltPlanPath.Name = "btnUFMCFltPlanPath"
        Me.btnUFMCFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnUFMCFltPlanPath.TabIndex = 2
        Me.btnUFMCFltPlanPath.Text = "..."
        Me.btnUFMCFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkGTNExcludeLatLon)
        Me.GroupBox5.Controls.Add(Me.lblGTNFltPlanPath)
        Me.GroupBox5.Controls.Add(Me.btnGTNFltPlanPath)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(27, 497)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox5.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox5.TabIndex = 23
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "GTN5 File Path"
        '
        'chkGTNExcludeLatLon
        '
        Me.chkGTNExcludeLatLon.AutoSize = True
        Me.chkGTNExcludeLatLon.Location = New System.Drawing.Point(438, 19)
        Me.chkGTNExcludeLatLon.Name = "chkGTNExcludeLatLon"
        Me.chkGTNExcludeLatLon.Size = New System.Drawing.Size(105, 17)
        Me.chkGTNExcludeLatLon.TabIndex = 4
        Me.chkGTNExcludeLatLon.Text = "Exclude Lat/Lon"
        Me.chkGTNExcludeLatLon.UseVisualStyleBackColor = True
        '
        'lblGTNFltPlanPath
        '
        Me.lblGTNFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblGTNFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGTNFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblGTNFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblGTNFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblGTNFltPlanPath.Name = "lblGTNFltPlanPath"
        Me.lblGTNFltPlanPath.Size = New System.Drawing.Size(428, 24)
        Me.lblGTNFltPlanPath.TabIndex = 3
        '
        'btnGTNFltPlanPath
        '
        Me.btnGTNFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnGTNFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnGTNFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnGTNFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnGTNFltPlanPath.Name = "btnGTNFltPlanPath"
        Me.btnGTNFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnGTNFltPlanPath.TabIndex = 2
        Me.btnGTNFltPlanPath.Text = "..."
        Me.btnGTNFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblFlightFactorFltPlanPath)
        Me.GroupBox4.Controls.Add(Me.btnFlightFactorFltPlanPath)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(27, 317)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox4.TabIndex = 15
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "FltFactor File Path"
        '
        'lblFlightFactorFltPlanPath
        '
        Me.lblFlightFactorFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblFlightFactorFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFlightFactorFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFlightFactorFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblFlightFactorFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblFlightFactorFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFlightFactorFltPlanPath.Name = "lblFlightFactorFltPlanPath"
        Me.lblFlightFactorFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblFlightFactorFltPlanPath.TabIndex = 3
        '
        'btnFlightFactorFltPlanPath
        '
        Me.btnFlightFactorFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFlightFactorFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnFlightFactorFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnFlightFactorFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFlightFactorFltPlanPath.Name = "btnFlightFactorFltPlanPath"
        Me.btnFlightFactorFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnFlightFactorFltPlanPath.TabIndex = 2
        Me.btnFlightFactorFltPlanPath.Text = "..."
        Me.btnFlightFactorFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblAerosoftFltPlanPath)
        Me.GroupBox3.Controls.Add(Me.btnAerosoftFltPlanPath)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(27, 272)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Aerosoft Airbus X FMC File Path"
        '
        'lblAerosoftFltPlanPath
        '
        Me.lblAerosoftFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblAerosoftFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAerosoftFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAerosoftFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblAerosoftFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblAerosoftFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblAerosoftFltPlanPath.Name = "lblAerosoftFltPlanPath"
        Me.lblAerosoftFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblAerosoftFltPlanPath.TabIndex = 3
        '
        'btnAerosoftFltPlanPath
        '
        Me.btnAerosoftFltPlanPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAerosoftFltPlanPath.ForeColor = System.Drawing.Color.Black
        Me.btnAerosoftFltPlanPath.Location = New System.Drawing.Point(550, 15)
        Me.btnAerosoftFltPlanPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAerosoftFltPlanPath.Name = "btnAerosoftFltPlanPath"
        Me.btnAerosoftFltPlanPath.Size = New System.Drawing.Size(41, 24)
        Me.btnAerosoftFltPlanPath.TabIndex = 2
        Me.btnAerosoftFltPlanPath.Text = "..."
        Me.btnAerosoftFltPlanPath.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblXPlane11FltPlanPath)
        Me.GroupBox1.Controls.Add(Me.btnXPlane11FltPlnPath)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(27, 182)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "X-Plane 11 File Path"
        '
        'lblXPlane11FltPlanPath
        '
        Me.lblXPlane11FltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblXPlane11FltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblXPlane11FltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblXPlane11FltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblXPlane11FltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblXPlane11FltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblXPlane11FltPlanPath.Name = "lblXPlane11FltPlanPath"
        Me.lblXPlane11FltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblXPlane11FltPlanPath.TabIndex = 8
        '
        'btnXPlane11FltPlnPath
        '
        Me.btnXPlane11FltPlnPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnXPlane11FltPlnPath.ForeColor = System.Drawing.Color.Black
        Me.btnXPlane11FltPlnPath.Location = New System.Drawing.Point(550, 15)
        Me.btnXPlane11FltPlnPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnXPlane11FltPlnPath.Name = "btnXPlane11FltPlnPath"
        Me.btnXPlane11FltPlnPath.Size = New System.Drawing.Size(41, 24)
        Me.btnXPlane11FltPlnPath.TabIndex = 9
        Me.btnXPlane11FltPlnPath.Text = "..."
        Me.btnXPlane11FltPlnPath.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.lblXPlane10FltPlanPath)
        Me.GroupBox20.Controls.Add(Me.btnXPlane10FltPlnPath)
        Me.GroupBox20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox20.ForeColor = System.Drawing.Color.White
        Me.GroupBox20.Location = New System.Drawing.Point(27, 137)
        Me.GroupBox20.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox20.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox20.TabIndex = 7
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "X-Plane 10 File Path"
        '
        'lblXPlane10FltPlanPath
        '
        Me.lblXPlane10FltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblXPlane10FltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblXPlane10FltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblXPlane10FltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblXPlane10FltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblXPlane10FltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblXPlane10FltPlanPath.Name = "lblXPlane10FltPlanPath"
        Me.lblXPlane10FltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblXPlane10FltPlanPath.TabIndex = 6
        '
        'btnXPlane10FltPlnPath
        '
        Me.btnXPlane10FltPlnPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnXPlane10FltPlnPath.ForeColor = System.Drawing.Color.Black
        Me.btnXPlane10FltPlnPath.Location = New System.Drawing.Point(550, 15)
        Me.btnXPlane10FltPlnPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnXPlane10FltPlnPath.Name = "btnXPlane10FltPlnPath"
        Me.btnXPlane10FltPlnPath.Size = New System.Drawing.Size(41, 24)
        Me.btnXPlane10FltPlnPath.TabIndex = 7
        Me.btnXPlane10FltPlnPath.Text = "..."
        Me.btnXPlane10FltPlnPath.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblMSFSFltPlanPath)
        Me.GroupBox2.Controls.Add(Me.btnMSFSFltPlnPath)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(27, 92)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "MSFS FltSim File Path"
        '
        'lblMSFSFltPlanPath
        '
        Me.lblMSFSFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblMSFSFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMSFSFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMSFSFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblMSFSFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblMSFSFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMSFSFltPlanPath.Name = "lblMSFSFltPlanPath"
        Me.lblMSFSFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblMSFSFltPlanPath.TabIndex = 4
        '
        'btnMSFSFltPlnPath
        '
        Me.btnMSFSFltPlnPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnMSFSFltPlnPath.ForeColor = System.Drawing.Color.Black
        Me.btnMSFSFltPlnPath.Location = New System.Drawing.Point(550, 15)
        Me.btnMSFSFltPlnPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMSFSFltPlnPath.Name = "btnMSFSFltPlnPath"
        Me.btnMSFSFltPlnPath.Size = New System.Drawing.Size(41, 24)
        Me.btnMSFSFltPlnPath.TabIndex = 5
        Me.btnMSFSFltPlnPath.Text = "..."
        Me.btnMSFSFltPlnPath.UseVisualStyleBackColor = True
        '
        'GroupBox43
        '
        Me.GroupBox43.Controls.Add(Me.lblP3DFltPlanPath)
        Me.GroupBox43.Controls.Add(Me.btnP3DFltPlnPath)
        Me.GroupBox43.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox43.ForeColor = System.Drawing.Color.White
        Me.GroupBox43.Location = New System.Drawing.Point(27, 47)
        Me.GroupBox43.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox43.Name = "GroupBox43"
        Me.GroupBox43.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox43.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox43.TabIndex = 3
        Me.GroupBox43.TabStop = False
        Me.GroupBox43.Text = "P3D FltSim File Path"
        '
        'lblP3DFltPlanPath
        '
        Me.lblP3DFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblP3DFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblP3DFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblP3DFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblP3DFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblP3DFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblP3DFltPlanPath.Name = "lblP3DFltPlanPath"
        Me.lblP3DFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblP3DFltPlanPath.TabIndex = 2
        '
        'btnP3DFltPlnPath
        '
        Me.btnP3DFltPlnPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnP3DFltPlnPath.ForeColor = System.Drawing.Color.Black
        Me.btnP3DFltPlnPath.Location = New System.Drawing.Point(550, 15)
        Me.btnP3DFltPlnPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnP3DFltPlnPath.Name = "btnP3DFltPlnPath"
        Me.btnP3DFltPlnPath.Size = New System.Drawing.Size(41, 24)
        Me.btnP3DFltPlnPath.TabIndex = 3
        Me.btnP3DFltPlnPath.Text = "..."
        Me.btnP3DFltPlnPath.UseVisualStyleBackColor = True
        '
        'GroupBox44
        '
        Me.GroupBox44.Controls.Add(Me.lblFSXFltPlanPath)
        Me.GroupBox44.Controls.Add(Me.btnFSXFltPlnPath)
        Me.GroupBox44.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox44.ForeColor = System.Drawing.Color.White
        Me.GroupBox44.Location = New System.Drawing.Point(27, 2)
        Me.GroupBox44.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox44.Name = "GroupBox44"
        Me.GroupBox44.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox44.Size = New System.Drawing.Size(593, 41)
        Me.GroupBox44.TabIndex = 1
        Me.GroupBox44.TabStop = False
        Me.GroupBox44.Text = "FSX FltSim File Path"
        '
        'lblFSXFltPlanPath
        '
        Me.lblFSXFltPlanPath.BackColor = System.Drawing.Color.Black
        Me.lblFSXFltPlanPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFSXFltPlanPath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFSXFltPlanPath.ForeColor = System.Drawing.Color.Gold
        Me.lblFSXFltPlanPath.Location = New System.Drawing.Point(2, 15)
        Me.lblFSXFltPlanPath.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFSXFltPlanPath.Name = "lblFSXFltPlanPath"
        Me.lblFSXFltPlanPath.Size = New System.Drawing.Size(548, 24)
        Me.lblFSXFltPlanPath.TabIndex = 0
        '
        'btnFSXFltPlnPath
        '
        Me.btnFSXFltPlnPath.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFSXFltPlnPath.ForeColor = System.Drawing.Color.Black
        Me.btnFSXFltPlnPath.Location = New System.Drawing.Point(550, 15)
        Me.btnFSXFltPlnPath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFSXFltPlnPath.Name = "btnFSXFltPlnPath"
        Me.btnFSXFltPlnPath.Size = New System.Drawing.Size(41, 24)
        Me.btnFSXFltPlnPath.TabIndex = 1
        Me.btnFSXFltPlnPath.Text = "..."
        Me.btnFSXFltPlnPath.UseVisualStyleBackColor = True
        '
        'chkiFlyRoute
        '
        Me.chkiFlyRoute.AutoSize = True
        Me.chkiFlyRoute.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkiFlyRoute.Location = New System.Drawing.Point(2, 542)
        Me.chkiFlyRoute.Margin = New System.Windows.Forms.Padding(2)
        Me.chkiFlyRoute.Name = "chkiFlyRoute"
        Me.chkiFlyRoute.Size = New System.Drawing.Size(21, 41)
        Me.chkiFlyRoute.TabIndex = 24
        Me.chkiFlyRoute.Text = " "
        Me.chkiFlyRoute.UseVisualStyleBackColor = True
        '
        'chkFlt1Export
        '
        Me.chkFlt1Export.AutoSize = True
        Me.chkFlt1Export.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkFlt1Export.Location = New System.Drawing.Point(2, 452)
        Me.chkFlt1Export.Margin = New System.Windows.Forms.Padding(2)
        Me.chkFlt1Export.Name = "chkFlt1Export"
        Me.chkFlt1Export.Size = New System.Drawing.Size(21, 41)
        Me.chkFlt1Export.TabIndex = 20
        Me.chkFlt1Export.Text = " "
        Me.chkFlt1Export.UseVisualStyleBackColor = True
        '
        'chkFFA320NavExport
        '
        Me.chkFFA320NavExport.AutoSize = True
        Me.chkFFA320NavExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkFFA320NavExport.Location = New System.Drawing.Point(2, 362)
        Me.chkFFA320NavExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkFFA320NavExport.Name = "chkFFA320NavExport"
        Me.chkFFA320NavExport.Size = New System.Drawing.Size(21, 41)
        Me.chkFFA320NavExport.TabIndex = 16
        Me.chkFFA320NavExport.Text = " "
        Me.chkFFA320NavExport.UseVisualStyleBackColor = True
        '
        'chkFS9Export
        '
        Me.chkFS9Export.AutoSize = True
        Me.chkFS9Export.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkFS9Export.Location = New System.Drawing.Point(2, 227)
        Me.chkFS9Export.Margin = New System.Windows.Forms.Padding(2)
        Me.chkFS9Export.Name = "chkFS9Export"
        Me.chkFS9Export.Size = New System.Drawing.Size(21, 41)
        Me.chkFS9Export.TabIndex = 10
        Me.chkFS9Export.Text = " "
        Me.chkFS9Export.UseVisualStyleBackColor = True
        '
        'chkFFA320Export
        '
        Me.chkFFA320Export.AutoSize = True
        Me.chkFFA320Export.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkFFA320Export.Location = New System.Drawing.Point(2, 407)
        Me.chkFFA320Export.Margin = New System.Windows.Forms.Padding(2)
        Me.chkFFA320Export.Name = "chkFFA320Export"
        Me.chkFFA320Export.Size = New System.Drawing.Size(21, 41)
        Me.chkFFA320Export.TabIndex = 18
        Me.chkFFA320Export.Text = " "
        Me.chkFFA320Export.UseVisualStyleBackColor = True
        '
        'chkPMDGExport
        '
        Me.chkPMDGExport.AutoSize = True
        Me.chkPMDGExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkPMDGExport.Location = New System.Drawing.Point(2, 587)
        Me.chkPMDGExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkPMDGExport.Name = "chkPMDGExport"
        Me.chkPMDGExport.Size = New System.Drawing.Size(21, 41)
        Me.chkPMDGExport.TabIndex = 26
        Me.chkPMDGExport.Text = " "
        Me.chkPMDGExport.UseVisualStyleBackColor = True
        '
        'chkGTNExport
        '
        Me.chkGTNExport.AutoSize = True
        Me.chkGTNExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkGTNExport.Location = New System.Drawing.Point(2, 497)
        Me.chkGTNExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkGTNExport.Name = "chkGTNExport"
        Me.chkGTNExport.Size = New System.Drawing.Size(21, 41)
        Me.chkGTNExport.TabIndex = 22
        Me.chkGTNExport.Text = " "
        Me.chkGTNExport.UseVisualStyleBackColor = True
        '
        'chkFltFactorExport
        '
        Me.chkFltFactorExport.AutoSize = True
        Me.chkFltFactorExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkFltFactorExport.Location = New System.Drawing.Point(2, 317)
        Me.chkFltFactorExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkFltFactorExport.Name = "chkFltFactorExport"
        Me.chkFltFactorExport.Size = New System.Drawing.Size(21, 41)
        Me.chkFltFactorExport.TabIndex = 14
        Me.chkFltFactorExport.Text = " "
        Me.chkFltFactorExport.UseVisualStyleBackColor = True
        '
        'chkTFDiExport
        '
        Me.chkTFDiExport.AutoSize = True
        Me.chkTFDiExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkTFDiExport.Location = New System.Drawing.Point(2, 677)
        Me.chkTFDiExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkTFDiExport.Name = "chkTFDiExport"
        Me.chkTFDiExport.Size = New System.Drawing.Size(21, 41)
        Me.chkTFDiExport.TabIndex = 30
        Me.chkTFDiExport.Text = " "
        Me.chkTFDiExport.UseVisualStyleBackColor = True
        '
        'chkTextLineExport
        '
        Me.chkTextLineExport.AutoSize = True
        Me.chkTextLineExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkTextLineExport.Location = New System.Drawing.Point(2, 632)
        Me.chkTextLineExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkTextLineExport.Name = "chkTextLineExport"
        Me.chkTextLineExport.Size = New System.Drawing.Size(21, 41)
        Me.chkTextLineExport.TabIndex = 28
        Me.chkTextLineExport.Text = " "
        Me.chkTextLineExport.UseVisualStyleBackColor = True
        '
        'chkxFMCExport
        '
        Me.chkxFMCExport.AutoSize = True
        Me.chkxFMCExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkxFMCExport.Location = New System.Drawing.Point(2, 767)
        Me.chkxFMCExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkxFMCExport.Name = "chkxFMCExport"
        Me.chkxFMCExport.Size = New System.Drawing.Size(21, 41)
        Me.chkxFMCExport.TabIndex = 34
        Me.chkxFMCExport.Text = " "
        Me.chkxFMCExport.UseVisualStyleBackColor = True
        '
        'chkUFMCExport
        '
        Me.chkUFMCExport.AutoSize = True
        Me.chkUFMCExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkUFMCExport.Location = New System.Drawing.Point(2, 722)
        Me.chkUFMCExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkUFMCExport.Name = "chkUFMCExport"
        Me.chkUFMCExport.Size = New System.Drawing.Size(21, 41)
        Me.chkUFMCExport.TabIndex = 32
        Me.chkUFMCExport.Text = " "
        Me.chkUFMCExport.UseVisualStyleBackColor = True
        '
        'chkAerosoftExport
        '
        Me.chkAerosoftExport.AutoSize = True
        Me.chkAerosoftExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkAerosoftExport.Location = New System.Drawing.Point(2, 272)
        Me.chkAerosoftExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkAerosoftExport.Name = "chkAerosoftExport"
        Me.chkAerosoftExport.Size = New System.Drawing.Size(21, 41)
        Me.chkAerosoftExport.TabIndex = 12
        Me.chkAerosoftExport.Text = " "
        Me.chkAerosoftExport.UseVisualStyleBackColor = True
        '
        'chkXP11Export
        '
        Me.chkXP11Export.AutoSize = True
        Me.chkXP11Export.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkXP11Export.Location = New System.Drawing.Point(2, 182)
        Me.chkXP11Export.Margin = New System.Windows.Forms.Padding(2)
        Me.chkXP11Export.Name = "chkXP11Export"
        Me.chkXP11Export.Size = New System.Drawing.Size(21, 41)
        Me.chkXP11Export.TabIndex = 8
        Me.chkXP11Export.Text = " "
        Me.chkXP11Export.UseVisualStyleBackColor = True
        '
        'chkFSXExport
        '
        Me.chkFSXExport.AutoSize = True
        Me.chkFSXExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkFSXExport.Location = New System.Drawing.Point(2, 2)
        Me.chkFSXExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkFSXExport.Name = "chkFSXExport"
        Me.chkFSXExport.Size = New System.Drawing.Size(21, 41)
        Me.chkFSXExport.TabIndex = 0
        Me.chkFSXExport.Text = " #"
        Me.chkFSXExport.UseVisualStyleBackColor = True
        '
        'chkMSFSExport
        '
        Me.chkMSFSExport.AutoSize = True
        Me.chkMSFSExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkMSFSExport.Location = New System.Drawing.Point(2, 92)
        Me.chkMSFSExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkMSFSExport.Name = "chkMSFSExport"
        Me.chkMSFSExport.Size = New System.Drawing.Size(21, 41)
        Me.chkMSFSExport.TabIndex = 4
        Me.chkMSFSExport.Text = " "
        Me.chkMSFSExport.UseVisualStyleBackColor = True
        '
        'chkXP10Export
        '
        Me.chkXP10Export.AutoSize = True
        Me.chkXP10Export.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkXP10Export.Location = New System.Drawing.Point(2, 137)
        Me.chkXP10Export.Margin = New System.Windows.Forms.Padding(2)
        Me.chkXP10Export.Name = "chkXP10Export"
        Me.chkXP10Export.Size = New System.Drawing.Size(21, 41)
        Me.chkXP10Export.TabIndex = 6
        Me.chkXP10Export.Text = " "
        Me.chkXP10Export.UseVisualStyleBackColor = True
        '
        'chkP3DExport
        '
        Me.chkP3DExport.AutoSize = True
        Me.chkP3DExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkP3DExport.Location = New System.Drawing.Point(2, 47)
        Me.chkP3DExport.Margin = New System.Windows.Forms.Padding(2)
        Me.chkP3DExport.Name = "chkP3DExport"
        Me.chkP3DExport.Size = New System.Drawing.Size(21, 41)
        Me.chkP3DExport.TabIndex = 2
        Me.chkP3DExport.Text = " "
        Me.chkP3DExport.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(288, 57)
        Me.btnExport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(56, 19)
        Me.btnExport.TabIndex = 39
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(398, 57)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 19)
        Me.btnClose.TabIndex = 40
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkOverwriteExistingFiles
        '
        Me.chkOverwriteExistingFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOverwriteExistingFiles.AutoSize = True
        Me.chkOverwriteExistingFiles.ForeColor = System.Drawing.Color.Coral
        Me.chkOverwriteExistingFiles.Location = New System.Drawing.Point(109, 57)
        Me.chkOverwriteExistingFiles.Margin = New System.Windows.Forms.Padding(2)
        Me.chkOverwriteExistingFiles.Name = "chkOverwriteExistingFiles"
        Me.chkOverwriteExistingFiles.Size = New System.Drawing.Size(137, 17)
        Me.chkOverwriteExistingFiles.TabIndex = 38
        Me.chkOverwriteExistingFiles.Text = "Overwrite Existing Files"
        Me.chkOverwriteExistingFiles.UseVisualStyleBackColor = True
        '
        'txtBaseFileName
        '
        Me.txtBaseFileName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtBaseFileName.Location = New System.Drawing.Point(109, 25)
        Me.txtBaseFileName.Margin = New System.Windows.Forms.Padding(2)
        Me.txtBaseFileName.Name = "txtBaseFileName"
        Me.txtBaseFileName.Size = New System.Drawing.Size(132, 20)
        Me.txtBaseFileName.TabIndex = 36
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(21, 27)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Base File Name"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoScroll = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 591.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.chkxFMCExport, 0, 17)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox7, 1, 17)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox9, 1, 15)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox6, 1, 16)
        Me.TableLayoutPanel1.Controls.Add(Me.chkUFMCExport, 0, 16)
        Me.TableLayoutPanel1.Controls.Add(Me.chkTFDiExport, 0, 15)
        Me.TableLayoutPanel1.Controls.Add(Me.chkPMDGExport, 0, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox8, 1, 14)
        Me.TableLayoutPanel1.Controls.Add(Me.chkTextLineExport, 0, 14)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox10, 1, 13)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox15, 1, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.chkiFlyRoute, 0, 12)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFSXExport, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkGTNExport, 0, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox14, 1, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.chkP3DExport, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFlt1Export, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox13, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox5, 1, 11)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox12, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFFA320NavExport, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox11, 1, 9)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFS9Export, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox43, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox44, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFltFactorExport, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkMSFSExport, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkXP10Export, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox4, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox20, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkXP11Export, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox3, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.chkAerosoftExport, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFFA320Export, 0, 9)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 18
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(622, 528)
        Me.TableLayoutPanel1.TabIndex = 13
        '
        'chkExportSIDSTARAppr
        '
        Me.chkExportSIDSTARAppr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkExportSIDSTARAppr.AutoSize = True
        Me.chkExportSIDSTARAppr.ForeColor = System.Drawing.Color.Coral
        Me.chkExportSIDSTARAppr.Location = New System.Drawing.Point(292, 27)
        Me.chkExportSIDSTARAppr.Margin = New System.Windows.Forms.Padding(2)
        Me.chkExportSIDSTARAppr.Name = "chkExportSIDSTARAppr"
        Me.chkExportSIDSTARAppr.Size = New System.Drawing.Size(162, 17)
        Me.chkExportSIDSTARAppr.TabIndex = 37
        Me.chkExportSIDSTARAppr.Text = "Export SID/STAR/Approach"
        Me.chkExportSIDSTARAppr.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(628, 634)
        Me.TableLayoutPanel2.TabIndex = 41
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.chkExportSIDSTARAppr)
        Me.Panel1.Controls.Add(Me.btnClose)
        Me.Panel1.Controls.Add(Me.btnExport)
        Me.Panel1.Controls.Add(Me.txtBaseFileName)
        Me.Panel1.Controls.Add(Me.chkOverwriteExistingFiles)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 537)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(622, 94)
        Me.Panel1.TabIndex = 0
        '
        'frmFPExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(628, 634)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmFPExport"
        Me.Text = "Flt Plan Export"
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox43.ResumeLayout(False)
        Me.GroupBox44.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
