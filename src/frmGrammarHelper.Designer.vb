Partial Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGrammarHelper))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.txtArrivalICAO = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtDepartICAO = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbControllerNames = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cbPhraseTypes = New System.Windows.Forms.ComboBox()
        Me.btnPageSetup = New System.Windows.Forms.Button()
        Me.btnPrintAllPhrases = New System.Windows.Forms.Button()
        Me.btnPrintPhrase = New System.Windows.Forms.Button()
        Me.gbPhrases = New System.Windows.Forms.GroupBox()
        Me.cbPhraseNames = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnReplayLastAudio = New System.Windows.Forms.Button()
        Me.btnListen = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btnStartPersonalTraining = New System.Windows.Forms.Button()
        Me.lbPersonalTrainingPhrases = New System.Windows.Forms.ListBox()
        Me.btnSaveTrainingPhrase = New System.Windows.Forms.Button()
        Me.btnDeletePhrase = New System.Windows.Forms.Button()
        Me.btnAddPhrase = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnPTT = New System.Windows.Forms.Button()
        Me.BtnPractice = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtPracticeSpeech = New System.Windows.Forms.TextBox()
        Me.bsPhrases = New System.Windows.Forms.BindingSource(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lbPhrases = New System.Windows.Forms.ListBox()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblSayThis = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.gbPhrases.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.bsPhrases, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox8)
        Me.Panel1.Controls.Add(Me.GroupBox6)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.GroupBox5)
        Me.Panel1.Controls.Add(Me.btnPageSetup)
        Me.Panel1.Controls.Add(Me.btnPrintAllPhrases)
        Me.Panel1.Controls.Add(Me.btnPrintPhrase)
        Me.Panel1.Controls.Add(Me.gbPhrases)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(686, 92)
        Me.Panel1.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.txtArrivalICAO)
        Me.GroupBox8.ForeColor = System.Drawing.Color.White
        Me.GroupBox8.Location = New System.Drawing.Point(98, 17)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(88, 41)
        Me.GroupBox8.TabIndex = 25
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Arrival"
        '
        'txtArrivalICAO
        '
        Me.txtArrivalICAO.BackColor = System.Drawing.Color.Black
        Me.txtArrivalICAO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtArrivalICAO.ForeColor = System.Drawing.Color.Aqua
        Me.txtArrivalICAO.Location = New System.Drawing.Point(3, 16)
        Me.txtArrivalICAO.Margin = New System.Windows.Forms.Padding(2)
        Me.txtArrivalICAO.Name = "txtArrivalICAO"
        Me.txtArrivalICAO.Size = New System.Drawing.Size(82, 20)
        Me.txtArrivalICAO.TabIndex = 0
        Me.txtArrivalICAO.Text = "KLGA"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtDepartICAO)
        Me.GroupBox6.ForeColor = System.Drawing.Color.White
        Me.GroupBox6.Location = New System.Drawing.Point(4, 17)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(88, 41)
        Me.GroupBox6.TabIndex = 24
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Departure"
        '
        'txtDepartICAO
        '
        Me.txtDepartICAO.BackColor = System.Drawing.Color.Black
        Me.txtDepartICAO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDepartICAO.ForeColor = System.Drawing.Color.Aqua
        Me.txtDepartICAO.Location = New System.Drawing.Point(3, 16)
        Me.txtDepartICAO.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDepartICAO.Name = "txtDepartICAO"
        Me.txtDepartICAO.Size = New System.Drawing.Size(82, 20)
        Me.txtDepartICAO.TabIndex = 0
        Me.txtDepartICAO.Text = "KSDF"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbControllerNames)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(191, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(134, 41)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Controller Names"
        '
        'cbControllerNames
        '
        Me.cbControllerNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbControllerNames.FormattingEnabled = True
        Me.cbControllerNames.Location = New System.Drawing.Point(3, 16)
        Me.cbControllerNames.Name = "cbControllerNames"
        Me.cbControllerNames.Size = New System.Drawing.Size(128, 21)
        Me.cbControllerNames.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cbPhraseTypes)
        Me.GroupBox5.ForeColor = System.Drawing.Color.White
        Me.GroupBox5.Location = New System.Drawing.Point(331, 17)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(141, 41)
        Me.GroupBox5.TabIndex = 21
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Phrase Types"
        '
        'cbPhraseTypes
        '
        Me.cbPhraseTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbPhraseTypes.FormattingEnabled = True
        Me.cbPhraseTypes.Location = New System.Drawing.Point(3, 16)
        Me.cbPhraseTypes.Name = "cbPhraseTypes"
        Me.cbPhraseTypes.Size = New System.Drawing.Size(135, 21)
        Me.cbPhraseTypes.TabIndex = 0
        '
        'btnPageSetup
        '
        Me.btnPageSetup.BackColor = System.Drawing.Color.Black
        Me.btnPageSetup.ForeColor = System.Drawing.Color.White
        Me.btnPageSetup.Location = New System.Drawing.Point(396, 64)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(72, 21)
        Me.btnPageSetup.TabIndex = 20
        Me.btnPageSetup.Text = "Page Setup"
        Me.btnPageSetup.UseVisualStyleBackColor = False
        Me.btnPageSetup.Visible = False
        '
        'btnPrintAllPhrases
        '
        Me.btnPrintAllPhrases.BackColor = System.Drawing.Color.Black
        Me.btnPrintAllPhrases.ForeColor = System.Drawing.Color.White
        Me.btnPrintAllPhrases.Location = New System.Drawing.Point(318, 64)
        Me.btnPrintAllPhrases.Name = "btnPrintAllPhrases"
        Me.btnPrintAllPhrases.Size = New System.Drawing.Size(72, 20)
        Me.btnPrintAllPhrases.TabIndex = 19
        Me.btnPrintAllPhrases.Text = "Print All"
        Me.btnPrintAllPhrases.UseVisualStyleBackColor = False
        '
        'btnPrintPhrase
        '
        Me.btnPrintPhrase.BackColor = System.Drawing.Color.Black
        Me.btnPrintPhrase.ForeColor = System.Drawing.Color.White
        Me.btnPrintPhrase.Location = New System.Drawing.Point(226, 64)
        Me.btnPrintPhrase.Name = "btnPrintPhrase"
        Me.btnPrintPhrase.Size = New System.Drawing.Size(47, 20)
        Me.btnPrintPhrase.TabIndex = 18
        Me.btnPrintPhrase.Text = "Print"
        Me.btnPrintPhrase.UseVisualStyleBackColor = False
        Me.btnPrintPhrase.Visible = False
        '
        'gbPhrases
        '
        Me.gbPhrases.Controls.Add(Me.cbPhraseNames)
        Me.gbPhrases.ForeColor = System.Drawing.Color.White
        Me.gbPhrases.Location = New System.Drawing.Point(478, 15)
        Me.gbPhrases.Name = "gbPhrases"
        Me.gbPhrases.Size = New System.Drawing.Size(204, 41)
        Me.gbPhrases.TabIndex = 17
        Me.gbPhrases.TabStop = False
        Me.gbPhrases.Text = "Phrase"
        '
        'cbPhraseNames
        '
        Me.cbPhraseNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbPhraseNames.FormattingEnabled = True
        Me.cbPhraseNames.Location = New System.Drawing.Point(3, 16)
        Me.cbPhraseNames.Name = "cbPhraseNames"
        Me.cbPhraseNames.Size = New System.Drawing.Size(198, 21)
        Me.cbPhraseNames.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnReplayLastAudio)
        Me.Panel2.Controls.Add(Me.btnListen)
        Me.Panel2.Controls.Add(Me.GroupBox7)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.btnPTT)
        Me.Panel2.Controls.Add(Me.BtnPractice)
        Me.Panel2.Controls.Add(Me.GroupBox3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(336, 92)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(350, 480)
        Me.Panel2.TabIndex = 1
        '
        'btnReplayLastAudio
        '
        Me.btnReplayLastAudio.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplayLastAudio.BackColor = System.Drawing.Color.Black
        Me.btnReplayLastAudio.ForeColor = System.Drawing.Color.White
        Me.btnReplayLastAudio.Location = New System.Drawing.Point(122, 189)
        Me.btnReplayLastAudio.Name = "btnReplayLastAudio"
        Me.btnReplayLastAudio.Size = New System.Drawing.Size(101, 24)
        Me.btnReplayLastAudio.TabIndex = 17
        Me.btnReplayLastAudio.Text = "Replay Audio"
        Me.btnReplayLastAudio.UseVisualStyleBackColor = False
        '
        'btnListen
        '
        Me.btnListen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnListen.BackColor = System.Drawing.Color.Black
        Me.btnListen.ForeColor = System.Drawing.Color.White
        Me.btnListen.Location = New System.Drawing.Point(16, 296)
        Me.btnListen.Name = "btnListen"
        Me.btnListen.Size = New System.Drawing.Size(101, 24)
        Me.btnListen.TabIndex = 16
        Me.btnListen.Text = "Listen"
        Me.btnListen.UseVisualStyleBackColor = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox7.Controls.Add(Me.btnStartPersonalTraining)
        Me.GroupBox7.Controls.Add(Me.lbPersonalTrainingPhrases)
        Me.GroupBox7.Controls.Add(Me.btnSaveTrainingPhrase)
        Me.GroupBox7.Controls.Add(Me.btnDeletePhrase)
        Me.GroupBox7.Controls.Add(Me.btnAddPhrase)
        Me.GroupBox7.ForeColor = System.Drawing.Color.White
        Me.GroupBox7.Location = New System.Drawing.Point(122, 290)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox7.Size = New System.Drawing.Size(209, 180)
        Me.GroupBox7.TabIndex = 15
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Personal Training"
        '
        'btnStartPersonalTraining
        '
        Me.btnStartPersonalTraining.BackColor = System.Drawing.Color.Black
        Me.btnStartPersonalTraining.ForeColor = System.Drawing.Color.White
        Me.btnStartPersonalTraining.Location = New System.Drawing.Point(148, 141)
        Me.btnStartPersonalTraining.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStartPersonalTraining.Name = "btnStartPersonalTraining"
        Me.btnStartPersonalTraining.Size = New System.Drawing.Size(56, 23)
        Me.btnStartPersonalTraining.TabIndex = 16
        Me.btnStartPersonalTraining.Text = "Start"
        Me.btnStartPersonalTraining.UseVisualStyleBackColor = False
        '
        'lbPersonalTrainingPhrases
        '
        Me.lbPersonalTrainingPhrases.BackColor = System.Drawing.Color.Black
        Me.lbPersonalTrainingPhrases.ForeColor = System.Drawing.Color.Orange
        Me.lbPersonalTrainingPhrases.FormattingEnabled = True
        Me.lbPersonalTrainingPhrases.Location = New System.Drawing.Point(4, 43)
        Me.lbPersonalTrainingPhrases.Margin = New System.Windows.Forms.Padding(2)
        Me.lbPersonalTrainingPhrases.Name = "lbPersonalTrainingPhrases"
        Me.lbPersonalTrainingPhrases.Size = New System.Drawing.Size(201, 95)
        Me.lbPersonalTrainingPhrases.TabIndex = 15
        '
        'btnSaveTrainingPhrase
        '
        Me.btnSaveTrainingPhrase.BackColor = System.Drawing.Color.Black
        Me.btnSaveTrainingPhrase.ForeColor = System.Drawing.Color.White
        Me.btnSaveTrainingPhrase.Location = New System.Drawing.Point(4, 141)
        Me.btnSaveTrainingPhrase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveTrainingPhrase.Name = "btnSaveTrainingPhrase"
        Me.btnSaveTrainingPhrase.Size = New System.Drawing.Size(56, 23)
        Me.btnSaveTrainingPhrase.TabIndex = 14
        Me.btnSaveTrainingPhrase.Text = "Save"
        Me.btnSaveTrainingPhrase.UseVisualStyleBackColor = False
        '
        'btnDeletePhrase
        '
        Me.btnDeletePhrase.Image = Global.P2A2021.My.Resources.Resources.delete
        Me.btnDeletePhrase.Location = New System.Drawing.Point(170, 19)
        Me.btnDeletePhrase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeletePhrase.Name = "btnDeletePhrase"
        Me.btnDeletePhrase.Size = New System.Drawing.Size(26, 19)
        Me.btnDeletePhrase.TabIndex = 2
        Me.btnDeletePhrase.UseVisualStyleBackColor = True
        '
        'btnAddPhrase
        '
        Me.btnAddPhrase.Image = Global.P2A2021.My.Resources.Resources.add
        Me.btnAddPhrase.Location = New System.Drawing.Point(140, 18)
        Me.btnAddPhrase.Margin = New System.Windows.Forms.Padding(2)
        Me.btnAddPhrase.Name = "btnAddPhrase"
        Me.btnAddPhrase.Size = New System.Drawing.Size(26, 19)
        Me.btnAddPhrase.TabIndex = 1
        Me.btnAddPhrase.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(14, 217)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(277, 78)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'btnPTT
        '
        Me.btnPTT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPTT.BackColor = System.Drawing.Color.Black
        Me.btnPTT.Font = New System.Drawing.Font("Wide Latin", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPTT.ForeColor = System.Drawing.Color.White
        Me.btnPTT.Location = New System.Drawing.Point(267, 177)
        Me.btnPTT.Name = "btnPTT"
        Me.btnPTT.Size = New System.Drawing.Size(76, 37)
        Me.btnPTT.TabIndex = 14
        Me.btnPTT.Text = "PTT"
        Me.btnPTT.UseVisualStyleBackColor = False
        '
        'BtnPractice
        '
        Me.BtnPractice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnPractice.BackColor = System.Drawing.Color.Black
        Me.BtnPractice.ForeColor = System.Drawing.Color.White
        Me.BtnPractice.Location = New System.Drawing.Point(16, 189)
        Me.BtnPractice.Name = "BtnPractice"
        Me.BtnPractice.Size = New System.Drawing.Size(101, 24)
        Me.BtnPractice.TabIndex = 13
        Me.BtnPractice.Text = "Submit Phrase"
        Me.BtnPractice.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtPracticeSpeech)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.ForeColor = System.Drawing.Color.White
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(350, 171)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dictation"
        '
        'txtPracticeSpeech
        '
        Me.txtPracticeSpeech.BackColor = System.Drawing.Color.Black
        Me.txtPracticeSpeech.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPracticeSpeech.ForeColor = System.Drawing.Color.Lime
        Me.txtPracticeSpeech.Location = New System.Drawing.Point(3, 16)
        Me.txtPracticeSpeech.Multiline = True
        Me.txtPracticeSpeech.Name = "txtPracticeSpeech"
        Me.txtPracticeSpeech.Size = New System.Drawing.Size(344, 152)
        Me.txtPracticeSpeech.TabIndex = 0
        '
        'bsPhrases
        '
        Me.bsPhrases.DataSource = GetType(P2A2021.GrammarData)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lbPhrases)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.ForeColor = System.Drawing.Color.White
        Me.GroupBox2.Location = New System.Drawing.Point(0, 92)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(336, 171)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Phrases"
        '
        'lbPhrases
        '
        Me.lbPhrases.BackColor = System.Drawing.Color.Black
        Me.lbPhrases.DataSource = Me.bsPhrases
        Me.lbPhrases.DisplayMember = "Phrase"
        Me.lbPhrases.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPhrases.ForeColor = System.Drawing.Color.Gold
        Me.lbPhrases.FormattingEnabled = True
        Me.lbPhrases.Location = New System.Drawing.Point(3, 16)
        Me.lbPhrases.Margin = New System.Windows.Forms.Padding(2)
        Me.lbPhrases.Name = "lbPhrases"
        Me.lbPhrases.Size = New System.Drawing.Size(330, 152)
        Me.lbPhrases.TabIndex = 0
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
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblSayThis)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.ForeColor = System.Drawing.Color.White
        Me.GroupBox4.Location = New System.Drawing.Point(0, 263)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox4.Size = New System.Drawing.Size(336, 300)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Say This"
        '
        'lblSayThis
        '
        Me.lblSayThis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSayThis.ForeColor = System.Drawing.Color.Aqua
        Me.lblSayThis.Location = New System.Drawing.Point(2, 15)
        Me.lblSayThis.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSayThis.Name = "lblSayThis"
        Me.lblSayThis.Size = New System.Drawing.Size(332, 283)
        Me.lblSayThis.TabIndex = 0
        '
        'frmGrammarHelper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(686, 572)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmGrammarHelper"
        Me.Text = "Grammar Helper"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.gbPhrases.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.bsPhrases, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
