Partial Class frmP2AMain
  Inherits System.Windows.Forms.Form

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmP2AMain))
    Me.PanelTop = New System.Windows.Forms.Panel()
    Me.layoutPanelTop = New System.Windows.Forms.TableLayoutPanel()
    Me.dispXPDRMode = New P2A2021.Btn2LineDisplay()
    Me.dispAltitude = New P2A2021.Btn2LineDisplay()
    Me.dispAirspeed = New P2A2021.Btn2LineDisplay()
    Me.btnDestETE = New P2A2021.Btn2LineDisplay()
    Me.bsGPS = New System.Windows.Forms.BindingSource(Me.components)
    Me.Btn2LineDisplay2 = New P2A2021.Btn2LineDisplay()
    Me.btnTRK = New P2A2021.Btn2LineDisplay()
    Me.Btn2LineDisplay4 = New P2A2021.Btn2LineDisplay()
    Me.btnWPT = New P2A2021.Btn2LineDisplay()
    Me.dispXPDR = New P2A2021.Btn2LineDisplay()
    Me.bsRadioStack = New System.Windows.Forms.BindingSource(Me.components)
    Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
    Me.btnFLT = New P2A2021.Btn2LineDisplay()
    Me.btnFltTimer = New System.Windows.Forms.Button()
    Me.btnAltimeter = New P2A2021.Btn2LineDisplay()
    Me.bsAcft = New System.Windows.Forms.BindingSource(Me.components)
    Me.btnDestDist = New P2A2021.Btn2LineDisplay()
    Me.dispTimeToTOD = New P2A2021.Btn2LineDisplay()
    Me.Btn2LineDisplay6 = New P2A2021.Btn2LineDisplay()
    Me.panelBtm = New System.Windows.Forms.Panel()
    Me.splitBottom = New System.Windows.Forms.SplitContainer()
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.trackBarBrightness = New System.Windows.Forms.TrackBar()
    Me.btnBatteryPwr = New System.Windows.Forms.Button()
    Me.btnNav1Channel = New System.Windows.Forms.Button()
    Me.btnCom1Channel = New System.Windows.Forms.Button()
    Me.gbCallSign = New System.Windows.Forms.GroupBox()
    Me.txtCallSign = New System.Windows.Forms.TextBox()
    Me.freqDisplaySTBYNav = New P2A2021.ucRadioFreqDisplay()
    Me.bsSimStatus = New System.Windows.Forms.BindingSource(Me.components)
    Me.freqDisplayActiveNav = New P2A2021.ucRadioFreqDisplay()
    Me.freqDispComSTBY = New P2A2021.ucRadioFreqDisplay()
    Me.freqDispComActive = New P2A2021.ucRadioFreqDisplay()
    Me.btnConnect = New System.Windows.Forms.Button()
    Me.btnOnTop = New System.Windows.Forms.Button()
    Me.btnMini = New System.Windows.Forms.Button()
    Me.btnCom2Channel = New System.Windows.Forms.Button()
    Me.btnNav2Channel = New System.Windows.Forms.Button()
    Me.lblAssignedFreqTitle = New System.Windows.Forms.Label()
    Me.lblAssignedFreq = New System.Windows.Forms.Label()
    Me.lblAssgnSTAR = New System.Windows.Forms.Label()
    Me.lblAssgnSTARTitle = New System.Windows.Forms.Label()
    Me.lblAssgnAPPRTitle = New System.Windows.Forms.Label()
    Me.lblAssgnAPPR = New System.Windows.Forms.Label()
    Me.btnPause = New System.Windows.Forms.Button()
    Me.btnPlayChatter = New System.Windows.Forms.Button()
    Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
    Me.btnPTT = New System.Windows.Forms.Button()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.splitSpeechAssistant = New System.Windows.Forms.SplitContainer()
    Me.gbSpeechAssistant = New System.Windows.Forms.GroupBox()
    Me.lbPhrases = New System.Windows.Forms.ListBox()
    Me.bsPhrases = New System.Windows.Forms.BindingSource(Me.components)
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.cbPhraseNames = New System.Windows.Forms.ComboBox()
    Me.cbPhraseTypes = New System.Windows.Forms.ComboBox()
    Me.txtConversation = New System.Windows.Forms.RichTextBox()
    Me.btnSayIt = New System.Windows.Forms.Button()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.btnSayItShowPlus = New System.Windows.Forms.Button()
    Me.btnSayItShow = New System.Windows.Forms.Button()
    Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
    Me.btnClearSpeechText = New System.Windows.Forms.Button()
    Me.btnRecentPhrases = New System.Windows.Forms.Button()
    Me.panelRight = New System.Windows.Forms.Panel()
    Me.layoutPanelRigh = New System.Windows.Forms.TableLayoutPanel()
    Me.btnDirect = New System.Windows.Forms.Button()
    Me.btnFPL = New System.Windows.Forms.Button()
    Me.btnInfo = New System.Windows.Forms.Button()
    Me.btnTERPs = New System.Windows.Forms.Button()
    Me.btnFPLImporter = New System.Windows.Forms.Button()
    Me.btnTaxiMnt = New System.Windows.Forms.Button()
    Me.btnSayItHelp = New System.Windows.Forms.Button()
    Me.btnConfig = New System.Windows.Forms.Button()
    Me.btnCtlrMnt = New System.Windows.Forms.Button()
    Me.btnDBMnt = New System.Windows.Forms.Button()
    Me.btnAutoPilot = New System.Windows.Forms.Button()
    Me.PanelLeft = New System.Windows.Forms.Panel()
    Me.splitMain = New System.Windows.Forms.SplitContainer()
    Me.bkgndLoadForm = New System.ComponentModel.BackgroundWorker()
    Me.bsATCFlt = New System.Windows.Forms.BindingSource(Me.components)
    Me.PanelTop.SuspendLayout()
    Me.layoutPanelTop.SuspendLayout()
    CType(Me.bsGPS, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TableLayoutPanel5.SuspendLayout()
    CType(Me.bsAcft, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.panelBtm.SuspendLayout()
    CType(Me.splitBottom, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.splitBottom.Panel1.SuspendLayout()
    Me.splitBottom.Panel2.SuspendLayout()
    Me.splitBottom.SuspendLayout()
    Me.TableLayoutPanel2.SuspendLayout()
    CType(Me.trackBarBrightness, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.gbCallSign.SuspendLayout()
    CType(Me.bsSimStatus, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TableLayoutPanel4.SuspendLayout()
    Me.Panel1.SuspendLayout()
    CType(Me.splitSpeechAssistant, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.splitSpeechAssistant.Panel1.SuspendLayout()
    Me.splitSpeechAssistant.Panel2.SuspendLayout()
    Me.splitSpeechAssistant.SuspendLayout()
    Me.gbSpeechAssistant.SuspendLayout()
    CType(Me.bsPhrases, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Panel2.SuspendLayout()
    Me.Panel3.SuspendLayout()
    Me.TableLayoutPanel6.SuspendLayout()
    Me.panelRight.SuspendLayout()
    Me.layoutPanelRigh.SuspendLayout()
    CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.splitMain.SuspendLayout()
    CType(Me.bsATCFlt, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'PanelTop
    '
    Me.PanelTop.AccessibleName = "cddec01bc22d789e32dafc8f71135f511"
    Me.PanelTop.Controls.Add(Me.layoutPanelTop)
    Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
    Me.PanelTop.Location = New System.Drawing.Point(0, 0)
    Me.PanelTop.Margin = New System.Windows.Forms.Padding(2)
    Me.PanelTop.Name = "PanelTop"
    Me.PanelTop.Size = New System.Drawing.Size(1119, 61)
    Me.PanelTop.TabIndex = 1
    '
    'layoutPanelTop
    '
    Me.layoutPanelTop.ColumnCount = 14
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 7.692307!))
    Me.layoutPanelTop.Controls.Add(Me.dispXPDRMode, 12, 0)
    Me.layoutPanelTop.Controls.Add(Me.dispAltitude, 10, 0)
    Me.layoutPanelTop.Controls.Add(Me.dispAirspeed, 9, 0)
    Me.layoutPanelTop.Controls.Add(Me.btnDestETE, 6, 0)
    Me.layoutPanelTop.Controls.Add(Me.Btn2LineDisplay2, 4, 0)
    Me.layoutPanelTop.Controls.Add(Me.btnTRK, 3, 0)
    Me.layoutPanelTop.Controls.Add(Me.Btn2LineDisplay4, 2, 0)
    Me.layoutPanelTop.Controls.Add(Me.btnWPT, 1, 0)
    Me.layoutPanelTop.Controls.Add(Me.dispXPDR, 13, 0)
    Me.layoutPanelTop.Controls.Add(Me.TableLayoutPanel5, 0, 0)
    Me.layoutPanelTop.Controls.Add(Me.btnAltimeter, 11, 0)
    Me.layoutPanelTop.Controls.Add(Me.btnDestDist, 5, 0)
    Me.layoutPanelTop.Controls.Add(Me.dispTimeToTOD, 8, 0)
    Me.layoutPanelTop.Controls.Add(Me.Btn2LineDisplay6, 7, 0)
    Me.layoutPanelTop.Dock = System.Windows.Forms.DockStyle.Fill
    Me.layoutPanelTop.Location = New System.Drawing.Point(0, 0)
    Me.layoutPanelTop.Margin = New System.Windows.Forms.Padding(2)
    Me.layoutPanelTop.Name = "layoutPanelTop"
    Me.layoutPanelTop.RowCount = 1
    Me.layoutPanelTop.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.layoutPanelTop.Size = New System.Drawing.Size(1119, 61)
    Me.layoutPanelTop.TabIndex = 0
    '
    'dispXPDRMode
    '
    Me.dispXPDRMode.AccessibleName = "c27334e7b1aec99a7edc8e5df578655c3"
    Me.dispXPDRMode.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispXPDRMode.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispXPDRMode.BotHeightPercent = 60
    Me.dispXPDRMode.BotText = "SBY"
    Me.dispXPDRMode.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.dispXPDRMode.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dispXPDRMode.Location = New System.Drawing.Point(962, 2)
    Me.dispXPDRMode.Margin = New System.Windows.Forms.Padding(2)
    Me.dispXPDRMode.Name = "dispXPDRMode"
    Me.dispXPDRMode.Size = New System.Drawing.Size(74, 57)
    Me.dispXPDRMode.TabIndex = 15
    Me.dispXPDRMode.ToolTipHint = ""
    Me.dispXPDRMode.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispXPDRMode.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispXPDRMode.TopHeightPercent = 40
    Me.dispXPDRMode.TopText = "MODE"
    Me.dispXPDRMode.TopTextColor = System.Drawing.Color.White
    '
    'dispAltitude
    '
    Me.dispAltitude.AccessibleName = "aca7f0661691a2faddf66243395a4b12d"
    Me.dispAltitude.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispAltitude.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispAltitude.BotHeightPercent = 60
    Me.dispAltitude.BotText = "35400"
    Me.dispAltitude.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.dispAltitude.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dispAltitude.Location = New System.Drawing.Point(806, 2)
    Me.dispAltitude.Margin = New System.Windows.Forms.Padding(2)
    Me.dispAltitude.Name = "dispAltitude"
    Me.dispAltitude.Size = New System.Drawing.Size(74, 57)
    Me.dispAltitude.TabIndex = 13
    Me.dispAltitude.TabStop = False
    Me.dispAltitude.ToolTipHint = ""
    Me.dispAltitude.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispAltitude.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispAltitude.TopHeightPercent = 40
    Me.dispAltitude.TopText = "ALT/FL"
    Me.dispAltitude.TopTextColor = System.Drawing.Color.White
    '
    'dispAirspeed
    '
    Me.dispAirspeed.AccessibleName = "a3694c9ff2e14e5155c6b416bded64554"
    Me.dispAirspeed.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispAirspeed.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispAirspeed.BotHeightPercent = 60
    Me.dispAirspeed.BotText = "270/M.52"
    Me.dispAirspeed.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.dispAirspeed.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dispAirspeed.Location = New System.Drawing.Point(728, 2)
    Me.dispAirspeed.Margin = New System.Windows.Forms.Padding(2)
    Me.dispAirspeed.Name = "dispAirspeed"
    Me.dispAirspeed.Size = New System.Drawing.Size(74, 57)
    Me.dispAirspeed.TabIndex = 12
    Me.dispAirspeed.TabStop = False
    Me.dispAirspeed.ToolTipHint = ""
    Me.dispAirspeed.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispAirspeed.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispAirspeed.TopHeightPercent = 40
    Me.dispAirspeed.TopText = "MACH/IAS"
    Me.dispAirspeed.TopTextColor = System.Drawing.Color.White
    '
    'btnDestETE
    '
    Me.btnDestETE.AccessibleName = "a4ca8aae7eee46a47e66b2fadd30b738c"
    Me.btnDestETE.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnDestETE.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDestETE.BotHeightPercent = 60
    Me.btnDestETE.BotText = "MAYNB"
    Me.btnDestETE.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.btnDestETE.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnDestETE.Location = New System.Drawing.Point(494, 2)
    Me.btnDestETE.Margin = New System.Windows.Forms.Padding(2)
    Me.btnDestETE.Name = "btnDestETE"
    Me.btnDestETE.Size = New System.Drawing.Size(74, 57)
    Me.btnDestETE.TabIndex = 9
    Me.btnDestETE.TabStop = False
    Me.btnDestETE.ToolTipHint = ""
    Me.btnDestETE.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnDestETE.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDestETE.TopHeightPercent = 40
    Me.btnDestETE.TopText = "DEST/ETE"
    Me.btnDestETE.TopTextColor = System.Drawing.Color.White
    '
    'bsGPS
    '
    Me.bsGPS.DataSource = GetType(P2A2021.GPS)
    '
    'Btn2LineDisplay2
    '
    Me.Btn2LineDisplay2.AccessibleName = "a500cd7036725681c526fb83adaf61d4a"
    Me.Btn2LineDisplay2.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Btn2LineDisplay2.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn2LineDisplay2.BotHeightPercent = 60
    Me.Btn2LineDisplay2.BotText = "MAYNB"
    Me.Btn2LineDisplay2.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Btn2LineDisplay2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Btn2LineDisplay2.Location = New System.Drawing.Point(338, 2)
    Me.Btn2LineDisplay2.Margin = New System.Windows.Forms.Padding(2)
    Me.Btn2LineDisplay2.Name = "Btn2LineDisplay2"
    Me.Btn2LineDisplay2.Size = New System.Drawing.Size(74, 57)
    Me.Btn2LineDisplay2.TabIndex = 7
    Me.Btn2LineDisplay2.TabStop = False
    Me.Btn2LineDisplay2.ToolTipHint = ""
    Me.Btn2LineDisplay2.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Btn2LineDisplay2.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn2LineDisplay2.TopHeightPercent = 40
    Me.Btn2LineDisplay2.TopText = "FROM"
    Me.Btn2LineDisplay2.TopTextColor = System.Drawing.Color.White
    '
    'btnTRK
    '
    Me.btnTRK.AccessibleName = "a390e3b686378147b9f33dd8da24a1859"
    Me.btnTRK.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnTRK.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnTRK.BotHeightPercent = 60
    Me.btnTRK.BotText = "0.0"
    Me.btnTRK.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.btnTRK.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnTRK.Location = New System.Drawing.Point(260, 2)
    Me.btnTRK.Margin = New System.Windows.Forms.Padding(2)
    Me.btnTRK.Name = "btnTRK"
    Me.btnTRK.Size = New System.Drawing.Size(74, 57)
    Me.btnTRK.TabIndex = 6
    Me.btnTRK.TabStop = False
    Me.btnTRK.ToolTipHint = ""
    Me.btnTRK.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnTRK.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnTRK.TopHeightPercent = 40
    Me.btnTRK.TopText = "NAV TRK"
    Me.btnTRK.TopTextColor = System.Drawing.Color.White
    '
    'Btn2LineDisplay4
    '
    Me.Btn2LineDisplay4.AccessibleName = "ae9b7d613e0abd2e68acdbf08f7a68eea"
    Me.Btn2LineDisplay4.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Btn2LineDisplay4.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn2LineDisplay4.BotHeightPercent = 60
    Me.Btn2LineDisplay4.BotText = "   -   -   "
    Me.Btn2LineDisplay4.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Btn2LineDisplay4.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Btn2LineDisplay4.Location = New System.Drawing.Point(182, 2)
    Me.Btn2LineDisplay4.Margin = New System.Windows.Forms.Padding(2)
    Me.Btn2LineDisplay4.Name = "Btn2LineDisplay4"
    Me.Btn2LineDisplay4.Size = New System.Drawing.Size(74, 57)
    Me.Btn2LineDisplay4.TabIndex = 5
    Me.Btn2LineDisplay4.TabStop = False
    Me.Btn2LineDisplay4.ToolTipHint = ""
    Me.Btn2LineDisplay4.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Btn2LineDisplay4.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn2LineDisplay4.TopHeightPercent = 40
    Me.Btn2LineDisplay4.TopText = "TCT"
    Me.Btn2LineDisplay4.TopTextColor = System.Drawing.Color.White
    '
    'btnWPT
    '
    Me.btnWPT.AccessibleName = "aed38c3bd15c07c410aadf33d5ec9c74"
    Me.btnWPT.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnWPT.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnWPT.BotHeightPercent = 60
    Me.btnWPT.BotText = "0.0"
    Me.btnWPT.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.btnWPT.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnWPT.Location = New System.Drawing.Point(104, 2)
    Me.btnWPT.Margin = New System.Windows.Forms.Padding(2)
    Me.btnWPT.Name = "btnWPT"
    Me.btnWPT.Size = New System.Drawing.Size(74, 57)
    Me.btnWPT.TabIndex = 4
    Me.btnWPT.TabStop = False
    Me.btnWPT.ToolTipHint = ""
    Me.btnWPT.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnWPT.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnWPT.TopHeightPercent = 40
    Me.btnWPT.TopText = "NEXT WPT"
    Me.btnWPT.TopTextColor = System.Drawing.Color.White
    '
    'dispXPDR
    '
    Me.dispXPDR.AccessibleName = "a7b527b21c7e02a1587cb3000bcf090a9"
    Me.dispXPDR.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispXPDR.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispXPDR.BotHeightPercent = 50
    Me.dispXPDR.BotText = "0.0"
    Me.dispXPDR.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.dispXPDR.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dispXPDR.Location = New System.Drawing.Point(1040, 2)
    Me.dispXPDR.Margin = New System.Windows.Forms.Padding(2)
    Me.dispXPDR.Name = "dispXPDR"
    Me.dispXPDR.Size = New System.Drawing.Size(77, 57)
    Me.dispXPDR.TabIndex = 16
    Me.dispXPDR.ToolTipHint = ""
    Me.dispXPDR.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispXPDR.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispXPDR.TopHeightPercent = 50
    Me.dispXPDR.TopText = "SQUAWK"
    Me.dispXPDR.TopTextColor = System.Drawing.Color.White
    '
    'bsRadioStack
    '
    Me.bsRadioStack.DataSource = GetType(P2A2021.simRadioStack)
    '
    'TableLayoutPanel5
    '
    Me.TableLayoutPanel5.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
    Me.TableLayoutPanel5.ColumnCount = 2
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel5.Controls.Add(Me.btnFLT, 0, 0)
    Me.TableLayoutPanel5.Controls.Add(Me.btnFltTimer, 1, 0)
    Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel5.Location = New System.Drawing.Point(2, 2)
    Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(2)
    Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
    Me.TableLayoutPanel5.RowCount = 1
    Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel5.Size = New System.Drawing.Size(98, 57)
    Me.TableLayoutPanel5.TabIndex = 10
    '
    'btnFLT
    '
    Me.btnFLT.AccessibleName = "a5cdcc1f3ea61c98bd24cd6e1b71faf9e"
    Me.btnFLT.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnFLT.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnFLT.BotHeightPercent = 60
    Me.btnFLT.BotText = "0.1"
    Me.btnFLT.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.btnFLT.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnFLT.Location = New System.Drawing.Point(3, 3)
    Me.btnFLT.Margin = New System.Windows.Forms.Padding(2)
    Me.btnFLT.Name = "btnFLT"
    Me.btnFLT.Size = New System.Drawing.Size(64, 51)
    Me.btnFLT.TabIndex = 2
    Me.btnFLT.TabStop = False
    Me.btnFLT.ToolTipHint = ""
    Me.btnFLT.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnFLT.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnFLT.TopHeightPercent = 40
    Me.btnFLT.TopText = "FLIGHT TIME"
    Me.btnFLT.TopTextColor = System.Drawing.Color.White
    '
    'btnFltTimer
    '
    Me.btnFltTimer.AccessibleName = "a6cdff602d2cd77a7988da0be6758b9f4"
    Me.btnFltTimer.BackColor = System.Drawing.Color.Black
    Me.btnFltTimer.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnFltTimer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.btnFltTimer.Image = My.Resources.Resources.btnUndo
    Me.btnFltTimer.Location = New System.Drawing.Point(72, 3)
    Me.btnFltTimer.Margin = New System.Windows.Forms.Padding(2)
    Me.btnFltTimer.Name = "btnFltTimer"
    Me.btnFltTimer.Size = New System.Drawing.Size(23, 51)
    Me.btnFltTimer.TabIndex = 3
    Me.btnFltTimer.UseVisualStyleBackColor = False
    '
    'btnAltimeter
    '
    Me.btnAltimeter.AccessibleName = "a6c9b1fcfef9e466638af18aaef7d49fd"
    Me.btnAltimeter.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnAltimeter.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnAltimeter.BotHeightPercent = 50
    Me.btnAltimeter.BotText = "0.0"
    Me.btnAltimeter.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.btnAltimeter.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnAltimeter.Location = New System.Drawing.Point(884, 2)
    Me.btnAltimeter.Margin = New System.Windows.Forms.Padding(2)
    Me.btnAltimeter.Name = "btnAltimeter"
    Me.btnAltimeter.Size = New System.Drawing.Size(74, 57)
    Me.btnAltimeter.TabIndex = 14
    Me.btnAltimeter.ToolTipHint = ""
    Me.btnAltimeter.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnAltimeter.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnAltimeter.TopHeightPercent = 50
    Me.btnAltimeter.TopText = "ALTIMETER"
    Me.btnAltimeter.TopTextColor = System.Drawing.Color.White
    '
    'bsAcft
    '
    Me.bsAcft.DataSource = GetType(P2A2021.simAcft)
    '
    'btnDestDist
    '
    Me.btnDestDist.AccessibleName = "a664ccf53420c5359c3382a4e8fac8a5a"
    Me.btnDestDist.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnDestDist.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDestDist.BotHeightPercent = 60
    Me.btnDestDist.BotText = "   -   -   "
    Me.btnDestDist.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.btnDestDist.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnDestDist.Location = New System.Drawing.Point(416, 2)
    Me.btnDestDist.Margin = New System.Windows.Forms.Padding(2)
    Me.btnDestDist.Name = "btnDestDist"
    Me.btnDestDist.Size = New System.Drawing.Size(74, 57)
    Me.btnDestDist.TabIndex = 8
    Me.btnDestDist.TabStop = False
    Me.btnDestDist.ToolTipHint = ""
    Me.btnDestDist.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnDestDist.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDestDist.TopHeightPercent = 40
    Me.btnDestDist.TopText = "DIST"
    Me.btnDestDist.TopTextColor = System.Drawing.Color.White
    '
    'dispTimeToTOD
    '
    Me.dispTimeToTOD.AccessibleName = "a1de240a2dd606c320e121e39080a0b6"
    Me.dispTimeToTOD.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispTimeToTOD.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispTimeToTOD.BotHeightPercent = 60
    Me.dispTimeToTOD.BotText = "MAYNB"
    Me.dispTimeToTOD.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.dispTimeToTOD.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dispTimeToTOD.Location = New System.Drawing.Point(650, 2)
    Me.dispTimeToTOD.Margin = New System.Windows.Forms.Padding(2)
    Me.dispTimeToTOD.Name = "dispTimeToTOD"
    Me.dispTimeToTOD.Size = New System.Drawing.Size(74, 57)
    Me.dispTimeToTOD.TabIndex = 11
    Me.dispTimeToTOD.TabStop = False
    Me.dispTimeToTOD.ToolTipHint = ""
    Me.dispTimeToTOD.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.dispTimeToTOD.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.dispTimeToTOD.TopHeightPercent = 40
    Me.dispTimeToTOD.TopText = "TO TOD"
    Me.dispTimeToTOD.TopTextColor = System.Drawing.Color.White
    '
    'Btn2LineDisplay6
    '
    Me.Btn2LineDisplay6.AccessibleName = "a189e431b2ee48bf729fecd0a3f973174"
    Me.Btn2LineDisplay6.BotAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Btn2LineDisplay6.BotFont = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn2LineDisplay6.BotHeightPercent = 60
    Me.Btn2LineDisplay6.BotText = "   -   -   "
    Me.Btn2LineDisplay6.BotTextColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Me.Btn2LineDisplay6.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Btn2LineDisplay6.Location = New System.Drawing.Point(572, 2)
    Me.Btn2LineDisplay6.Margin = New System.Windows.Forms.Padding(2)
    Me.Btn2LineDisplay6.Name = "Btn2LineDisplay6"
    Me.Btn2LineDisplay6.Size = New System.Drawing.Size(74, 57)
    Me.Btn2LineDisplay6.TabIndex = 10
    Me.Btn2LineDisplay6.TabStop = False
    Me.Btn2LineDisplay6.ToolTipHint = ""
    Me.Btn2LineDisplay6.TopAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.Btn2LineDisplay6.TopFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn2LineDisplay6.TopHeightPercent = 40
    Me.Btn2LineDisplay6.TopText = "TO WP"
    Me.Btn2LineDisplay6.TopTextColor = System.Drawing.Color.White
    '
    'panelBtm
    '
    Me.panelBtm.AccessibleName = "a8933dfbbb12793d55686822f55f09973"
    Me.panelBtm.Controls.Add(Me.splitBottom)
    Me.panelBtm.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.panelBtm.Location = New System.Drawing.Point(0, 489)
    Me.panelBtm.Margin = New System.Windows.Forms.Padding(2)
    Me.panelBtm.Name = "panelBtm"
    Me.panelBtm.Size = New System.Drawing.Size(1119, 121)
    Me.panelBtm.TabIndex = 2
    '
    'splitBottom
    '
    Me.splitBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.splitBottom.Dock = System.Windows.Forms.DockStyle.Fill
    Me.splitBottom.Location = New System.Drawing.Point(0, 0)
    Me.splitBottom.Margin = New System.Windows.Forms.Padding(2)
    Me.splitBottom.Name = "splitBottom"
    '
    'splitBottom.Panel1
    '
    Me.splitBottom.Panel1.Controls.Add(Me.TableLayoutPanel2)
    '
    'splitBottom.Panel2
    '
    Me.splitBottom.Panel2.Controls.Add(Me.TableLayoutPanel4)
    Me.splitBottom.Size = New System.Drawing.Size(1119, 121)
    Me.splitBottom.SplitterDistance = 679
    Me.splitBottom.SplitterWidth = 3
    Me.splitBottom.TabIndex = 1
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.ColumnCount = 13
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 56.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 56.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel2.Controls.Add(Me.trackBarBrightness, 0, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.btnBatteryPwr, 1, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.btnNav1Channel, 7, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.btnCom1Channel, 4, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.gbCallSign, 8, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.freqDisplaySTBYNav, 6, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.freqDisplayActiveNav, 5, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.freqDispComSTBY, 3, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.freqDispComActive, 2, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.btnConnect, 8, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.btnOnTop, 9, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.btnMini, 1, 0)
    Me.TableLayoutPanel2.Controls.Add(Me.btnCom2Channel, 4, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.btnNav2Channel, 7, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.lblAssignedFreqTitle, 2, 2)
    Me.TableLayoutPanel2.Controls.Add(Me.lblAssignedFreq, 3, 2)
    Me.TableLayoutPanel2.Controls.Add(Me.lblAssgnSTAR, 6, 2)
    Me.TableLayoutPanel2.Controls.Add(Me.lblAssgnSTARTitle, 5, 2)
    Me.TableLayoutPanel2.Controls.Add(Me.lblAssgnAPPRTitle, 8, 2)
    Me.TableLayoutPanel2.Controls.Add(Me.lblAssgnAPPR, 9, 2)
    Me.TableLayoutPanel2.Controls.Add(Me.btnPause, 10, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.btnPlayChatter, 11, 0)
    Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(2)
    Me.TableLayoutPanel2.Name = "a5265465d43fd8aef9ba4af і1cdb9"
    Me.TableLayoutPanel2.RowCount = 3
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(675, 117)
    Me.TableLayoutPanel2.TabIndex = 0
    '
    'trackBarBrightness
    '
    Me.trackBarBrightness.AccessibleName = "af532070ac0e5e9d5de02419dc6526003"
    Me.trackBarBrightness.Dock = System.Windows.Forms.DockStyle.Fill
    Me.trackBarBrightness.Location = New System.Drawing.Point(2, 2)
    Me.trackBarBrightness.Margin = New System.Windows.Forms.Padding(2)
    Me.trackBarBrightness.Maximum = 0
    Me.trackBarBrightness.Minimum = -75
    Me.trackBarBrightness.Name = "trackBarBrightness"
    Me.trackBarBrightness.Orientation = System.Windows.Forms.Orientation.Vertical
    Me.TableLayoutPanel2.SetRowSpan(Me.trackBarBrightness, 3)
    Me.trackBarBrightness.Size = New System.Drawing.Size(18, 113)
    Me.trackBarBrightness.TabIndex = 55
    Me.trackBarBrightness.TabStop = False
    Me.trackBarBrightness.Visible = False
    '
    'btnBatteryPwr
    '
    Me.btnBatteryPwr.AccessibleName = "aef6359d4d49030faf6c4fad8ea9c4fb7"
    Me.btnBatteryPwr.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.bsRadioStack, "PWR", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, ChrW(9632)))
    Me.btnBatteryPwr.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnBatteryPwr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnBatteryPwr.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnBatteryPwr.ForeColor = System.Drawing.Color.White
    Me.btnBatteryPwr.Location = New System.Drawing.Point(24, 48)
    Me.btnBatteryPwr.Margin = New System.Windows.Forms.Padding(2)
    Me.btnBatteryPwr.Name = "btnBatteryPwr"
    Me.TableLayoutPanel2.SetRowSpan(Me.btnBatteryPwr, 2)
    Me.btnBatteryPwr.Size = New System.Drawing.Size(18, 67)
    Me.btnBatteryPwr.TabIndex = 29
    Me.btnBatteryPwr.Text = "B"
    Me.btnBatteryPwr.UseVisualStyleBackColor = True
    '
    'btnNav1Channel
    '
    Me.btnNav1Channel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnNav1Channel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.btnNav1Channel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnNav1Channel.ForeColor = System.Drawing.Color.White
    Me.btnNav1Channel.Image = My.Resources.Resources.Indicator_Green
    Me.btnNav1Channel.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnNav1Channel.Location = New System.Drawing.Point(412, 2)
    Me.btnNav1Channel.Margin = New System.Windows.Forms.Padding(2)
    Me.btnNav1Channel.Name = "btnNav1Channel"
    Me.btnNav1Channel.Size = New System.Drawing.Size(34, 42)
    Me.btnNav1Channel.TabIndex = 38
    Me.btnNav1Channel.Text = "CH"
    Me.btnNav1Channel.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnNav1Channel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    Me.btnNav1Channel.UseVisualStyleBackColor = True
    '
    'btnCom1Channel
    '
    Me.btnCom1Channel.AccessibleName = "a26f268f6b9f1165734cc75ffe34ddccf"
    Me.btnCom1Channel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnCom1Channel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.btnCom1Channel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCom1Channel.ForeColor = System.Drawing.Color.White
    Me.btnCom1Channel.Image = My.Resources.Resources.Indicator_Green
    Me.btnCom1Channel.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnCom1Channel.Location = New System.Drawing.Point(210, 2)
    Me.btnCom1Channel.Margin = New System.Windows.Forms.Padding(2)
    Me.btnCom1Channel.Name = "btnCom1Channel"
    Me.btnCom1Channel.Size = New System.Drawing.Size(34, 42)
    Me.btnCom1Channel.TabIndex = 32
    Me.btnCom1Channel.Text = "CH"
    Me.btnCom1Channel.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnCom1Channel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    Me.btnCom1Channel.UseVisualStyleBackColor = True
    '
    'gbCallSign
    '
    Me.TableLayoutPanel2.SetColumnSpan(Me.gbCallSign, 3)
    Me.gbCallSign.Controls.Add(Me.txtCallSign)
    Me.gbCallSign.Dock = System.Windows.Forms.DockStyle.Fill
    Me.gbCallSign.ForeColor = System.Drawing.Color.Lime
    Me.gbCallSign.Location = New System.Drawing.Point(450, 2)
    Me.gbCallSign.Margin = New System.Windows.Forms.Padding(2)
    Me.gbCallSign.Name = "gbCallSign"
    Me.gbCallSign.Padding = New System.Windows.Forms.Padding(2)
    Me.gbCallSign.Size = New System.Drawing.Size(193, 42)
    Me.gbCallSign.TabIndex = 21
    Me.gbCallSign.TabStop = False
    Me.gbCallSign.Text = "Call Sign"
    '
    'txtCallSign
    '
    Me.txtCallSign.BackColor = System.Drawing.Color.Black
    Me.txtCallSign.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.txtCallSign.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.bsAcft, "CallSign", True))
    Me.txtCallSign.Dock = System.Windows.Forms.DockStyle.Fill
    Me.txtCallSign.ForeColor = System.Drawing.Color.Aqua
    Me.txtCallSign.Location = New System.Drawing.Point(2, 15)
    Me.txtCallSign.Margin = New System.Windows.Forms.Padding(2)
    Me.txtCallSign.Multiline = True
    Me.txtCallSign.Name = "txtCallSign"
    Me.txtCallSign.ReadOnly = True
    Me.txtCallSign.Size = New System.Drawing.Size(189, 25)
    Me.txtCallSign.TabIndex = 42
    '
    'freqDisplaySTBYNav
    '
    Me.freqDisplaySTBYNav.DataBindings.Add(New System.Windows.Forms.Binding("ForecolorTitle", Me.bsSimStatus, "ComNavBtnColor", True))
    Me.freqDisplaySTBYNav.Dock = System.Windows.Forms.DockStyle.Fill
    Me.freqDisplaySTBYNav.FontFreq = New System.Drawing.Font("Microsoft Sans Serif", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDisplaySTBYNav.FontFreqName = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDisplaySTBYNav.FontTitle = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDisplaySTBYNav.ForecolorFreq = System.Drawing.Color.Lime
    Me.freqDisplaySTBYNav.ForecolorFreqName = System.Drawing.Color.White
    Me.freqDisplaySTBYNav.ForecolorTitle = System.Drawing.Color.White
    Me.freqDisplaySTBYNav.HeightPercentFreq = 20
    Me.freqDisplaySTBYNav.HeightPercentFreqName = 25
    Me.freqDisplaySTBYNav.HeightPercentTitle = 30
    Me.freqDisplaySTBYNav.Location = New System.Drawing.Point(330, 2)
    Me.freqDisplaySTBYNav.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.freqDisplaySTBYNav.Name = "freqDisplaySTBYNav"
    Me.TableLayoutPanel2.SetRowSpan(Me.freqDisplaySTBYNav, 2)
    Me.freqDisplaySTBYNav.Size = New System.Drawing.Size(78, 88)
    Me.freqDisplaySTBYNav.TabIndex = 37
    Me.freqDisplaySTBYNav.TabStop = False
    Me.freqDisplaySTBYNav.TextAlignFreq = System.Drawing.ContentAlignment.BottomCenter
    Me.freqDisplaySTBYNav.TextAlignFreqName = System.Drawing.ContentAlignment.TopCenter
    Me.freqDisplaySTBYNav.TextAlignTitle = System.Drawing.ContentAlignment.TopCenter
    Me.freqDisplaySTBYNav.TextFreq = "0.0"
    Me.freqDisplaySTBYNav.TextFreqName = "0.0"
    Me.freqDisplaySTBYNav.TextTitle = "STANDBY"
    '
    'bsSimStatus
    '
    Me.bsSimStatus.DataSource = GetType(P2A2021.SimStatus)
    '
    'freqDisplayActiveNav
    '
    Me.freqDisplayActiveNav.DataBindings.Add(New System.Windows.Forms.Binding("ForecolorTitle", Me.bsSimStatus, "ComNavBtnColor", True))
    Me.freqDisplayActiveNav.Dock = System.Windows.Forms.DockStyle.Fill
    Me.freqDisplayActiveNav.FontFreq = New System.Drawing.Font("Microsoft Sans Serif", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDisplayActiveNav.FontFreqName = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDisplayActiveNav.FontTitle = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDisplayActiveNav.ForecolorFreq = System.Drawing.Color.Lime
    Me.freqDisplayActiveNav.ForecolorFreqName = System.Drawing.Color.White
    Me.freqDisplayActiveNav.ForecolorTitle = System.Drawing.Color.White
    Me.freqDisplayActiveNav.HeightPercentFreq = 20
    Me.freqDisplayActiveNav.HeightPercentFreqName = 25
    Me.freqDisplayActiveNav.HeightPercentTitle = 30
    Me.freqDisplayActiveNav.Location = New System.Drawing.Point(248, 2)
    Me.freqDisplayActiveNav.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.freqDisplayActiveNav.Name = "freqDisplayActiveNav"
    Me.TableLayoutPanel2.SetRowSpan(Me.freqDisplayActiveNav, 2)
    Me.freqDisplayActiveNav.Size = New System.Drawing.Size(78, 88)
    Me.freqDisplayActiveNav.TabIndex = 36
    Me.freqDisplayActiveNav.TabStop = False
    Me.freqDisplayActiveNav.TextAlignFreq = System.Drawing.ContentAlignment.BottomCenter
    Me.freqDisplayActiveNav.TextAlignFreqName = System.Drawing.ContentAlignment.TopCenter
    Me.freqDisplayActiveNav.TextAlignTitle = System.Drawing.ContentAlignment.TopCenter
    Me.freqDisplayActiveNav.TextFreq = "0.0"
    Me.freqDisplayActiveNav.TextFreqName = "0.0"
    Me.freqDisplayActiveNav.TextTitle = "ACTIVE"
    '
    'freqDispComSTBY
    '
    Me.freqDispComSTBY.DataBindings.Add(New System.Windows.Forms.Binding("ForecolorTitle", Me.bsSimStatus, "ComNavBtnColor", True))
    Me.freqDispComSTBY.Dock = System.Windows.Forms.DockStyle.Fill
    Me.freqDispComSTBY.FontFreq = New System.Drawing.Font("Microsoft Sans Serif", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDispComSTBY.FontFreqName = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDispComSTBY.FontTitle = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDispComSTBY.ForecolorFreq = System.Drawing.Color.Cyan
    Me.freqDispComSTBY.ForecolorFreqName = System.Drawing.Color.White
    Me.freqDispComSTBY.ForecolorTitle = System.Drawing.Color.White
    Me.freqDispComSTBY.HeightPercentFreq = 20
    Me.freqDispComSTBY.HeightPercentFreqName = 25
    Me.freqDispComSTBY.HeightPercentTitle = 30
    Me.freqDispComSTBY.Location = New System.Drawing.Point(128, 2)
    Me.freqDispComSTBY.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.freqDispComSTBY.Name = "freqDispComSTBY"
    Me.TableLayoutPanel2.SetRowSpan(Me.freqDispComSTBY, 2)
    Me.freqDispComSTBY.Size = New System.Drawing.Size(78, 88)
    Me.freqDispComSTBY.TabIndex = 31
    Me.freqDispComSTBY.TabStop = False
    Me.freqDispComSTBY.TextAlignFreq = System.Drawing.ContentAlignment.BottomCenter
    Me.freqDispComSTBY.TextAlignFreqName = System.Drawing.ContentAlignment.TopCenter
    Me.freqDispComSTBY.TextAlignTitle = System.Drawing.ContentAlignment.TopCenter
    Me.freqDispComSTBY.TextFreq = "0.0"
    Me.freqDispComSTBY.TextFreqName = "0.0"
    Me.freqDispComSTBY.TextTitle = "STANDBY"
    '
    'freqDispComActive
    '
    Me.freqDispComActive.DataBindings.Add(New System.Windows.Forms.Binding("ForecolorTitle", Me.bsSimStatus, "ComNavBtnColor", True))
    Me.freqDispComActive.Dock = System.Windows.Forms.DockStyle.Fill
    Me.freqDispComActive.FontFreq = New System.Drawing.Font("Microsoft Sans Serif", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDispComActive.FontFreqName = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDispComActive.FontTitle = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.freqDispComActive.ForecolorFreq = System.Drawing.Color.Lime
    Me.freqDispComActive.ForecolorFreqName = System.Drawing.Color.White
    Me.freqDispComActive.ForecolorTitle = System.Drawing.Color.White
    Me.freqDispComActive.HeightPercentFreq = 20
    Me.freqDispComActive.HeightPercentFreqName = 25
    Me.freqDispComActive.HeightPercentTitle = 30
    Me.freqDispComActive.Location = New System.Drawing.Point(46, 2)
    Me.freqDispComActive.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
    Me.freqDispComActive.Name = "freqDispComActive"
    Me.TableLayoutPanel2.SetRowSpan(Me.freqDispComActive, 2)
    Me.freqDispComActive.Size = New System.Drawing.Size(78, 88)
    Me.freqDispComActive.TabIndex = 30
    Me.freqDispComActive.TabStop = False
    Me.freqDispComActive.TextAlignFreq = System.Drawing.ContentAlignment.BottomCenter
    Me.freqDispComActive.TextAlignFreqName = System.Drawing.ContentAlignment.TopCenter
    Me.freqDispComActive.TextAlignTitle = System.Drawing.ContentAlignment.TopCenter
    Me.freqDispComActive.TextFreq = "0.0"
    Me.freqDispComActive.TextFreqName = "0.0"
    Me.freqDispComActive.TextTitle = "ACTIVE"
    '
    'btnConnect
    '
    Me.btnConnect.AccessibleName = "a35a6d2c9b45e434f666f44fdfc68d968"
    Me.btnConnect.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnConnect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnConnect.ForeColor = System.Drawing.Color.White
    Me.btnConnect.Image = My.Resources.Resources.connect32
    Me.btnConnect.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnConnect.Location = New System.Drawing.Point(450, 48)
    Me.btnConnect.Margin = New System.Windows.Forms.Padding(2)
    Me.btnConnect.Name = "btnConnect"
    Me.btnConnect.Size = New System.Drawing.Size(81, 42)
    Me.btnConnect.TabIndex = 43
    Me.btnConnect.Text = "CONNECT"
    Me.btnConnect.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnConnect.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnConnect.UseVisualStyleBackColor = True
    '
    'btnOnTop
    '
    Me.btnOnTop.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnOnTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnOnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnOnTop.ForeColor = System.Drawing.Color.White
    Me.btnOnTop.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnOnTop.Location = New System.Drawing.Point(535, 48)
    Me.btnOnTop.Margin = New System.Windows.Forms.Padding(2)
    Me.btnOnTop.Name = "btnOnTop"
    Me.btnOnTop.Size = New System.Drawing.Size(52, 42)
    Me.btnOnTop.TabIndex = 44
    Me.btnOnTop.Text = "On TOP"
    Me.btnOnTop.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnOnTop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnOnTop.UseVisualStyleBackColor = True
    '
    'btnMini
    '
    Me.btnMini.AccessibleName = "a05098b85a4dc9cb2bf5b5b342512b763"
    Me.btnMini.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnMini.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnMini.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnMini.ForeColor = System.Drawing.Color.White
    Me.btnMini.Image = My.Resources.Resources.DownArrow16TransLtBlue
    Me.btnMini.Location = New System.Drawing.Point(24, 2)
    Me.btnMini.Margin = New System.Windows.Forms.Padding(2)
    Me.btnMini.Name = "btnMini"
    Me.btnMini.Size = New System.Drawing.Size(18, 42)
    Me.btnMini.TabIndex = 28
    Me.btnMini.UseVisualStyleBackColor = True
    '
    'btnCom2Channel
    '
    Me.btnCom2Channel.AccessibleName = "a19fa8f0c34b1bbb5c46ebb1347a1abd8"
    Me.btnCom2Channel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnCom2Channel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.btnCom2Channel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCom2Channel.ForeColor = System.Drawing.Color.White
    Me.btnCom2Channel.Image = My.Resources.Resources.Indicator_Gray
    Me.btnCom2Channel.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnCom2Channel.Location = New System.Drawing.Point(210, 48)
    Me.btnCom2Channel.Margin = New System.Windows.Forms.Padding(2)
    Me.btnCom2Channel.Name = "btnCom2Channel"
    Me.btnCom2Channel.Size = New System.Drawing.Size(34, 42)
    Me.btnCom2Channel.TabIndex = 33
    Me.btnCom2Channel.Text = "CH"
    Me.btnCom2Channel.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnCom2Channel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    Me.btnCom2Channel.UseVisualStyleBackColor = True
    '
    'btnNav2Channel
    '
    Me.btnNav2Channel.AccessibleName = "a3231c47256c88acc0cbdc72a4396e5cc"
    Me.btnNav2Channel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnNav2Channel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.btnNav2Channel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnNav2Channel.ForeColor = System.Drawing.Color.White
    Me.btnNav2Channel.Image = My.Resources.Resources.Indicator_Gray
    Me.btnNav2Channel.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnNav2Channel.Location = New System.Drawing.Point(412, 48)
    Me.btnNav2Channel.Margin = New System.Windows.Forms.Padding(2)
    Me.btnNav2Channel.Name = "btnNav2Channel"
    Me.btnNav2Channel.Size = New System.Drawing.Size(34, 42)
    Me.btnNav2Channel.TabIndex = 39
    Me.btnNav2Channel.Text = "CH"
    Me.btnNav2Channel.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnNav2Channel.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    Me.btnNav2Channel.UseVisualStyleBackColor = True
    '
    'bsATCFlt
    '
    Me.bsATCFlt.DataSource = GetType(P2A2021.ATC)
    '
    'lblAssignedFreqTitle
    '
    Me.lblAssignedFreqTitle.AutoSize = True
    Me.lblAssignedFreqTitle.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblAssignedFreqTitle.ForeColor = System.Drawing.Color.White
    Me.lblAssignedFreqTitle.Location = New System.Drawing.Point(46, 92)
    Me.lblAssignedFreqTitle.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblAssignedFreqTitle.Name = "lblAssignedFreqTitle"
    Me.lblAssignedFreqTitle.Size = New System.Drawing.Size(78, 25)
    Me.lblAssignedFreqTitle.TabIndex = 34
    Me.lblAssignedFreqTitle.Text = "ASSIGNED"
    '
    'lblAssignedFreq
    '
    Me.lblAssignedFreq.AutoSize = True
    Me.lblAssignedFreq.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.bsATCFlt, "AssignedFreq", True))
    Me.lblAssignedFreq.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblAssignedFreq.ForeColor = System.Drawing.Color.White
    Me.lblAssignedFreq.Location = New System.Drawing.Point(128, 92)
    Me.lblAssignedFreq.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblAssignedFreq.Name = "lblAssignedFreq"
    Me.lblAssignedFreq.Size = New System.Drawing.Size(78, 25)
    Me.lblAssignedFreq.TabIndex = 35
    Me.lblAssignedFreq.Text = "0.0"
    '
    'lblAssgnSTAR
    '
    Me.lblAssgnSTAR.AutoSize = True
    Me.lblAssgnSTAR.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblAssgnSTAR.ForeColor = System.Drawing.Color.White
    Me.lblAssgnSTAR.Location = New System.Drawing.Point(330, 92)
    Me.lblAssgnSTAR.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblAssgnSTAR.Name = "lblAssgnSTAR"
    Me.lblAssgnSTAR.Size = New System.Drawing.Size(78, 25)
    Me.lblAssgnSTAR.TabIndex = 41
    Me.lblAssgnSTAR.Text = "0.0"
    '
    'lblAssgnSTARTitle
    '
    Me.lblAssgnSTARTitle.AutoSize = True
    Me.lblAssgnSTARTitle.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblAssgnSTARTitle.ForeColor = System.Drawing.Color.White
    Me.lblAssgnSTARTitle.Location = New System.Drawing.Point(248, 92)
    Me.lblAssgnSTARTitle.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblAssgnSTARTitle.Name = "lblAssgnSTARTitle"
    Me.lblAssgnSTARTitle.Size = New System.Drawing.Size(78, 25)
    Me.lblAssgnSTARTitle.TabIndex = 40
    Me.lblAssgnSTARTitle.Text = "STAR"
    '
    'lblAssgnAPPRTitle
    '
    Me.lblAssgnAPPRTitle.AutoSize = True
    Me.lblAssgnAPPRTitle.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblAssgnAPPRTitle.ForeColor = System.Drawing.Color.White
    Me.lblAssgnAPPRTitle.Location = New System.Drawing.Point(450, 92)
    Me.lblAssgnAPPRTitle.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblAssgnAPPRTitle.Name = "lblAssgnAPPRTitle"
    Me.lblAssgnAPPRTitle.Size = New System.Drawing.Size(81, 25)
    Me.lblAssgnAPPRTitle.TabIndex = 46
    Me.lblAssgnAPPRTitle.Text = "APPR"
    '
    'lblAssgnAPPR
    '
    Me.lblAssgnAPPR.AutoSize = True
    Me.TableLayoutPanel2.SetColumnSpan(Me.lblAssgnAPPR, 2)
    Me.lblAssgnAPPR.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lblAssgnAPPR.ForeColor = System.Drawing.Color.White
    Me.lblAssgnAPPR.Location = New System.Drawing.Point(535, 92)
    Me.lblAssgnAPPR.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
    Me.lblAssgnAPPR.Name = "lblAssgnAPPR"
    Me.lblAssgnAPPR.Size = New System.Drawing.Size(108, 25)
    Me.lblAssgnAPPR.TabIndex = 47
    Me.lblAssgnAPPR.Text = "0.0"
    '
    'btnPause
    '
    Me.btnPause.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnPause.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnPause.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnPause.ForeColor = System.Drawing.Color.White
    Me.btnPause.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnPause.Location = New System.Drawing.Point(591, 48)
    Me.btnPause.Margin = New System.Windows.Forms.Padding(2)
    Me.btnPause.Name = "btnPause"
    Me.btnPause.Size = New System.Drawing.Size(52, 42)
    Me.btnPause.TabIndex = 45
    Me.btnPause.Text = "PLAY"
    Me.btnPause.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnPause.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnPause.UseVisualStyleBackColor = True
    '
    'btnPlayChatter
    '
    Me.btnPlayChatter.AccessibleName = "a1878876c45d51b7fa03d15be34ffac12"
    Me.btnPlayChatter.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnPlayChatter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnPlayChatter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnPlayChatter.ForeColor = System.Drawing.Color.White
    Me.btnPlayChatter.Location = New System.Drawing.Point(648, 3)
    Me.btnPlayChatter.Name = "btnPlayChatter"
    Me.TableLayoutPanel2.SetRowSpan(Me.btnPlayChatter, 3)
    Me.btnPlayChatter.Size = New System.Drawing.Size(19, 111)
    Me.btnPlayChatter.TabIndex = 48
    Me.btnPlayChatter.Text = "P L A Y !"
    Me.btnPlayChatter.UseVisualStyleBackColor = True
    '
    'TableLayoutPanel4
    '
    Me.TableLayoutPanel4.ColumnCount = 3
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 55.0!))
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
    Me.TableLayoutPanel4.Controls.Add(Me.btnPTT, 0, 1)
    Me.TableLayoutPanel4.Controls.Add(Me.Panel1, 2, 0)
    Me.TableLayoutPanel4.Controls.Add(Me.btnSayIt, 0, 0)
    Me.TableLayoutPanel4.Controls.Add(Me.Panel3, 1, 1)
    Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel6, 1, 0)
    Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel4.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
    Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(2)
    Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
    Me.TableLayoutPanel4.RowCount = 2
    Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel4.Size = New System.Drawing.Size(433, 117)
    Me.TableLayoutPanel4.TabIndex = 36
    '
    'btnPTT
    '
    Me.btnPTT.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnPTT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnPTT.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnPTT.ForeColor = System.Drawing.Color.White
    Me.btnPTT.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnPTT.Location = New System.Drawing.Point(2, 60)
    Me.btnPTT.Margin = New System.Windows.Forms.Padding(2)
    Me.btnPTT.Name = "btnPTT"
    Me.btnPTT.Size = New System.Drawing.Size(41, 55)
    Me.btnPTT.TabIndex = 50
    Me.btnPTT.Text = "PTT"
    Me.btnPTT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnPTT.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnPTT.UseVisualStyleBackColor = True
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.splitSpeechAssistant)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel1.Location = New System.Drawing.Point(102, 2)
    Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
    Me.Panel1.Name = "Panel1"
    Me.TableLayoutPanel4.SetRowSpan(Me.Panel1, 2)
    Me.Panel1.Size = New System.Drawing.Size(329, 113)
    Me.Panel1.TabIndex = 31
    '
    'splitSpeechAssistant
    '
    Me.splitSpeechAssistant.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.splitSpeechAssistant.Dock = System.Windows.Forms.DockStyle.Fill
    Me.splitSpeechAssistant.Location = New System.Drawing.Point(0, 0)
    Me.splitSpeechAssistant.Margin = New System.Windows.Forms.Padding(2)
    Me.splitSpeechAssistant.Name = "splitSpeechAssistant"
    '
    'splitSpeechAssistant.Panel1
    '
    Me.splitSpeechAssistant.Panel1.Controls.Add(Me.gbSpeechAssistant)
    '
    'splitSpeechAssistant.Panel2
    '
    Me.splitSpeechAssistant.Panel2.Controls.Add(Me.txtConversation)
    Me.splitSpeechAssistant.Size = New System.Drawing.Size(329, 113)
    Me.splitSpeechAssistant.SplitterDistance = 218
    Me.splitSpeechAssistant.SplitterWidth = 3
    Me.splitSpeechAssistant.TabIndex = 1
    '
    'gbSpeechAssistant
    '
    Me.gbSpeechAssistant.Controls.Add(Me.lbPhrases)
    Me.gbSpeechAssistant.Controls.Add(Me.Panel2)
    Me.gbSpeechAssistant.Dock = System.Windows.Forms.DockStyle.Fill
    Me.gbSpeechAssistant.ForeColor = System.Drawing.Color.White
    Me.gbSpeechAssistant.Location = New System.Drawing.Point(0, 0)
    Me.gbSpeechAssistant.Margin = New System.Windows.Forms.Padding(2)
    Me.gbSpeechAssistant.Name = "gbSpeechAssistant"
    Me.gbSpeechAssistant.Padding = New System.Windows.Forms.Padding(2)
    Me.gbSpeechAssistant.Size = New System.Drawing.Size(214, 109)
    Me.gbSpeechAssistant.TabIndex = 0
    Me.gbSpeechAssistant.TabStop = False
    Me.gbSpeechAssistant.Text = "Planned Communication"
    Me.gbSpeechAssistant.Visible = False
    '
    'lbPhrases
    '
    Me.lbPhrases.BackColor = System.Drawing.Color.Black
    Me.lbPhrases.DataSource = Me.bsPhrases
    Me.lbPhrases.DisplayMember = "Name"
    Me.lbPhrases.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lbPhrases.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbPhrases.ForeColor = System.Drawing.Color.Gold
    Me.lbPhrases.FormattingEnabled = True
    Me.lbPhrases.ItemHeight = 15
    Me.lbPhrases.Location = New System.Drawing.Point(2, 41)
    Me.lbPhrases.Margin = New System.Windows.Forms.Padding(2)
    Me.lbPhrases.Name = "lbPhrases"
    Me.lbPhrases.Size = New System.Drawing.Size(210, 66)
    Me.lbPhrases.TabIndex = 57
    '
    'bsPhrases
    '
    Me.bsPhrases.DataSource = GetType(P2A2021.GrammarData)
    '
    'Panel2
    '
    Me.Panel2.Controls.Add(Me.cbPhraseNames)
    Me.Panel2.Controls.Add(Me.cbPhraseTypes)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel2.Location = New System.Drawing.Point(2, 15)
    Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(210, 26)
    Me.Panel2.TabIndex = 4
    '
    'cbPhraseNames
    '
    Me.cbPhraseNames.BackColor = System.Drawing.Color.Black
    Me.cbPhraseNames.Dock = System.Windows.Forms.DockStyle.Fill
    Me.cbPhraseNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbPhraseNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbPhraseNames.ForeColor = System.Drawing.Color.Aqua
    Me.cbPhraseNames.FormattingEnabled = True
    Me.cbPhraseNames.Location = New System.Drawing.Point(132, 0)
    Me.cbPhraseNames.Margin = New System.Windows.Forms.Padding(2)
    Me.cbPhraseNames.Name = "cbPhraseNames"
    Me.cbPhraseNames.Size = New System.Drawing.Size(78, 23)
    Me.cbPhraseNames.TabIndex = 56
    '
    'cbPhraseTypes
    '
    Me.cbPhraseTypes.BackColor = System.Drawing.Color.Black
    Me.cbPhraseTypes.Dock = System.Windows.Forms.DockStyle.Left
    Me.cbPhraseTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbPhraseTypes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbPhraseTypes.ForeColor = System.Drawing.Color.Aqua
    Me.cbPhraseTypes.FormattingEnabled = True
    Me.cbPhraseTypes.Location = New System.Drawing.Point(0, 0)
    Me.cbPhraseTypes.Margin = New System.Windows.Forms.Padding(2)
    Me.cbPhraseTypes.Name = "cbPhraseTypes"
    Me.cbPhraseTypes.Size = New System.Drawing.Size(132, 23)
    Me.cbPhraseTypes.TabIndex = 55
    '
    'txtConversation
    '
    Me.txtConversation.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.txtConversation.Dock = System.Windows.Forms.DockStyle.Fill
    Me.txtConversation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtConversation.Location = New System.Drawing.Point(0, 0)
    Me.txtConversation.Name = "txtConversation"
    Me.txtConversation.Size = New System.Drawing.Size(104, 109)
    Me.txtConversation.TabIndex = 58
    Me.txtConversation.Text = ""
    '
    'btnSayIt
    '
    Me.btnSayIt.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnSayIt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSayIt.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSayIt.ForeColor = System.Drawing.Color.White
    Me.btnSayIt.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnSayIt.Location = New System.Drawing.Point(2, 2)
    Me.btnSayIt.Margin = New System.Windows.Forms.Padding(2)
    Me.btnSayIt.Name = "btnSayIt"
    Me.btnSayIt.Size = New System.Drawing.Size(41, 54)
    Me.btnSayIt.TabIndex = 49
    Me.btnSayIt.Text = "Say It"
    Me.btnSayIt.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnSayIt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnSayIt.UseVisualStyleBackColor = True
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.btnSayItShowPlus)
    Me.Panel3.Controls.Add(Me.btnSayItShow)
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel3.Location = New System.Drawing.Point(47, 60)
    Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(51, 55)
    Me.Panel3.TabIndex = 32
    '
    'btnSayItShowPlus
    '
    Me.btnSayItShowPlus.AccessibleName = "a03f6e98bce8b2d7ecec15b4a1f38300a"
    Me.btnSayItShowPlus.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnSayItShowPlus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSayItShowPlus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSayItShowPlus.ForeColor = System.Drawing.Color.White
    Me.btnSayItShowPlus.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnSayItShowPlus.Location = New System.Drawing.Point(0, 26)
    Me.btnSayItShowPlus.Margin = New System.Windows.Forms.Padding(2)
    Me.btnSayItShowPlus.Name = "btnSayItShowPlus"
    Me.btnSayItShowPlus.Size = New System.Drawing.Size(51, 29)
    Me.btnSayItShowPlus.TabIndex = 54
    Me.btnSayItShowPlus.Text = "+"
    Me.btnSayItShowPlus.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnSayItShowPlus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnSayItShowPlus.UseVisualStyleBackColor = True
    '
    'btnSayItShow
    '
    Me.btnSayItShow.AccessibleName = "ad023aee32703eaf7b665a1c493df9db8"
    Me.btnSayItShow.Dock = System.Windows.Forms.DockStyle.Top
    Me.btnSayItShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSayItShow.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSayItShow.ForeColor = System.Drawing.Color.White
    Me.btnSayItShow.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnSayItShow.Location = New System.Drawing.Point(0, 0)
    Me.btnSayItShow.Margin = New System.Windows.Forms.Padding(2)
    Me.btnSayItShow.Name = "btnSayItShow"
    Me.btnSayItShow.Size = New System.Drawing.Size(51, 26)
    Me.btnSayItShow.TabIndex = 53
    Me.btnSayItShow.Text = "↓"
    Me.btnSayItShow.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnSayItShow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnSayItShow.UseVisualStyleBackColor = True
    '
    'TableLayoutPanel6
    '
    Me.TableLayoutPanel6.ColumnCount = 1
    Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel6.Controls.Add(Me.btnClearSpeechText, 0, 0)
    Me.TableLayoutPanel6.Controls.Add(Me.btnRecentPhrases, 0, 1)
    Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel6.Location = New System.Drawing.Point(47, 2)
    Me.TableLayoutPanel6.Margin = New System.Windows.Forms.Padding(2)
    Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
    Me.TableLayoutPanel6.RowCount = 2
    Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel6.Size = New System.Drawing.Size(51, 54)
    Me.TableLayoutPanel6.TabIndex = 33
    '
    'btnClearSpeechText
    '
    Me.btnClearSpeechText.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnClearSpeechText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnClearSpeechText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnClearSpeechText.ForeColor = System.Drawing.Color.White
    Me.btnClearSpeechText.ImageAlign = System.Drawing.ContentAlignment.TopCenter
    Me.btnClearSpeechText.Location = New System.Drawing.Point(2, 2)
    Me.btnClearSpeechText.Margin = New System.Windows.Forms.Padding(2)
    Me.btnClearSpeechText.Name = "btnClearSpeechText"
    Me.btnClearSpeechText.Size = New System.Drawing.Size(47, 23)
    Me.btnClearSpeechText.TabIndex = 51
    Me.btnClearSpeechText.Text = "Clear"
    Me.btnClearSpeechText.TextAlign = System.Drawing.ContentAlignment.BottomCenter
    Me.btnClearSpeechText.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    Me.btnClearSpeechText.UseVisualStyleBackColor = True
    '
    'btnRecentPhrases
    '
    Me.btnRecentPhrases.BackColor = System.Drawing.Color.Black
    Me.btnRecentPhrases.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnRecentPhrases.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnRecentPhrases.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnRecentPhrases.ForeColor = System.Drawing.Color.White
    Me.btnRecentPhrases.Location = New System.Drawing.Point(2, 29)
    Me.btnRecentPhrases.Margin = New System.Windows.Forms.Padding(2)
    Me.btnRecentPhrases.Name = "btnRecentPhrases"
    Me.btnRecentPhrases.Size = New System.Drawing.Size(47, 23)
    Me.btnRecentPhrases.TabIndex = 52
    Me.btnRecentPhrases.Text = "Recent"
    Me.btnRecentPhrases.UseVisualStyleBackColor = False
    '
    'panelRight
    '
    Me.panelRight.AccessibleName = "a1c7d76d09868045a13bc6cdf0651cbc01"
    Me.panelRight.Controls.Add(Me.layoutPanelRigh)
    Me.panelRight.Dock = System.Windows.Forms.DockStyle.Right
    Me.panelRight.Location = New System.Drawing.Point(1061, 61)
    Me.panelRight.Margin = New System.Windows.Forms.Padding(2)
    Me.panelRight.Name = "panelRight"
    Me.panelRight.Size = New System.Drawing.Size(58, 428)
    Me.panelRight.TabIndex = 3
    '
    'layoutPanelRigh
    '
    Me.layoutPanelRigh.ColumnCount = 1
    Me.layoutPanelRigh.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.layoutPanelRigh.Controls.Add(Me.btnDirect, 0, 3)
    Me.layoutPanelRigh.Controls.Add(Me.btnFPL, 0, 1)
    Me.layoutPanelRigh.Controls.Add(Me.btnInfo, 0, 7)
    Me.layoutPanelRigh.Controls.Add(Me.btnTERPs, 0, 9)
    Me.layoutPanelRigh.Controls.Add(Me.btnFPLImporter, 0, 2)
    Me.layoutPanelRigh.Controls.Add(Me.btnTaxiMnt, 0, 15)
    Me.layoutPanelRigh.Controls.Add(Me.btnSayItHelp, 0, 13)
    Me.layoutPanelRigh.Controls.Add(Me.btnConfig, 0, 17)
    Me.layoutPanelRigh.Controls.Add(Me.btnCtlrMnt, 0, 18)
    Me.layoutPanelRigh.Controls.Add(Me.btnDBMnt, 0, 5)
    Me.layoutPanelRigh.Controls.Add(Me.btnAutoPilot, 0, 11)
    Me.layoutPanelRigh.Dock = System.Windows.Forms.DockStyle.Fill
    Me.layoutPanelRigh.Location = New System.Drawing.Point(0, 0)
    Me.layoutPanelRigh.Margin = New System.Windows.Forms.Padding(2)
    Me.layoutPanelRigh.Name = "layoutPanelRigh"
    Me.layoutPanelRigh.RowCount = 19
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 9.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
    Me.layoutPanelRigh.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
    Me.layoutPanelRigh.Size = New System.Drawing.Size(58, 428)
    Me.layoutPanelRigh.TabIndex = 0
    '
    'btnDirect
    '
    Me.btnDirect.AccessibleName = "a1dc5b0149d5763d2c4336a0be24510fe"
    Me.btnDirect.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnDirect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnDirect.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDirect.ForeColor = System.Drawing.Color.White
    Me.btnDirect.Image = My.Resources.Resources.DirectToWhite321
    Me.btnDirect.Location = New System.Drawing.Point(2, 74)
    Me.btnDirect.Margin = New System.Windows.Forms.Padding(2)
    Me.btnDirect.Name = "btnDirect"
    Me.btnDirect.Size = New System.Drawing.Size(54, 24)
    Me.btnDirect.TabIndex = 19
    Me.btnDirect.UseVisualStyleBackColor = True
    '
    'btnFPL
    '
    Me.btnFPL.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnFPL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnFPL.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnFPL.ForeColor = System.Drawing.Color.White
    Me.btnFPL.Location = New System.Drawing.Point(2, 18)
    Me.btnFPL.Margin = New System.Windows.Forms.Padding(2)
    Me.btnFPL.Name = "btnFPL"
    Me.btnFPL.Size = New System.Drawing.Size(54, 24)
    Me.btnFPL.TabIndex = 17
    Me.btnFPL.Text = "FPL"
    Me.btnFPL.UseVisualStyleBackColor = True
    '
    'btnInfo
    '
    Me.btnInfo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnInfo.ForeColor = System.Drawing.Color.White
    Me.btnInfo.Location = New System.Drawing.Point(2, 146)
    Me.btnInfo.Margin = New System.Windows.Forms.Padding(2)
    Me.btnInfo.Name = "btnInfo"
    Me.btnInfo.Size = New System.Drawing.Size(54, 24)
    Me.btnInfo.TabIndex = 21
    Me.btnInfo.Text = "Info"
    Me.btnInfo.UseVisualStyleBackColor = True
    '
    'btnTERPs
    '
    Me.btnTERPs.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnTERPs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnTERPs.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnTERPs.ForeColor = System.Drawing.Color.White
    Me.btnTERPs.Location = New System.Drawing.Point(2, 182)
    Me.btnTERPs.Margin = New System.Windows.Forms.Padding(2)
    Me.btnTERPs.Name = "btnTERPs"
    Me.btnTERPs.Size = New System.Drawing.Size(54, 24)
    Me.btnTERPs.TabIndex = 22
    Me.btnTERPs.Text = "CRAY"
    Me.btnTERPs.UseVisualStyleBackColor = True
    '
    'btnFPLImporter
    '
    Me.btnFPLImporter.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnFPLImporter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnFPLImporter.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnFPLImporter.ForeColor = System.Drawing.Color.White
    Me.btnFPLImporter.Location = New System.Drawing.Point(2, 46)
    Me.btnFPLImporter.Margin = New System.Windows.Forms.Padding(2)
    Me.btnFPLImporter.Name = "btnFPLImporter"
    Me.btnFPLImporter.Size = New System.Drawing.Size(54, 24)
    Me.btnFPLImporter.TabIndex = 18
    Me.btnFPLImporter.Text = "Import FPL"
    Me.btnFPLImporter.UseVisualStyleBackColor = True
    '
    'btnTaxiMnt
    '
    Me.btnTaxiMnt.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnTaxiMnt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnTaxiMnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnTaxiMnt.ForeColor = System.Drawing.Color.White
    Me.btnTaxiMnt.Location = New System.Drawing.Point(2, 309)
    Me.btnTaxiMnt.Margin = New System.Windows.Forms.Padding(2)
    Me.btnTaxiMnt.Name = "btnTaxiMnt"
    Me.btnTaxiMnt.Size = New System.Drawing.Size(54, 24)
    Me.btnTaxiMnt.TabIndex = 25
    Me.btnTaxiMnt.Text = "Taxiway Maint"
    Me.btnTaxiMnt.UseVisualStyleBackColor = True
    '
    'btnSayItHelp
    '
    Me.btnSayItHelp.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnSayItHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSayItHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSayItHelp.ForeColor = System.Drawing.Color.White
    Me.btnSayItHelp.Location = New System.Drawing.Point(2, 264)
    Me.btnSayItHelp.Margin = New System.Windows.Forms.Padding(2)
    Me.btnSayItHelp.Name = "btnSayItHelp"
    Me.btnSayItHelp.Size = New System.Drawing.Size(54, 33)
    Me.btnSayItHelp.TabIndex = 24
    Me.btnSayItHelp.Text = "Say It Help"
    Me.btnSayItHelp.UseVisualStyleBackColor = True
    '
    'btnConfig
    '
    Me.btnConfig.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnConfig.ForeColor = System.Drawing.Color.White
    Me.btnConfig.Location = New System.Drawing.Point(2, 365)
    Me.btnConfig.Margin = New System.Windows.Forms.Padding(2)
    Me.btnConfig.Name = "btnConfig"
    Me.btnConfig.Size = New System.Drawing.Size(54, 24)
    Me.btnConfig.TabIndex = 26
    Me.btnConfig.Text = "Config"
    Me.btnConfig.UseVisualStyleBackColor = True
    '
    'btnCtlrMnt
    '
    Me.btnCtlrMnt.AccessibleName = "a3405d6ab4140fbc5d77b50fe99e38efd"
    Me.btnCtlrMnt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnCtlrMnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnCtlrMnt.ForeColor = System.Drawing.Color.White
    Me.btnCtlrMnt.Location = New System.Drawing.Point(2, 393)
    Me.btnCtlrMnt.Margin = New System.Windows.Forms.Padding(2)
    Me.btnCtlrMnt.Name = "btnCtlrMnt"
    Me.btnCtlrMnt.Size = New System.Drawing.Size(54, 12)
    Me.btnCtlrMnt.TabIndex = 27
    Me.btnCtlrMnt.TabStop = False
    Me.btnCtlrMnt.Text = "Ctlr Maint"
    Me.btnCtlrMnt.UseVisualStyleBackColor = True
    Me.btnCtlrMnt.Visible = False
    '
    'btnDBMnt
    '
    Me.btnDBMnt.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnDBMnt.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnDBMnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDBMnt.ForeColor = System.Drawing.Color.White
    Me.btnDBMnt.Location = New System.Drawing.Point(2, 110)
    Me.btnDBMnt.Margin = New System.Windows.Forms.Padding(2)
    Me.btnDBMnt.Name = "btnDBMnt"
    Me.btnDBMnt.Size = New System.Drawing.Size(54, 24)
    Me.btnDBMnt.TabIndex = 20
    Me.btnDBMnt.TabStop = False
    Me.btnDBMnt.Text = "DB Maint"
    Me.btnDBMnt.UseVisualStyleBackColor = True
    Me.btnDBMnt.Visible = True
    '
    'btnAutoPilot
    '
    Me.btnAutoPilot.Dock = System.Windows.Forms.DockStyle.Fill
    Me.btnAutoPilot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnAutoPilot.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnAutoPilot.ForeColor = System.Drawing.Color.White
    Me.btnAutoPilot.Location = New System.Drawing.Point(2, 218)
    Me.btnAutoPilot.Margin = New System.Windows.Forms.Padding(2)
    Me.btnAutoPilot.Name = "btnAutoPilot"
    Me.btnAutoPilot.Size = New System.Drawing.Size(54, 33)
    Me.btnAutoPilot.TabIndex = 23
    Me.btnAutoPilot.Text = "Auto Pilot"
    Me.btnAutoPilot.UseVisualStyleBackColor = True
    '
    'PanelLeft
    '
    Me.PanelLeft.Dock = System.Windows.Forms.DockStyle.Left
    Me.PanelLeft.Location = New System.Drawing.Point(0, 61)
    Me.PanelLeft.Margin = New System.Windows.Forms.Padding(2)
    Me.PanelLeft.Name = "PanelLeft"
    Me.PanelLeft.Size = New System.Drawing.Size(94, 428)
    Me.PanelLeft.TabIndex = 4
    Me.PanelLeft.Visible = False
    '
    'splitMain
    '
    Me.splitMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
    Me.splitMain.Location = New System.Drawing.Point(94, 61)
    Me.splitMain.Margin = New System.Windows.Forms.Padding(2)
    Me.splitMain.Name = "splitMain"
    '
    'splitMain.Panel1
    '
    Me.splitMain.Panel1.BackColor = System.Drawing.Color.Black
    '
    'splitMain.Panel2
    '
    Me.splitMain.Panel2.AutoScroll = True
    Me.splitMain.Panel2.BackColor = System.Drawing.Color.Black
    Me.splitMain.Size = New System.Drawing.Size(967, 428)
    Me.splitMain.SplitterDistance = 500
    Me.splitMain.SplitterWidth = 3
    Me.splitMain.TabIndex = 5
    '
    'frmP2AMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.Black
    Me.ClientSize = New System.Drawing.Size(1119, 610)
    Me.Controls.Add(Me.splitMain)
    Me.Controls.Add(Me.PanelLeft)
    Me.Controls.Add(Me.panelRight)
    Me.Controls.Add(Me.panelBtm)
    Me.Controls.Add(Me.PanelTop)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.Margin = New System.Windows.Forms.Padding(2)
    Me.Name = "frmP2AMain"
    Me.Text = "a8d8336ee756c714783bb145f8f9b8262"
    Me.PanelTop.ResumeLayout(False)
    Me.layoutPanelTop.ResumeLayout(False)
    CType(Me.bsGPS, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.bsRadioStack, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TableLayoutPanel5.ResumeLayout(False)
    CType(Me.bsAcft, System.ComponentModel.ISupportInitialize).EndInit()
    Me.panelBtm.ResumeLayout(False)
    Me.splitBottom.Panel1.ResumeLayout(False)
    Me.splitBottom.Panel2.ResumeLayout(False)
    CType(Me.splitBottom, System.ComponentModel.ISupportInitialize).EndInit()
    Me.splitBottom.ResumeLayout(False)
    Me.TableLayoutPanel2.ResumeLayout(False)
    Me.TableLayoutPanel2.PerformLayout()
    CType(Me.trackBarBrightness, System.ComponentModel.ISupportInitialize).EndInit()
    Me.gbCallSign.ResumeLayout(False)
    Me.gbCallSign.PerformLayout()
    CType(Me.bsSimStatus, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TableLayoutPanel4.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.splitSpeechAssistant.Panel1.ResumeLayout(False)
    Me.splitSpeechAssistant.Panel2.ResumeLayout(False)
    CType(Me.splitSpeechAssistant, System.ComponentModel.ISupportInitialize).EndInit()
    Me.splitSpeechAssistant.ResumeLayout(False)
    Me.gbSpeechAssistant.ResumeLayout(False)
    CType(Me.bsPhrases, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Panel2.ResumeLayout(False)
    Me.Panel3.ResumeLayout(False)
    Me.TableLayoutPanel6.ResumeLayout(False)
    Me.panelRight.ResumeLayout(False)
    Me.layoutPanelRigh.ResumeLayout(False)
    CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
    Me.splitMain.ResumeLayout(False)
    CType(Me.bsATCFlt, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
