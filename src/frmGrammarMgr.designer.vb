Partial Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGrammarMgr))
        Me.gbPhrases = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbPhraseNames = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbPhrases = New System.Windows.Forms.ListBox()
        Me.bsPhrases = New System.Windows.Forms.BindingSource(Me.components)
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtPracticeSpeech = New System.Windows.Forms.TextBox()
        Me.BtnPractice = New System.Windows.Forms.Button()
        Me.btnPTT = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnSaveAddedPhrase = New System.Windows.Forms.Button()
        Me.btnDeletePhrase = New System.Windows.Forms.Button()
        Me.btnAddPhrase = New System.Windows.Forms.Button()
        Me.txtSelectedPhrase = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cbPhraseTypes = New System.Windows.Forms.ComboBox()
        Me.gbAllowedControllers = New System.Windows.Forms.GroupBox()
        Me.btnCheckAllControllers = New System.Windows.Forms.Button()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbControllerNames = New System.Windows.Forms.ComboBox()
        Me.btnSaveGrammar = New System.Windows.Forms.Button()
        Me.btnCopyGrammar = New System.Windows.Forms.Button()
        Me.txtGRXMLFile = New System.Windows.Forms.TextBox()
        Me.btnGRXMLFileBrwse = New System.Windows.Forms.Button()
        Me.btnClearGRXMLFileLocation = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtP2ABinFolder = New System.Windows.Forms.TextBox()
        Me.btnClearP2ABinFolder = New System.Windows.Forms.Button()
        Me.btnP2ABinFolder = New System.Windows.Forms.Button()
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCopyDBToP2ABinFolder = New System.Windows.Forms.Button()
        Me.btnSayItTest = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.txtDecodedPhrase = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.txtDepartureICAO = New System.Windows.Forms.TextBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.txtArrivalICAO = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.chklstValidFltStates = New System.Windows.Forms.CheckedListBox()
        Me.btnPracticeDB = New System.Windows.Forms.Button()
        Me.btnCreateGRXMLfromDB = New System.Windows.Forms.Button()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.btnReplay = New System.Windows.Forms.Button()
        Me.chkShowAllPhrases = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.txtReleaseDataFolder = New System.Windows.Forms.TextBox()
        Me.btnClearReleaseDataFolder = New System.Windows.Forms.Button()
        Me.btnSetReleaseDataFolder = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbVersion2 = New System.Windows.Forms.RadioButton()
        Me.rbVersion3 = New System.Windows.Forms.RadioButton()
        Me.gbPhrases.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.bsPhrases, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.gbAllowedControllers.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbPhrases
        '
        Me.gbPhrases.Controls.Add(Me.Label2)
        Me.gbPhrases.Controls.Add(Me.cbPhraseNames)
        Me.gbPhrases.ForeColor = System.Drawing.Color.White
        Me.gbPhrases.Location = New System.Drawing.Point(266, 1)
        Me.gbPhrases.Name = "gbPhrases"
        Me.gbPhrases.Size = New System.Drawing.Size(338, 58)
        Me.gbPhrases.TabIndex = 1
        Me.gbPhrases.TabStop = False
        Me.gbPhrases.Text = "Phrase"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(220, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 44)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "Select or add a new phrase.  Type and choose from the drop down box. The current " &
    "grammar phrases are listed in the ListBox"
        '
        'cbPhraseNames
        '
        Me.cbPhraseNames.Dock = System.Windows.Forms.DockStyle.Left
        Me.cbPhraseNames.FormattingEnabled = True
        Me.cbPhraseNames.Location = New System.Drawing.Point(3, 16)
        Me.cbPhraseNames.Name = "cbPhraseNames"
        Me.cbPhraseNames.Size = New System.Drawing.Size(210, 21)
        Me.cbPhraseNames.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.lbPhrases)
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(122, 58)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(361, 211)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Grammar Phrases"
        '
        'lbPhrases
        '
        Me.lbPhrases.BackColor = System.Drawing.Color.Black
        Me.lbPhrases.DataSource = Me.bsPhrases
        Me.lbPhrases.DisplayMember = "Phrase"
        Me.lbPhrases.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPhrases.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPhrases.ForeColor = System.Drawing.Color.Gold
        Me.lbPhrases.FormattingEnabled = True
        Me.lbPhrases.Location = New System.Drawing.Point(3, 16)
        Me.lbPhrases.Margin = New System.Windows.Forms.Padding(2)
        Me.lbPhrases.Name = "lbPhrases"
        Me.lbPhrases.Size = New System.Drawing.Size(355, 192)
        Me.lbPhrases.TabIndex = 0
        '
        'bsPhrases
        '
        Me.bsPhrases.DataSource = GetType(GrammarData)
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.txtPracticeSpeech)
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(210, 362)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(359, 207)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "What you say..."
        '
        'txtPracticeSpeech
        '
        Me.txtPracticeSpeech.BackColor = System.Drawing.Color.Black
        Me.txtPracticeSpeech.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPracticeSpeech.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPracticeSpeech.Location = New System.Drawing.Point(3, 16)
        Me.txtPracticeSpeech.Multiline = True
        Me.txtPracticeSpeech.Name = "txtPracticeSpeech"
        Me.txtPracticeSpeech.Size = New System.Drawing.Size(353, 188)
        Me.txtPracticeSpeech.TabIndex = 0
        '
        'BtnPractice
        '
        Me.BtnPractice.BackColor = System.Drawing.Color.Black
        Me.BtnPractice.ForeColor = System.Drawing.Color.White
        Me.BtnPractice.Location = New System.Drawing.Point(12, 444)
        Me.BtnPractice.Name = "BtnPractice"
        Me.BtnPractice.Size = New System.Drawing.Size(95, 24)
        Me.BtnPractice.TabIndex = 9
        Me.BtnPractice.Text = "Practice File"
        Me.BtnPractice.UseVisualStyleBackColor = False
        '
        'btnPTT
        '
        Me.btnPTT.BackColor = System.Drawing.Color.Black
        Me.btnPTT.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPTT.ForeColor = System.Drawing.Color.White
        Me.btnPTT.Location = New System.Drawing.Point(23, 506)
        Me.btnPTT.Name = "btnPTT"
        Me.btnPTT.Size = New System.Drawing.Size(76, 48)
        Me.btnPTT.TabIndex = 10
        Me.btnPTT.Text = "PTT"
        Me.btnPTT.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.btnSaveAddedPhrase)
        Me.GroupBox4.Controls.Add(Me.btnDeletePhrase)
        Me.GroupBox4.Controls.Add(Me.btnAddPhrase)
        Me.GroupBox4.Controls.Add(Me.txtSelectedPhrase)
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(700, 1)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(401, 106)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Selected Phrase"
        '
        'btnSaveAddedPhrase
        '
        Me.btnSaveAddedPhrase.BackColor = System.Drawing.Color.Black
        Me.btnSaveAddedPhrase.ForeColor = System.Drawing.Color.White
        Me.btnSaveAddedPhrase.Location = New System.Drawing.Point(332, 15)
        Me.btnSaveAddedPhrase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveAddedPhrase.Name = "btnSaveAddedPhrase"
        Me.btnSaveAddedPhrase.Size = New System.Drawing.Size(56, 23)
        Me.btnSaveAddedPhrase.TabIndex = 14
        Me.btnSaveAddedPhrase.Text = "Save"
        Me.btnSaveAddedPhrase.UseVisualStyleBackColor = False
        '
        'btnDeletePhrase
        '
        Me.btnDeletePhrase.Image = Global.P2A2021.My.Resources.Resources.cancel
        Me.btnDeletePhrase.Location = New System.Drawing.Point(283, 17)
        Me.btnDeletePhrase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeletePhrase.Name = "btnDeletePhrase"
        Me.btnDeletePhrase.Size = New System.Drawing.Size(26, 19)
        Me.btnDeletePhrase.TabIndex = 2
        Me.btnDeletePhrase.UseVisualStyleBackColor = True
        '
        'btnAddPhrase
        '
        Me.btnAddPhrase.Image = Global.P2A2021.My.Resources.Resources.add
        Me.btnAddPhrase.Location = New System.Drawing.Point(252, 16)
        Me.btnAddPhrase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddPhrase.Name = "btnAddPhrase"
        Me.btnAddPhrase.Size = New System.Drawing.Size(26, 19)
        Me.btnAddPhrase.TabIndex = 1
        Me.btnAddPhrase.UseVisualStyleBackColor = True
        '
        'txtSelectedPhrase
        '
        Me.txtSelectedPhrase.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsPhrases, "Phrase", True))
        Me.txtSelectedPhrase.Location = New System.Drawing.Point(4, 41)
        Me.txtSelectedPhrase.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSelectedPhrase.Multiline = True
        Me.txtSelectedPhrase.Name = "txtSelectedPhrase"
        Me.txtSelectedPhrase.Size = New System.Drawing.Size(384, 54)
        Me.txtSelectedPhrase.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cbPhraseTypes)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(124, 11)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(134, 41)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Phrase Type"
        '
        'cbPhraseTypes
        '
        Me.cbPhraseTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbPhraseTypes.FormattingEnabled = True
        Me.cbPhraseTypes.Location = New System.Drawing.Point(3, 16)
        Me.cbPhraseTypes.Name = "cbPhraseTypes"
        Me.cbPhraseTypes.Size = New System.Drawing.Size(128, 21)
        Me.cbPhraseTypes.TabIndex = 0
        '
        'gbAllowedControllers
        '
        Me.gbAllowedControllers.BackColor = System.Drawing.Color.Black
        Me.gbAllowedControllers.Controls.Add(Me.btnCheckAllControllers)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox9)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox10)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox11)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox8)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox7)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox6)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox5)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox4)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox3)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox2)
        Me.gbAllowedControllers.Controls.Add(Me.CheckBox1)
        Me.gbAllowedControllers.ForeColor = System.Drawing.Color.White
        Me.gbAllowedControllers.Location = New System.Drawing.Point(8, 58)
        Me.gbAllowedControllers.Margin = New System.Windows.Forms.Padding(2)
        Me.gbAllowedControllers.Name = "gbAllowedControllers"
        Me.gbAllowedControllers.Padding = New System.Windows.Forms.Padding(2)
        Me.gbAllowedControllers.Size = New System.Drawing.Size(111, 344)
        Me.gbAllowedControllers.TabIndex = 15
        Me.gbAllowedControllers.TabStop = False
        Me.gbAllowedControllers.Text = "Allowed Controllers"
        '
        'btnCheckAllControllers
        '
        Me.btnCheckAllControllers.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCheckAllControllers.Location = New System.Drawing.Point(15, 31)
        Me.btnCheckAllControllers.Name = "btnCheckAllControllers"
        Me.btnCheckAllControllers.Size = New System.Drawing.Size(75, 23)
        Me.btnCheckAllControllers.TabIndex = 12
        Me.btnCheckAllControllers.Text = "Check All"
        Me.btnCheckAllControllers.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.BackColor = System.Drawing.Color.Black
        Me.CheckBox9.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Inbound", True))
        Me.CheckBox9.Location = New System.Drawing.Point(15, 256)
        Me.CheckBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(78, 17)
        Me.CheckBox9.TabIndex = 10
        Me.CheckBox9.Tag = "Apch"
        Me.CheckBox9.Text = "Inbound"
        Me.CheckBox9.UseVisualStyleBackColor = False
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.BackColor = System.Drawing.Color.Black
        Me.CheckBox10.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Clearance", True))
        Me.CheckBox10.Location = New System.Drawing.Point(15, 188)
        Me.CheckBox10.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(70, 17)
        Me.CheckBox10.TabIndex = 9
        Me.CheckBox10.Tag = "Depar"
        Me.CheckBox10.Text = "Clearance"
        Me.CheckBox10.UseVisualStyleBackColor = False
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.BackColor = System.Drawing.Color.Black
        Me.CheckBox11.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Cruise", True))
        Me.CheckBox11.Location = New System.Drawing.Point(15, 232)
        Me.CheckBox11.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(71, 17)
        Me.CheckBox11.TabIndex = 8
        Me.CheckBox11.Tag = "Depar"
        Me.CheckBox11.Text = "En-Route"
        Me.CheckBox11.UseVisualStyleBackColor = False
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.BackColor = System.Drawing.Color.Black
        Me.CheckBox8.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Unicom", True))
        Me.CheckBox8.Location = New System.Drawing.Point(15, 278)
        Me.CheckBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(46, 17)
        Me.CheckBox8.TabIndex = 7
        Me.CheckBox8.Tag = "Apch"
        Me.CheckBox8.Text = "UNI"
        Me.CheckBox8.UseVisualStyleBackColor = False
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.BackColor = System.Drawing.Color.Black
        Me.CheckBox7.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "CTAF", True))
        Me.CheckBox7.Location = New System.Drawing.Point(15, 296)
        Me.CheckBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(75, 17)
        Me.CheckBox7.TabIndex = 6
        Me.CheckBox7.Tag = "Depar"
        Me.CheckBox7.Text = "Apt/CTAF"
        Me.CheckBox7.UseVisualStyleBackColor = False
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.BackColor = System.Drawing.Color.Black
        Me.CheckBox6.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Ground", True))
        Me.CheckBox6.Location = New System.Drawing.Point(15, 210)
        Me.CheckBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(72, 17)
        Me.CheckBox6.TabIndex = 5
        Me.CheckBox6.Tag = "Depar"
        Me.CheckBox6.Text = "Ground"
        Me.CheckBox6.UseVisualStyleBackColor = False
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.BackColor = System.Drawing.Color.Black
        Me.CheckBox5.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Tower", True))
        Me.CheckBox5.Location = New System.Drawing.Point(15, 166)
        Me.CheckBox5.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(57, 17)
        Me.CheckBox5.TabIndex = 4
        Me.CheckBox5.Tag = "Depar"
        Me.CheckBox5.Text = "Tower"
        Me.CheckBox5.UseVisualStyleBackColor = False
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.BackColor = System.Drawing.Color.Black
        Me.CheckBox4.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "App", True))
        Me.CheckBox4.Location = New System.Drawing.Point(15, 139)
        Me.CheckBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(73, 17)
        Me.CheckBox4.TabIndex = 3
        Me.CheckBox4.Tag = "Apch"
        Me.CheckBox4.Text = "Approach"
        Me.CheckBox4.UseVisualStyleBackColor = False
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.BackColor = System.Drawing.Color.Black
        Me.CheckBox3.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Departure", True))
        Me.CheckBox3.Location = New System.Drawing.Point(15, 112)
        Me.CheckBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(56, 17)
        Me.CheckBox3.TabIndex = 2
        Me.CheckBox3.Tag = "Apch"
        Me.CheckBox3.Text = "Depart"
        Me.CheckBox3.UseVisualStyleBackColor = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.BackColor = System.Drawing.Color.Black
        Me.CheckBox2.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Arrival", True))
        Me.CheckBox2.Location = New System.Drawing.Point(15, 85)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(61, 17)
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Tag = "Apch"
        Me.CheckBox2.Text = "Arrival"
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.BackColor = System.Drawing.Color.Black
        Me.CheckBox1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.bsPhrases, "Setup", True))
        Me.CheckBox1.Location = New System.Drawing.Point(15, 59)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(57, 17)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Tag = "Depar"
        Me.CheckBox1.Text = "Setup"
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbControllerNames)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(8, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(108, 41)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Controller"
        '
        'cbControllerNames
        '
        Me.cbControllerNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbControllerNames.FormattingEnabled = True
        Me.cbControllerNames.Location = New System.Drawing.Point(3, 16)
        Me.cbControllerNames.Name = "cbControllerNames"
        Me.cbControllerNames.Size = New System.Drawing.Size(102, 21)
        Me.cbControllerNames.TabIndex = 0
        '
        'btnSaveGrammar
        '
        Me.btnSaveGrammar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveGrammar.BackColor = System.Drawing.Color.Black
        Me.btnSaveGrammar.ForeColor = System.Drawing.Color.White
        Me.btnSaveGrammar.Location = New System.Drawing.Point(928, 361)
        Me.btnSaveGrammar.Name = "btnSaveGrammar"
        Me.btnSaveGrammar.Size = New System.Drawing.Size(160, 24)
        Me.btnSaveGrammar.TabIndex = 17
        Me.btnSaveGrammar.Text = "Save Grammar to Database"
        Me.btnSaveGrammar.UseVisualStyleBackColor = False
        '
        'btnCopyGrammar
        '
        Me.btnCopyGrammar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyGrammar.BackColor = System.Drawing.Color.Black
        Me.btnCopyGrammar.ForeColor = System.Drawing.Color.White
        Me.btnCopyGrammar.Location = New System.Drawing.Point(928, 326)
        Me.btnCopyGrammar.Name = "btnCopyGrammar"
        Me.btnCopyGrammar.Size = New System.Drawing.Size(160, 24)
        Me.btnCopyGrammar.TabIndex = 18
        Me.btnCopyGrammar.Text = "Copy Grammar from .gxml"
        Me.btnCopyGrammar.UseVisualStyleBackColor = False
        '
        'txtGRXMLFile
        '
        Me.txtGRXMLFile.BackColor = System.Drawing.Color.SlateGray
        Me.txtGRXMLFile.ForeColor = System.Drawing.Color.White
        Me.txtGRXMLFile.Location = New System.Drawing.Point(5, 20)
        Me.txtGRXMLFile.Multiline = True
        Me.txtGRXMLFile.Name = "txtGRXMLFile"
        Me.txtGRXMLFile.ReadOnly = True
        Me.txtGRXMLFile.Size = New System.Drawing.Size(295, 37)
        Me.txtGRXMLFile.TabIndex = 36
        '
        'btnGRXMLFileBrwse
        '
        Me.btnGRXMLFileBrwse.BackColor = System.Drawing.Color.SlateGray
        Me.btnGRXMLFileBrwse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGRXMLFileBrwse.ForeColor = System.Drawing.Color.Black
        Me.btnGRXMLFileBrwse.Location = New System.Drawing.Point(308, 20)
        Me.btnGRXMLFileBrwse.Name = "btnGRXMLFileBrwse"
        Me.btnGRXMLFileBrwse.Size = New System.Drawing.Size(26, 24)
        Me.btnGRXMLFileBrwse.TabIndex = 37
        Me.btnGRXMLFileBrwse.Text = "..."
        Me.btnGRXMLFileBrwse.UseVisualStyleBackColor = False
        '
        'btnClearGRXMLFileLocation
        '
        Me.btnClearGRXMLFileLocation.BackColor = System.Drawing.Color.SlateGray
        Me.btnClearGRXMLFileLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClearGRXMLFileLocation.ForeColor = System.Drawing.Color.Black
        Me.btnClearGRXMLFileLocation.Location = New System.Drawing.Point(340, 20)
        Me.btnClearGRXMLFileLocation.Name = "btnClearGRXMLFileLocation"
        Me.btnClearGRXMLFileLocation.Size = New System.Drawing.Size(47, 24)
        Me.btnClearGRXMLFileLocation.TabIndex = 38
        Me.btnClearGRXMLFileLocation.Text = "Clear"
        Me.btnClearGRXMLFileLocation.UseVisualStyleBackColor = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox7.Controls.Add(Me.txtGRXMLFile)
        Me.GroupBox7.Controls.Add(Me.btnClearGRXMLFileLocation)
        Me.GroupBox7.Controls.Add(Me.btnGRXMLFileBrwse)
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(700, 107)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(401, 62)
        Me.GroupBox7.TabIndex = 39
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Release Grammar folder locatiion"
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = "P2A-SpeechGrammar"
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.Controls.Add(Me.txtP2ABinFolder)
        Me.GroupBox8.Controls.Add(Me.btnClearP2ABinFolder)
        Me.GroupBox8.Controls.Add(Me.btnP2ABinFolder)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(700, 180)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(401, 62)
        Me.GroupBox8.TabIndex = 40
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "P2A Bin folder"
        '
        'txtP2ABinFolder
        '
        Me.txtP2ABinFolder.BackColor = System.Drawing.Color.SlateGray
        Me.txtP2ABinFolder.ForeColor = System.Drawing.Color.White
        Me.txtP2ABinFolder.Location = New System.Drawing.Point(5, 20)
        Me.txtP2ABinFolder.Multiline = True
        Me.txtP2ABinFolder.Name = "txtP2ABinFolder"
        Me.txtP2ABinFolder.ReadOnly = True
        Me.txtP2ABinFolder.Size = New System.Drawing.Size(295, 37)
        Me.txtP2ABinFolder.TabIndex = 36
        '
        'btnClearP2ABinFolder
        '
        Me.btnClearP2ABinFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnClearP2ABinFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClearP2ABinFolder.ForeColor = System.Drawing.Color.Black
        Me.btnClearP2ABinFolder.Location = New System.Drawing.Point(340, 20)
        Me.btnClearP2ABinFolder.Name = "btnClearP2ABinFolder"
        Me.btnClearP2ABinFolder.Size = New System.Drawing.Size(47, 24)
        Me.btnClearP2ABinFolder.TabIndex = 38
        Me.btnClearP2ABinFolder.Text = "Clear"
        Me.btnClearP2ABinFolder.UseVisualStyleBackColor = False
        '
        'btnP2ABinFolder
        '
        Me.btnP2ABinFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnP2ABinFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnP2ABinFolder.ForeColor = System.Drawing.Color.Black
        Me.btnP2ABinFolder.Location = New System.Drawing.Point(308, 20)
        Me.btnP2ABinFolder.Name = "btnP2ABinFolder"
        Me.btnP2ABinFolder.Size = New System.Drawing.Size(26, 24)
        Me.btnP2ABinFolder.TabIndex = 37
        Me.btnP2ABinFolder.Text = "..."
        Me.btnP2ABinFolder.UseVisualStyleBackColor = False
        '
        'btnCopyDBToP2ABinFolder
        '
        Me.btnCopyDBToP2ABinFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyDBToP2ABinFolder.BackColor = System.Drawing.Color.Black
        Me.btnCopyDBToP2ABinFolder.ForeColor = System.Drawing.Color.White
        Me.btnCopyDBToP2ABinFolder.Location = New System.Drawing.Point(928, 395)
        Me.btnCopyDBToP2ABinFolder.Name = "btnCopyDBToP2ABinFolder"
        Me.btnCopyDBToP2ABinFolder.Size = New System.Drawing.Size(160, 24)
        Me.btnCopyDBToP2ABinFolder.TabIndex = 41
        Me.btnCopyDBToP2ABinFolder.Text = "Copy Grammar to P2A folder"
        Me.btnCopyDBToP2ABinFolder.UseVisualStyleBackColor = False
        '
        'btnSayItTest
        '
        Me.btnSayItTest.BackColor = System.Drawing.Color.Black
        Me.btnSayItTest.ForeColor = System.Drawing.Color.White
        Me.btnSayItTest.Location = New System.Drawing.Point(12, 407)
        Me.btnSayItTest.Name = "btnSayItTest"
        Me.btnSayItTest.Size = New System.Drawing.Size(95, 24)
        Me.btnSayItTest.TabIndex = 42
        Me.btnSayItTest.Text = "Say It Test"
        Me.btnSayItTest.UseVisualStyleBackColor = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtDecodedPhrase)
        Me.GroupBox9.ForeColor = System.Drawing.Color.White
        Me.GroupBox9.Location = New System.Drawing.Point(122, 272)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox9.Size = New System.Drawing.Size(359, 89)
        Me.GroupBox9.TabIndex = 43
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Decoded Grammar Phrase"
        '
        'txtDecodedPhrase
        '
        Me.txtDecodedPhrase.BackColor = System.Drawing.Color.SlateGray
        Me.txtDecodedPhrase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDecodedPhrase.ForeColor = System.Drawing.Color.White
        Me.txtDecodedPhrase.Location = New System.Drawing.Point(2, 15)
        Me.txtDecodedPhrase.Multiline = True
        Me.txtDecodedPhrase.Name = "txtDecodedPhrase"
        Me.txtDecodedPhrase.Size = New System.Drawing.Size(355, 72)
        Me.txtDecodedPhrase.TabIndex = 36
        '
        'GroupBox10
        '
        Me.GroupBox10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox10.Controls.Add(Me.txtDepartureICAO)
        Me.GroupBox10.ForeColor = System.Drawing.Color.White
        Me.GroupBox10.Location = New System.Drawing.Point(925, 512)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox10.Size = New System.Drawing.Size(78, 54)
        Me.GroupBox10.TabIndex = 44
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Departure"
        '
        'txtDepartureICAO
        '
        Me.txtDepartureICAO.BackColor = System.Drawing.Color.SlateGray
        Me.txtDepartureICAO.ForeColor = System.Drawing.Color.White
        Me.txtDepartureICAO.Location = New System.Drawing.Point(3, 20)
        Me.txtDepartureICAO.Multiline = True
        Me.txtDepartureICAO.Name = "txtDepartureICAO"
        Me.txtDepartureICAO.ReadOnly = True
        Me.txtDepartureICAO.Size = New System.Drawing.Size(86, 25)
        Me.txtDepartureICAO.TabIndex = 36
        '
        'GroupBox11
        '
        Me.GroupBox11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox11.Controls.Add(Me.txtArrivalICAO)
        Me.GroupBox11.ForeColor = System.Drawing.Color.White
        Me.GroupBox11.Location = New System.Drawing.Point(1014, 512)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox11.Size = New System.Drawing.Size(78, 54)
        Me.GroupBox11.TabIndex = 45
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Arrival"
        '
        'txtArrivalICAO
        '
        Me.txtArrivalICAO.BackColor = System.Drawing.Color.SlateGray
        Me.txtArrivalICAO.ForeColor = System.Drawing.Color.White
        Me.txtArrivalICAO.Location = New System.Drawing.Point(3, 20)
        Me.txtArrivalICAO.Multiline = True
        Me.txtArrivalICAO.Name = "txtArrivalICAO"
        Me.txtArrivalICAO.ReadOnly = True
        Me.txtArrivalICAO.Size = New System.Drawing.Size(86, 25)
        Me.txtArrivalICAO.TabIndex = 36
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.ForeColor = System.Drawing.Color.Gold
        Me.Label1.Location = New System.Drawing.Point(926, 422)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(165, 49)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "IMPORTANT NOTE: The Practice Speech Panel does change State and Location but not " &
    "Flight Status"
        '
        'GroupBox12
        '
        Me.GroupBox12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox12.Controls.Add(Me.chklstValidFltStates)
        Me.GroupBox12.ForeColor = System.Drawing.Color.White
        Me.GroupBox12.Location = New System.Drawing.Point(691, 327)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox12.Size = New System.Drawing.Size(181, 236)
        Me.GroupBox12.TabIndex = 45
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Valid Flight States for Phrase"
        '
        'chklstValidFltStates
        '
        Me.chklstValidFltStates.CheckOnClick = True
        Me.chklstValidFltStates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chklstValidFltStates.FormattingEnabled = True
        Me.chklstValidFltStates.Location = New System.Drawing.Point(2, 15)
        Me.chklstValidFltStates.Margin = New System.Windows.Forms.Padding(2)
        Me.chklstValidFltStates.Name = "chklstValidFltStates"
        Me.chklstValidFltStates.Size = New System.Drawing.Size(177, 219)
        Me.chklstValidFltStates.TabIndex = 0
        '
        'btnPracticeDB
        '
        Me.btnPracticeDB.BackColor = System.Drawing.Color.Black
        Me.btnPracticeDB.ForeColor = System.Drawing.Color.White
        Me.btnPracticeDB.Location = New System.Drawing.Point(12, 475)
        Me.btnPracticeDB.Name = "btnPracticeDB"
        Me.btnPracticeDB.Size = New System.Drawing.Size(95, 24)
        Me.btnPracticeDB.TabIndex = 47
        Me.btnPracticeDB.Text = "Practice DB"
        Me.btnPracticeDB.UseVisualStyleBackColor = False
        '
        'btnCreateGRXMLfromDB
        '
        Me.btnCreateGRXMLfromDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreateGRXMLfromDB.BackColor = System.Drawing.Color.Black
        Me.btnCreateGRXMLfromDB.ForeColor = System.Drawing.Color.White
        Me.btnCreateGRXMLfromDB.Location = New System.Drawing.Point(928, 474)
        Me.btnCreateGRXMLfromDB.Name = "btnCreateGRXMLfromDB"
        Me.btnCreateGRXMLfromDB.Size = New System.Drawing.Size(160, 24)
        Me.btnCreateGRXMLfromDB.TabIndex = 48
        Me.btnCreateGRXMLfromDB.Text = "Create GRXML from DB"
        Me.btnCreateGRXMLfromDB.UseVisualStyleBackColor = False
        '
        'btnReplay
        '
        Me.btnReplay.BackColor = System.Drawing.Color.Black
        Me.btnReplay.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.btnReplay.Location = New System.Drawing.Point(494, 308)
        Me.btnReplay.Name = "btnReplay"
        Me.btnReplay.Size = New System.Drawing.Size(75, 23)
        Me.btnReplay.TabIndex = 49
        Me.btnReplay.Text = "Replay"
        Me.btnReplay.UseVisualStyleBackColor = False
        '
        'chkShowAllPhrases
        '
        Me.chkShowAllPhrases.AutoSize = True
        Me.chkShowAllPhrases.Location = New System.Drawing.Point(489, 74)
        Me.chkShowAllPhrases.Name = "chkShowAllPhrases"
        Me.chkShowAllPhrases.Size = New System.Drawing.Size(108, 17)
        Me.chkShowAllPhrases.TabIndex = 50
        Me.chkShowAllPhrases.Text = "Show All Phrases"
        Me.chkShowAllPhrases.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox13.Controls.Add(Me.txtReleaseDataFolder)
        Me.GroupBox13.Controls.Add(Me.btnClearReleaseDataFolder)
        Me.GroupBox13.Controls.Add(Me.btnSetReleaseDataFolder)
        Me.GroupBox13.ForeColor = System.Drawing.Color.White
        Me.GroupBox13.Location = New System.Drawing.Point(700, 253)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox13.Size = New System.Drawing.Size(401, 62)
        Me.GroupBox13.TabIndex = 41
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Release Data folder locatiion"
        '
        'txtReleaseDataFolder
        '
        Me.txtReleaseDataFolder.BackColor = System.Drawing.Color.SlateGray
        Me.txtReleaseDataFolder.ForeColor = System.Drawing.Color.White
        Me.txtReleaseDataFolder.Location = New System.Drawing.Point(5, 20)
        Me.txtReleaseDataFolder.Multiline = True
        Me.txtReleaseDataFolder.Name = "txtReleaseDataFolder"
        Me.txtReleaseDataFolder.ReadOnly = True
        Me.txtReleaseDataFolder.Size = New System.Drawing.Size(295, 37)
        Me.txtReleaseDataFolder.TabIndex = 36
        '
        'btnClearReleaseDataFolder
        '
        Me.btnClearReleaseDataFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnClearReleaseDataFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClearReleaseDataFolder.ForeColor = System.Drawing.Color.Black
        Me.btnClearReleaseDataFolder.Location = New System.Drawing.Point(340, 20)
        Me.btnClearReleaseDataFolder.Name = "btnClearReleaseDataFolder"
        Me.btnClearReleaseDataFolder.Size = New System.Drawing.Size(47, 24)
        Me.btnClearReleaseDataFolder.TabIndex = 38
        Me.btnClearReleaseDataFolder.Text = "Clear"
        Me.btnClearReleaseDataFolder.UseVisualStyleBackColor = False
        '
        'btnSetReleaseDataFolder
        '
        Me.btnSetReleaseDataFolder.BackColor = System.Drawing.Color.SlateGray
        Me.btnSetReleaseDataFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetReleaseDataFolder.ForeColor = System.Drawing.Color.Black
        Me.btnSetReleaseDataFolder.Location = New System.Drawing.Point(308, 20)
        Me.btnSetReleaseDataFolder.Name = "btnSetReleaseDataFolder"
        Me.btnSetReleaseDataFolder.Size = New System.Drawing.Size(26, 24)
        Me.btnSetReleaseDataFolder.TabIndex = 37
        Me.btnSetReleaseDataFolder.Text = "..."
        Me.btnSetReleaseDataFolder.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(499, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(171, 33)
        Me.Label3.TabIndex = 51
        Me.Label3.Text = "When you make a change to this file:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(497, 183)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(171, 23)
        Me.Label4.TabIndex = 52
        Me.Label4.Text = "Changes in DB don't affect P2A"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(497, 214)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(173, 28)
        Me.Label5.TabIndex = 53
        Me.Label5.Text = "Grammar Folder used by Voice Attack"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(499, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(182, 33)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "Changes will be loaded next time you start P2A"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbVersion3)
        Me.GroupBox6.Controls.Add(Me.rbVersion2)
        Me.GroupBox6.ForeColor = System.Drawing.Color.AliceBlue
        Me.GroupBox6.Location = New System.Drawing.Point(494, 253)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(187, 44)
        Me.GroupBox6.TabIndex = 55
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Based on what Version of P2A do you want?"
        '
        'rbVersion2
        '
        Me.rbVersion2.AutoSize = True
        Me.rbVersion2.Location = New System.Drawing.Point(6, 15)
        Me.rbVersion2.Name = "rbVersion2"
        Me.rbVersion2.Size = New System.Drawing.Size(38, 17)
        Me.rbVersion2.TabIndex = 0
        Me.rbVersion2.TabStop = True
        Me.rbVersion2.Text = "2.6"
        Me.rbVersion2.UseVisualStyleBackColor = True
        '
        'rbVersion3
        '
        Me.rbVersion3.AutoSize = True
        Me.rbVersion3.Location = New System.Drawing.Point(74, 15)
        Me.rbVersion3.Name = "rbVersion3"
        Me.rbVersion3.Size = New System.Drawing.Size(38, 17)
        Me.rbVersion3.TabIndex = 1
        Me.rbVersion3.TabStop = True
        Me.rbVersion3.Text = "2.7"
        Me.rbVersion3.UseVisualStyleBackColor = True
        '
        'frmGrammarMgr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1110, 570)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox13)
        Me.Controls.Add(Me.chkShowAllPhrases)
        Me.Controls.Add(Me.btnReplay)
        Me.Controls.Add(Me.btnCreateGRXMLfromDB)
        Me.Controls.Add(Me.btnPracticeDB)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.btnSayItTest)
        Me.Controls.Add(Me.btnCopyDBToP2ABinFolder)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.btnCopyGrammar)
        Me.Controls.Add(Me.btnSaveGrammar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbAllowedControllers)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnPTT)
        Me.Controls.Add(Me.BtnPractice)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.gbPhrases)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGrammarMgr"
        Me.Text = "Voice Attack Grammar Manager"
        Me.gbPhrases.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.bsPhrases, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.gbAllowedControllers.ResumeLayout(False)
        Me.gbAllowedControllers.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
