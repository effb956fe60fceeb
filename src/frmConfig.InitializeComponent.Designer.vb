' frmConfig's InitializeComponent. Its pieces (frmConfig*.Designer.vb) declare the controls; this
' creates each of them and lays them out plainly: one tab per declared TabPage, on it the declared
' group boxes and tables as sections in a scrolling flow, and each control in the section declared
' last before it. The handlers are joined by their Handles clauses.
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabP2ASetup = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btnTestComRadioSwapTone = New System.Windows.Forms.Button()
        Me.cbComRadioSwapTone = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.chkPlayComRadioSwapTone = New System.Windows.Forms.CheckBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.btnClearMiniHotKey = New System.Windows.Forms.Button()
        Me.txtMiniHotKeyCode = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblHardwareId = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.btnCopyLicKey = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLicenseKey = New System.Windows.Forms.Label()
        Me.btnCopyHardwareId = New System.Windows.Forms.Button()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.btnSaveCallSign = New System.Windows.Forms.Button()
        Me.txtFlightTailNumber = New System.Windows.Forms.TextBox()
        Me.txtAirlineMfg = New System.Windows.Forms.TextBox()
        Me.chkHeavy = New System.Windows.Forms.CheckBox()
        Me.lblFlightTailNumber = New System.Windows.Forms.Label()
        Me.lblAirlineMfg = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.chkReverseComChannels = New System.Windows.Forms.CheckBox()
        Me.chkStayCenteredWhenZooming = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreAvionicsSwitch = New System.Windows.Forms.CheckBox()
        Me.chkUseDecimal = New System.Windows.Forms.CheckBox()
        Me.chkShowCurrrentlyAssignedFreq = New System.Windows.Forms.CheckBox()
        Me.chkShowGrammarHelp = New System.Windows.Forms.CheckBox()
        Me.chkCalcSafeEnRouteAltitudes = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.btnTestSpeechRecognitionTone = New System.Windows.Forms.Button()
        Me.cbSpeechRecognitionTone = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.chkPlaySpeechRecognitionTone = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.btnSetPTTHotKey = New System.Windows.Forms.Button()
        Me.lblPTTKeyCode = New System.Windows.Forms.Label()
        Me.btnClearPTTHotKey = New System.Windows.Forms.Button()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.btnSetPTTJoystick = New System.Windows.Forms.Button()
        Me.lblPTTJoyBtnNum = New System.Windows.Forms.Label()
        Me.lblPTTJoyName = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.tabATCSettings = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtVFRSquawkCode = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.cbUnitsOfMeasure = New System.Windows.Forms.ComboBox()
        Me.chkP2AProvidesATIS = New System.Windows.Forms.CheckBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtTowerRadius = New System.Windows.Forms.TextBox()
        Me.txtDepartureRadius = New System.Windows.Forms.TextBox()
        Me.txtApproachRadius = New System.Windows.Forms.TextBox()
        Me.txtATCCenterRadius = New System.Windows.Forms.TextBox()
        Me.txtControllerNameRadius = New System.Windows.Forms.TextBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txtAllowedAltVar = New System.Windows.Forms.TextBox()
        Me.txtAcceptableVS = New System.Windows.Forms.TextBox()
        Me.txtAllowedHeadingVariance = New System.Windows.Forms.TextBox()
        Me.txtHeadingWarningInterval = New System.Windows.Forms.TextBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.txtAltWarningInterval = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.txtMinEnRouteAGL = New System.Windows.Forms.TextBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.txtMinApproachAGL = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.txtVFRPatternAGL = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.txtIFRPatternAGL = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAllowedCourseDeviation = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtVFRPatternSizeAdjustment = New System.Windows.Forms.TextBox()
        Me.txtDirectToPause = New System.Windows.Forms.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.txtOffCourseWarningInterval = New System.Windows.Forms.TextBox()
        Me.tabSounds = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtRadioBackgroundFileName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnRadioBackgroundFileName = New System.Windows.Forms.Button()
        Me.numRadioBackgroundVolumePercent = New System.Windows.Forms.NumericUpDown()
        Me.btnClearRadioBackgroundFIleName = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnClearUnicom = New System.Windows.Forms.Button()
        Me.btnClearFSS = New System.Windows.Forms.Button()
        Me.btnClearApproach = New System.Windows.Forms.Button()
        Me.btnClearCenters = New System.Windows.Forms.Button()
        Me.btnClearDeparture = New System.Windows.Forms.Button()
        Me.btnClearDestTower = New System.Windows.Forms.Button()
        Me.btnClearDepTower = New System.Windows.Forms.Button()
        Me.btnClearDestGround = New System.Windows.Forms.Button()
        Me.btnClearDepGround = New System.Windows.Forms.Button()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.btnApproachAudioFile = New System.Windows.Forms.Button()
        Me.btnATCCenterAudioFile = New System.Windows.Forms.Button()
        Me.btnDepartureAudioFile = New System.Windows.Forms.Button()
        Me.txtApproachAudio = New System.Windows.Forms.TextBox()
        Me.txtATCCenterAudio = New System.Windows.Forms.TextBox()
        Me.txtDepartureAudio = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtClearanceDelAudio = New System.Windows.Forms.TextBox()
        Me.btnClearanceDelAudioFile = New System.Windows.Forms.Button()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtGroundAudio = New System.Windows.Forms.TextBox()
        Me.btnGroundAudioFile = New System.Windows.Forms.Button()
        Me.txtDestGroundAudio = New System.Windows.Forms.TextBox()
        Me.btnDestGroundAudio = New System.Windows.Forms.Button()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtTowerAudio = New System.Windows.Forms.TextBox()
        Me.txtDestTowerAudio = New System.Windows.Forms.TextBox()
        Me.btnTowerAudioFile = New System.Windows.Forms.Button()
        Me.btnDestTowerAudio = New System.Windows.Forms.Button()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtFSSAudio = New System.Windows.Forms.TextBox()
        Me.txtUnicomAudio = New System.Windows.Forms.TextBox()
        Me.btnUnicomAudioFile = New System.Windows.Forms.Button()
        Me.btnFSSAudioFile = New System.Windows.Forms.Button()
        Me.btnClearClrDelivery = New System.Windows.Forms.Button()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.GroupBox24 = New System.Windows.Forms.GroupBox()
        Me.rbUseControllerFolders = New System.Windows.Forms.RadioButton()
        Me.rbUseAirportChatterFolders = New System.Windows.Forms.RadioButton()
        Me.rbUseCountryChatterFolders = New System.Windows.Forms.RadioButton()
        Me.rbUseDesignatedChatterFiles = New System.Windows.Forms.RadioButton()
        Me.chkPlayChatter = New System.Windows.Forms.CheckBox()
        Me.numMaxChatterPause = New System.Windows.Forms.NumericUpDown()
        Me.chkRandomizeChatterOrder = New System.Windows.Forms.CheckBox()
        Me.btnRootATCChatterFolder = New System.Windows.Forms.Button()
        Me.txtRootATCChatterFolder = New System.Windows.Forms.TextBox()
        Me.btnClearRootFolder = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tabVoices = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.btnRadioTest = New System.Windows.Forms.Button()
        Me.GroupBox58 = New System.Windows.Forms.GroupBox()
        Me.btnTstFSS = New System.Windows.Forms.Button()
        Me.cbFSSVoices = New System.Windows.Forms.ComboBox()
        Me.numSpeedFSS = New System.Windows.Forms.NumericUpDown()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.GroupBox57 = New System.Windows.Forms.GroupBox()
        Me.btnTstUnicom = New System.Windows.Forms.Button()
        Me.cbUnicomVoices = New System.Windows.Forms.ComboBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.numSpeedUnicom = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox56 = New System.Windows.Forms.GroupBox()
        Me.cbDestTowerVoice = New System.Windows.Forms.ComboBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.numSpeedDestTower = New System.Windows.Forms.NumericUpDown()
        Me.btnTestDestTower = New System.Windows.Forms.Button()
        Me.GroupBox55 = New System.Windows.Forms.GroupBox()
        Me.cbDestGroundVoice = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.btnTestDestGround = New System.Windows.Forms.Button()
        Me.numSpeedDestGround = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox54 = New System.Windows.Forms.GroupBox()
        Me.btnTstApproach = New System.Windows.Forms.Button()
        Me.cbApproachVoice = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.numSpeedApproach = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox53 = New System.Windows.Forms.GroupBox()
        Me.cbATCCenter4Voice = New System.Windows.Forms.ComboBox()
        Me.btnTstATCCtr4 = New System.Windows.Forms.Button()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.numSpeedATCCtr4 = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox52 = New System.Windows.Forms.GroupBox()
        Me.cbATCCenter3Voice = New System.Windows.Forms.ComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.btnTstATCCtr3 = New System.Windows.Forms.Button()
        Me.numSpeedATCCtr3 = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox51 = New System.Windows.Forms.GroupBox()
        Me.cbATCCenter2Voice = New System.Windows.Forms.ComboBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.numSpeedATCCtr2 = New System.Windows.Forms.NumericUpDown()
        Me.btnTstATCCtr2 = New System.Windows.Forms.Button()
        Me.GroupBox50 = New System.Windows.Forms.GroupBox()
        Me.cbATCCenter1Voice = New System.Windows.Forms.ComboBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.numSpeedATCCtr1 = New System.Windows.Forms.NumericUpDown()
        Me.btnTstATCCtr1 = New System.Windows.Forms.Button()
        Me.GroupBox49 = New System.Windows.Forms.GroupBox()
        Me.numSpeedDeparture = New System.Windows.Forms.NumericUpDown()
        Me.btnTstDeparture = New System.Windows.Forms.Button()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.cbDepartureVoice = New System.Windows.Forms.ComboBox()
        Me.GroupBox48 = New System.Windows.Forms.GroupBox()
        Me.cbTowerVoice = New System.Windows.Forms.ComboBox()
        Me.btnTstTower = New System.Windows.Forms.Button()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.numSpeedTower = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox47 = New System.Windows.Forms.GroupBox()
        Me.cbGroundVoice = New System.Windows.Forms.ComboBox()
        Me.numSpeedGround = New System.Windows.Forms.NumericUpDown()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.btnTstGround = New System.Windows.Forms.Button()
        Me.GroupBox46 = New System.Windows.Forms.GroupBox()
        Me.cbClearanceDeliveryVoices = New System.Windows.Forms.ComboBox()
        Me.btnTstClrDel = New System.Windows.Forms.Button()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.numSpeedClrDel = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox45 = New System.Windows.Forms.GroupBox()
        Me.cbPilotVoice = New System.Windows.Forms.ComboBox()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.numSpeedPilot = New System.Windows.Forms.NumericUpDown()
        Me.btnTestPilot = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.numSpeedATIS = New System.Windows.Forms.NumericUpDown()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.btnTestATIS = New System.Windows.Forms.Button()
        Me.cbATISVoice = New System.Windows.Forms.ComboBox()
        Me.tabSpeech = New System.Windows.Forms.TabPage()
        Me.GroupBox29 = New System.Windows.Forms.GroupBox()
        Me.chkCopilotChangesFreq = New System.Windows.Forms.CheckBox()
        Me.chkCopilotRespondsToRadio = New System.Windows.Forms.CheckBox()
        Me.GroupBox28 = New System.Windows.Forms.GroupBox()
        Me.cbSpeechOutputDevice = New System.Windows.Forms.ComboBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.lblSayItJoystickDeviceName = New System.Windows.Forms.Label()
        Me.lblSayItButtonNumber = New System.Windows.Forms.Label()
        Me.btnSetSayItButton = New System.Windows.Forms.Button()
        Me.chkSayItJoystickBtnEnabled = New System.Windows.Forms.CheckBox()
        Me.btnClearSayItJoyBtn = New System.Windows.Forms.Button()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.LblSayItHotKey = New System.Windows.Forms.Label()
        Me.btnSetSayItHotKey = New System.Windows.Forms.Button()
        Me.chkSayItHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.btnClearSayItHotKey = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.numEndSilenceTimeout = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.numInitialSilenceTimeout = New System.Windows.Forms.NumericUpDown()
        Me.numEndSilenceTimeoutAmbiguous = New System.Windows.Forms.NumericUpDown()
        Me.tabAITraffic = New System.Windows.Forms.TabPage()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.txtNoJoyTrafficAlertInterval = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.txtNoJoyTrafficAlertDistanceInterval = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.txtSightedTrafficAlertInterval = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.txtTrafficALertProximity = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.txtTrafficAlertVerticalSeparation = New System.Windows.Forms.TextBox()
        Me.chkAirborneTrafficAlertsOn = New System.Windows.Forms.CheckBox()
        Me.tabFltPln = New System.Windows.Forms.TabPage()
        Me.GroupBox42 = New System.Windows.Forms.GroupBox()
        Me.lblFlightPlanFolder = New System.Windows.Forms.Label()
        Me.btnFlightPlanFolder = New System.Windows.Forms.Button()
        Me.GroupBox41 = New System.Windows.Forms.GroupBox()
        Me.lblTERPFolder = New System.Windows.Forms.Label()
        Me.btnTERPFolder = New System.Windows.Forms.Button()
        Me.GroupBox26 = New System.Windows.Forms.GroupBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.numAltitudeChangeLeadTimeSecs = New System.Windows.Forms.NumericUpDown()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.GroupBox25 = New System.Windows.Forms.GroupBox()
        Me.GroupBox44 = New System.Windows.Forms.GroupBox()
        Me.lblFSXFltPlanPath = New System.Windows.Forms.Label()
        Me.btnFSXFltPlnPath = New System.Windows.Forms.Button()
        Me.GroupBox43 = New System.Windows.Forms.GroupBox()
        Me.lblP3DFltPlanPath = New System.Windows.Forms.Label()
        Me.btnP3DFltPlnPath = New System.Windows.Forms.Button()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.lblXPlaneFltPlanPath = New System.Windows.Forms.Label()
        Me.btnXPlaneFltPlnPath = New System.Windows.Forms.Button()
        Me.chkLoadClearedFltPln = New System.Windows.Forms.CheckBox()
        Me.chkExportClearedFltPln = New System.Windows.Forms.CheckBox()
        Me.chkExportSIDSTARWaypoints = New System.Windows.Forms.CheckBox()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.chkAutoLoadRecommendedProcedures = New System.Windows.Forms.CheckBox()
        Me.chkATCIgnoresAltitudeSpeedLimit = New System.Windows.Forms.CheckBox()
        Me.chkATCAssignsApproaches = New System.Windows.Forms.CheckBox()
        Me.chkATCIgnoresSpeedLimits = New System.Windows.Forms.CheckBox()
        Me.chkForcePilotRunwaySelection = New System.Windows.Forms.CheckBox()
        Me.chkATCAssignsSTARs = New System.Windows.Forms.CheckBox()
        Me.chkATCAssignsSIDs = New System.Windows.Forms.CheckBox()
        Me.tabWX = New System.Windows.Forms.TabPage()
        Me.GroupBox31 = New System.Windows.Forms.GroupBox()
        Me.GroupBox32 = New System.Windows.Forms.GroupBox()
        Me.GroupBox40 = New System.Windows.Forms.GroupBox()
        Me.lblREXWxFolder = New System.Windows.Forms.Label()
        Me.btnREXWeatherFolder = New System.Windows.Forms.Button()
        Me.GroupBox36 = New System.Windows.Forms.GroupBox()
        Me.GroupBox39 = New System.Windows.Forms.GroupBox()
        Me.lblFSGlobalRealWxFolder = New System.Windows.Forms.Label()
        Me.btnFSGlobalRealWeatherFolder = New System.Windows.Forms.Button()
        Me.GroupBox35 = New System.Windows.Forms.GroupBox()
        Me.GroupBox38 = New System.Windows.Forms.GroupBox()
        Me.lblOPUSWeatherFolder = New System.Windows.Forms.Label()
        Me.btnOPUSWeatherFolder = New System.Windows.Forms.Button()
        Me.GroupBox34 = New System.Windows.Forms.GroupBox()
        Me.GroupBox37 = New System.Windows.Forms.GroupBox()
        Me.lblASNWeatherFolder = New System.Windows.Forms.Label()
        Me.btnASNWeatherFolder = New System.Windows.Forms.Button()
        Me.GroupBox33 = New System.Windows.Forms.GroupBox()
        Me.GroupBox27 = New System.Windows.Forms.GroupBox()
        Me.lblXplaneRootWxFolder = New System.Windows.Forms.Label()
        Me.btnXPlaneRootWxFolder = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbREXWx = New System.Windows.Forms.RadioButton()
        Me.rbFSGRWx = New System.Windows.Forms.RadioButton()
        Me.rbOPUSWx = New System.Windows.Forms.RadioButton()
        Me.rbASNWx = New System.Windows.Forms.RadioButton()
        Me.rbSIMWx = New System.Windows.Forms.RadioButton()
        Me.rbNOAAWx = New System.Windows.Forms.RadioButton()
        Me.GroupBox30 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgFolders = New System.Windows.Forms.FolderBrowserDialog()
        Me.numFSSVol = New System.Windows.Forms.NumericUpDown()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.numUnicomVol = New System.Windows.Forms.NumericUpDown()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.numDestTwrVol = New System.Windows.Forms.NumericUpDown()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.numDestGndVol = New System.Windows.Forms.NumericUpDown()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.numAppVol = New System.Windows.Forms.NumericUpDown()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.numATCVol4 = New System.Windows.Forms.NumericUpDown()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.numATCVol3 = New System.Windows.Forms.NumericUpDown()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.numATCVol2 = New System.Windows.Forms.NumericUpDown()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.numATCVol1 = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.numDepVol = New System.Windows.Forms.NumericUpDown()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.numTwrVol = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.numGndVol = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.numClrDelVol = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.numPilotVol = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.numATISVol = New System.Windows.Forms.NumericUpDown()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.chkDestinationOnlyTaxiReadbacks = New System.Windows.Forms.CheckBox()
        Me.chkRandomizeSIDSTARs = New System.Windows.Forms.CheckBox()
        Me.btnSetMinKey = New System.Windows.Forms.Button()
        Me.chkMinimizeToTaskBar = New System.Windows.Forms.CheckBox()
        Me.tabBtns = New System.Windows.Forms.TabPage()
        Me.GroupBox59 = New System.Windows.Forms.GroupBox()
        Me.GroupBox60 = New System.Windows.Forms.GroupBox()
        Me.btnSetMinJoystick = New System.Windows.Forms.Button()
        Me.lblMinJoyBtnNum = New System.Windows.Forms.Label()
        Me.lblMinJoyName = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.chkMiniBtnToTaskbar = New System.Windows.Forms.CheckBox()
        Me.btnClearMiniJoystick = New System.Windows.Forms.Button()
        Me.btnClearPTTJoystick = New System.Windows.Forms.Button()
        Me.chkMiniJoystickBtnEnabled = New System.Windows.Forms.CheckBox()
        Me.chkPTTJoystickBtnEnabled = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreAIRACGateInfo = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreBatterySwitch = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreBearingBasedAltitudes = New System.Windows.Forms.CheckBox()
        Me.btnClearVoiceFSS = New System.Windows.Forms.Button()
        Me.btnClearVoiceUnicom = New System.Windows.Forms.Button()
        Me.btnClearVoiceDestTwr = New System.Windows.Forms.Button()
        Me.btnClearVoiceDestGnd = New System.Windows.Forms.Button()
        Me.btnClearVoiceApproach = New System.Windows.Forms.Button()
        Me.btnClearVoiceATCCtr4 = New System.Windows.Forms.Button()
        Me.btnClearVoiceATCCtr3 = New System.Windows.Forms.Button()
        Me.btnClearVoiceATCCtr2 = New System.Windows.Forms.Button()
        Me.btnClearVoiceATCCtr1 = New System.Windows.Forms.Button()
        Me.btnClearVoiceDeparture = New System.Windows.Forms.Button()
        Me.btnClearVoiceDepTwr = New System.Windows.Forms.Button()
        Me.btnClearVoiceDepartureGnd = New System.Windows.Forms.Button()
        Me.btnClearClrDel = New System.Windows.Forms.Button()
        Me.btnClearVoicePilot = New System.Windows.Forms.Button()
        Me.btnClearVoiceATIS = New System.Windows.Forms.Button()
        Me.gbAirlineLookup = New System.Windows.Forms.GroupBox()
        Me.chklistAirlineSelect = New System.Windows.Forms.CheckedListBox()
        Me.txtAirlineCode = New System.Windows.Forms.TextBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.txtMaxNearbyWeatherDistance = New System.Windows.Forms.TextBox()
        Me.GroupBox61 = New System.Windows.Forms.GroupBox()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.numMaxTailwind = New System.Windows.Forms.NumericUpDown()
        Me.numMaxCrosswind = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox62 = New System.Windows.Forms.GroupBox()
        Me.rbCST_Military = New System.Windows.Forms.RadioButton()
        Me.rbCST_Airline = New System.Windows.Forms.RadioButton()
        Me.rbCST_GA = New System.Windows.Forms.RadioButton()
        Me.chkSilenceConnectTone = New System.Windows.Forms.CheckBox()
        Me.chkPTTHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.chkMiniHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.numFrequencyChangeTime = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox63 = New System.Windows.Forms.GroupBox()
        Me.chkHideLicenseInfo = New System.Windows.Forms.CheckBox()
        Me.GroupBox64 = New System.Windows.Forms.GroupBox()
        Me.GroupBox65 = New System.Windows.Forms.GroupBox()
        Me.LblXPDRHotKey = New System.Windows.Forms.Label()
        Me.btnXPDRModeKeySet = New System.Windows.Forms.Button()
        Me.chkXPDRModeKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.btnXPDRModeKeyClr = New System.Windows.Forms.Button()
        Me.GroupBox66 = New System.Windows.Forms.GroupBox()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.lblXPDRJoystickDeviceName = New System.Windows.Forms.Label()
        Me.lblXPDRButtonNumber = New System.Windows.Forms.Label()
        Me.btnXPDRModeButtonSet = New System.Windows.Forms.Button()
        Me.chkXPDRModeButtonEnabled = New System.Windows.Forms.CheckBox()
        Me.btnXPDRModeButtonClr = New System.Windows.Forms.Button()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.GroupBox67 = New System.Windows.Forms.GroupBox()
        Me.lblSpchAsstHotKey = New System.Windows.Forms.Label()
        Me.btnSetSpeechAsstHotKey = New System.Windows.Forms.Button()
        Me.chkSpchAsstHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.btnClearSpeechAsstHotKey = New System.Windows.Forms.Button()
        Me.GroupBox68 = New System.Windows.Forms.GroupBox()
        Me.chkConversationTextFileEnabled = New System.Windows.Forms.CheckBox()
        Me.btnConversationTextFilePath = New System.Windows.Forms.Button()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.chkEliminateProgramClosingWarning = New System.Windows.Forms.CheckBox()
        Me.GroupBox70 = New System.Windows.Forms.GroupBox()
        Me.lblSpeechOutputHotKey = New System.Windows.Forms.Label()
        Me.btnSetSpeechOutputHotKey = New System.Windows.Forms.Button()
        Me.chkSpeechOutputHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.btnSpeechOutputHotKeyClear = New System.Windows.Forms.Button()
        Me.GroupBox71 = New System.Windows.Forms.GroupBox()
        Me.lblTERPSPDFFileFolderPath = New System.Windows.Forms.Label()
        Me.btnTERPSPDFFileFolderPath = New System.Windows.Forms.Button()
        Me.chkMatchSIMRwy = New System.Windows.Forms.CheckBox()
        Me.chkDisableAutoDisconnect = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreAirwayAltitudeRestrictions = New System.Windows.Forms.CheckBox()
        Me.chkInfoActsAsTower = New System.Windows.Forms.CheckBox()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.numMinChatterPause = New System.Windows.Forms.NumericUpDown()
        Me.chkForceSTARAssignment = New System.Windows.Forms.CheckBox()
        Me.btnTestArrival = New System.Windows.Forms.Button()
        Me.chkUseRandomVoices = New System.Windows.Forms.CheckBox()
        Me.GroupBox72 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btnTestRandomVoice = New System.Windows.Forms.Button()
        Me.cbRandomVoiceNames = New System.Windows.Forms.ComboBox()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.btnDeleteRandomVoice = New System.Windows.Forms.Button()
        Me.btnAddRandomVoice = New System.Windows.Forms.Button()
        Me.btnEditRandomVoice = New System.Windows.Forms.Button()
        Me.bsATCRandomVoices = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.chkDisplayRandomVoiceAssignments = New System.Windows.Forms.CheckBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.numSpeechRecognizedToneVolume = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox69 = New System.Windows.Forms.GroupBox()
        Me.chkHotKeysRequireFocus = New System.Windows.Forms.CheckBox()
        Me.chkDisplayNextATCWaypoint = New System.Windows.Forms.CheckBox()
        Me.cbChatterRegion = New System.Windows.Forms.ComboBox()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.chkRandomizeApproachTypes = New System.Windows.Forms.CheckBox()
        Me.GroupBox74 = New System.Windows.Forms.GroupBox()
        Me.chkLaunchSpeechAssistantAsChildWindow = New System.Windows.Forms.CheckBox()
        Me.chkPauseOnSIMPause = New System.Windows.Forms.CheckBox()
        Me.chkUseXPlane11Format = New System.Windows.Forms.CheckBox()
        Me.GroupBox75 = New System.Windows.Forms.GroupBox()
        Me.txtXPHostIPAddress = New System.Windows.Forms.TextBox()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.Label109 = New System.Windows.Forms.Label()
        Me.btnSaveXPIPAddress = New System.Windows.Forms.Button()
        Me.chkUseXP115Traffic = New System.Windows.Forms.CheckBox()
        Me.GroupBox76 = New System.Windows.Forms.GroupBox()
        Me.chkEnableCopilotRespondToRadioHotKey = New System.Windows.Forms.CheckBox()
        Me.btnSetCopilotRespondToRadioHotKey = New System.Windows.Forms.Button()
        Me.lblCopilotRespondToRadioKeyCode = New System.Windows.Forms.Label()
        Me.btnClearCopilotRespondToRadioHotKey = New System.Windows.Forms.Button()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.GroupBox77 = New System.Windows.Forms.GroupBox()
        Me.chkEnableCopilotRespondToRadioBtn = New System.Windows.Forms.CheckBox()
        Me.btnClearCopilotRespondToRadioBtn = New System.Windows.Forms.Button()
        Me.btnSetCopilotRespondToRadioBtn = New System.Windows.Forms.Button()
        Me.lblCopilotRespondToRadioBtnNumber = New System.Windows.Forms.Label()
        Me.lblCopilotRespondToRadioBtnJoystickDevice = New System.Windows.Forms.Label()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.lblXP115RootDir = New System.Windows.Forms.Label()
        Me.btnXP115RootDir = New System.Windows.Forms.Button()
        Me.btnInstallXP115Plugin = New System.Windows.Forms.Button()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.btnDeactivate = New System.Windows.Forms.Button()
        Me.btnWxRefresh = New System.Windows.Forms.Button()
        Me.chkAllowNegativeScreenLocations = New System.Windows.Forms.CheckBox()
        Me.chkUseSlowXPLink = New System.Windows.Forms.CheckBox()
        Me.chkEnableHiddenAcft = New System.Windows.Forms.CheckBox()
        Me.btnReloadVoices = New System.Windows.Forms.Button()
        Me.GroupBox73 = New System.Windows.Forms.GroupBox()
        Me.LblPlayChatterHotKey = New System.Windows.Forms.Label()
        Me.btnSetPlayChatterHotKey = New System.Windows.Forms.Button()
        Me.chkPlayChatterHotKeyEnabled = New System.Windows.Forms.CheckBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.btnClearPlayChatterHotKey = New System.Windows.Forms.Button()
        Me.GroupBox78 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numPTTPressedToneVolume = New System.Windows.Forms.NumericUpDown()
        Me.btnPTTPressedToneTest = New System.Windows.Forms.Button()
        Me.comboPTTPressedTone = New System.Windows.Forms.ComboBox()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.chkPTTPressedTone = New System.Windows.Forms.CheckBox()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.numChatterVolume = New System.Windows.Forms.NumericUpDown()
        Me.btnSetAllRandomVolumes = New System.Windows.Forms.Button()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.numAllRandomVolumes = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox79 = New System.Windows.Forms.GroupBox()
        Me.chkPronounceWhinds = New System.Windows.Forms.CheckBox()
        Me.numWxRefreshTime = New System.Windows.Forms.NumericUpDown()
        Me.chkOnlyDisplayAIRACDataAirports = New System.Windows.Forms.CheckBox()
        Me.numMinLandingRwyLength = New System.Windows.Forms.NumericUpDown()
        Me.numMinTakeoffRwyLength = New System.Windows.Forms.NumericUpDown()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label120 = New System.Windows.Forms.Label()
        Me.numGoAroundDistance = New System.Windows.Forms.NumericUpDown()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.txtClimbDescentWarningInterval = New System.Windows.Forms.TextBox()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.lblConversationTextFilePath = New System.Windows.Forms.Label()
        Me.chkConversationFileNewOnStartup = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreSIDAltitudeRestrictions = New System.Windows.Forms.CheckBox()
        Me.chkCopilotChangesXPDR = New System.Windows.Forms.CheckBox()
        Me.numExtendedFinalDist = New System.Windows.Forms.NumericUpDown()
        Me.numVectorLegDist = New System.Windows.Forms.NumericUpDown()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.numOnFinalSeparationSecs = New System.Windows.Forms.NumericUpDown()
        Me.chkFSSActsAsTower = New System.Windows.Forms.CheckBox()
        Me.chkStartOnMainScreen = New System.Windows.Forms.CheckBox()
        Me.chkEasyClearanceReadback = New System.Windows.Forms.CheckBox()
        Me.chkATCAssignsSquawkCodes = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnRefreshSpeechOutputDevices = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        CType(Me.numRadioBackgroundVolumePercent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxChatterPause, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedFSS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedUnicom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedDestTower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedDestGround, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedApproach, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedATCCtr4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedATCCtr3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedATCCtr2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedATCCtr1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedDeparture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedTower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedGround, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedClrDel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedPilot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeedATIS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndSilenceTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numInitialSilenceTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndSilenceTimeoutAmbiguous, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAltitudeChangeLeadTimeSecs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFSSVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUnicomVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDestTwrVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDestGndVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAppVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numATCVol4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numATCVol3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numATCVol2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numATCVol1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDepVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTwrVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numGndVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numClrDelVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPilotVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numATISVol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxTailwind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMaxCrosswind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numFrequencyChangeTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMinChatterPause, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsATCRandomVoices, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSpeechRecognizedToneVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPTTPressedToneVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numChatterVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAllRandomVolumes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numWxRefreshTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMinLandingRwyLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMinTakeoffRwyLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numGoAroundDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numExtendedFinalDist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numVectorLegDist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOnFinalSeparationSecs, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'TabControl1
        '
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Controls.Add(Me.tabP2ASetup)
        Me.TabControl1.Controls.Add(Me.tabATCSettings)
        Me.TabControl1.Controls.Add(Me.tabSounds)
        Me.TabControl1.Controls.Add(Me.tabVoices)
        Me.TabControl1.Controls.Add(Me.tabSpeech)
        Me.TabControl1.Controls.Add(Me.tabAITraffic)
        Me.TabControl1.Controls.Add(Me.tabFltPln)
        Me.TabControl1.Controls.Add(Me.tabWX)
        Me.TabControl1.Controls.Add(Me.tabBtns)
        '
        'tabP2ASetup
        '
        Dim flowTabP2ASetup As New System.Windows.Forms.FlowLayoutPanel()
        flowTabP2ASetup.AutoScroll = True
        flowTabP2ASetup.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabP2ASetup.Name = "flowTabP2ASetup"
        Me.tabP2ASetup.Controls.Add(flowTabP2ASetup)
        Me.tabP2ASetup.Name = "tabP2ASetup"
        Me.tabP2ASetup.Padding = New System.Windows.Forms.Padding(3)
        Me.tabP2ASetup.Text = "P2A Setup"
        Me.tabP2ASetup.UseVisualStyleBackColor = True
        flowTabP2ASetup.Controls.Add(Me.GroupBox7)
        flowTabP2ASetup.Controls.Add(Me.GroupBox18)
        flowTabP2ASetup.Controls.Add(Me.GroupBox2)
        flowTabP2ASetup.Controls.Add(Me.GroupBox19)
        flowTabP2ASetup.Controls.Add(Me.GroupBox1)
        flowTabP2ASetup.Controls.Add(Me.GroupBox11)
        flowTabP2ASetup.Controls.Add(Me.GroupBox10)
        flowTabP2ASetup.Controls.Add(Me.GroupBox9)
        flowTabP2ASetup.Controls.Add(Me.GroupBox60)
        flowTabP2ASetup.Controls.Add(Me.gbAirlineLookup)
        flowTabP2ASetup.Controls.Add(Me.GroupBox62)
        flowTabP2ASetup.Controls.Add(Me.GroupBox65)
        flowTabP2ASetup.Controls.Add(Me.GroupBox67)
        flowTabP2ASetup.Controls.Add(Me.GroupBox75)
        flowTabP2ASetup.Controls.Add(Me.GroupBox73)
        flowTabP2ASetup.Controls.Add(Me.GroupBox78)
        '
        'tabATCSettings
        '
        Dim flowTabATCSettings As New System.Windows.Forms.FlowLayoutPanel()
        flowTabATCSettings.AutoScroll = True
        flowTabATCSettings.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabATCSettings.Name = "flowTabATCSettings"
        Me.tabATCSettings.Controls.Add(flowTabATCSettings)
        Me.tabATCSettings.Name = "tabATCSettings"
        Me.tabATCSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tabATCSettings.Text = "ATC Settings"
        Me.tabATCSettings.UseVisualStyleBackColor = True
        flowTabATCSettings.Controls.Add(Me.GroupBox5)
        flowTabATCSettings.Controls.Add(Me.GroupBox15)
        flowTabATCSettings.Controls.Add(Me.GroupBox16)
        '
        'tabSounds
        '
        Dim flowTabSounds As New System.Windows.Forms.FlowLayoutPanel()
        flowTabSounds.AutoScroll = True
        flowTabSounds.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabSounds.Name = "flowTabSounds"
        Me.tabSounds.Controls.Add(flowTabSounds)
        Me.tabSounds.Name = "tabSounds"
        Me.tabSounds.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSounds.Text = "Sounds"
        Me.tabSounds.UseVisualStyleBackColor = True
        flowTabSounds.Controls.Add(Me.GroupBox3)
        flowTabSounds.Controls.Add(Me.GroupBox6)
        flowTabSounds.Controls.Add(Me.GroupBox24)
        flowTabSounds.Controls.Add(Me.GroupBox71)
        flowTabSounds.Controls.Add(Me.GroupBox69)
        '
        'tabVoices
        '
        Dim flowTabVoices As New System.Windows.Forms.FlowLayoutPanel()
        flowTabVoices.AutoScroll = True
        flowTabVoices.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabVoices.Name = "flowTabVoices"
        Me.tabVoices.Controls.Add(flowTabVoices)
        Me.tabVoices.Name = "tabVoices"
        Me.tabVoices.Padding = New System.Windows.Forms.Padding(3)
        Me.tabVoices.Text = "Voices"
        Me.tabVoices.UseVisualStyleBackColor = True
        flowTabVoices.Controls.Add(Me.GroupBox12)
        flowTabVoices.Controls.Add(Me.GroupBox58)
        flowTabVoices.Controls.Add(Me.GroupBox57)
        flowTabVoices.Controls.Add(Me.GroupBox56)
        flowTabVoices.Controls.Add(Me.GroupBox55)
        flowTabVoices.Controls.Add(Me.GroupBox54)
        flowTabVoices.Controls.Add(Me.GroupBox53)
        flowTabVoices.Controls.Add(Me.GroupBox52)
        flowTabVoices.Controls.Add(Me.GroupBox51)
        flowTabVoices.Controls.Add(Me.GroupBox50)
        flowTabVoices.Controls.Add(Me.GroupBox49)
        flowTabVoices.Controls.Add(Me.GroupBox48)
        flowTabVoices.Controls.Add(Me.GroupBox47)
        flowTabVoices.Controls.Add(Me.GroupBox46)
        flowTabVoices.Controls.Add(Me.GroupBox45)
        flowTabVoices.Controls.Add(Me.GroupBox4)
        '
        'tabSpeech
        '
        Dim flowTabSpeech As New System.Windows.Forms.FlowLayoutPanel()
        flowTabSpeech.AutoScroll = True
        flowTabSpeech.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabSpeech.Name = "flowTabSpeech"
        Me.tabSpeech.Controls.Add(flowTabSpeech)
        Me.tabSpeech.Name = "tabSpeech"
        Me.tabSpeech.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSpeech.Text = "Speech"
        Me.tabSpeech.UseVisualStyleBackColor = True
        flowTabSpeech.Controls.Add(Me.GroupBox29)
        flowTabSpeech.Controls.Add(Me.GroupBox28)
        flowTabSpeech.Controls.Add(Me.GroupBox17)
        flowTabSpeech.Controls.Add(Me.GroupBox14)
        flowTabSpeech.Controls.Add(Me.GroupBox8)
        flowTabSpeech.Controls.Add(Me.GroupBox66)
        flowTabSpeech.Controls.Add(Me.GroupBox70)
        flowTabSpeech.Controls.Add(Me.GroupBox76)
        flowTabSpeech.Controls.Add(Me.GroupBox77)
        '
        'tabAITraffic
        '
        Dim flowTabAITraffic As New System.Windows.Forms.FlowLayoutPanel()
        flowTabAITraffic.AutoScroll = True
        flowTabAITraffic.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabAITraffic.Name = "flowTabAITraffic"
        Me.tabAITraffic.Controls.Add(flowTabAITraffic)
        Me.tabAITraffic.Name = "tabAITraffic"
        Me.tabAITraffic.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAITraffic.Text = "AI Traffic"
        Me.tabAITraffic.UseVisualStyleBackColor = True
        flowTabAITraffic.Controls.Add(Me.GroupBox21)
        '
        'tabFltPln
        '
        Dim flowTabFltPln As New System.Windows.Forms.FlowLayoutPanel()
        flowTabFltPln.AutoScroll = True
        flowTabFltPln.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabFltPln.Name = "flowTabFltPln"
        Me.tabFltPln.Controls.Add(flowTabFltPln)
        Me.tabFltPln.Name = "tabFltPln"
        Me.tabFltPln.Padding = New System.Windows.Forms.Padding(3)
        Me.tabFltPln.Text = "Flt Pln"
        Me.tabFltPln.UseVisualStyleBackColor = True
        flowTabFltPln.Controls.Add(Me.GroupBox42)
        flowTabFltPln.Controls.Add(Me.GroupBox41)
        flowTabFltPln.Controls.Add(Me.GroupBox26)
        flowTabFltPln.Controls.Add(Me.GroupBox44)
        flowTabFltPln.Controls.Add(Me.GroupBox43)
        flowTabFltPln.Controls.Add(Me.GroupBox20)
        flowTabFltPln.Controls.Add(Me.GroupBox23)
        '
        'tabWX
        '
        Dim flowTabWX As New System.Windows.Forms.FlowLayoutPanel()
        flowTabWX.AutoScroll = True
        flowTabWX.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabWX.Name = "flowTabWX"
        Me.tabWX.Controls.Add(flowTabWX)
        Me.tabWX.Name = "tabWX"
        Me.tabWX.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWX.Text = "WX"
        Me.tabWX.UseVisualStyleBackColor = True
        flowTabWX.Controls.Add(Me.GroupBox40)
        flowTabWX.Controls.Add(Me.GroupBox39)
        flowTabWX.Controls.Add(Me.GroupBox38)
        flowTabWX.Controls.Add(Me.GroupBox37)
        flowTabWX.Controls.Add(Me.GroupBox27)
        flowTabWX.Controls.Add(Me.Panel1)
        flowTabWX.Controls.Add(Me.GroupBox30)
        flowTabWX.Controls.Add(Me.GroupBox79)
        '
        'tabBtns
        '
        Dim flowTabBtns As New System.Windows.Forms.FlowLayoutPanel()
        flowTabBtns.AutoScroll = True
        flowTabBtns.Dock = System.Windows.Forms.DockStyle.Fill
        flowTabBtns.Name = "flowTabBtns"
        Me.tabBtns.Controls.Add(flowTabBtns)
        Me.tabBtns.Name = "tabBtns"
        Me.tabBtns.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBtns.Text = "Btns"
        Me.tabBtns.UseVisualStyleBackColor = True
        flowTabBtns.Controls.Add(Me.GroupBox61)
        flowTabBtns.Controls.Add(Me.GroupBox63)
        flowTabBtns.Controls.Add(Me.GroupBox68)
        flowTabBtns.Controls.Add(Me.GroupBox72)
        flowTabBtns.Controls.Add(Me.GroupBox74)
        '
        'GroupBox7
        '
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.AutoSize = True
        Me.GroupBox7.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox7.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox7.Text = "Com Radio Swap Tone"
        Dim flowGroupBox7 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox7.AutoSize = True
        flowGroupBox7.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox7.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox7.Location = New System.Drawing.Point(6, 19)
        flowGroupBox7.Name = "flowGroupBox7"
        flowGroupBox7.WrapContents = False
        Me.GroupBox7.Controls.Add(flowGroupBox7)
        flowGroupBox7.Controls.Add(Me.btnTestComRadioSwapTone)
        flowGroupBox7.Controls.Add(Me.Label21)
        flowGroupBox7.Controls.Add(Me.cbComRadioSwapTone)
        flowGroupBox7.Controls.Add(Me.chkPlayComRadioSwapTone)
        '
        'btnTestComRadioSwapTone
        '
        Me.btnTestComRadioSwapTone.Name = "btnTestComRadioSwapTone"
        Me.btnTestComRadioSwapTone.TabIndex = 1
        Me.btnTestComRadioSwapTone.AutoSize = True
        Me.btnTestComRadioSwapTone.Text = "Test Com Radio Swap Tone"
        Me.btnTestComRadioSwapTone.UseVisualStyleBackColor = True
        '
        'cbComRadioSwapTone
        '
        Me.cbComRadioSwapTone.Name = "cbComRadioSwapTone"
        Me.cbComRadioSwapTone.TabIndex = 2
        Me.cbComRadioSwapTone.Size = New System.Drawing.Size(220, 20)
        '
        'Label21
        '
        Me.Label21.Name = "Label21"
        Me.Label21.TabIndex = 3
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label21.AutoSize = True
        Me.Label21.Text = "Com Radio Swap Tone:"
        '
        'chkPlayComRadioSwapTone
        '
        Me.chkPlayComRadioSwapTone.Name = "chkPlayComRadioSwapTone"
        Me.chkPlayComRadioSwapTone.TabIndex = 4
        Me.chkPlayComRadioSwapTone.AutoSize = True
        Me.chkPlayComRadioSwapTone.Text = "Play Com Radio Swap Tone"
        Me.chkPlayComRadioSwapTone.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.TabIndex = 5
        Me.GroupBox18.AutoSize = True
        Me.GroupBox18.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox18.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox18.Text = "Mini Hot Key"
        Dim flowGroupBox18 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox18.AutoSize = True
        flowGroupBox18.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox18.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox18.Location = New System.Drawing.Point(6, 19)
        flowGroupBox18.Name = "flowGroupBox18"
        flowGroupBox18.WrapContents = False
        Me.GroupBox18.Controls.Add(flowGroupBox18)
        flowGroupBox18.Controls.Add(Me.btnClearMiniHotKey)
        flowGroupBox18.Controls.Add(Me.Label31)
        flowGroupBox18.Controls.Add(Me.txtMiniHotKeyCode)
        flowGroupBox18.Controls.Add(Me.chkMiniHotKeyEnabled)
        flowGroupBox18.Controls.Add(Me.chkHotKeysRequireFocus)
        '
        'btnClearMiniHotKey
        '
        Me.btnClearMiniHotKey.Name = "btnClearMiniHotKey"
        Me.btnClearMiniHotKey.TabIndex = 6
        Me.btnClearMiniHotKey.AutoSize = True
        Me.btnClearMiniHotKey.Text = "Clear Mini Hot Key"
        Me.btnClearMiniHotKey.UseVisualStyleBackColor = True
        '
        'txtMiniHotKeyCode
        '
        Me.txtMiniHotKeyCode.Name = "txtMiniHotKeyCode"
        Me.txtMiniHotKeyCode.TabIndex = 7
        Me.txtMiniHotKeyCode.Size = New System.Drawing.Size(220, 20)
        '
        'Label31
        '
        Me.Label31.Name = "Label31"
        Me.Label31.TabIndex = 8
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label31.AutoSize = True
        Me.Label31.Text = "Mini Hot Key Code:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.AutoSize = True
        Me.GroupBox2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox2.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox2.Text = "Copy Lic Key"
        Dim flowGroupBox2 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox2.AutoSize = True
        flowGroupBox2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox2.Location = New System.Drawing.Point(6, 19)
        flowGroupBox2.Name = "flowGroupBox2"
        flowGroupBox2.WrapContents = False
        Me.GroupBox2.Controls.Add(flowGroupBox2)
        flowGroupBox2.Controls.Add(Me.lblHardwareId)
        flowGroupBox2.Controls.Add(Me.Label36)
        flowGroupBox2.Controls.Add(Me.btnCopyLicKey)
        flowGroupBox2.Controls.Add(Me.Label1)
        flowGroupBox2.Controls.Add(Me.lblLicenseKey)
        flowGroupBox2.Controls.Add(Me.btnCopyHardwareId)
        '
        'lblHardwareId
        '
        Me.lblHardwareId.Name = "lblHardwareId"
        Me.lblHardwareId.TabIndex = 10
        Me.lblHardwareId.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblHardwareId.AutoSize = True
        Me.lblHardwareId.Text = "Hardware Id"
        '
        'Label36
        '
        Me.Label36.Name = "Label36"
        Me.Label36.TabIndex = 11
        Me.Label36.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label36.AutoSize = True
        Me.Label36.Text = "Hardware Id:"
        '
        'btnCopyLicKey
        '
        Me.btnCopyLicKey.Name = "btnCopyLicKey"
        Me.btnCopyLicKey.TabIndex = 12
        Me.btnCopyLicKey.AutoSize = True
        Me.btnCopyLicKey.Text = "Copy Lic Key"
        Me.btnCopyLicKey.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 13
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Text = "License Key:"
        '
        'lblLicenseKey
        '
        Me.lblLicenseKey.Name = "lblLicenseKey"
        Me.lblLicenseKey.TabIndex = 14
        Me.lblLicenseKey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLicenseKey.AutoSize = True
        Me.lblLicenseKey.Text = "License Key"
        '
        'btnCopyHardwareId
        '
        Me.btnCopyHardwareId.Name = "btnCopyHardwareId"
        Me.btnCopyHardwareId.TabIndex = 15
        Me.btnCopyHardwareId.AutoSize = True
        Me.btnCopyHardwareId.Text = "Copy Hardware Id"
        Me.btnCopyHardwareId.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.TabIndex = 16
        Me.GroupBox19.AutoSize = True
        Me.GroupBox19.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox19.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox19.Text = "Call Sign"
        Dim flowGroupBox19 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox19.AutoSize = True
        flowGroupBox19.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox19.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox19.Location = New System.Drawing.Point(6, 19)
        flowGroupBox19.Name = "flowGroupBox19"
        flowGroupBox19.WrapContents = False
        Me.GroupBox19.Controls.Add(flowGroupBox19)
        flowGroupBox19.Controls.Add(Me.btnSaveCallSign)
        flowGroupBox19.Controls.Add(Me.lblFlightTailNumber)
        flowGroupBox19.Controls.Add(Me.txtFlightTailNumber)
        flowGroupBox19.Controls.Add(Me.lblAirlineMfg)
        flowGroupBox19.Controls.Add(Me.txtAirlineMfg)
        flowGroupBox19.Controls.Add(Me.chkHeavy)
        '
        'btnSaveCallSign
        '
        Me.btnSaveCallSign.Name = "btnSaveCallSign"
        Me.btnSaveCallSign.TabIndex = 17
        Me.btnSaveCallSign.AutoSize = True
        Me.btnSaveCallSign.Text = "Save Call Sign"
        Me.btnSaveCallSign.UseVisualStyleBackColor = True
        '
        'txtFlightTailNumber
        '
        Me.txtFlightTailNumber.Name = "txtFlightTailNumber"
        Me.txtFlightTailNumber.TabIndex = 18
        Me.txtFlightTailNumber.Size = New System.Drawing.Size(220, 20)
        '
        'txtAirlineMfg
        '
        Me.txtAirlineMfg.Name = "txtAirlineMfg"
        Me.txtAirlineMfg.TabIndex = 19
        Me.txtAirlineMfg.Size = New System.Drawing.Size(220, 20)
        '
        'chkHeavy
        '
        Me.chkHeavy.Name = "chkHeavy"
        Me.chkHeavy.TabIndex = 20
        Me.chkHeavy.AutoSize = True
        Me.chkHeavy.Text = "Heavy"
        Me.chkHeavy.UseVisualStyleBackColor = True
        '
        'lblFlightTailNumber
        '
        Me.lblFlightTailNumber.Name = "lblFlightTailNumber"
        Me.lblFlightTailNumber.TabIndex = 21
        Me.lblFlightTailNumber.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFlightTailNumber.AutoSize = True
        Me.lblFlightTailNumber.Text = "Flight Tail Number:"
        '
        'lblAirlineMfg
        '
        Me.lblAirlineMfg.Name = "lblAirlineMfg"
        Me.lblAirlineMfg.TabIndex = 22
        Me.lblAirlineMfg.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAirlineMfg.AutoSize = True
        Me.lblAirlineMfg.Text = "Airline Mfg:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox1.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox1.Text = "Reverse Com Channels"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.TabIndex = 24
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel2.Controls.Add(Me.chkReverseComChannels, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.chkStayCenteredWhenZooming, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.chkIgnoreAvionicsSwitch, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.chkUseDecimal, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.chkShowCurrrentlyAssignedFreq, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.chkShowGrammarHelp, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.chkCalcSafeEnRouteAltitudes, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.chkIgnoreBatterySwitch, 0, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.chkIgnoreBearingBasedAltitudes, 0, 8)
        Me.TableLayoutPanel2.Controls.Add(Me.chkIgnoreAirwayAltitudeRestrictions, 0, 9)
        Me.TableLayoutPanel2.Controls.Add(Me.chkIgnoreSIDAltitudeRestrictions, 0, 10)
        Me.TableLayoutPanel2.RowCount = 11
        '
        'chkReverseComChannels
        '
        Me.chkReverseComChannels.Name = "chkReverseComChannels"
        Me.chkReverseComChannels.TabIndex = 25
        Me.chkReverseComChannels.AutoSize = True
        Me.chkReverseComChannels.Text = "Reverse Com Channels"
        Me.chkReverseComChannels.UseVisualStyleBackColor = True
        '
        'chkStayCenteredWhenZooming
        '
        Me.chkStayCenteredWhenZooming.Name = "chkStayCenteredWhenZooming"
        Me.chkStayCenteredWhenZooming.TabIndex = 26
        Me.chkStayCenteredWhenZooming.AutoSize = True
        Me.chkStayCenteredWhenZooming.Text = "Stay Centered When Zooming"
        Me.chkStayCenteredWhenZooming.UseVisualStyleBackColor = True
        '
        'chkIgnoreAvionicsSwitch
        '
        Me.chkIgnoreAvionicsSwitch.Name = "chkIgnoreAvionicsSwitch"
        Me.chkIgnoreAvionicsSwitch.TabIndex = 27
        Me.chkIgnoreAvionicsSwitch.AutoSize = True
        Me.chkIgnoreAvionicsSwitch.Text = "Ignore Avionics Switch"
        Me.chkIgnoreAvionicsSwitch.UseVisualStyleBackColor = True
        '
        'chkUseDecimal
        '
        Me.chkUseDecimal.Name = "chkUseDecimal"
        Me.chkUseDecimal.TabIndex = 28
        Me.chkUseDecimal.AutoSize = True
        Me.chkUseDecimal.Text = "Use Decimal"
        Me.chkUseDecimal.UseVisualStyleBackColor = True
        '
        'chkShowCurrrentlyAssignedFreq
        '
        Me.chkShowCurrrentlyAssignedFreq.Name = "chkShowCurrrentlyAssignedFreq"
        Me.chkShowCurrrentlyAssignedFreq.TabIndex = 29
        Me.chkShowCurrrentlyAssignedFreq.AutoSize = True
        Me.chkShowCurrrentlyAssignedFreq.Text = "Show Currrently Assigned Freq"
        Me.chkShowCurrrentlyAssignedFreq.UseVisualStyleBackColor = True
        '
        'chkShowGrammarHelp
        '
        Me.chkShowGrammarHelp.Name = "chkShowGrammarHelp"
        Me.chkShowGrammarHelp.TabIndex = 30
        Me.chkShowGrammarHelp.AutoSize = True
        Me.chkShowGrammarHelp.Text = "Show Grammar Help"
        Me.chkShowGrammarHelp.UseVisualStyleBackColor = True
        '
        'chkCalcSafeEnRouteAltitudes
        '
        Me.chkCalcSafeEnRouteAltitudes.Name = "chkCalcSafeEnRouteAltitudes"
        Me.chkCalcSafeEnRouteAltitudes.TabIndex = 31
        Me.chkCalcSafeEnRouteAltitudes.AutoSize = True
        Me.chkCalcSafeEnRouteAltitudes.Text = "Calc Safe En Route Altitudes"
        Me.chkCalcSafeEnRouteAltitudes.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.TabIndex = 32
        Me.GroupBox13.AutoSize = True
        Me.GroupBox13.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox13.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox13.Text = ""
        Dim flowGroupBox13 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox13.AutoSize = True
        flowGroupBox13.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox13.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox13.Location = New System.Drawing.Point(6, 19)
        flowGroupBox13.Name = "flowGroupBox13"
        flowGroupBox13.WrapContents = False
        Me.GroupBox13.Controls.Add(flowGroupBox13)
        '
        'GroupBox11
        '
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabIndex = 33
        Me.GroupBox11.AutoSize = True
        Me.GroupBox11.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox11.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox11.Text = "Speech Recognition Tone"
        Dim flowGroupBox11 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox11.AutoSize = True
        flowGroupBox11.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox11.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox11.Location = New System.Drawing.Point(6, 19)
        flowGroupBox11.Name = "flowGroupBox11"
        flowGroupBox11.WrapContents = False
        Me.GroupBox11.Controls.Add(flowGroupBox11)
        flowGroupBox11.Controls.Add(Me.btnTestSpeechRecognitionTone)
        flowGroupBox11.Controls.Add(Me.Label63)
        flowGroupBox11.Controls.Add(Me.cbSpeechRecognitionTone)
        flowGroupBox11.Controls.Add(Me.chkPlaySpeechRecognitionTone)
        flowGroupBox11.Controls.Add(Me.numSpeechRecognizedToneVolume)
        '
        'btnTestSpeechRecognitionTone
        '
        Me.btnTestSpeechRecognitionTone.Name = "btnTestSpeechRecognitionTone"
        Me.btnTestSpeechRecognitionTone.TabIndex = 34
        Me.btnTestSpeechRecognitionTone.AutoSize = True
        Me.btnTestSpeechRecognitionTone.Text = "Test Speech Recognition Tone"
        Me.btnTestSpeechRecognitionTone.UseVisualStyleBackColor = True
        '
        'cbSpeechRecognitionTone
        '
        Me.cbSpeechRecognitionTone.Name = "cbSpeechRecognitionTone"
        Me.cbSpeechRecognitionTone.TabIndex = 35
        Me.cbSpeechRecognitionTone.Size = New System.Drawing.Size(220, 20)
        '
        'Label63
        '
        Me.Label63.Name = "Label63"
        Me.Label63.TabIndex = 36
        Me.Label63.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label63.AutoSize = True
        Me.Label63.Text = "Speech Recognition Tone:"
        '
        'chkPlaySpeechRecognitionTone
        '
        Me.chkPlaySpeechRecognitionTone.Name = "chkPlaySpeechRecognitionTone"
        Me.chkPlaySpeechRecognitionTone.TabIndex = 37
        Me.chkPlaySpeechRecognitionTone.AutoSize = True
        Me.chkPlaySpeechRecognitionTone.Text = "Play Speech Recognition Tone"
        Me.chkPlaySpeechRecognitionTone.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabIndex = 38
        Me.GroupBox10.AutoSize = True
        Me.GroupBox10.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox10.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox10.Text = "PTT Hot Key"
        Dim flowGroupBox10 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox10.AutoSize = True
        flowGroupBox10.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox10.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox10.Location = New System.Drawing.Point(6, 19)
        flowGroupBox10.Name = "flowGroupBox10"
        flowGroupBox10.WrapContents = False
        Me.GroupBox10.Controls.Add(flowGroupBox10)
        flowGroupBox10.Controls.Add(Me.btnSetPTTHotKey)
        flowGroupBox10.Controls.Add(Me.lblPTTKeyCode)
        flowGroupBox10.Controls.Add(Me.btnClearPTTHotKey)
        flowGroupBox10.Controls.Add(Me.Label49)
        flowGroupBox10.Controls.Add(Me.chkPTTHotKeyEnabled)
        '
        'btnSetPTTHotKey
        '
        Me.btnSetPTTHotKey.Name = "btnSetPTTHotKey"
        Me.btnSetPTTHotKey.TabIndex = 39
        Me.btnSetPTTHotKey.AutoSize = True
        Me.btnSetPTTHotKey.Text = "Set PTT Hot Key"
        Me.btnSetPTTHotKey.UseVisualStyleBackColor = True
        '
        'lblPTTKeyCode
        '
        Me.lblPTTKeyCode.Name = "lblPTTKeyCode"
        Me.lblPTTKeyCode.TabIndex = 40
        Me.lblPTTKeyCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPTTKeyCode.AutoSize = True
        Me.lblPTTKeyCode.Text = "PTT Key Code"
        '
        'btnClearPTTHotKey
        '
        Me.btnClearPTTHotKey.Name = "btnClearPTTHotKey"
        Me.btnClearPTTHotKey.TabIndex = 41
        Me.btnClearPTTHotKey.AutoSize = True
        Me.btnClearPTTHotKey.Text = "Clear PTT Hot Key"
        Me.btnClearPTTHotKey.UseVisualStyleBackColor = True
        '
        'Label49
        '
        Me.Label49.Name = "Label49"
        Me.Label49.TabIndex = 42
        Me.Label49.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label49.AutoSize = True
        Me.Label49.Text = "PTT Hot Key Enabled:"
        '
        'GroupBox9
        '
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabIndex = 43
        Me.GroupBox9.AutoSize = True
        Me.GroupBox9.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox9.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox9.Text = "PTT Joystick"
        Dim flowGroupBox9 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox9.AutoSize = True
        flowGroupBox9.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox9.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox9.Location = New System.Drawing.Point(6, 19)
        flowGroupBox9.Name = "flowGroupBox9"
        flowGroupBox9.WrapContents = False
        Me.GroupBox9.Controls.Add(flowGroupBox9)
        flowGroupBox9.Controls.Add(Me.btnSetPTTJoystick)
        flowGroupBox9.Controls.Add(Me.lblPTTJoyBtnNum)
        flowGroupBox9.Controls.Add(Me.lblPTTJoyName)
        flowGroupBox9.Controls.Add(Me.Label85)
        flowGroupBox9.Controls.Add(Me.Label32)
        flowGroupBox9.Controls.Add(Me.lblMinJoyName)
        '
        'btnSetPTTJoystick
        '
        Me.btnSetPTTJoystick.Name = "btnSetPTTJoystick"
        Me.btnSetPTTJoystick.TabIndex = 44
        Me.btnSetPTTJoystick.AutoSize = True
        Me.btnSetPTTJoystick.Text = "Set PTT Joystick"
        Me.btnSetPTTJoystick.UseVisualStyleBackColor = True
        '
        'lblPTTJoyBtnNum
        '
        Me.lblPTTJoyBtnNum.Name = "lblPTTJoyBtnNum"
        Me.lblPTTJoyBtnNum.TabIndex = 45
        Me.lblPTTJoyBtnNum.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPTTJoyBtnNum.AutoSize = True
        Me.lblPTTJoyBtnNum.Text = "PTT Joy Btn Num"
        '
        'lblPTTJoyName
        '
        Me.lblPTTJoyName.Name = "lblPTTJoyName"
        Me.lblPTTJoyName.TabIndex = 46
        Me.lblPTTJoyName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPTTJoyName.AutoSize = True
        Me.lblPTTJoyName.Text = "PTT Joy Name"
        '
        'Label85
        '
        Me.Label85.Name = "Label85"
        Me.Label85.TabIndex = 47
        Me.Label85.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label85.AutoSize = True
        Me.Label85.Text = "PTT Joy Name:"
        '
        'Label32
        '
        Me.Label32.Name = "Label32"
        Me.Label32.TabIndex = 48
        Me.Label32.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label32.AutoSize = True
        Me.Label32.Text = "Min Joy Name:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabIndex = 49
        Me.GroupBox5.AutoSize = True
        Me.GroupBox5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox5.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox5.Text = "VFR Squawk Code"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox5.Controls.Add(Me.TableLayoutPanel10)
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.TabIndex = 50
        Me.TableLayoutPanel10.AutoSize = True
        Me.TableLayoutPanel10.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel10.ColumnCount = 2
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel10.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel10.Controls.Add(Me.Label5, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.txtVFRSquawkCode, 1, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.Label73, 0, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.cbUnitsOfMeasure, 1, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.chkP2AProvidesATIS, 0, 2)
        Me.TableLayoutPanel10.SetColumnSpan(Me.chkP2AProvidesATIS, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.chkATCAssignsSquawkCodes, 0, 3)
        Me.TableLayoutPanel10.SetColumnSpan(Me.chkATCAssignsSquawkCodes, 2)
        Me.TableLayoutPanel10.RowCount = 4
        '
        'txtVFRSquawkCode
        '
        Me.txtVFRSquawkCode.Name = "txtVFRSquawkCode"
        Me.txtVFRSquawkCode.TabIndex = 51
        Me.txtVFRSquawkCode.Size = New System.Drawing.Size(220, 20)
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 52
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label5.AutoSize = True
        Me.Label5.Text = "VFR Squawk Code:"
        '
        'Label73
        '
        Me.Label73.Name = "Label73"
        Me.Label73.TabIndex = 53
        Me.Label73.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label73.AutoSize = True
        Me.Label73.Text = "Units Of Measure:"
        '
        'cbUnitsOfMeasure
        '
        Me.cbUnitsOfMeasure.Name = "cbUnitsOfMeasure"
        Me.cbUnitsOfMeasure.TabIndex = 54
        Me.cbUnitsOfMeasure.Size = New System.Drawing.Size(220, 20)
        '
        'chkP2AProvidesATIS
        '
        Me.chkP2AProvidesATIS.Name = "chkP2AProvidesATIS"
        Me.chkP2AProvidesATIS.TabIndex = 55
        Me.chkP2AProvidesATIS.AutoSize = True
        Me.chkP2AProvidesATIS.Text = "P2A Provides ATIS"
        Me.chkP2AProvidesATIS.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.TabIndex = 56
        Me.GroupBox15.AutoSize = True
        Me.GroupBox15.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox15.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox15.Text = "Tower Radius"
        Me.GroupBox15.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox15.Controls.Add(Me.TableLayoutPanel4)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.TabIndex = 57
        Me.TableLayoutPanel4.AutoSize = True
        Me.TableLayoutPanel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel4.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel4.Controls.Add(Me.Label9, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.txtTowerRadius, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Label34, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.txtDepartureRadius, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.Label35, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.txtApproachRadius, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.Label39, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.txtATCCenterRadius, 1, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.Label40, 0, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.txtControllerNameRadius, 1, 4)
        Me.TableLayoutPanel4.RowCount = 5
        '
        'Label9
        '
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 58
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label9.AutoSize = True
        Me.Label9.Text = "Tower Radius:"
        '
        'Label34
        '
        Me.Label34.Name = "Label34"
        Me.Label34.TabIndex = 59
        Me.Label34.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label34.AutoSize = True
        Me.Label34.Text = "Departure Radius:"
        '
        'Label35
        '
        Me.Label35.Name = "Label35"
        Me.Label35.TabIndex = 60
        Me.Label35.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label35.AutoSize = True
        Me.Label35.Text = "Approach Radius:"
        '
        'Label39
        '
        Me.Label39.Name = "Label39"
        Me.Label39.TabIndex = 61
        Me.Label39.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label39.AutoSize = True
        Me.Label39.Text = "ATC Center Radius:"
        '
        'Label40
        '
        Me.Label40.Name = "Label40"
        Me.Label40.TabIndex = 62
        Me.Label40.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label40.AutoSize = True
        Me.Label40.Text = "Controller Name Radius:"
        '
        'txtTowerRadius
        '
        Me.txtTowerRadius.Name = "txtTowerRadius"
        Me.txtTowerRadius.TabIndex = 63
        Me.txtTowerRadius.Size = New System.Drawing.Size(220, 20)
        '
        'txtDepartureRadius
        '
        Me.txtDepartureRadius.Name = "txtDepartureRadius"
        Me.txtDepartureRadius.TabIndex = 64
        Me.txtDepartureRadius.Size = New System.Drawing.Size(220, 20)
        '
        'txtApproachRadius
        '
        Me.txtApproachRadius.Name = "txtApproachRadius"
        Me.txtApproachRadius.TabIndex = 65
        Me.txtApproachRadius.Size = New System.Drawing.Size(220, 20)
        '
        'txtATCCenterRadius
        '
        Me.txtATCCenterRadius.Name = "txtATCCenterRadius"
        Me.txtATCCenterRadius.TabIndex = 66
        Me.txtATCCenterRadius.Size = New System.Drawing.Size(220, 20)
        '
        'txtControllerNameRadius
        '
        Me.txtControllerNameRadius.Name = "txtControllerNameRadius"
        Me.txtControllerNameRadius.TabIndex = 67
        Me.txtControllerNameRadius.Size = New System.Drawing.Size(220, 20)
        '
        'GroupBox16
        '
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.TabIndex = 68
        Me.GroupBox16.AutoSize = True
        Me.GroupBox16.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox16.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox16.Text = "Allowed Alt Var"
        Me.GroupBox16.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox16.Controls.Add(Me.TableLayoutPanel5)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.TabIndex = 69
        Me.TableLayoutPanel5.AutoSize = True
        Me.TableLayoutPanel5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel5.Controls.Add(Me.Label74, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.txtAllowedAltVar, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label41, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.txtAcceptableVS, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.Label42, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.txtAllowedHeadingVariance, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.Label43, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.txtHeadingWarningInterval, 1, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.Label83, 0, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.txtAltWarningInterval, 1, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label82, 0, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.txtMinEnRouteAGL, 1, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.Label69, 0, 6)
        Me.TableLayoutPanel5.Controls.Add(Me.txtMinApproachAGL, 1, 6)
        Me.TableLayoutPanel5.Controls.Add(Me.Label70, 0, 7)
        Me.TableLayoutPanel5.Controls.Add(Me.txtVFRPatternAGL, 1, 7)
        Me.TableLayoutPanel5.Controls.Add(Me.Label71, 0, 8)
        Me.TableLayoutPanel5.Controls.Add(Me.txtIFRPatternAGL, 1, 8)
        Me.TableLayoutPanel5.Controls.Add(Me.Label72, 0, 9)
        Me.TableLayoutPanel5.Controls.Add(Me.txtAllowedCourseDeviation, 1, 9)
        Me.TableLayoutPanel5.Controls.Add(Me.Label7, 0, 10)
        Me.TableLayoutPanel5.Controls.Add(Me.txtVFRPatternSizeAdjustment, 1, 10)
        Me.TableLayoutPanel5.Controls.Add(Me.Label6, 0, 11)
        Me.TableLayoutPanel5.Controls.Add(Me.txtDirectToPause, 1, 11)
        Me.TableLayoutPanel5.Controls.Add(Me.Label84, 0, 12)
        Me.TableLayoutPanel5.Controls.Add(Me.txtOffCourseWarningInterval, 1, 12)
        Me.TableLayoutPanel5.Controls.Add(Me.numMinChatterPause, 0, 13)
        Me.TableLayoutPanel5.SetColumnSpan(Me.numMinChatterPause, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.txtClimbDescentWarningInterval, 0, 14)
        Me.TableLayoutPanel5.SetColumnSpan(Me.txtClimbDescentWarningInterval, 2)
        Me.TableLayoutPanel5.RowCount = 15
        '
        'Label74
        '
        Me.Label74.Name = "Label74"
        Me.Label74.TabIndex = 70
        Me.Label74.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label74.AutoSize = True
        Me.Label74.Text = "Allowed Alt Var:"
        '
        'Label41
        '
        Me.Label41.Name = "Label41"
        Me.Label41.TabIndex = 71
        Me.Label41.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label41.AutoSize = True
        Me.Label41.Text = "Acceptable VS:"
        '
        'Label42
        '
        Me.Label42.Name = "Label42"
        Me.Label42.TabIndex = 72
        Me.Label42.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label42.AutoSize = True
        Me.Label42.Text = "Allowed Heading Variance:"
        '
        'Label43
        '
        Me.Label43.Name = "Label43"
        Me.Label43.TabIndex = 73
        Me.Label43.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label43.AutoSize = True
        Me.Label43.Text = "Heading Warning Interval:"
        '
        'txtAllowedAltVar
        '
        Me.txtAllowedAltVar.Name = "txtAllowedAltVar"
        Me.txtAllowedAltVar.TabIndex = 74
        Me.txtAllowedAltVar.Size = New System.Drawing.Size(220, 20)
        '
        'txtAcceptableVS
        '
        Me.txtAcceptableVS.Name = "txtAcceptableVS"
        Me.txtAcceptableVS.TabIndex = 75
        Me.txtAcceptableVS.Size = New System.Drawing.Size(220, 20)
        '
        'txtAllowedHeadingVariance
        '
        Me.txtAllowedHeadingVariance.Name = "txtAllowedHeadingVariance"
        Me.txtAllowedHeadingVariance.TabIndex = 76
        Me.txtAllowedHeadingVariance.Size = New System.Drawing.Size(220, 20)
        '
        'txtHeadingWarningInterval
        '
        Me.txtHeadingWarningInterval.Name = "txtHeadingWarningInterval"
        Me.txtHeadingWarningInterval.TabIndex = 77
        Me.txtHeadingWarningInterval.Size = New System.Drawing.Size(220, 20)
        '
        'Label83
        '
        Me.Label83.Name = "Label83"
        Me.Label83.TabIndex = 78
        Me.Label83.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label83.AutoSize = True
        Me.Label83.Text = "Alt Warning Interval:"
        '
        'Label82
        '
        Me.Label82.Name = "Label82"
        Me.Label82.TabIndex = 79
        Me.Label82.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label82.AutoSize = True
        Me.Label82.Text = "Min En Route AGL:"
        '
        'txtAltWarningInterval
        '
        Me.txtAltWarningInterval.Name = "txtAltWarningInterval"
        Me.txtAltWarningInterval.TabIndex = 80
        Me.txtAltWarningInterval.Size = New System.Drawing.Size(220, 20)
        '
        'Label69
        '
        Me.Label69.Name = "Label69"
        Me.Label69.TabIndex = 81
        Me.Label69.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label69.AutoSize = True
        Me.Label69.Text = "Min Approach AGL:"
        '
        'txtMinEnRouteAGL
        '
        Me.txtMinEnRouteAGL.Name = "txtMinEnRouteAGL"
        Me.txtMinEnRouteAGL.TabIndex = 82
        Me.txtMinEnRouteAGL.Size = New System.Drawing.Size(220, 20)
        '
        'Label70
        '
        Me.Label70.Name = "Label70"
        Me.Label70.TabIndex = 83
        Me.Label70.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label70.AutoSize = True
        Me.Label70.Text = "VFR Pattern AGL:"
        '
        'txtMinApproachAGL
        '
        Me.txtMinApproachAGL.Name = "txtMinApproachAGL"
        Me.txtMinApproachAGL.TabIndex = 84
        Me.txtMinApproachAGL.Size = New System.Drawing.Size(220, 20)
        '
        'Label71
        '
        Me.Label71.Name = "Label71"
        Me.Label71.TabIndex = 85
        Me.Label71.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label71.AutoSize = True
        Me.Label71.Text = "IFR Pattern AGL:"
        '
        'txtVFRPatternAGL
        '
        Me.txtVFRPatternAGL.Name = "txtVFRPatternAGL"
        Me.txtVFRPatternAGL.TabIndex = 86
        Me.txtVFRPatternAGL.Size = New System.Drawing.Size(220, 20)
        '
        'Label72
        '
        Me.Label72.Name = "Label72"
        Me.Label72.TabIndex = 87
        Me.Label72.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label72.AutoSize = True
        Me.Label72.Text = "Allowed Course Deviation:"
        '
        'txtIFRPatternAGL
        '
        Me.txtIFRPatternAGL.Name = "txtIFRPatternAGL"
        Me.txtIFRPatternAGL.TabIndex = 88
        Me.txtIFRPatternAGL.Size = New System.Drawing.Size(220, 20)
        '
        'Label7
        '
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 89
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label7.AutoSize = True
        Me.Label7.Text = "VFR Pattern Size Adjustment:"
        '
        'txtAllowedCourseDeviation
        '
        Me.txtAllowedCourseDeviation.Name = "txtAllowedCourseDeviation"
        Me.txtAllowedCourseDeviation.TabIndex = 90
        Me.txtAllowedCourseDeviation.Size = New System.Drawing.Size(220, 20)
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 91
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Text = "Direct To Pause:"
        '
        'txtVFRPatternSizeAdjustment
        '
        Me.txtVFRPatternSizeAdjustment.Name = "txtVFRPatternSizeAdjustment"
        Me.txtVFRPatternSizeAdjustment.TabIndex = 92
        Me.txtVFRPatternSizeAdjustment.Size = New System.Drawing.Size(220, 20)
        '
        'txtDirectToPause
        '
        Me.txtDirectToPause.Name = "txtDirectToPause"
        Me.txtDirectToPause.TabIndex = 93
        Me.txtDirectToPause.Size = New System.Drawing.Size(220, 20)
        '
        'Label84
        '
        Me.Label84.Name = "Label84"
        Me.Label84.TabIndex = 94
        Me.Label84.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label84.AutoSize = True
        Me.Label84.Text = "Off Course Warning Interval:"
        '
        'txtOffCourseWarningInterval
        '
        Me.txtOffCourseWarningInterval.Name = "txtOffCourseWarningInterval"
        Me.txtOffCourseWarningInterval.TabIndex = 95
        Me.txtOffCourseWarningInterval.Size = New System.Drawing.Size(220, 20)
        '
        'GroupBox3
        '
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabIndex = 96
        Me.GroupBox3.AutoSize = True
        Me.GroupBox3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox3.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox3.Text = "Radio Background File Name"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox3.Controls.Add(Me.TableLayoutPanel8)
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.TabIndex = 97
        Me.TableLayoutPanel8.AutoSize = True
        Me.TableLayoutPanel8.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel8.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel8.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.txtRadioBackgroundFileName, 1, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.btnRadioBackgroundFileName, 0, 1)
        Me.TableLayoutPanel8.SetColumnSpan(Me.btnRadioBackgroundFileName, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.Label4, 0, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.numRadioBackgroundVolumePercent, 1, 2)
        Me.TableLayoutPanel8.Controls.Add(Me.btnClearRadioBackgroundFIleName, 0, 3)
        Me.TableLayoutPanel8.SetColumnSpan(Me.btnClearRadioBackgroundFIleName, 2)
        Me.TableLayoutPanel8.RowCount = 4
        '
        'txtRadioBackgroundFileName
        '
        Me.txtRadioBackgroundFileName.Name = "txtRadioBackgroundFileName"
        Me.txtRadioBackgroundFileName.TabIndex = 98
        Me.txtRadioBackgroundFileName.Size = New System.Drawing.Size(220, 20)
        '
        'Label3
        '
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 99
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Text = "Radio Background File Name:"
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 100
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = True
        Me.Label4.Text = "Radio Background Volume Percent:"
        '
        'btnRadioBackgroundFileName
        '
        Me.btnRadioBackgroundFileName.Name = "btnRadioBackgroundFileName"
        Me.btnRadioBackgroundFileName.TabIndex = 101
        Me.btnRadioBackgroundFileName.AutoSize = True
        Me.btnRadioBackgroundFileName.Text = "Radio Background File Name"
        Me.btnRadioBackgroundFileName.UseVisualStyleBackColor = True
        '
        'numRadioBackgroundVolumePercent
        '
        Me.numRadioBackgroundVolumePercent.Name = "numRadioBackgroundVolumePercent"
        Me.numRadioBackgroundVolumePercent.TabIndex = 102
        Me.numRadioBackgroundVolumePercent.Size = New System.Drawing.Size(80, 20)
        Me.numRadioBackgroundVolumePercent.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numRadioBackgroundVolumePercent.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'btnClearRadioBackgroundFIleName
        '
        Me.btnClearRadioBackgroundFIleName.Name = "btnClearRadioBackgroundFIleName"
        Me.btnClearRadioBackgroundFIleName.TabIndex = 103
        Me.btnClearRadioBackgroundFIleName.AutoSize = True
        Me.btnClearRadioBackgroundFIleName.Text = "Clear Radio Background F Ile Name"
        Me.btnClearRadioBackgroundFIleName.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabIndex = 104
        Me.GroupBox6.AutoSize = True
        Me.GroupBox6.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox6.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox6.Text = "Unicom"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox6.Controls.Add(Me.TableLayoutPanel3)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.TabIndex = 105
        Me.TableLayoutPanel3.AutoSize = True
        Me.TableLayoutPanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearUnicom, 0, 0)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearUnicom, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearFSS, 0, 1)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearFSS, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearApproach, 0, 2)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearApproach, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearCenters, 0, 3)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearCenters, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearDeparture, 0, 4)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearDeparture, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearDestTower, 0, 5)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearDestTower, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearDepTower, 0, 6)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearDepTower, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearDestGround, 0, 7)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearDestGround, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearDepGround, 0, 8)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearDepGround, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnApproachAudioFile, 0, 9)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnApproachAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnATCCenterAudioFile, 0, 10)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnATCCenterAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnDepartureAudioFile, 0, 11)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnDepartureAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label47, 0, 12)
        Me.TableLayoutPanel3.Controls.Add(Me.txtApproachAudio, 1, 12)
        Me.TableLayoutPanel3.Controls.Add(Me.Label14, 0, 13)
        Me.TableLayoutPanel3.Controls.Add(Me.txtATCCenterAudio, 1, 13)
        Me.TableLayoutPanel3.Controls.Add(Me.Label15, 0, 14)
        Me.TableLayoutPanel3.Controls.Add(Me.txtDepartureAudio, 1, 14)
        Me.TableLayoutPanel3.Controls.Add(Me.Label16, 0, 15)
        Me.TableLayoutPanel3.Controls.Add(Me.txtClearanceDelAudio, 1, 15)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearanceDelAudioFile, 0, 16)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearanceDelAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label17, 0, 17)
        Me.TableLayoutPanel3.Controls.Add(Me.txtGroundAudio, 1, 17)
        Me.TableLayoutPanel3.Controls.Add(Me.btnGroundAudioFile, 0, 18)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnGroundAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label18, 0, 19)
        Me.TableLayoutPanel3.Controls.Add(Me.txtDestGroundAudio, 1, 19)
        Me.TableLayoutPanel3.Controls.Add(Me.btnDestGroundAudio, 0, 20)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnDestGroundAudio, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label19, 0, 21)
        Me.TableLayoutPanel3.Controls.Add(Me.txtTowerAudio, 1, 21)
        Me.TableLayoutPanel3.Controls.Add(Me.Label37, 0, 22)
        Me.TableLayoutPanel3.Controls.Add(Me.txtDestTowerAudio, 1, 22)
        Me.TableLayoutPanel3.Controls.Add(Me.btnTowerAudioFile, 0, 23)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnTowerAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnDestTowerAudio, 0, 24)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnDestTowerAudio, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.Label38, 0, 25)
        Me.TableLayoutPanel3.Controls.Add(Me.txtFSSAudio, 1, 25)
        Me.TableLayoutPanel3.Controls.Add(Me.Label46, 0, 26)
        Me.TableLayoutPanel3.Controls.Add(Me.txtUnicomAudio, 1, 26)
        Me.TableLayoutPanel3.Controls.Add(Me.btnUnicomAudioFile, 0, 27)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnUnicomAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnFSSAudioFile, 0, 28)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnFSSAudioFile, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.btnClearClrDelivery, 0, 29)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnClearClrDelivery, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.chkFSSActsAsTower, 0, 30)
        Me.TableLayoutPanel3.SetColumnSpan(Me.chkFSSActsAsTower, 2)
        Me.TableLayoutPanel3.RowCount = 31
        '
        'btnClearUnicom
        '
        Me.btnClearUnicom.Name = "btnClearUnicom"
        Me.btnClearUnicom.TabIndex = 106
        Me.btnClearUnicom.AutoSize = True
        Me.btnClearUnicom.Text = "Clear Unicom"
        Me.btnClearUnicom.UseVisualStyleBackColor = True
        '
        'btnClearFSS
        '
        Me.btnClearFSS.Name = "btnClearFSS"
        Me.btnClearFSS.TabIndex = 107
        Me.btnClearFSS.AutoSize = True
        Me.btnClearFSS.Text = "Clear FSS"
        Me.btnClearFSS.UseVisualStyleBackColor = True
        '
        'btnClearApproach
        '
        Me.btnClearApproach.Name = "btnClearApproach"
        Me.btnClearApproach.TabIndex = 108
        Me.btnClearApproach.AutoSize = True
        Me.btnClearApproach.Text = "Clear Approach"
        Me.btnClearApproach.UseVisualStyleBackColor = True
        '
        'btnClearCenters
        '
        Me.btnClearCenters.Name = "btnClearCenters"
        Me.btnClearCenters.TabIndex = 109
        Me.btnClearCenters.AutoSize = True
        Me.btnClearCenters.Text = "Clear Centers"
        Me.btnClearCenters.UseVisualStyleBackColor = True
        '
        'btnClearDeparture
        '
        Me.btnClearDeparture.Name = "btnClearDeparture"
        Me.btnClearDeparture.TabIndex = 110
        Me.btnClearDeparture.AutoSize = True
        Me.btnClearDeparture.Text = "Clear Departure"
        Me.btnClearDeparture.UseVisualStyleBackColor = True
        '
        'btnClearDestTower
        '
        Me.btnClearDestTower.Name = "btnClearDestTower"
        Me.btnClearDestTower.TabIndex = 111
        Me.btnClearDestTower.AutoSize = True
        Me.btnClearDestTower.Text = "Clear Dest Tower"
        Me.btnClearDestTower.UseVisualStyleBackColor = True
        '
        'btnClearDepTower
        '
        Me.btnClearDepTower.Name = "btnClearDepTower"
        Me.btnClearDepTower.TabIndex = 112
        Me.btnClearDepTower.AutoSize = True
        Me.btnClearDepTower.Text = "Clear Dep Tower"
        Me.btnClearDepTower.UseVisualStyleBackColor = True
        '
        'btnClearDestGround
        '
        Me.btnClearDestGround.Name = "btnClearDestGround"
        Me.btnClearDestGround.TabIndex = 113
        Me.btnClearDestGround.AutoSize = True
        Me.btnClearDestGround.Text = "Clear Dest Ground"
        Me.btnClearDestGround.UseVisualStyleBackColor = True
        '
        'btnClearDepGround
        '
        Me.btnClearDepGround.Name = "btnClearDepGround"
        Me.btnClearDepGround.TabIndex = 114
        Me.btnClearDepGround.AutoSize = True
        Me.btnClearDepGround.Text = "Clear Dep Ground"
        Me.btnClearDepGround.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.Name = "Label47"
        Me.Label47.TabIndex = 115
        Me.Label47.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label47.AutoSize = True
        Me.Label47.Text = "Approach Audio:"
        '
        'btnApproachAudioFile
        '
        Me.btnApproachAudioFile.Name = "btnApproachAudioFile"
        Me.btnApproachAudioFile.TabIndex = 116
        Me.btnApproachAudioFile.AutoSize = True
        Me.btnApproachAudioFile.Text = "Approach Audio File"
        Me.btnApproachAudioFile.UseVisualStyleBackColor = True
        '
        'btnATCCenterAudioFile
        '
        Me.btnATCCenterAudioFile.Name = "btnATCCenterAudioFile"
        Me.btnATCCenterAudioFile.TabIndex = 117
        Me.btnATCCenterAudioFile.AutoSize = True
        Me.btnATCCenterAudioFile.Text = "ATC Center Audio File"
        Me.btnATCCenterAudioFile.UseVisualStyleBackColor = True
        '
        'btnDepartureAudioFile
        '
        Me.btnDepartureAudioFile.Name = "btnDepartureAudioFile"
        Me.btnDepartureAudioFile.TabIndex = 118
        Me.btnDepartureAudioFile.AutoSize = True
        Me.btnDepartureAudioFile.Text = "Departure Audio File"
        Me.btnDepartureAudioFile.UseVisualStyleBackColor = True
        '
        'txtApproachAudio
        '
        Me.txtApproachAudio.Name = "txtApproachAudio"
        Me.txtApproachAudio.TabIndex = 119
        Me.txtApproachAudio.Size = New System.Drawing.Size(220, 20)
        '
        'txtATCCenterAudio
        '
        Me.txtATCCenterAudio.Name = "txtATCCenterAudio"
        Me.txtATCCenterAudio.TabIndex = 120
        Me.txtATCCenterAudio.Size = New System.Drawing.Size(220, 20)
        '
        'txtDepartureAudio
        '
        Me.txtDepartureAudio.Name = "txtDepartureAudio"
        Me.txtDepartureAudio.TabIndex = 121
        Me.txtDepartureAudio.Size = New System.Drawing.Size(220, 20)
        '
        'Label14
        '
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 122
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label14.AutoSize = True
        Me.Label14.Text = "ATC Center Audio:"
        '
        'Label15
        '
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 123
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label15.AutoSize = True
        Me.Label15.Text = "Departure Audio:"
        '
        'Label16
        '
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 124
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label16.AutoSize = True
        Me.Label16.Text = "Clearance Del Audio:"
        '
        'Label17
        '
        Me.Label17.Name = "Label17"
        Me.Label17.TabIndex = 125
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label17.AutoSize = True
        Me.Label17.Text = "Ground Audio:"
        '
        'Label18
        '
        Me.Label18.Name = "Label18"
        Me.Label18.TabIndex = 126
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label18.AutoSize = True
        Me.Label18.Text = "Dest Ground Audio:"
        '
        'Label19
        '
        Me.Label19.Name = "Label19"
        Me.Label19.TabIndex = 127
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label19.AutoSize = True
        Me.Label19.Text = "Tower Audio:"
        '
        'txtClearanceDelAudio
        '
        Me.txtClearanceDelAudio.Name = "txtClearanceDelAudio"
        Me.txtClearanceDelAudio.TabIndex = 128
        Me.txtClearanceDelAudio.Size = New System.Drawing.Size(220, 20)
        '
        'btnClearanceDelAudioFile
        '
        Me.btnClearanceDelAudioFile.Name = "btnClearanceDelAudioFile"
        Me.btnClearanceDelAudioFile.TabIndex = 129
        Me.btnClearanceDelAudioFile.AutoSize = True
        Me.btnClearanceDelAudioFile.Text = "Clearance Del Audio File"
        Me.btnClearanceDelAudioFile.UseVisualStyleBackColor = True
        '
        'Label37
        '
        Me.Label37.Name = "Label37"
        Me.Label37.TabIndex = 130
        Me.Label37.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label37.AutoSize = True
        Me.Label37.Text = "Dest Tower Audio:"
        '
        'txtGroundAudio
        '
        Me.txtGroundAudio.Name = "txtGroundAudio"
        Me.txtGroundAudio.TabIndex = 131
        Me.txtGroundAudio.Size = New System.Drawing.Size(220, 20)
        '
        'btnGroundAudioFile
        '
        Me.btnGroundAudioFile.Name = "btnGroundAudioFile"
        Me.btnGroundAudioFile.TabIndex = 132
        Me.btnGroundAudioFile.AutoSize = True
        Me.btnGroundAudioFile.Text = "Ground Audio File"
        Me.btnGroundAudioFile.UseVisualStyleBackColor = True
        '
        'txtDestGroundAudio
        '
        Me.txtDestGroundAudio.Name = "txtDestGroundAudio"
        Me.txtDestGroundAudio.TabIndex = 133
        Me.txtDestGroundAudio.Size = New System.Drawing.Size(220, 20)
        '
        'btnDestGroundAudio
        '
        Me.btnDestGroundAudio.Name = "btnDestGroundAudio"
        Me.btnDestGroundAudio.TabIndex = 134
        Me.btnDestGroundAudio.AutoSize = True
        Me.btnDestGroundAudio.Text = "Dest Ground Audio"
        Me.btnDestGroundAudio.UseVisualStyleBackColor = True
        '
        'Label38
        '
        Me.Label38.Name = "Label38"
        Me.Label38.TabIndex = 135
        Me.Label38.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label38.AutoSize = True
        Me.Label38.Text = "FSS Audio:"
        '
        'txtTowerAudio
        '
        Me.txtTowerAudio.Name = "txtTowerAudio"
        Me.txtTowerAudio.TabIndex = 136
        Me.txtTowerAudio.Size = New System.Drawing.Size(220, 20)
        '
        'txtDestTowerAudio
        '
        Me.txtDestTowerAudio.Name = "txtDestTowerAudio"
        Me.txtDestTowerAudio.TabIndex = 137
        Me.txtDestTowerAudio.Size = New System.Drawing.Size(220, 20)
        '
        'btnTowerAudioFile
        '
        Me.btnTowerAudioFile.Name = "btnTowerAudioFile"
        Me.btnTowerAudioFile.TabIndex = 138
        Me.btnTowerAudioFile.AutoSize = True
        Me.btnTowerAudioFile.Text = "Tower Audio File"
        Me.btnTowerAudioFile.UseVisualStyleBackColor = True
        '
        'btnDestTowerAudio
        '
        Me.btnDestTowerAudio.Name = "btnDestTowerAudio"
        Me.btnDestTowerAudio.TabIndex = 139
        Me.btnDestTowerAudio.AutoSize = True
        Me.btnDestTowerAudio.Text = "Dest Tower Audio"
        Me.btnDestTowerAudio.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.Name = "Label46"
        Me.Label46.TabIndex = 140
        Me.Label46.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label46.AutoSize = True
        Me.Label46.Text = "Unicom Audio:"
        '
        'txtFSSAudio
        '
        Me.txtFSSAudio.Name = "txtFSSAudio"
        Me.txtFSSAudio.TabIndex = 141
        Me.txtFSSAudio.Size = New System.Drawing.Size(220, 20)
        '
        'txtUnicomAudio
        '
        Me.txtUnicomAudio.Name = "txtUnicomAudio"
        Me.txtUnicomAudio.TabIndex = 142
        Me.txtUnicomAudio.Size = New System.Drawing.Size(220, 20)
        '
        'btnUnicomAudioFile
        '
        Me.btnUnicomAudioFile.Name = "btnUnicomAudioFile"
        Me.btnUnicomAudioFile.TabIndex = 143
        Me.btnUnicomAudioFile.AutoSize = True
        Me.btnUnicomAudioFile.Text = "Unicom Audio File"
        Me.btnUnicomAudioFile.UseVisualStyleBackColor = True
        '
        'btnFSSAudioFile
        '
        Me.btnFSSAudioFile.Name = "btnFSSAudioFile"
        Me.btnFSSAudioFile.TabIndex = 144
        Me.btnFSSAudioFile.AutoSize = True
        Me.btnFSSAudioFile.Text = "FSS Audio File"
        Me.btnFSSAudioFile.UseVisualStyleBackColor = True
        '
        'btnClearClrDelivery
        '
        Me.btnClearClrDelivery.Name = "btnClearClrDelivery"
        Me.btnClearClrDelivery.TabIndex = 145
        Me.btnClearClrDelivery.AutoSize = True
        Me.btnClearClrDelivery.Text = "Clear Clr Delivery"
        Me.btnClearClrDelivery.UseVisualStyleBackColor = True
        '
        'GroupBox22
        '
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.TabIndex = 146
        Me.GroupBox22.AutoSize = True
        Me.GroupBox22.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox22.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox22.Text = ""
        Dim flowGroupBox22 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox22.AutoSize = True
        flowGroupBox22.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox22.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox22.Location = New System.Drawing.Point(6, 19)
        flowGroupBox22.Name = "flowGroupBox22"
        flowGroupBox22.WrapContents = False
        Me.GroupBox22.Controls.Add(flowGroupBox22)
        '
        'GroupBox24
        '
        Me.GroupBox24.Name = "GroupBox24"
        Me.GroupBox24.TabIndex = 147
        Me.GroupBox24.AutoSize = True
        Me.GroupBox24.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox24.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox24.Text = "Use Controller Folders"
        Dim flowGroupBox24 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox24.AutoSize = True
        flowGroupBox24.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox24.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox24.Location = New System.Drawing.Point(6, 19)
        flowGroupBox24.Name = "flowGroupBox24"
        flowGroupBox24.WrapContents = False
        Me.GroupBox24.Controls.Add(flowGroupBox24)
        flowGroupBox24.Controls.Add(Me.rbUseControllerFolders)
        flowGroupBox24.Controls.Add(Me.rbUseAirportChatterFolders)
        flowGroupBox24.Controls.Add(Me.rbUseCountryChatterFolders)
        flowGroupBox24.Controls.Add(Me.rbUseDesignatedChatterFiles)
        flowGroupBox24.Controls.Add(Me.chkPlayChatter)
        flowGroupBox24.Controls.Add(Me.Label8)
        flowGroupBox24.Controls.Add(Me.numMaxChatterPause)
        flowGroupBox24.Controls.Add(Me.chkRandomizeChatterOrder)
        flowGroupBox24.Controls.Add(Me.btnRootATCChatterFolder)
        flowGroupBox24.Controls.Add(Me.txtRootATCChatterFolder)
        flowGroupBox24.Controls.Add(Me.btnClearRootFolder)
        '
        'rbUseControllerFolders
        '
        Me.rbUseControllerFolders.Name = "rbUseControllerFolders"
        Me.rbUseControllerFolders.TabIndex = 148
        Me.rbUseControllerFolders.AutoSize = True
        Me.rbUseControllerFolders.Text = "Use Controller Folders"
        Me.rbUseControllerFolders.UseVisualStyleBackColor = True
        '
        'rbUseAirportChatterFolders
        '
        Me.rbUseAirportChatterFolders.Name = "rbUseAirportChatterFolders"
        Me.rbUseAirportChatterFolders.TabIndex = 149
        Me.rbUseAirportChatterFolders.AutoSize = True
        Me.rbUseAirportChatterFolders.Text = "Use Airport Chatter Folders"
        Me.rbUseAirportChatterFolders.UseVisualStyleBackColor = True
        '
        'rbUseCountryChatterFolders
        '
        Me.rbUseCountryChatterFolders.Name = "rbUseCountryChatterFolders"
        Me.rbUseCountryChatterFolders.TabIndex = 150
        Me.rbUseCountryChatterFolders.AutoSize = True
        Me.rbUseCountryChatterFolders.Text = "Use Country Chatter Folders"
        Me.rbUseCountryChatterFolders.UseVisualStyleBackColor = True
        '
        'rbUseDesignatedChatterFiles
        '
        Me.rbUseDesignatedChatterFiles.Name = "rbUseDesignatedChatterFiles"
        Me.rbUseDesignatedChatterFiles.TabIndex = 151
        Me.rbUseDesignatedChatterFiles.AutoSize = True
        Me.rbUseDesignatedChatterFiles.Text = "Use Designated Chatter Files"
        Me.rbUseDesignatedChatterFiles.UseVisualStyleBackColor = True
        '
        'chkPlayChatter
        '
        Me.chkPlayChatter.Name = "chkPlayChatter"
        Me.chkPlayChatter.TabIndex = 152
        Me.chkPlayChatter.AutoSize = True
        Me.chkPlayChatter.Text = "Play Chatter"
        Me.chkPlayChatter.UseVisualStyleBackColor = True
        '
        'numMaxChatterPause
        '
        Me.numMaxChatterPause.Name = "numMaxChatterPause"
        Me.numMaxChatterPause.TabIndex = 153
        Me.numMaxChatterPause.Size = New System.Drawing.Size(80, 20)
        Me.numMaxChatterPause.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numMaxChatterPause.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkRandomizeChatterOrder
        '
        Me.chkRandomizeChatterOrder.Name = "chkRandomizeChatterOrder"
        Me.chkRandomizeChatterOrder.TabIndex = 154
        Me.chkRandomizeChatterOrder.AutoSize = True
        Me.chkRandomizeChatterOrder.Text = "Randomize Chatter Order"
        Me.chkRandomizeChatterOrder.UseVisualStyleBackColor = True
        '
        'btnRootATCChatterFolder
        '
        Me.btnRootATCChatterFolder.Name = "btnRootATCChatterFolder"
        Me.btnRootATCChatterFolder.TabIndex = 155
        Me.btnRootATCChatterFolder.AutoSize = True
        Me.btnRootATCChatterFolder.Text = "Root ATC Chatter Folder"
        Me.btnRootATCChatterFolder.UseVisualStyleBackColor = True
        '
        'txtRootATCChatterFolder
        '
        Me.txtRootATCChatterFolder.Name = "txtRootATCChatterFolder"
        Me.txtRootATCChatterFolder.TabIndex = 156
        Me.txtRootATCChatterFolder.Size = New System.Drawing.Size(220, 20)
        '
        'btnClearRootFolder
        '
        Me.btnClearRootFolder.Name = "btnClearRootFolder"
        Me.btnClearRootFolder.TabIndex = 157
        Me.btnClearRootFolder.AutoSize = True
        Me.btnClearRootFolder.Text = "Clear Root Folder"
        Me.btnClearRootFolder.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 158
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label8.AutoSize = True
        Me.Label8.Text = "Max Chatter Pause:"
        '
        'GroupBox12
        '
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabIndex = 159
        Me.GroupBox12.AutoSize = True
        Me.GroupBox12.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox12.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox12.Text = "Radio"
        Dim flowGroupBox12 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox12.AutoSize = True
        flowGroupBox12.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox12.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox12.Location = New System.Drawing.Point(6, 19)
        flowGroupBox12.Name = "flowGroupBox12"
        flowGroupBox12.WrapContents = False
        Me.GroupBox12.Controls.Add(flowGroupBox12)
        flowGroupBox12.Controls.Add(Me.btnRadioTest)
        '
        'btnRadioTest
        '
        Me.btnRadioTest.Name = "btnRadioTest"
        Me.btnRadioTest.TabIndex = 160
        Me.btnRadioTest.AutoSize = True
        Me.btnRadioTest.Text = "Radio Test"
        Me.btnRadioTest.UseVisualStyleBackColor = True
        '
        'GroupBox58
        '
        Me.GroupBox58.Name = "GroupBox58"
        Me.GroupBox58.TabIndex = 161
        Me.GroupBox58.AutoSize = True
        Me.GroupBox58.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox58.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox58.Text = "FSS"
        Dim flowGroupBox58 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox58.AutoSize = True
        flowGroupBox58.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox58.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox58.Location = New System.Drawing.Point(6, 19)
        flowGroupBox58.Name = "flowGroupBox58"
        flowGroupBox58.WrapContents = False
        Me.GroupBox58.Controls.Add(flowGroupBox58)
        flowGroupBox58.Controls.Add(Me.btnTstFSS)
        flowGroupBox58.Controls.Add(Me.Label62)
        flowGroupBox58.Controls.Add(Me.cbFSSVoices)
        flowGroupBox58.Controls.Add(Me.numSpeedFSS)
        flowGroupBox58.Controls.Add(Me.btnClearVoiceFSS)
        '
        'btnTstFSS
        '
        Me.btnTstFSS.Name = "btnTstFSS"
        Me.btnTstFSS.TabIndex = 162
        Me.btnTstFSS.AutoSize = True
        Me.btnTstFSS.Text = "Tst FSS"
        Me.btnTstFSS.UseVisualStyleBackColor = True
        '
        'cbFSSVoices
        '
        Me.cbFSSVoices.Name = "cbFSSVoices"
        Me.cbFSSVoices.TabIndex = 163
        Me.cbFSSVoices.Size = New System.Drawing.Size(220, 20)
        '
        'numSpeedFSS
        '
        Me.numSpeedFSS.Name = "numSpeedFSS"
        Me.numSpeedFSS.TabIndex = 164
        Me.numSpeedFSS.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedFSS.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedFSS.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'Label62
        '
        Me.Label62.Name = "Label62"
        Me.Label62.TabIndex = 165
        Me.Label62.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label62.AutoSize = True
        Me.Label62.Text = "FSS Voices:"
        '
        'GroupBox57
        '
        Me.GroupBox57.Name = "GroupBox57"
        Me.GroupBox57.TabIndex = 166
        Me.GroupBox57.AutoSize = True
        Me.GroupBox57.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox57.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox57.Text = "Unicom"
        Dim flowGroupBox57 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox57.AutoSize = True
        flowGroupBox57.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox57.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox57.Location = New System.Drawing.Point(6, 19)
        flowGroupBox57.Name = "flowGroupBox57"
        flowGroupBox57.WrapContents = False
        Me.GroupBox57.Controls.Add(flowGroupBox57)
        flowGroupBox57.Controls.Add(Me.btnTstUnicom)
        flowGroupBox57.Controls.Add(Me.Label53)
        flowGroupBox57.Controls.Add(Me.cbUnicomVoices)
        flowGroupBox57.Controls.Add(Me.numSpeedUnicom)
        flowGroupBox57.Controls.Add(Me.btnClearVoiceUnicom)
        '
        'btnTstUnicom
        '
        Me.btnTstUnicom.Name = "btnTstUnicom"
        Me.btnTstUnicom.TabIndex = 167
        Me.btnTstUnicom.AutoSize = True
        Me.btnTstUnicom.Text = "Tst Unicom"
        Me.btnTstUnicom.UseVisualStyleBackColor = True
        '
        'cbUnicomVoices
        '
        Me.cbUnicomVoices.Name = "cbUnicomVoices"
        Me.cbUnicomVoices.TabIndex = 168
        Me.cbUnicomVoices.Size = New System.Drawing.Size(220, 20)
        '
        'Label53
        '
        Me.Label53.Name = "Label53"
        Me.Label53.TabIndex = 169
        Me.Label53.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label53.AutoSize = True
        Me.Label53.Text = "Unicom Voices:"
        '
        'numSpeedUnicom
        '
        Me.numSpeedUnicom.Name = "numSpeedUnicom"
        Me.numSpeedUnicom.TabIndex = 170
        Me.numSpeedUnicom.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedUnicom.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedUnicom.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'GroupBox56
        '
        Me.GroupBox56.Name = "GroupBox56"
        Me.GroupBox56.TabIndex = 171
        Me.GroupBox56.AutoSize = True
        Me.GroupBox56.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox56.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox56.Text = "Dest Tower Voice"
        Dim flowGroupBox56 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox56.AutoSize = True
        flowGroupBox56.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox56.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox56.Location = New System.Drawing.Point(6, 19)
        flowGroupBox56.Name = "flowGroupBox56"
        flowGroupBox56.WrapContents = False
        Me.GroupBox56.Controls.Add(flowGroupBox56)
        flowGroupBox56.Controls.Add(Me.Label78)
        flowGroupBox56.Controls.Add(Me.cbDestTowerVoice)
        flowGroupBox56.Controls.Add(Me.numSpeedDestTower)
        flowGroupBox56.Controls.Add(Me.btnTestDestTower)
        flowGroupBox56.Controls.Add(Me.btnClearVoiceDestTwr)
        flowGroupBox56.Controls.Add(Me.btnClearVoiceDestGnd)
        '
        'cbDestTowerVoice
        '
        Me.cbDestTowerVoice.Name = "cbDestTowerVoice"
        Me.cbDestTowerVoice.TabIndex = 172
        Me.cbDestTowerVoice.Size = New System.Drawing.Size(220, 20)
        '
        'Label78
        '
        Me.Label78.Name = "Label78"
        Me.Label78.TabIndex = 173
        Me.Label78.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label78.AutoSize = True
        Me.Label78.Text = "Dest Tower Voice:"
        '
        'numSpeedDestTower
        '
        Me.numSpeedDestTower.Name = "numSpeedDestTower"
        Me.numSpeedDestTower.TabIndex = 174
        Me.numSpeedDestTower.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedDestTower.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedDestTower.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'btnTestDestTower
        '
        Me.btnTestDestTower.Name = "btnTestDestTower"
        Me.btnTestDestTower.TabIndex = 175
        Me.btnTestDestTower.AutoSize = True
        Me.btnTestDestTower.Text = "Test Dest Tower"
        Me.btnTestDestTower.UseVisualStyleBackColor = True
        '
        'GroupBox55
        '
        Me.GroupBox55.Name = "GroupBox55"
        Me.GroupBox55.TabIndex = 176
        Me.GroupBox55.AutoSize = True
        Me.GroupBox55.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox55.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox55.Text = "Dest Ground Voice"
        Dim flowGroupBox55 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox55.AutoSize = True
        flowGroupBox55.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox55.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox55.Location = New System.Drawing.Point(6, 19)
        flowGroupBox55.Name = "flowGroupBox55"
        flowGroupBox55.WrapContents = False
        Me.GroupBox55.Controls.Add(flowGroupBox55)
        flowGroupBox55.Controls.Add(Me.Label29)
        flowGroupBox55.Controls.Add(Me.cbDestGroundVoice)
        flowGroupBox55.Controls.Add(Me.btnTestDestGround)
        flowGroupBox55.Controls.Add(Me.numSpeedDestGround)
        '
        'cbDestGroundVoice
        '
        Me.cbDestGroundVoice.Name = "cbDestGroundVoice"
        Me.cbDestGroundVoice.TabIndex = 177
        Me.cbDestGroundVoice.Size = New System.Drawing.Size(220, 20)
        '
        'Label29
        '
        Me.Label29.Name = "Label29"
        Me.Label29.TabIndex = 178
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label29.AutoSize = True
        Me.Label29.Text = "Dest Ground Voice:"
        '
        'btnTestDestGround
        '
        Me.btnTestDestGround.Name = "btnTestDestGround"
        Me.btnTestDestGround.TabIndex = 179
        Me.btnTestDestGround.AutoSize = True
        Me.btnTestDestGround.Text = "Test Dest Ground"
        Me.btnTestDestGround.UseVisualStyleBackColor = True
        '
        'numSpeedDestGround
        '
        Me.numSpeedDestGround.Name = "numSpeedDestGround"
        Me.numSpeedDestGround.TabIndex = 180
        Me.numSpeedDestGround.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedDestGround.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedDestGround.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'GroupBox54
        '
        Me.GroupBox54.Name = "GroupBox54"
        Me.GroupBox54.TabIndex = 181
        Me.GroupBox54.AutoSize = True
        Me.GroupBox54.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox54.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox54.Text = "Approach"
        Dim flowGroupBox54 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox54.AutoSize = True
        flowGroupBox54.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox54.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox54.Location = New System.Drawing.Point(6, 19)
        flowGroupBox54.Name = "flowGroupBox54"
        flowGroupBox54.WrapContents = False
        Me.GroupBox54.Controls.Add(flowGroupBox54)
        flowGroupBox54.Controls.Add(Me.btnTstApproach)
        flowGroupBox54.Controls.Add(Me.Label61)
        flowGroupBox54.Controls.Add(Me.cbApproachVoice)
        flowGroupBox54.Controls.Add(Me.numSpeedApproach)
        flowGroupBox54.Controls.Add(Me.btnClearVoiceApproach)
        '
        'btnTstApproach
        '
        Me.btnTstApproach.Name = "btnTstApproach"
        Me.btnTstApproach.TabIndex = 182
        Me.btnTstApproach.AutoSize = True
        Me.btnTstApproach.Text = "Tst Approach"
        Me.btnTstApproach.UseVisualStyleBackColor = True
        '
        'cbApproachVoice
        '
        Me.cbApproachVoice.Name = "cbApproachVoice"
        Me.cbApproachVoice.TabIndex = 183
        Me.cbApproachVoice.Size = New System.Drawing.Size(220, 20)
        '
        'Label61
        '
        Me.Label61.Name = "Label61"
        Me.Label61.TabIndex = 184
        Me.Label61.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label61.AutoSize = True
        Me.Label61.Text = "Approach Voice:"
        '
        'numSpeedApproach
        '
        Me.numSpeedApproach.Name = "numSpeedApproach"
        Me.numSpeedApproach.TabIndex = 185
        Me.numSpeedApproach.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedApproach.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedApproach.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'GroupBox53
        '
        Me.GroupBox53.Name = "GroupBox53"
        Me.GroupBox53.TabIndex = 186
        Me.GroupBox53.AutoSize = True
        Me.GroupBox53.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox53.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox53.Text = "ATC Center 4 Voice"
        Dim flowGroupBox53 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox53.AutoSize = True
        flowGroupBox53.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox53.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox53.Location = New System.Drawing.Point(6, 19)
        flowGroupBox53.Name = "flowGroupBox53"
        flowGroupBox53.WrapContents = False
        Me.GroupBox53.Controls.Add(flowGroupBox53)
        flowGroupBox53.Controls.Add(Me.Label54)
        flowGroupBox53.Controls.Add(Me.cbATCCenter4Voice)
        flowGroupBox53.Controls.Add(Me.btnTstATCCtr4)
        flowGroupBox53.Controls.Add(Me.numSpeedATCCtr4)
        flowGroupBox53.Controls.Add(Me.btnClearVoiceATCCtr4)
        flowGroupBox53.Controls.Add(Me.btnClearVoiceATCCtr3)
        flowGroupBox53.Controls.Add(Me.btnClearVoiceATCCtr2)
        flowGroupBox53.Controls.Add(Me.btnClearVoiceATCCtr1)
        '
        'cbATCCenter4Voice
        '
        Me.cbATCCenter4Voice.Name = "cbATCCenter4Voice"
        Me.cbATCCenter4Voice.TabIndex = 187
        Me.cbATCCenter4Voice.Size = New System.Drawing.Size(220, 20)
        '
        'btnTstATCCtr4
        '
        Me.btnTstATCCtr4.Name = "btnTstATCCtr4"
        Me.btnTstATCCtr4.TabIndex = 188
        Me.btnTstATCCtr4.AutoSize = True
        Me.btnTstATCCtr4.Text = "Tst ATC Ctr 4"
        Me.btnTstATCCtr4.UseVisualStyleBackColor = True
        '
        'Label54
        '
        Me.Label54.Name = "Label54"
        Me.Label54.TabIndex = 189
        Me.Label54.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label54.AutoSize = True
        Me.Label54.Text = "ATC Center 4 Voice:"
        '
        'numSpeedATCCtr4
        '
        Me.numSpeedATCCtr4.Name = "numSpeedATCCtr4"
        Me.numSpeedATCCtr4.TabIndex = 190
        Me.numSpeedATCCtr4.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedATCCtr4.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedATCCtr4.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'GroupBox52
        '
        Me.GroupBox52.Name = "GroupBox52"
        Me.GroupBox52.TabIndex = 191
        Me.GroupBox52.AutoSize = True
        Me.GroupBox52.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox52.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox52.Text = "ATC Center 3 Voice"
        Dim flowGroupBox52 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox52.AutoSize = True
        flowGroupBox52.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox52.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox52.Location = New System.Drawing.Point(6, 19)
        flowGroupBox52.Name = "flowGroupBox52"
        flowGroupBox52.WrapContents = False
        Me.GroupBox52.Controls.Add(flowGroupBox52)
        flowGroupBox52.Controls.Add(Me.Label56)
        flowGroupBox52.Controls.Add(Me.cbATCCenter3Voice)
        flowGroupBox52.Controls.Add(Me.btnTstATCCtr3)
        flowGroupBox52.Controls.Add(Me.numSpeedATCCtr3)
        '
        'cbATCCenter3Voice
        '
        Me.cbATCCenter3Voice.Name = "cbATCCenter3Voice"
        Me.cbATCCenter3Voice.TabIndex = 192
        Me.cbATCCenter3Voice.Size = New System.Drawing.Size(220, 20)
        '
        'Label56
        '
        Me.Label56.Name = "Label56"
        Me.Label56.TabIndex = 193
        Me.Label56.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label56.AutoSize = True
        Me.Label56.Text = "ATC Center 3 Voice:"
        '
        'btnTstATCCtr3
        '
        Me.btnTstATCCtr3.Name = "btnTstATCCtr3"
        Me.btnTstATCCtr3.TabIndex = 194
        Me.btnTstATCCtr3.AutoSize = True
        Me.btnTstATCCtr3.Text = "Tst ATC Ctr 3"
        Me.btnTstATCCtr3.UseVisualStyleBackColor = True
        '
        'numSpeedATCCtr3
        '
        Me.numSpeedATCCtr3.Name = "numSpeedATCCtr3"
        Me.numSpeedATCCtr3.TabIndex = 195
        Me.numSpeedATCCtr3.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedATCCtr3.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedATCCtr3.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'GroupBox51
        '
        Me.GroupBox51.Name = "GroupBox51"
        Me.GroupBox51.TabIndex = 196
        Me.GroupBox51.AutoSize = True
        Me.GroupBox51.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox51.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox51.Text = "ATC Center 2 Voice"
        Dim flowGroupBox51 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox51.AutoSize = True
        flowGroupBox51.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox51.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox51.Location = New System.Drawing.Point(6, 19)
        flowGroupBox51.Name = "flowGroupBox51"
        flowGroupBox51.WrapContents = False
        Me.GroupBox51.Controls.Add(flowGroupBox51)
        flowGroupBox51.Controls.Add(Me.Label60)
        flowGroupBox51.Controls.Add(Me.cbATCCenter2Voice)
        flowGroupBox51.Controls.Add(Me.numSpeedATCCtr2)
        flowGroupBox51.Controls.Add(Me.btnTstATCCtr2)
        '
        'cbATCCenter2Voice
        '
        Me.cbATCCenter2Voice.Name = "cbATCCenter2Voice"
        Me.cbATCCenter2Voice.TabIndex = 197
        Me.cbATCCenter2Voice.Size = New System.Drawing.Size(220, 20)
        '
        'Label60
        '
        Me.Label60.Name = "Label60"
        Me.Label60.TabIndex = 198
        Me.Label60.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label60.AutoSize = True
        Me.Label60.Text = "ATC Center 2 Voice:"
        '
        'numSpeedATCCtr2
        '
        Me.numSpeedATCCtr2.Name = "numSpeedATCCtr2"
        Me.numSpeedATCCtr2.TabIndex = 199
        Me.numSpeedATCCtr2.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedATCCtr2.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedATCCtr2.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'btnTstATCCtr2
        '
        Me.btnTstATCCtr2.Name = "btnTstATCCtr2"
        Me.btnTstATCCtr2.TabIndex = 200
        Me.btnTstATCCtr2.AutoSize = True
        Me.btnTstATCCtr2.Text = "Tst ATC Ctr 2"
        Me.btnTstATCCtr2.UseVisualStyleBackColor = True
        '
        'GroupBox50
        '
        Me.GroupBox50.Name = "GroupBox50"
        Me.GroupBox50.TabIndex = 201
        Me.GroupBox50.AutoSize = True
        Me.GroupBox50.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox50.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox50.Text = "ATC Center 1 Voice"
        Dim flowGroupBox50 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox50.AutoSize = True
        flowGroupBox50.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox50.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox50.Location = New System.Drawing.Point(6, 19)
        flowGroupBox50.Name = "flowGroupBox50"
        flowGroupBox50.WrapContents = False
        Me.GroupBox50.Controls.Add(flowGroupBox50)
        flowGroupBox50.Controls.Add(Me.Label59)
        flowGroupBox50.Controls.Add(Me.cbATCCenter1Voice)
        flowGroupBox50.Controls.Add(Me.numSpeedATCCtr1)
        flowGroupBox50.Controls.Add(Me.btnTstATCCtr1)
        '
        'cbATCCenter1Voice
        '
        Me.cbATCCenter1Voice.Name = "cbATCCenter1Voice"
        Me.cbATCCenter1Voice.TabIndex = 202
        Me.cbATCCenter1Voice.Size = New System.Drawing.Size(220, 20)
        '
        'Label59
        '
        Me.Label59.Name = "Label59"
        Me.Label59.TabIndex = 203
        Me.Label59.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label59.AutoSize = True
        Me.Label59.Text = "ATC Center 1 Voice:"
        '
        'numSpeedATCCtr1
        '
        Me.numSpeedATCCtr1.Name = "numSpeedATCCtr1"
        Me.numSpeedATCCtr1.TabIndex = 204
        Me.numSpeedATCCtr1.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedATCCtr1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedATCCtr1.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'btnTstATCCtr1
        '
        Me.btnTstATCCtr1.Name = "btnTstATCCtr1"
        Me.btnTstATCCtr1.TabIndex = 205
        Me.btnTstATCCtr1.AutoSize = True
        Me.btnTstATCCtr1.Text = "Tst ATC Ctr 1"
        Me.btnTstATCCtr1.UseVisualStyleBackColor = True
        '
        'GroupBox49
        '
        Me.GroupBox49.Name = "GroupBox49"
        Me.GroupBox49.TabIndex = 206
        Me.GroupBox49.AutoSize = True
        Me.GroupBox49.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox49.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox49.Text = "Speed Departure"
        Dim flowGroupBox49 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox49.AutoSize = True
        flowGroupBox49.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox49.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox49.Location = New System.Drawing.Point(6, 19)
        flowGroupBox49.Name = "flowGroupBox49"
        flowGroupBox49.WrapContents = False
        Me.GroupBox49.Controls.Add(flowGroupBox49)
        flowGroupBox49.Controls.Add(Me.Label58)
        flowGroupBox49.Controls.Add(Me.numSpeedDeparture)
        flowGroupBox49.Controls.Add(Me.btnTstDeparture)
        flowGroupBox49.Controls.Add(Me.cbDepartureVoice)
        flowGroupBox49.Controls.Add(Me.btnClearVoiceDeparture)
        flowGroupBox49.Controls.Add(Me.btnClearVoiceDepartureGnd)
        '
        'numSpeedDeparture
        '
        Me.numSpeedDeparture.Name = "numSpeedDeparture"
        Me.numSpeedDeparture.TabIndex = 207
        Me.numSpeedDeparture.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedDeparture.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedDeparture.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'btnTstDeparture
        '
        Me.btnTstDeparture.Name = "btnTstDeparture"
        Me.btnTstDeparture.TabIndex = 208
        Me.btnTstDeparture.AutoSize = True
        Me.btnTstDeparture.Text = "Tst Departure"
        Me.btnTstDeparture.UseVisualStyleBackColor = True
        '
        'Label58
        '
        Me.Label58.Name = "Label58"
        Me.Label58.TabIndex = 209
        Me.Label58.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label58.AutoSize = True
        Me.Label58.Text = "Speed Departure:"
        '
        'cbDepartureVoice
        '
        Me.cbDepartureVoice.Name = "cbDepartureVoice"
        Me.cbDepartureVoice.TabIndex = 210
        Me.cbDepartureVoice.Size = New System.Drawing.Size(220, 20)
        '
        'GroupBox48
        '
        Me.GroupBox48.Name = "GroupBox48"
        Me.GroupBox48.TabIndex = 211
        Me.GroupBox48.AutoSize = True
        Me.GroupBox48.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox48.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox48.Text = "Tower Voice"
        Dim flowGroupBox48 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox48.AutoSize = True
        flowGroupBox48.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox48.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox48.Location = New System.Drawing.Point(6, 19)
        flowGroupBox48.Name = "flowGroupBox48"
        flowGroupBox48.WrapContents = False
        Me.GroupBox48.Controls.Add(flowGroupBox48)
        flowGroupBox48.Controls.Add(Me.Label57)
        flowGroupBox48.Controls.Add(Me.cbTowerVoice)
        flowGroupBox48.Controls.Add(Me.btnTstTower)
        flowGroupBox48.Controls.Add(Me.numSpeedTower)
        '
        'cbTowerVoice
        '
        Me.cbTowerVoice.Name = "cbTowerVoice"
        Me.cbTowerVoice.TabIndex = 212
        Me.cbTowerVoice.Size = New System.Drawing.Size(220, 20)
        '
        'btnTstTower
        '
        Me.btnTstTower.Name = "btnTstTower"
        Me.btnTstTower.TabIndex = 213
        Me.btnTstTower.AutoSize = True
        Me.btnTstTower.Text = "Tst Tower"
        Me.btnTstTower.UseVisualStyleBackColor = True
        '
        'Label57
        '
        Me.Label57.Name = "Label57"
        Me.Label57.TabIndex = 214
        Me.Label57.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label57.AutoSize = True
        Me.Label57.Text = "Tower Voice:"
        '
        'numSpeedTower
        '
        Me.numSpeedTower.Name = "numSpeedTower"
        Me.numSpeedTower.TabIndex = 215
        Me.numSpeedTower.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedTower.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedTower.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'GroupBox47
        '
        Me.GroupBox47.Name = "GroupBox47"
        Me.GroupBox47.TabIndex = 216
        Me.GroupBox47.AutoSize = True
        Me.GroupBox47.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox47.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox47.Text = "Ground Voice"
        Dim flowGroupBox47 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox47.AutoSize = True
        flowGroupBox47.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox47.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox47.Location = New System.Drawing.Point(6, 19)
        flowGroupBox47.Name = "flowGroupBox47"
        flowGroupBox47.WrapContents = False
        Me.GroupBox47.Controls.Add(flowGroupBox47)
        flowGroupBox47.Controls.Add(Me.Label55)
        flowGroupBox47.Controls.Add(Me.cbGroundVoice)
        flowGroupBox47.Controls.Add(Me.numSpeedGround)
        flowGroupBox47.Controls.Add(Me.btnTstGround)
        '
        'cbGroundVoice
        '
        Me.cbGroundVoice.Name = "cbGroundVoice"
        Me.cbGroundVoice.TabIndex = 217
        Me.cbGroundVoice.Size = New System.Drawing.Size(220, 20)
        '
        'numSpeedGround
        '
        Me.numSpeedGround.Name = "numSpeedGround"
        Me.numSpeedGround.TabIndex = 218
        Me.numSpeedGround.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedGround.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedGround.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'Label55
        '
        Me.Label55.Name = "Label55"
        Me.Label55.TabIndex = 219
        Me.Label55.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label55.AutoSize = True
        Me.Label55.Text = "Ground Voice:"
        '
        'btnTstGround
        '
        Me.btnTstGround.Name = "btnTstGround"
        Me.btnTstGround.TabIndex = 220
        Me.btnTstGround.AutoSize = True
        Me.btnTstGround.Text = "Tst Ground"
        Me.btnTstGround.UseVisualStyleBackColor = True
        '
        'GroupBox46
        '
        Me.GroupBox46.Name = "GroupBox46"
        Me.GroupBox46.TabIndex = 221
        Me.GroupBox46.AutoSize = True
        Me.GroupBox46.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox46.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox46.Text = "Clearance Delivery Voices"
        Dim flowGroupBox46 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox46.AutoSize = True
        flowGroupBox46.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox46.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox46.Location = New System.Drawing.Point(6, 19)
        flowGroupBox46.Name = "flowGroupBox46"
        flowGroupBox46.WrapContents = False
        Me.GroupBox46.Controls.Add(flowGroupBox46)
        flowGroupBox46.Controls.Add(Me.Label52)
        flowGroupBox46.Controls.Add(Me.cbClearanceDeliveryVoices)
        flowGroupBox46.Controls.Add(Me.btnTstClrDel)
        flowGroupBox46.Controls.Add(Me.numSpeedClrDel)
        '
        'cbClearanceDeliveryVoices
        '
        Me.cbClearanceDeliveryVoices.Name = "cbClearanceDeliveryVoices"
        Me.cbClearanceDeliveryVoices.TabIndex = 222
        Me.cbClearanceDeliveryVoices.Size = New System.Drawing.Size(220, 20)
        '
        'btnTstClrDel
        '
        Me.btnTstClrDel.Name = "btnTstClrDel"
        Me.btnTstClrDel.TabIndex = 223
        Me.btnTstClrDel.AutoSize = True
        Me.btnTstClrDel.Text = "Tst Clr Del"
        Me.btnTstClrDel.UseVisualStyleBackColor = True
        '
        'Label52
        '
        Me.Label52.Name = "Label52"
        Me.Label52.TabIndex = 224
        Me.Label52.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label52.AutoSize = True
        Me.Label52.Text = "Clearance Delivery Voices:"
        '
        'numSpeedClrDel
        '
        Me.numSpeedClrDel.Name = "numSpeedClrDel"
        Me.numSpeedClrDel.TabIndex = 225
        Me.numSpeedClrDel.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedClrDel.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedClrDel.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'GroupBox45
        '
        Me.GroupBox45.Name = "GroupBox45"
        Me.GroupBox45.TabIndex = 226
        Me.GroupBox45.AutoSize = True
        Me.GroupBox45.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox45.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox45.Text = "Pilot Voice"
        Dim flowGroupBox45 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox45.AutoSize = True
        flowGroupBox45.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox45.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox45.Location = New System.Drawing.Point(6, 19)
        flowGroupBox45.Name = "flowGroupBox45"
        flowGroupBox45.WrapContents = False
        Me.GroupBox45.Controls.Add(flowGroupBox45)
        flowGroupBox45.Controls.Add(Me.Label79)
        flowGroupBox45.Controls.Add(Me.cbPilotVoice)
        flowGroupBox45.Controls.Add(Me.numSpeedPilot)
        flowGroupBox45.Controls.Add(Me.btnTestPilot)
        flowGroupBox45.Controls.Add(Me.btnClearVoicePilot)
        '
        'cbPilotVoice
        '
        Me.cbPilotVoice.Name = "cbPilotVoice"
        Me.cbPilotVoice.TabIndex = 227
        Me.cbPilotVoice.Size = New System.Drawing.Size(220, 20)
        '
        'Label79
        '
        Me.Label79.Name = "Label79"
        Me.Label79.TabIndex = 228
        Me.Label79.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label79.AutoSize = True
        Me.Label79.Text = "Pilot Voice:"
        '
        'numSpeedPilot
        '
        Me.numSpeedPilot.Name = "numSpeedPilot"
        Me.numSpeedPilot.TabIndex = 229
        Me.numSpeedPilot.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedPilot.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedPilot.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'btnTestPilot
        '
        Me.btnTestPilot.Name = "btnTestPilot"
        Me.btnTestPilot.TabIndex = 230
        Me.btnTestPilot.AutoSize = True
        Me.btnTestPilot.Text = "Test Pilot"
        Me.btnTestPilot.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabIndex = 231
        Me.GroupBox4.AutoSize = True
        Me.GroupBox4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox4.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox4.Text = "Speed ATIS"
        Dim flowGroupBox4 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox4.AutoSize = True
        flowGroupBox4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox4.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox4.Location = New System.Drawing.Point(6, 19)
        flowGroupBox4.Name = "flowGroupBox4"
        flowGroupBox4.WrapContents = False
        Me.GroupBox4.Controls.Add(flowGroupBox4)
        flowGroupBox4.Controls.Add(Me.Label86)
        flowGroupBox4.Controls.Add(Me.numSpeedATIS)
        flowGroupBox4.Controls.Add(Me.btnTestATIS)
        flowGroupBox4.Controls.Add(Me.cbATISVoice)
        flowGroupBox4.Controls.Add(Me.btnClearVoiceATIS)
        '
        'numSpeedATIS
        '
        Me.numSpeedATIS.Name = "numSpeedATIS"
        Me.numSpeedATIS.TabIndex = 232
        Me.numSpeedATIS.Size = New System.Drawing.Size(80, 20)
        Me.numSpeedATIS.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numSpeedATIS.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        '
        'Label86
        '
        Me.Label86.Name = "Label86"
        Me.Label86.TabIndex = 233
        Me.Label86.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label86.AutoSize = True
        Me.Label86.Text = "Speed ATIS:"
        '
        'btnTestATIS
        '
        Me.btnTestATIS.Name = "btnTestATIS"
        Me.btnTestATIS.TabIndex = 234
        Me.btnTestATIS.AutoSize = True
        Me.btnTestATIS.Text = "Test ATIS"
        Me.btnTestATIS.UseVisualStyleBackColor = True
        '
        'cbATISVoice
        '
        Me.cbATISVoice.Name = "cbATISVoice"
        Me.cbATISVoice.TabIndex = 235
        Me.cbATISVoice.Size = New System.Drawing.Size(220, 20)
        '
        'GroupBox29
        '
        Me.GroupBox29.Name = "GroupBox29"
        Me.GroupBox29.TabIndex = 236
        Me.GroupBox29.AutoSize = True
        Me.GroupBox29.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox29.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox29.Text = "Copilot Changes Freq"
        Dim flowGroupBox29 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox29.AutoSize = True
        flowGroupBox29.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox29.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox29.Location = New System.Drawing.Point(6, 19)
        flowGroupBox29.Name = "flowGroupBox29"
        flowGroupBox29.WrapContents = False
        Me.GroupBox29.Controls.Add(flowGroupBox29)
        flowGroupBox29.Controls.Add(Me.chkCopilotChangesFreq)
        flowGroupBox29.Controls.Add(Me.chkCopilotRespondsToRadio)
        flowGroupBox29.Controls.Add(Me.chkCopilotChangesXPDR)
        '
        'chkCopilotChangesFreq
        '
        Me.chkCopilotChangesFreq.Name = "chkCopilotChangesFreq"
        Me.chkCopilotChangesFreq.TabIndex = 237
        Me.chkCopilotChangesFreq.AutoSize = True
        Me.chkCopilotChangesFreq.Text = "Copilot Changes Freq"
        Me.chkCopilotChangesFreq.UseVisualStyleBackColor = True
        '
        'chkCopilotRespondsToRadio
        '
        Me.chkCopilotRespondsToRadio.Name = "chkCopilotRespondsToRadio"
        Me.chkCopilotRespondsToRadio.TabIndex = 238
        Me.chkCopilotRespondsToRadio.AutoSize = True
        Me.chkCopilotRespondsToRadio.Text = "Copilot Responds To Radio"
        Me.chkCopilotRespondsToRadio.UseVisualStyleBackColor = True
        '
        'GroupBox28
        '
        Me.GroupBox28.Name = "GroupBox28"
        Me.GroupBox28.TabIndex = 239
        Me.GroupBox28.AutoSize = True
        Me.GroupBox28.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox28.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox28.Text = "Speech Output Device"
        Dim flowGroupBox28 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox28.AutoSize = True
        flowGroupBox28.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox28.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox28.Location = New System.Drawing.Point(6, 19)
        flowGroupBox28.Name = "flowGroupBox28"
        flowGroupBox28.WrapContents = False
        Me.GroupBox28.Controls.Add(flowGroupBox28)
        flowGroupBox28.Controls.Add(Me.cbSpeechOutputDevice)
        flowGroupBox28.Controls.Add(Me.btnRefreshSpeechOutputDevices)
        '
        'cbSpeechOutputDevice
        '
        Me.cbSpeechOutputDevice.Name = "cbSpeechOutputDevice"
        Me.cbSpeechOutputDevice.TabIndex = 240
        Me.cbSpeechOutputDevice.Size = New System.Drawing.Size(220, 20)
        '
        'GroupBox17
        '
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.TabIndex = 241
        Me.GroupBox17.AutoSize = True
        Me.GroupBox17.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox17.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox17.Text = "Say It Button"
        Dim flowGroupBox17 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox17.AutoSize = True
        flowGroupBox17.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox17.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox17.Location = New System.Drawing.Point(6, 19)
        flowGroupBox17.Name = "flowGroupBox17"
        flowGroupBox17.WrapContents = False
        Me.GroupBox17.Controls.Add(flowGroupBox17)
        flowGroupBox17.Controls.Add(Me.Label87)
        flowGroupBox17.Controls.Add(Me.lblSayItJoystickDeviceName)
        flowGroupBox17.Controls.Add(Me.lblSayItButtonNumber)
        flowGroupBox17.Controls.Add(Me.btnSetSayItButton)
        flowGroupBox17.Controls.Add(Me.chkSayItJoystickBtnEnabled)
        flowGroupBox17.Controls.Add(Me.btnClearSayItJoyBtn)
        flowGroupBox17.Controls.Add(Me.Label48)
        flowGroupBox17.Controls.Add(Me.lblXPDRJoystickDeviceName)
        '
        'Label87
        '
        Me.Label87.Name = "Label87"
        Me.Label87.TabIndex = 242
        Me.Label87.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label87.AutoSize = True
        Me.Label87.Text = "Say It Joystick Device Name:"
        '
        'lblSayItJoystickDeviceName
        '
        Me.lblSayItJoystickDeviceName.Name = "lblSayItJoystickDeviceName"
        Me.lblSayItJoystickDeviceName.TabIndex = 243
        Me.lblSayItJoystickDeviceName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSayItJoystickDeviceName.AutoSize = True
        Me.lblSayItJoystickDeviceName.Text = "Say It Joystick Device Name"
        '
        'lblSayItButtonNumber
        '
        Me.lblSayItButtonNumber.Name = "lblSayItButtonNumber"
        Me.lblSayItButtonNumber.TabIndex = 244
        Me.lblSayItButtonNumber.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSayItButtonNumber.AutoSize = True
        Me.lblSayItButtonNumber.Text = "Say It Button Number"
        '
        'btnSetSayItButton
        '
        Me.btnSetSayItButton.Name = "btnSetSayItButton"
        Me.btnSetSayItButton.TabIndex = 245
        Me.btnSetSayItButton.AutoSize = True
        Me.btnSetSayItButton.Text = "Set Say It Button"
        Me.btnSetSayItButton.UseVisualStyleBackColor = True
        '
        'chkSayItJoystickBtnEnabled
        '
        Me.chkSayItJoystickBtnEnabled.Name = "chkSayItJoystickBtnEnabled"
        Me.chkSayItJoystickBtnEnabled.TabIndex = 246
        Me.chkSayItJoystickBtnEnabled.AutoSize = True
        Me.chkSayItJoystickBtnEnabled.Text = "Say It Joystick Btn Enabled"
        Me.chkSayItJoystickBtnEnabled.UseVisualStyleBackColor = True
        '
        'btnClearSayItJoyBtn
        '
        Me.btnClearSayItJoyBtn.Name = "btnClearSayItJoyBtn"
        Me.btnClearSayItJoyBtn.TabIndex = 247
        Me.btnClearSayItJoyBtn.AutoSize = True
        Me.btnClearSayItJoyBtn.Text = "Clear Say It Joy Btn"
        Me.btnClearSayItJoyBtn.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.Name = "Label48"
        Me.Label48.TabIndex = 248
        Me.Label48.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label48.AutoSize = True
        Me.Label48.Text = "XPDR Joystick Device Name:"
        '
        'GroupBox14
        '
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.TabIndex = 249
        Me.GroupBox14.AutoSize = True
        Me.GroupBox14.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox14.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox14.Text = "Say It Hot Key"
        Dim flowGroupBox14 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox14.AutoSize = True
        flowGroupBox14.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox14.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox14.Location = New System.Drawing.Point(6, 19)
        flowGroupBox14.Name = "flowGroupBox14"
        flowGroupBox14.WrapContents = False
        Me.GroupBox14.Controls.Add(flowGroupBox14)
        flowGroupBox14.Controls.Add(Me.LblSayItHotKey)
        flowGroupBox14.Controls.Add(Me.btnSetSayItHotKey)
        flowGroupBox14.Controls.Add(Me.chkSayItHotKeyEnabled)
        flowGroupBox14.Controls.Add(Me.Label33)
        flowGroupBox14.Controls.Add(Me.btnClearSayItHotKey)
        '
        'LblSayItHotKey
        '
        Me.LblSayItHotKey.Name = "LblSayItHotKey"
        Me.LblSayItHotKey.TabIndex = 250
        Me.LblSayItHotKey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LblSayItHotKey.AutoSize = True
        Me.LblSayItHotKey.Text = "Say It Hot Key"
        '
        'btnSetSayItHotKey
        '
        Me.btnSetSayItHotKey.Name = "btnSetSayItHotKey"
        Me.btnSetSayItHotKey.TabIndex = 251
        Me.btnSetSayItHotKey.AutoSize = True
        Me.btnSetSayItHotKey.Text = "Set Say It Hot Key"
        Me.btnSetSayItHotKey.UseVisualStyleBackColor = True
        '
        'chkSayItHotKeyEnabled
        '
        Me.chkSayItHotKeyEnabled.Name = "chkSayItHotKeyEnabled"
        Me.chkSayItHotKeyEnabled.TabIndex = 252
        Me.chkSayItHotKeyEnabled.AutoSize = True
        Me.chkSayItHotKeyEnabled.Text = "Say It Hot Key Enabled"
        Me.chkSayItHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Me.Label33.Name = "Label33"
        Me.Label33.TabIndex = 253
        Me.Label33.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label33.AutoSize = True
        Me.Label33.Text = "Clear Say It Hot Key:"
        '
        'btnClearSayItHotKey
        '
        Me.btnClearSayItHotKey.Name = "btnClearSayItHotKey"
        Me.btnClearSayItHotKey.TabIndex = 254
        Me.btnClearSayItHotKey.AutoSize = True
        Me.btnClearSayItHotKey.Text = "Clear Say It Hot Key"
        Me.btnClearSayItHotKey.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabIndex = 255
        Me.GroupBox8.AutoSize = True
        Me.GroupBox8.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox8.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox8.Text = "End Silence Timeout"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox8.Controls.Add(Me.TableLayoutPanel11)
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.TabIndex = 256
        Me.TableLayoutPanel11.AutoSize = True
        Me.TableLayoutPanel11.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel11.ColumnCount = 2
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel11.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel11.Controls.Add(Me.Label11, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.numEndSilenceTimeout, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label12, 0, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.numInitialSilenceTimeout, 1, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.Label13, 0, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.numEndSilenceTimeoutAmbiguous, 1, 2)
        Me.TableLayoutPanel11.RowCount = 3
        '
        'Label11
        '
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 257
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label11.AutoSize = True
        Me.Label11.Text = "End Silence Timeout:"
        '
        'numEndSilenceTimeout
        '
        Me.numEndSilenceTimeout.Name = "numEndSilenceTimeout"
        Me.numEndSilenceTimeout.TabIndex = 258
        Me.numEndSilenceTimeout.Size = New System.Drawing.Size(80, 20)
        Me.numEndSilenceTimeout.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numEndSilenceTimeout.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.numEndSilenceTimeout.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 259
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label12.AutoSize = True
        Me.Label12.Text = "Initial Silence Timeout:"
        '
        'Label13
        '
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 260
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label13.AutoSize = True
        Me.Label13.Text = "End Silence Timeout Ambiguous:"
        '
        'numInitialSilenceTimeout
        '
        Me.numInitialSilenceTimeout.Name = "numInitialSilenceTimeout"
        Me.numInitialSilenceTimeout.TabIndex = 261
        Me.numInitialSilenceTimeout.Size = New System.Drawing.Size(80, 20)
        Me.numInitialSilenceTimeout.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numInitialSilenceTimeout.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.numInitialSilenceTimeout.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'numEndSilenceTimeoutAmbiguous
        '
        Me.numEndSilenceTimeoutAmbiguous.Name = "numEndSilenceTimeoutAmbiguous"
        Me.numEndSilenceTimeoutAmbiguous.TabIndex = 262
        Me.numEndSilenceTimeoutAmbiguous.Size = New System.Drawing.Size(80, 20)
        Me.numEndSilenceTimeoutAmbiguous.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numEndSilenceTimeoutAmbiguous.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.numEndSilenceTimeoutAmbiguous.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'GroupBox21
        '
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.TabIndex = 263
        Me.GroupBox21.AutoSize = True
        Me.GroupBox21.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox21.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox21.Text = "No Joy Traffic Alert Interval"
        Me.GroupBox21.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox21.Controls.Add(Me.TableLayoutPanel6)
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(6, 19)
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.TabIndex = 264
        Me.TableLayoutPanel6.AutoSize = True
        Me.TableLayoutPanel6.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel6.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.AddRows
        Me.TableLayoutPanel6.Controls.Add(Me.Label64, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.txtNoJoyTrafficAlertInterval, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label65, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.txtNoJoyTrafficAlertDistanceInterval, 1, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.Label66, 0, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.txtSightedTrafficAlertInterval, 1, 2)
        Me.TableLayoutPanel6.Controls.Add(Me.Label67, 0, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.txtTrafficALertProximity, 1, 3)
        Me.TableLayoutPanel6.Controls.Add(Me.Label68, 0, 4)
        Me.TableLayoutPanel6.Controls.Add(Me.txtTrafficAlertVerticalSeparation, 1, 4)
        Me.TableLayoutPanel6.Controls.Add(Me.chkAirborneTrafficAlertsOn, 0, 5)
        Me.TableLayoutPanel6.SetColumnSpan(Me.chkAirborneTrafficAlertsOn, 2)
        Me.TableLayoutPanel6.RowCount = 6
        '
        'Label64
        '
        Me.Label64.Name = "Label64"
        Me.Label64.TabIndex = 265
        Me.Label64.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label64.AutoSize = True
        Me.Label64.Text = "No Joy Traffic Alert Interval:"
        '
        'txtNoJoyTrafficAlertInterval
        '
        Me.txtNoJoyTrafficAlertInterval.Name = "txtNoJoyTrafficAlertInterval"
        Me.txtNoJoyTrafficAlertInterval.TabIndex = 266
        Me.txtNoJoyTrafficAlertInterval.Size = New System.Drawing.Size(220, 20)
        '
        'Label65
        '
        Me.Label65.Name = "Label65"
        Me.Label65.TabIndex = 267
        Me.Label65.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label65.AutoSize = True
        Me.Label65.Text = "No Joy Traffic Alert Distance Interval:"
        '
        'txtNoJoyTrafficAlertDistanceInterval
        '
        Me.txtNoJoyTrafficAlertDistanceInterval.Name = "txtNoJoyTrafficAlertDistanceInterval"
        Me.txtNoJoyTrafficAlertDistanceInterval.TabIndex = 268
        Me.txtNoJoyTrafficAlertDistanceInterval.Size = New System.Drawing.Size(220, 20)
        '
        'Label66
        '
        Me.Label66.Name = "Label66"
        Me.Label66.TabIndex = 269
        Me.Label66.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label66.AutoSize = True
        Me.Label66.Text = "Sighted Traffic Alert Interval:"
        '
        'txtSightedTrafficAlertInterval
        '
        Me.txtSightedTrafficAlertInterval.Name = "txtSightedTrafficAlertInterval"
        Me.txtSightedTrafficAlertInterval.TabIndex = 270
        Me.txtSightedTrafficAlertInterval.Size = New System.Drawing.Size(220, 20)
        '
        'Label67
        '
        Me.Label67.Name = "Label67"
        Me.Label67.TabIndex = 271
        Me.Label67.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label67.AutoSize = True
        Me.Label67.Text = "Traffic A Lert Proximity:"
        '
        'txtTrafficALertProximity
        '
        Me.txtTrafficALertProximity.Name = "txtTrafficALertProximity"
        Me.txtTrafficALertProximity.TabIndex = 272
        Me.txtTrafficALertProximity.Size = New System.Drawing.Size(220, 20)
        '
        'Label68
        '
        Me.Label68.Name = "Label68"
        Me.Label68.TabIndex = 273
        Me.Label68.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label68.AutoSize = True
        Me.Label68.Text = "Traffic Alert Vertical Separation:"
        '
        'txtTrafficAlertVerticalSeparation
        '
        Me.txtTrafficAlertVerticalSeparation.Name = "txtTrafficAlertVerticalSeparation"
        Me.txtTrafficAlertVerticalSeparation.TabIndex = 274
        Me.txtTrafficAlertVerticalSeparation.Size = New System.Drawing.Size(220, 20)
        '
        'chkAirborneTrafficAlertsOn
        '
        Me.chkAirborneTrafficAlertsOn.Name = "chkAirborneTrafficAlertsOn"
        Me.chkAirborneTrafficAlertsOn.TabIndex = 275
        Me.chkAirborneTrafficAlertsOn.AutoSize = True
        Me.chkAirborneTrafficAlertsOn.Text = "Airborne Traffic Alerts On"
        Me.chkAirborneTrafficAlertsOn.UseVisualStyleBackColor = True
        '
        'GroupBox42
        '
        Me.GroupBox42.Name = "GroupBox42"
        Me.GroupBox42.TabIndex = 276
        Me.GroupBox42.AutoSize = True
        Me.GroupBox42.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox42.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox42.Text = "Flight Plan Folder"
        Dim flowGroupBox42 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox42.AutoSize = True
        flowGroupBox42.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox42.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox42.Location = New System.Drawing.Point(6, 19)
        flowGroupBox42.Name = "flowGroupBox42"
        flowGroupBox42.WrapContents = False
        Me.GroupBox42.Controls.Add(flowGroupBox42)
        flowGroupBox42.Controls.Add(Me.lblFlightPlanFolder)
        flowGroupBox42.Controls.Add(Me.btnFlightPlanFolder)
        '
        'lblFlightPlanFolder
        '
        Me.lblFlightPlanFolder.Name = "lblFlightPlanFolder"
        Me.lblFlightPlanFolder.TabIndex = 277
        Me.lblFlightPlanFolder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFlightPlanFolder.AutoSize = True
        Me.lblFlightPlanFolder.Text = "Flight Plan Folder"
        '
        'btnFlightPlanFolder
        '
        Me.btnFlightPlanFolder.Name = "btnFlightPlanFolder"
        Me.btnFlightPlanFolder.TabIndex = 278
        Me.btnFlightPlanFolder.AutoSize = True
        Me.btnFlightPlanFolder.Text = "Flight Plan Folder"
        Me.btnFlightPlanFolder.UseVisualStyleBackColor = True
        '
        'GroupBox41
        '
        Me.GroupBox41.Name = "GroupBox41"
        Me.GroupBox41.TabIndex = 279
        Me.GroupBox41.AutoSize = True
        Me.GroupBox41.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox41.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox41.Text = "TERP Folder"
        Dim flowGroupBox41 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox41.AutoSize = True
        flowGroupBox41.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox41.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox41.Location = New System.Drawing.Point(6, 19)
        flowGroupBox41.Name = "flowGroupBox41"
        flowGroupBox41.WrapContents = False
        Me.GroupBox41.Controls.Add(flowGroupBox41)
        flowGroupBox41.Controls.Add(Me.lblTERPFolder)
        flowGroupBox41.Controls.Add(Me.btnTERPFolder)
        '
        'lblTERPFolder
        '
        Me.lblTERPFolder.Name = "lblTERPFolder"
        Me.lblTERPFolder.TabIndex = 280
        Me.lblTERPFolder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTERPFolder.AutoSize = True
        Me.lblTERPFolder.Text = "TERP Folder"
        '
        'btnTERPFolder
        '
        Me.btnTERPFolder.Name = "btnTERPFolder"
        Me.btnTERPFolder.TabIndex = 281
        Me.btnTERPFolder.AutoSize = True
        Me.btnTERPFolder.Text = "TERP Folder"
        Me.btnTERPFolder.UseVisualStyleBackColor = True
        '
        'GroupBox26
        '
        Me.GroupBox26.Name = "GroupBox26"
        Me.GroupBox26.TabIndex = 282
        Me.GroupBox26.AutoSize = True
        Me.GroupBox26.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox26.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox26.Text = "Altitude Change Lead Time Secs"
        Dim flowGroupBox26 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox26.AutoSize = True
        flowGroupBox26.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox26.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox26.Location = New System.Drawing.Point(6, 19)
        flowGroupBox26.Name = "flowGroupBox26"
        flowGroupBox26.WrapContents = False
        Me.GroupBox26.Controls.Add(flowGroupBox26)
        flowGroupBox26.Controls.Add(Me.Label76)
        flowGroupBox26.Controls.Add(Me.numAltitudeChangeLeadTimeSecs)
        flowGroupBox26.Controls.Add(Me.Label75)
        flowGroupBox26.Controls.Add(Me.numFrequencyChangeTime)
        '
        'Label76
        '
        Me.Label76.Name = "Label76"
        Me.Label76.TabIndex = 283
        Me.Label76.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label76.AutoSize = True
        Me.Label76.Text = "Altitude Change Lead Time Secs:"
        '
        'numAltitudeChangeLeadTimeSecs
        '
        Me.numAltitudeChangeLeadTimeSecs.Name = "numAltitudeChangeLeadTimeSecs"
        Me.numAltitudeChangeLeadTimeSecs.TabIndex = 284
        Me.numAltitudeChangeLeadTimeSecs.Size = New System.Drawing.Size(80, 20)
        Me.numAltitudeChangeLeadTimeSecs.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.numAltitudeChangeLeadTimeSecs.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numAltitudeChangeLeadTimeSecs.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label75
        '
        Me.Label75.Name = "Label75"
        Me.Label75.TabIndex = 285
        Me.Label75.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label75.AutoSize = True
        Me.Label75.Text = "Frequency Change Time:"
        '
        'GroupBox25
        '
        Me.GroupBox25.Name = "GroupBox25"
        Me.GroupBox25.TabIndex = 286
        Me.GroupBox25.AutoSize = True
        Me.GroupBox25.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox25.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox25.Text = ""
        Dim flowGroupBox25 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox25.AutoSize = True
        flowGroupBox25.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox25.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox25.Location = New System.Drawing.Point(6, 19)
        flowGroupBox25.Name = "flowGroupBox25"
        flowGroupBox25.WrapContents = False
        Me.GroupBox25.Controls.Add(flowGroupBox25)
        '
        'GroupBox44
        '
        Me.GroupBox44.Name = "GroupBox44"
        Me.GroupBox44.TabIndex = 287
        Me.GroupBox44.AutoSize = True
        Me.GroupBox44.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox44.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox44.Text = "FSX Flt Pln Path"
        Dim flowGroupBox44 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox44.AutoSize = True
        flowGroupBox44.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox44.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox44.Location = New System.Drawing.Point(6, 19)
        flowGroupBox44.Name = "flowGroupBox44"
        flowGroupBox44.WrapContents = False
        Me.GroupBox44.Controls.Add(flowGroupBox44)
        flowGroupBox44.Controls.Add(Me.lblFSXFltPlanPath)
        flowGroupBox44.Controls.Add(Me.btnFSXFltPlnPath)
        '
        'lblFSXFltPlanPath
        '
        Me.lblFSXFltPlanPath.Name = "lblFSXFltPlanPath"
        Me.lblFSXFltPlanPath.TabIndex = 288
        Me.lblFSXFltPlanPath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFSXFltPlanPath.AutoSize = True
        Me.lblFSXFltPlanPath.Text = "FSX Flt Plan Path"
        '
        'btnFSXFltPlnPath
        '
        Me.btnFSXFltPlnPath.Name = "btnFSXFltPlnPath"
        Me.btnFSXFltPlnPath.TabIndex = 289
        Me.btnFSXFltPlnPath.AutoSize = True
        Me.btnFSXFltPlnPath.Text = "FSX Flt Pln Path"
        Me.btnFSXFltPlnPath.UseVisualStyleBackColor = True
        '
        'GroupBox43
        '
        Me.GroupBox43.Name = "GroupBox43"
        Me.GroupBox43.TabIndex = 290
        Me.GroupBox43.AutoSize = True
        Me.GroupBox43.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox43.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox43.Text = "P3D Flt Pln Path"
        Dim flowGroupBox43 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox43.AutoSize = True
        flowGroupBox43.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox43.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox43.Location = New System.Drawing.Point(6, 19)
        flowGroupBox43.Name = "flowGroupBox43"
        flowGroupBox43.WrapContents = False
        Me.GroupBox43.Controls.Add(flowGroupBox43)
        flowGroupBox43.Controls.Add(Me.lblP3DFltPlanPath)
        flowGroupBox43.Controls.Add(Me.btnP3DFltPlnPath)
        '
        'lblP3DFltPlanPath
        '
        Me.lblP3DFltPlanPath.Name = "lblP3DFltPlanPath"
        Me.lblP3DFltPlanPath.TabIndex = 291
        Me.lblP3DFltPlanPath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblP3DFltPlanPath.AutoSize = True
        Me.lblP3DFltPlanPath.Text = "P3D Flt Plan Path"
        '
        'btnP3DFltPlnPath
        '
        Me.btnP3DFltPlnPath.Name = "btnP3DFltPlnPath"
        Me.btnP3DFltPlnPath.TabIndex = 292
        Me.btnP3DFltPlnPath.AutoSize = True
        Me.btnP3DFltPlnPath.Text = "P3D Flt Pln Path"
        Me.btnP3DFltPlnPath.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.TabIndex = 293
        Me.GroupBox20.AutoSize = True
        Me.GroupBox20.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox20.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox20.Text = "X Plane Flt Pln Path"
        Dim flowGroupBox20 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox20.AutoSize = True
        flowGroupBox20.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox20.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox20.Location = New System.Drawing.Point(6, 19)
        flowGroupBox20.Name = "flowGroupBox20"
        flowGroupBox20.WrapContents = False
        Me.GroupBox20.Controls.Add(flowGroupBox20)
        flowGroupBox20.Controls.Add(Me.lblXPlaneFltPlanPath)
        flowGroupBox20.Controls.Add(Me.btnXPlaneFltPlnPath)
        flowGroupBox20.Controls.Add(Me.chkLoadClearedFltPln)
        flowGroupBox20.Controls.Add(Me.chkExportClearedFltPln)
        flowGroupBox20.Controls.Add(Me.chkExportSIDSTARWaypoints)
        flowGroupBox20.Controls.Add(Me.chkUseXPlane11Format)
        '
        'lblXPlaneFltPlanPath
        '
        Me.lblXPlaneFltPlanPath.Name = "lblXPlaneFltPlanPath"
        Me.lblXPlaneFltPlanPath.TabIndex = 294
        Me.lblXPlaneFltPlanPath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblXPlaneFltPlanPath.AutoSize = True
        Me.lblXPlaneFltPlanPath.Text = "X Plane Flt Plan Path"
        '
        'btnXPlaneFltPlnPath
        '
        Me.btnXPlaneFltPlnPath.Name = "btnXPlaneFltPlnPath"
        Me.btnXPlaneFltPlnPath.TabIndex = 295
        Me.btnXPlaneFltPlnPath.AutoSize = True
        Me.btnXPlaneFltPlnPath.Text = "X Plane Flt Pln Path"
        Me.btnXPlaneFltPlnPath.UseVisualStyleBackColor = True
        '
        'chkLoadClearedFltPln
        '
        Me.chkLoadClearedFltPln.Name = "chkLoadClearedFltPln"
        Me.chkLoadClearedFltPln.TabIndex = 296
        Me.chkLoadClearedFltPln.AutoSize = True
        Me.chkLoadClearedFltPln.Text = "Load Cleared Flt Pln"
        Me.chkLoadClearedFltPln.UseVisualStyleBackColor = True
        '
        'chkExportClearedFltPln
        '
        Me.chkExportClearedFltPln.Name = "chkExportClearedFltPln"
        Me.chkExportClearedFltPln.TabIndex = 297
        Me.chkExportClearedFltPln.AutoSize = True
        Me.chkExportClearedFltPln.Text = "Export Cleared Flt Pln"
        Me.chkExportClearedFltPln.UseVisualStyleBackColor = True
        '
        'chkExportSIDSTARWaypoints
        '
        Me.chkExportSIDSTARWaypoints.Name = "chkExportSIDSTARWaypoints"
        Me.chkExportSIDSTARWaypoints.TabIndex = 298
        Me.chkExportSIDSTARWaypoints.AutoSize = True
        Me.chkExportSIDSTARWaypoints.Text = "Export SIDSTAR Waypoints"
        Me.chkExportSIDSTARWaypoints.UseVisualStyleBackColor = True
        '
        'GroupBox23
        '
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.TabIndex = 299
        Me.GroupBox23.AutoSize = True
        Me.GroupBox23.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox23.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox23.Text = "Auto Load Recommended Procedures"
        Dim flowGroupBox23 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox23.AutoSize = True
        flowGroupBox23.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox23.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox23.Location = New System.Drawing.Point(6, 19)
        flowGroupBox23.Name = "flowGroupBox23"
        flowGroupBox23.WrapContents = False
        Me.GroupBox23.Controls.Add(flowGroupBox23)
        flowGroupBox23.Controls.Add(Me.chkAutoLoadRecommendedProcedures)
        flowGroupBox23.Controls.Add(Me.chkATCIgnoresAltitudeSpeedLimit)
        flowGroupBox23.Controls.Add(Me.chkATCAssignsApproaches)
        flowGroupBox23.Controls.Add(Me.chkATCIgnoresSpeedLimits)
        flowGroupBox23.Controls.Add(Me.chkForcePilotRunwaySelection)
        flowGroupBox23.Controls.Add(Me.chkATCAssignsSTARs)
        flowGroupBox23.Controls.Add(Me.chkATCAssignsSIDs)
        '
        'chkAutoLoadRecommendedProcedures
        '
        Me.chkAutoLoadRecommendedProcedures.Name = "chkAutoLoadRecommendedProcedures"
        Me.chkAutoLoadRecommendedProcedures.TabIndex = 300
        Me.chkAutoLoadRecommendedProcedures.AutoSize = True
        Me.chkAutoLoadRecommendedProcedures.Text = "Auto Load Recommended Procedures"
        Me.chkAutoLoadRecommendedProcedures.UseVisualStyleBackColor = True
        '
        'chkATCIgnoresAltitudeSpeedLimit
        '
        Me.chkATCIgnoresAltitudeSpeedLimit.Name = "chkATCIgnoresAltitudeSpeedLimit"
        Me.chkATCIgnoresAltitudeSpeedLimit.TabIndex = 301
        Me.chkATCIgnoresAltitudeSpeedLimit.AutoSize = True
        Me.chkATCIgnoresAltitudeSpeedLimit.Text = "ATC Ignores Altitude Speed Limit"
        Me.chkATCIgnoresAltitudeSpeedLimit.UseVisualStyleBackColor = True
        '
        'chkATCAssignsApproaches
        '
        Me.chkATCAssignsApproaches.Name = "chkATCAssignsApproaches"
        Me.chkATCAssignsApproaches.TabIndex = 302
        Me.chkATCAssignsApproaches.AutoSize = True
        Me.chkATCAssignsApproaches.Text = "ATC Assigns Approaches"
        Me.chkATCAssignsApproaches.UseVisualStyleBackColor = True
        '
        'chkATCIgnoresSpeedLimits
        '
        Me.chkATCIgnoresSpeedLimits.Name = "chkATCIgnoresSpeedLimits"
        Me.chkATCIgnoresSpeedLimits.TabIndex = 303
        Me.chkATCIgnoresSpeedLimits.AutoSize = True
        Me.chkATCIgnoresSpeedLimits.Text = "ATC Ignores Speed Limits"
        Me.chkATCIgnoresSpeedLimits.UseVisualStyleBackColor = True
        '
        'chkForcePilotRunwaySelection
        '
        Me.chkForcePilotRunwaySelection.Name = "chkForcePilotRunwaySelection"
        Me.chkForcePilotRunwaySelection.TabIndex = 304
        Me.chkForcePilotRunwaySelection.AutoSize = True
        Me.chkForcePilotRunwaySelection.Text = "Force Pilot Runway Selection"
        Me.chkForcePilotRunwaySelection.UseVisualStyleBackColor = True
        '
        'chkATCAssignsSTARs
        '
        Me.chkATCAssignsSTARs.Name = "chkATCAssignsSTARs"
        Me.chkATCAssignsSTARs.TabIndex = 305
        Me.chkATCAssignsSTARs.AutoSize = True
        Me.chkATCAssignsSTARs.Text = "ATC Assigns STA Rs"
        Me.chkATCAssignsSTARs.UseVisualStyleBackColor = True
        '
        'chkATCAssignsSIDs
        '
        Me.chkATCAssignsSIDs.Name = "chkATCAssignsSIDs"
        Me.chkATCAssignsSIDs.TabIndex = 306
        Me.chkATCAssignsSIDs.AutoSize = True
        Me.chkATCAssignsSIDs.Text = "ATC Assigns SI Ds"
        Me.chkATCAssignsSIDs.UseVisualStyleBackColor = True
        '
        'GroupBox31
        '
        Me.GroupBox31.Name = "GroupBox31"
        Me.GroupBox31.TabIndex = 307
        Me.GroupBox31.AutoSize = True
        Me.GroupBox31.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox31.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox31.Text = ""
        Dim flowGroupBox31 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox31.AutoSize = True
        flowGroupBox31.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox31.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox31.Location = New System.Drawing.Point(6, 19)
        flowGroupBox31.Name = "flowGroupBox31"
        flowGroupBox31.WrapContents = False
        Me.GroupBox31.Controls.Add(flowGroupBox31)
        '
        'GroupBox32
        '
        Me.GroupBox32.Name = "GroupBox32"
        Me.GroupBox32.TabIndex = 308
        Me.GroupBox32.AutoSize = True
        Me.GroupBox32.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox32.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox32.Text = ""
        Dim flowGroupBox32 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox32.AutoSize = True
        flowGroupBox32.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox32.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox32.Location = New System.Drawing.Point(6, 19)
        flowGroupBox32.Name = "flowGroupBox32"
        flowGroupBox32.WrapContents = False
        Me.GroupBox32.Controls.Add(flowGroupBox32)
        '
        'GroupBox40
        '
        Me.GroupBox40.Name = "GroupBox40"
        Me.GroupBox40.TabIndex = 309
        Me.GroupBox40.AutoSize = True
        Me.GroupBox40.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox40.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox40.Text = "REX Weather Folder"
        Dim flowGroupBox40 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox40.AutoSize = True
        flowGroupBox40.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox40.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox40.Location = New System.Drawing.Point(6, 19)
        flowGroupBox40.Name = "flowGroupBox40"
        flowGroupBox40.WrapContents = False
        Me.GroupBox40.Controls.Add(flowGroupBox40)
        flowGroupBox40.Controls.Add(Me.lblREXWxFolder)
        flowGroupBox40.Controls.Add(Me.btnREXWeatherFolder)
        '
        'lblREXWxFolder
        '
        Me.lblREXWxFolder.Name = "lblREXWxFolder"
        Me.lblREXWxFolder.TabIndex = 310
        Me.lblREXWxFolder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblREXWxFolder.AutoSize = True
        Me.lblREXWxFolder.Text = "REX Wx Folder"
        '
        'btnREXWeatherFolder
        '
        Me.btnREXWeatherFolder.Name = "btnREXWeatherFolder"
        Me.btnREXWeatherFolder.TabIndex = 311
        Me.btnREXWeatherFolder.AutoSize = True
        Me.btnREXWeatherFolder.Text = "REX Weather Folder"
        Me.btnREXWeatherFolder.UseVisualStyleBackColor = True
        '
        'GroupBox36
        '
        Me.GroupBox36.Name = "GroupBox36"
        Me.GroupBox36.TabIndex = 312
        Me.GroupBox36.AutoSize = True
        Me.GroupBox36.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox36.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox36.Text = ""
        Dim flowGroupBox36 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox36.AutoSize = True
        flowGroupBox36.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox36.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox36.Location = New System.Drawing.Point(6, 19)
        flowGroupBox36.Name = "flowGroupBox36"
        flowGroupBox36.WrapContents = False
        Me.GroupBox36.Controls.Add(flowGroupBox36)
        '
        'GroupBox39
        '
        Me.GroupBox39.Name = "GroupBox39"
        Me.GroupBox39.TabIndex = 313
        Me.GroupBox39.AutoSize = True
        Me.GroupBox39.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox39.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox39.Text = "FS Global Real Weather Folder"
        Dim flowGroupBox39 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox39.AutoSize = True
        flowGroupBox39.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox39.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox39.Location = New System.Drawing.Point(6, 19)
        flowGroupBox39.Name = "flowGroupBox39"
        flowGroupBox39.WrapContents = False
        Me.GroupBox39.Controls.Add(flowGroupBox39)
        flowGroupBox39.Controls.Add(Me.lblFSGlobalRealWxFolder)
        flowGroupBox39.Controls.Add(Me.btnFSGlobalRealWeatherFolder)
        '
        'lblFSGlobalRealWxFolder
        '
        Me.lblFSGlobalRealWxFolder.Name = "lblFSGlobalRealWxFolder"
        Me.lblFSGlobalRealWxFolder.TabIndex = 314
        Me.lblFSGlobalRealWxFolder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFSGlobalRealWxFolder.AutoSize = True
        Me.lblFSGlobalRealWxFolder.Text = "FS Global Real Wx Folder"
        '
        'btnFSGlobalRealWeatherFolder
        '
        Me.btnFSGlobalRealWeatherFolder.Name = "btnFSGlobalRealWeatherFolder"
        Me.btnFSGlobalRealWeatherFolder.TabIndex = 315
        Me.btnFSGlobalRealWeatherFolder.AutoSize = True
        Me.btnFSGlobalRealWeatherFolder.Text = "FS Global Real Weather Folder"
        Me.btnFSGlobalRealWeatherFolder.UseVisualStyleBackColor = True
        '
        'GroupBox35
        '
        Me.GroupBox35.Name = "GroupBox35"
        Me.GroupBox35.TabIndex = 316
        Me.GroupBox35.AutoSize = True
        Me.GroupBox35.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox35.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox35.Text = ""
        Dim flowGroupBox35 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox35.AutoSize = True
        flowGroupBox35.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox35.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox35.Location = New System.Drawing.Point(6, 19)
        flowGroupBox35.Name = "flowGroupBox35"
        flowGroupBox35.WrapContents = False
        Me.GroupBox35.Controls.Add(flowGroupBox35)
        '
        'GroupBox38
        '
        Me.GroupBox38.Name = "GroupBox38"
        Me.GroupBox38.TabIndex = 317
        Me.GroupBox38.AutoSize = True
        Me.GroupBox38.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox38.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox38.Text = "OPUS Weather Folder"
        Dim flowGroupBox38 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox38.AutoSize = True
        flowGroupBox38.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox38.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox38.Location = New System.Drawing.Point(6, 19)
        flowGroupBox38.Name = "flowGroupBox38"
        flowGroupBox38.WrapContents = False
        Me.GroupBox38.Controls.Add(flowGroupBox38)
        flowGroupBox38.Controls.Add(Me.lblOPUSWeatherFolder)
        flowGroupBox38.Controls.Add(Me.btnOPUSWeatherFolder)
        '
        'lblOPUSWeatherFolder
        '
        Me.lblOPUSWeatherFolder.Name = "lblOPUSWeatherFolder"
        Me.lblOPUSWeatherFolder.TabIndex = 318
        Me.lblOPUSWeatherFolder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblOPUSWeatherFolder.AutoSize = True
        Me.lblOPUSWeatherFolder.Text = "OPUS Weather Folder"
        '
        'btnOPUSWeatherFolder
        '
        Me.btnOPUSWeatherFolder.Name = "btnOPUSWeatherFolder"
        Me.btnOPUSWeatherFolder.TabIndex = 319
        Me.btnOPUSWeatherFolder.AutoSize = True
        Me.btnOPUSWeatherFolder.Text = "OPUS Weather Folder"
        Me.btnOPUSWeatherFolder.UseVisualStyleBackColor = True
        '
        'GroupBox34
        '
        Me.GroupBox34.Name = "GroupBox34"
        Me.GroupBox34.TabIndex = 320
        Me.GroupBox34.AutoSize = True
        Me.GroupBox34.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox34.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox34.Text = ""
        Dim flowGroupBox34 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox34.AutoSize = True
        flowGroupBox34.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox34.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox34.Location = New System.Drawing.Point(6, 19)
        flowGroupBox34.Name = "flowGroupBox34"
        flowGroupBox34.WrapContents = False
        Me.GroupBox34.Controls.Add(flowGroupBox34)
        '
        'GroupBox37
        '
        Me.GroupBox37.Name = "GroupBox37"
        Me.GroupBox37.TabIndex = 321
        Me.GroupBox37.AutoSize = True
        Me.GroupBox37.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox37.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox37.Text = "ASN Weather Folder"
        Dim flowGroupBox37 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox37.AutoSize = True
        flowGroupBox37.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox37.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox37.Location = New System.Drawing.Point(6, 19)
        flowGroupBox37.Name = "flowGroupBox37"
        flowGroupBox37.WrapContents = False
        Me.GroupBox37.Controls.Add(flowGroupBox37)
        flowGroupBox37.Controls.Add(Me.lblASNWeatherFolder)
        flowGroupBox37.Controls.Add(Me.btnASNWeatherFolder)
        '
        'lblASNWeatherFolder
        '
        Me.lblASNWeatherFolder.Name = "lblASNWeatherFolder"
        Me.lblASNWeatherFolder.TabIndex = 322
        Me.lblASNWeatherFolder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblASNWeatherFolder.AutoSize = True
        Me.lblASNWeatherFolder.Text = "ASN Weather Folder"
        '
        'btnASNWeatherFolder
        '
        Me.btnASNWeatherFolder.Name = "btnASNWeatherFolder"
        Me.btnASNWeatherFolder.TabIndex = 323
        Me.btnASNWeatherFolder.AutoSize = True
        Me.btnASNWeatherFolder.Text = "ASN Weather Folder"
        Me.btnASNWeatherFolder.UseVisualStyleBackColor = True
        '
        'GroupBox33
        '
        Me.GroupBox33.Name = "GroupBox33"
        Me.GroupBox33.TabIndex = 324
        Me.GroupBox33.AutoSize = True
        Me.GroupBox33.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox33.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox33.Text = ""
        Dim flowGroupBox33 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox33.AutoSize = True
        flowGroupBox33.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox33.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox33.Location = New System.Drawing.Point(6, 19)
        flowGroupBox33.Name = "flowGroupBox33"
        flowGroupBox33.WrapContents = False
        Me.GroupBox33.Controls.Add(flowGroupBox33)
        '
        'GroupBox27
        '
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.TabIndex = 325
        Me.GroupBox27.AutoSize = True
        Me.GroupBox27.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox27.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox27.Text = "X Plane Root Wx Folder"
        Dim flowGroupBox27 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox27.AutoSize = True
        flowGroupBox27.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox27.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox27.Location = New System.Drawing.Point(6, 19)
        flowGroupBox27.Name = "flowGroupBox27"
        flowGroupBox27.WrapContents = False
        Me.GroupBox27.Controls.Add(flowGroupBox27)
        flowGroupBox27.Controls.Add(Me.lblXplaneRootWxFolder)
        flowGroupBox27.Controls.Add(Me.btnXPlaneRootWxFolder)
        '
        'lblXplaneRootWxFolder
        '
        Me.lblXplaneRootWxFolder.Name = "lblXplaneRootWxFolder"
        Me.lblXplaneRootWxFolder.TabIndex = 326
        Me.lblXplaneRootWxFolder.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblXplaneRootWxFolder.AutoSize = True
        Me.lblXplaneRootWxFolder.Text = "Xplane Root Wx Folder"
        '
        'btnXPlaneRootWxFolder
        '
        Me.btnXPlaneRootWxFolder.Name = "btnXPlaneRootWxFolder"
        Me.btnXPlaneRootWxFolder.TabIndex = 327
        Me.btnXPlaneRootWxFolder.AutoSize = True
        Me.btnXPlaneRootWxFolder.Text = "X Plane Root Wx Folder"
        Me.btnXPlaneRootWxFolder.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.TabIndex = 328
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Dim flowPanel1 As New System.Windows.Forms.FlowLayoutPanel()
        flowPanel1.AutoSize = True
        flowPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowPanel1.Name = "flowPanel1"
        flowPanel1.WrapContents = False
        Me.Panel1.Controls.Add(flowPanel1)
        flowPanel1.Controls.Add(Me.rbREXWx)
        flowPanel1.Controls.Add(Me.rbFSGRWx)
        flowPanel1.Controls.Add(Me.rbOPUSWx)
        flowPanel1.Controls.Add(Me.rbASNWx)
        flowPanel1.Controls.Add(Me.rbSIMWx)
        flowPanel1.Controls.Add(Me.rbNOAAWx)
        '
        'rbREXWx
        '
        Me.rbREXWx.Name = "rbREXWx"
        Me.rbREXWx.TabIndex = 329
        Me.rbREXWx.AutoSize = True
        Me.rbREXWx.Text = "REX Wx"
        Me.rbREXWx.UseVisualStyleBackColor = True
        '
        'rbFSGRWx
        '
        Me.rbFSGRWx.Name = "rbFSGRWx"
        Me.rbFSGRWx.TabIndex = 330
        Me.rbFSGRWx.AutoSize = True
        Me.rbFSGRWx.Text = "FSGR Wx"
        Me.rbFSGRWx.UseVisualStyleBackColor = True
        '
        'rbOPUSWx
        '
        Me.rbOPUSWx.Name = "rbOPUSWx"
        Me.rbOPUSWx.TabIndex = 331
        Me.rbOPUSWx.AutoSize = True
        Me.rbOPUSWx.Text = "OPUS Wx"
        Me.rbOPUSWx.UseVisualStyleBackColor = True
        '
        'rbASNWx
        '
        Me.rbASNWx.Name = "rbASNWx"
        Me.rbASNWx.TabIndex = 332
        Me.rbASNWx.AutoSize = True
        Me.rbASNWx.Text = "ASN Wx"
        Me.rbASNWx.UseVisualStyleBackColor = True
        '
        'rbSIMWx
        '
        Me.rbSIMWx.Name = "rbSIMWx"
        Me.rbSIMWx.TabIndex = 333
        Me.rbSIMWx.AutoSize = True
        Me.rbSIMWx.Text = "SIM Wx"
        Me.rbSIMWx.UseVisualStyleBackColor = True
        '
        'rbNOAAWx
        '
        Me.rbNOAAWx.Name = "rbNOAAWx"
        Me.rbNOAAWx.TabIndex = 334
        Me.rbNOAAWx.AutoSize = True
        Me.rbNOAAWx.Text = "NOAA Wx"
        Me.rbNOAAWx.UseVisualStyleBackColor = True
        '
        'GroupBox30
        '
        Me.GroupBox30.Name = "GroupBox30"
        Me.GroupBox30.TabIndex = 335
        Me.GroupBox30.AutoSize = True
        Me.GroupBox30.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox30.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox30.Text = "FSS Vol"
        Dim flowGroupBox30 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox30.AutoSize = True
        flowGroupBox30.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox30.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox30.Location = New System.Drawing.Point(6, 19)
        flowGroupBox30.Name = "flowGroupBox30"
        flowGroupBox30.WrapContents = False
        Me.GroupBox30.Controls.Add(flowGroupBox30)
        flowGroupBox30.Controls.Add(Me.Label10)
        flowGroupBox30.Controls.Add(Me.numFSSVol)
        flowGroupBox30.Controls.Add(Me.Label89)
        flowGroupBox30.Controls.Add(Me.numUnicomVol)
        flowGroupBox30.Controls.Add(Me.Label88)
        flowGroupBox30.Controls.Add(Me.numDestTwrVol)
        flowGroupBox30.Controls.Add(Me.Label81)
        flowGroupBox30.Controls.Add(Me.numDestGndVol)
        flowGroupBox30.Controls.Add(Me.Label80)
        flowGroupBox30.Controls.Add(Me.numAppVol)
        flowGroupBox30.Controls.Add(Me.Label77)
        flowGroupBox30.Controls.Add(Me.numATCVol4)
        flowGroupBox30.Controls.Add(Me.Label45)
        flowGroupBox30.Controls.Add(Me.numATCVol3)
        flowGroupBox30.Controls.Add(Me.Label44)
        flowGroupBox30.Controls.Add(Me.numATCVol2)
        flowGroupBox30.Controls.Add(Me.Label30)
        flowGroupBox30.Controls.Add(Me.numATCVol1)
        flowGroupBox30.Controls.Add(Me.Label28)
        flowGroupBox30.Controls.Add(Me.numDepVol)
        flowGroupBox30.Controls.Add(Me.Label27)
        flowGroupBox30.Controls.Add(Me.numTwrVol)
        flowGroupBox30.Controls.Add(Me.Label26)
        flowGroupBox30.Controls.Add(Me.numGndVol)
        flowGroupBox30.Controls.Add(Me.Label25)
        flowGroupBox30.Controls.Add(Me.numClrDelVol)
        flowGroupBox30.Controls.Add(Me.Label24)
        flowGroupBox30.Controls.Add(Me.numPilotVol)
        flowGroupBox30.Controls.Add(Me.Label23)
        flowGroupBox30.Controls.Add(Me.numATISVol)
        flowGroupBox30.Controls.Add(Me.Label22)
        flowGroupBox30.Controls.Add(Me.chkDestinationOnlyTaxiReadbacks)
        flowGroupBox30.Controls.Add(Me.chkRandomizeSIDSTARs)
        flowGroupBox30.Controls.Add(Me.btnSetMinKey)
        flowGroupBox30.Controls.Add(Me.chkMinimizeToTaskBar)
        flowGroupBox30.Controls.Add(Me.btnClearVoiceDepTwr)
        '
        'Label10
        '
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 336
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label10.AutoSize = True
        Me.Label10.Text = "FSS Vol:"
        '
        'numFSSVol
        '
        Me.numFSSVol.Name = "numFSSVol"
        Me.numFSSVol.TabIndex = 337
        Me.numFSSVol.Size = New System.Drawing.Size(80, 20)
        Me.numFSSVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numFSSVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label89
        '
        Me.Label89.Name = "Label89"
        Me.Label89.TabIndex = 338
        Me.Label89.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label89.AutoSize = True
        Me.Label89.Text = "Unicom Vol:"
        '
        'numUnicomVol
        '
        Me.numUnicomVol.Name = "numUnicomVol"
        Me.numUnicomVol.TabIndex = 339
        Me.numUnicomVol.Size = New System.Drawing.Size(80, 20)
        Me.numUnicomVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numUnicomVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label88
        '
        Me.Label88.Name = "Label88"
        Me.Label88.TabIndex = 340
        Me.Label88.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label88.AutoSize = True
        Me.Label88.Text = "Dest Twr Vol:"
        '
        'numDestTwrVol
        '
        Me.numDestTwrVol.Name = "numDestTwrVol"
        Me.numDestTwrVol.TabIndex = 341
        Me.numDestTwrVol.Size = New System.Drawing.Size(80, 20)
        Me.numDestTwrVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numDestTwrVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label81
        '
        Me.Label81.Name = "Label81"
        Me.Label81.TabIndex = 342
        Me.Label81.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label81.AutoSize = True
        Me.Label81.Text = "Dest Gnd Vol:"
        '
        'numDestGndVol
        '
        Me.numDestGndVol.Name = "numDestGndVol"
        Me.numDestGndVol.TabIndex = 343
        Me.numDestGndVol.Size = New System.Drawing.Size(80, 20)
        Me.numDestGndVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numDestGndVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label80
        '
        Me.Label80.Name = "Label80"
        Me.Label80.TabIndex = 344
        Me.Label80.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label80.AutoSize = True
        Me.Label80.Text = "App Vol:"
        '
        'numAppVol
        '
        Me.numAppVol.Name = "numAppVol"
        Me.numAppVol.TabIndex = 345
        Me.numAppVol.Size = New System.Drawing.Size(80, 20)
        Me.numAppVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numAppVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label77
        '
        Me.Label77.Name = "Label77"
        Me.Label77.TabIndex = 346
        Me.Label77.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label77.AutoSize = True
        Me.Label77.Text = "ATC Vol 4:"
        '
        'numATCVol4
        '
        Me.numATCVol4.Name = "numATCVol4"
        Me.numATCVol4.TabIndex = 347
        Me.numATCVol4.Size = New System.Drawing.Size(80, 20)
        Me.numATCVol4.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numATCVol4.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label45
        '
        Me.Label45.Name = "Label45"
        Me.Label45.TabIndex = 348
        Me.Label45.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label45.AutoSize = True
        Me.Label45.Text = "ATC Vol 3:"
        '
        'numATCVol3
        '
        Me.numATCVol3.Name = "numATCVol3"
        Me.numATCVol3.TabIndex = 349
        Me.numATCVol3.Size = New System.Drawing.Size(80, 20)
        Me.numATCVol3.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numATCVol3.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label44
        '
        Me.Label44.Name = "Label44"
        Me.Label44.TabIndex = 350
        Me.Label44.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label44.AutoSize = True
        Me.Label44.Text = "ATC Vol 2:"
        '
        'numATCVol2
        '
        Me.numATCVol2.Name = "numATCVol2"
        Me.numATCVol2.TabIndex = 351
        Me.numATCVol2.Size = New System.Drawing.Size(80, 20)
        Me.numATCVol2.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numATCVol2.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.Name = "Label30"
        Me.Label30.TabIndex = 352
        Me.Label30.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label30.AutoSize = True
        Me.Label30.Text = "ATC Vol 1:"
        '
        'numATCVol1
        '
        Me.numATCVol1.Name = "numATCVol1"
        Me.numATCVol1.TabIndex = 353
        Me.numATCVol1.Size = New System.Drawing.Size(80, 20)
        Me.numATCVol1.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numATCVol1.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label28
        '
        Me.Label28.Name = "Label28"
        Me.Label28.TabIndex = 354
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label28.AutoSize = True
        Me.Label28.Text = "Dep Vol:"
        '
        'numDepVol
        '
        Me.numDepVol.Name = "numDepVol"
        Me.numDepVol.TabIndex = 355
        Me.numDepVol.Size = New System.Drawing.Size(80, 20)
        Me.numDepVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numDepVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label27
        '
        Me.Label27.Name = "Label27"
        Me.Label27.TabIndex = 356
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label27.AutoSize = True
        Me.Label27.Text = "Twr Vol:"
        '
        'numTwrVol
        '
        Me.numTwrVol.Name = "numTwrVol"
        Me.numTwrVol.TabIndex = 357
        Me.numTwrVol.Size = New System.Drawing.Size(80, 20)
        Me.numTwrVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numTwrVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label26
        '
        Me.Label26.Name = "Label26"
        Me.Label26.TabIndex = 358
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label26.AutoSize = True
        Me.Label26.Text = "Gnd Vol:"
        '
        'numGndVol
        '
        Me.numGndVol.Name = "numGndVol"
        Me.numGndVol.TabIndex = 359
        Me.numGndVol.Size = New System.Drawing.Size(80, 20)
        Me.numGndVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numGndVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label25
        '
        Me.Label25.Name = "Label25"
        Me.Label25.TabIndex = 360
        Me.Label25.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label25.AutoSize = True
        Me.Label25.Text = "Clr Del Vol:"
        '
        'numClrDelVol
        '
        Me.numClrDelVol.Name = "numClrDelVol"
        Me.numClrDelVol.TabIndex = 361
        Me.numClrDelVol.Size = New System.Drawing.Size(80, 20)
        Me.numClrDelVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numClrDelVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label24
        '
        Me.Label24.Name = "Label24"
        Me.Label24.TabIndex = 362
        Me.Label24.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label24.AutoSize = True
        Me.Label24.Text = "Pilot Vol:"
        '
        'numPilotVol
        '
        Me.numPilotVol.Name = "numPilotVol"
        Me.numPilotVol.TabIndex = 363
        Me.numPilotVol.Size = New System.Drawing.Size(80, 20)
        Me.numPilotVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numPilotVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label23
        '
        Me.Label23.Name = "Label23"
        Me.Label23.TabIndex = 364
        Me.Label23.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label23.AutoSize = True
        Me.Label23.Text = "ATIS Vol:"
        '
        'numATISVol
        '
        Me.numATISVol.Name = "numATISVol"
        Me.numATISVol.TabIndex = 365
        Me.numATISVol.Size = New System.Drawing.Size(80, 20)
        Me.numATISVol.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numATISVol.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label22
        '
        Me.Label22.Name = "Label22"
        Me.Label22.TabIndex = 366
        Me.Label22.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label22.AutoSize = True
        Me.Label22.Text = "Destination Only Taxi Readbacks:"
        '
        'chkDestinationOnlyTaxiReadbacks
        '
        Me.chkDestinationOnlyTaxiReadbacks.Name = "chkDestinationOnlyTaxiReadbacks"
        Me.chkDestinationOnlyTaxiReadbacks.TabIndex = 367
        Me.chkDestinationOnlyTaxiReadbacks.AutoSize = True
        Me.chkDestinationOnlyTaxiReadbacks.Text = "Destination Only Taxi Readbacks"
        Me.chkDestinationOnlyTaxiReadbacks.UseVisualStyleBackColor = True
        '
        'chkRandomizeSIDSTARs
        '
        Me.chkRandomizeSIDSTARs.Name = "chkRandomizeSIDSTARs"
        Me.chkRandomizeSIDSTARs.TabIndex = 368
        Me.chkRandomizeSIDSTARs.AutoSize = True
        Me.chkRandomizeSIDSTARs.Text = "Randomize SIDSTA Rs"
        Me.chkRandomizeSIDSTARs.UseVisualStyleBackColor = True
        '
        'btnSetMinKey
        '
        Me.btnSetMinKey.Name = "btnSetMinKey"
        Me.btnSetMinKey.TabIndex = 369
        Me.btnSetMinKey.AutoSize = True
        Me.btnSetMinKey.Text = "Set Min Key"
        Me.btnSetMinKey.UseVisualStyleBackColor = True
        '
        'chkMinimizeToTaskBar
        '
        Me.chkMinimizeToTaskBar.Name = "chkMinimizeToTaskBar"
        Me.chkMinimizeToTaskBar.TabIndex = 370
        Me.chkMinimizeToTaskBar.AutoSize = True
        Me.chkMinimizeToTaskBar.Text = "Minimize To Task Bar"
        Me.chkMinimizeToTaskBar.UseVisualStyleBackColor = True
        '
        'GroupBox59
        '
        Me.GroupBox59.Name = "GroupBox59"
        Me.GroupBox59.TabIndex = 371
        Me.GroupBox59.AutoSize = True
        Me.GroupBox59.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox59.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox59.Text = ""
        Dim flowGroupBox59 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox59.AutoSize = True
        flowGroupBox59.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox59.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox59.Location = New System.Drawing.Point(6, 19)
        flowGroupBox59.Name = "flowGroupBox59"
        flowGroupBox59.WrapContents = False
        Me.GroupBox59.Controls.Add(flowGroupBox59)
        '
        'GroupBox60
        '
        Me.GroupBox60.Name = "GroupBox60"
        Me.GroupBox60.TabIndex = 372
        Me.GroupBox60.AutoSize = True
        Me.GroupBox60.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox60.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox60.Text = "Min Joystick"
        Dim flowGroupBox60 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox60.AutoSize = True
        flowGroupBox60.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox60.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox60.Location = New System.Drawing.Point(6, 19)
        flowGroupBox60.Name = "flowGroupBox60"
        flowGroupBox60.WrapContents = False
        Me.GroupBox60.Controls.Add(flowGroupBox60)
        flowGroupBox60.Controls.Add(Me.btnSetMinJoystick)
        flowGroupBox60.Controls.Add(Me.lblMinJoyBtnNum)
        flowGroupBox60.Controls.Add(Me.Label92)
        flowGroupBox60.Controls.Add(Me.Label93)
        flowGroupBox60.Controls.Add(Me.chkMiniBtnToTaskbar)
        flowGroupBox60.Controls.Add(Me.btnClearMiniJoystick)
        flowGroupBox60.Controls.Add(Me.btnClearPTTJoystick)
        flowGroupBox60.Controls.Add(Me.chkMiniJoystickBtnEnabled)
        flowGroupBox60.Controls.Add(Me.chkPTTJoystickBtnEnabled)
        flowGroupBox60.Controls.Add(Me.chkIgnoreAIRACGateInfo)
        flowGroupBox60.Controls.Add(Me.btnClearClrDel)
        '
        'btnSetMinJoystick
        '
        Me.btnSetMinJoystick.Name = "btnSetMinJoystick"
        Me.btnSetMinJoystick.TabIndex = 373
        Me.btnSetMinJoystick.AutoSize = True
        Me.btnSetMinJoystick.Text = "Set Min Joystick"
        Me.btnSetMinJoystick.UseVisualStyleBackColor = True
        '
        'lblMinJoyBtnNum
        '
        Me.lblMinJoyBtnNum.Name = "lblMinJoyBtnNum"
        Me.lblMinJoyBtnNum.TabIndex = 374
        Me.lblMinJoyBtnNum.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMinJoyBtnNum.AutoSize = True
        Me.lblMinJoyBtnNum.Text = "Min Joy Btn Num"
        '
        'lblMinJoyName
        '
        Me.lblMinJoyName.Name = "lblMinJoyName"
        Me.lblMinJoyName.TabIndex = 375
        Me.lblMinJoyName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMinJoyName.AutoSize = True
        Me.lblMinJoyName.Text = "Min Joy Name"
        '
        'Label92
        '
        Me.Label92.Name = "Label92"
        Me.Label92.TabIndex = 376
        Me.Label92.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label92.AutoSize = True
        Me.Label92.Text = "Min Joy Btn Num:"
        '
        'Label93
        '
        Me.Label93.Name = "Label93"
        Me.Label93.TabIndex = 377
        Me.Label93.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label93.AutoSize = True
        Me.Label93.Text = "Mini Btn To Taskbar:"
        '
        'chkMiniBtnToTaskbar
        '
        Me.chkMiniBtnToTaskbar.Name = "chkMiniBtnToTaskbar"
        Me.chkMiniBtnToTaskbar.TabIndex = 378
        Me.chkMiniBtnToTaskbar.AutoSize = True
        Me.chkMiniBtnToTaskbar.Text = "Mini Btn To Taskbar"
        Me.chkMiniBtnToTaskbar.UseVisualStyleBackColor = True
        '
        'btnClearMiniJoystick
        '
        Me.btnClearMiniJoystick.Name = "btnClearMiniJoystick"
        Me.btnClearMiniJoystick.TabIndex = 379
        Me.btnClearMiniJoystick.AutoSize = True
        Me.btnClearMiniJoystick.Text = "Clear Mini Joystick"
        Me.btnClearMiniJoystick.UseVisualStyleBackColor = True
        '
        'btnClearPTTJoystick
        '
        Me.btnClearPTTJoystick.Name = "btnClearPTTJoystick"
        Me.btnClearPTTJoystick.TabIndex = 380
        Me.btnClearPTTJoystick.AutoSize = True
        Me.btnClearPTTJoystick.Text = "Clear PTT Joystick"
        Me.btnClearPTTJoystick.UseVisualStyleBackColor = True
        '
        'chkMiniJoystickBtnEnabled
        '
        Me.chkMiniJoystickBtnEnabled.Name = "chkMiniJoystickBtnEnabled"
        Me.chkMiniJoystickBtnEnabled.TabIndex = 381
        Me.chkMiniJoystickBtnEnabled.AutoSize = True
        Me.chkMiniJoystickBtnEnabled.Text = "Mini Joystick Btn Enabled"
        Me.chkMiniJoystickBtnEnabled.UseVisualStyleBackColor = True
        '
        'chkPTTJoystickBtnEnabled
        '
        Me.chkPTTJoystickBtnEnabled.Name = "chkPTTJoystickBtnEnabled"
        Me.chkPTTJoystickBtnEnabled.TabIndex = 382
        Me.chkPTTJoystickBtnEnabled.AutoSize = True
        Me.chkPTTJoystickBtnEnabled.Text = "PTT Joystick Btn Enabled"
        Me.chkPTTJoystickBtnEnabled.UseVisualStyleBackColor = True
        '
        'chkIgnoreAIRACGateInfo
        '
        Me.chkIgnoreAIRACGateInfo.Name = "chkIgnoreAIRACGateInfo"
        Me.chkIgnoreAIRACGateInfo.TabIndex = 383
        Me.chkIgnoreAIRACGateInfo.AutoSize = True
        Me.chkIgnoreAIRACGateInfo.Text = "Ignore AIRAC Gate Info"
        Me.chkIgnoreAIRACGateInfo.UseVisualStyleBackColor = True
        '
        'chkIgnoreBatterySwitch
        '
        Me.chkIgnoreBatterySwitch.Name = "chkIgnoreBatterySwitch"
        Me.chkIgnoreBatterySwitch.TabIndex = 384
        Me.chkIgnoreBatterySwitch.AutoSize = True
        Me.chkIgnoreBatterySwitch.Text = "Ignore Battery Switch"
        Me.chkIgnoreBatterySwitch.UseVisualStyleBackColor = True
        '
        'chkIgnoreBearingBasedAltitudes
        '
        Me.chkIgnoreBearingBasedAltitudes.Name = "chkIgnoreBearingBasedAltitudes"
        Me.chkIgnoreBearingBasedAltitudes.TabIndex = 385
        Me.chkIgnoreBearingBasedAltitudes.AutoSize = True
        Me.chkIgnoreBearingBasedAltitudes.Text = "Ignore Bearing Based Altitudes"
        Me.chkIgnoreBearingBasedAltitudes.UseVisualStyleBackColor = True
        '
        'btnClearVoiceFSS
        '
        Me.btnClearVoiceFSS.Name = "btnClearVoiceFSS"
        Me.btnClearVoiceFSS.TabIndex = 386
        Me.btnClearVoiceFSS.AutoSize = True
        Me.btnClearVoiceFSS.Text = "Clear Voice FSS"
        Me.btnClearVoiceFSS.UseVisualStyleBackColor = True
        '
        'btnClearVoiceUnicom
        '
        Me.btnClearVoiceUnicom.Name = "btnClearVoiceUnicom"
        Me.btnClearVoiceUnicom.TabIndex = 387
        Me.btnClearVoiceUnicom.AutoSize = True
        Me.btnClearVoiceUnicom.Text = "Clear Voice Unicom"
        Me.btnClearVoiceUnicom.UseVisualStyleBackColor = True
        '
        'btnClearVoiceDestTwr
        '
        Me.btnClearVoiceDestTwr.Name = "btnClearVoiceDestTwr"
        Me.btnClearVoiceDestTwr.TabIndex = 388
        Me.btnClearVoiceDestTwr.AutoSize = True
        Me.btnClearVoiceDestTwr.Text = "Clear Voice Dest Twr"
        Me.btnClearVoiceDestTwr.UseVisualStyleBackColor = True
        '
        'btnClearVoiceDestGnd
        '
        Me.btnClearVoiceDestGnd.Name = "btnClearVoiceDestGnd"
        Me.btnClearVoiceDestGnd.TabIndex = 389
        Me.btnClearVoiceDestGnd.AutoSize = True
        Me.btnClearVoiceDestGnd.Text = "Clear Voice Dest Gnd"
        Me.btnClearVoiceDestGnd.UseVisualStyleBackColor = True
        '
        'btnClearVoiceApproach
        '
        Me.btnClearVoiceApproach.Name = "btnClearVoiceApproach"
        Me.btnClearVoiceApproach.TabIndex = 390
        Me.btnClearVoiceApproach.AutoSize = True
        Me.btnClearVoiceApproach.Text = "Clear Voice Approach"
        Me.btnClearVoiceApproach.UseVisualStyleBackColor = True
        '
        'btnClearVoiceATCCtr4
        '
        Me.btnClearVoiceATCCtr4.Name = "btnClearVoiceATCCtr4"
        Me.btnClearVoiceATCCtr4.TabIndex = 391
        Me.btnClearVoiceATCCtr4.AutoSize = True
        Me.btnClearVoiceATCCtr4.Text = "Clear Voice ATC Ctr 4"
        Me.btnClearVoiceATCCtr4.UseVisualStyleBackColor = True
        '
        'btnClearVoiceATCCtr3
        '
        Me.btnClearVoiceATCCtr3.Name = "btnClearVoiceATCCtr3"
        Me.btnClearVoiceATCCtr3.TabIndex = 392
        Me.btnClearVoiceATCCtr3.AutoSize = True
        Me.btnClearVoiceATCCtr3.Text = "Clear Voice ATC Ctr 3"
        Me.btnClearVoiceATCCtr3.UseVisualStyleBackColor = True
        '
        'btnClearVoiceATCCtr2
        '
        Me.btnClearVoiceATCCtr2.Name = "btnClearVoiceATCCtr2"
        Me.btnClearVoiceATCCtr2.TabIndex = 393
        Me.btnClearVoiceATCCtr2.AutoSize = True
        Me.btnClearVoiceATCCtr2.Text = "Clear Voice ATC Ctr 2"
        Me.btnClearVoiceATCCtr2.UseVisualStyleBackColor = True
        '
        'btnClearVoiceATCCtr1
        '
        Me.btnClearVoiceATCCtr1.Name = "btnClearVoiceATCCtr1"
        Me.btnClearVoiceATCCtr1.TabIndex = 394
        Me.btnClearVoiceATCCtr1.AutoSize = True
        Me.btnClearVoiceATCCtr1.Text = "Clear Voice ATC Ctr 1"
        Me.btnClearVoiceATCCtr1.UseVisualStyleBackColor = True
        '
        'btnClearVoiceDeparture
        '
        Me.btnClearVoiceDeparture.Name = "btnClearVoiceDeparture"
        Me.btnClearVoiceDeparture.TabIndex = 395
        Me.btnClearVoiceDeparture.AutoSize = True
        Me.btnClearVoiceDeparture.Text = "Clear Voice Departure"
        Me.btnClearVoiceDeparture.UseVisualStyleBackColor = True
        '
        'btnClearVoiceDepTwr
        '
        Me.btnClearVoiceDepTwr.Name = "btnClearVoiceDepTwr"
        Me.btnClearVoiceDepTwr.TabIndex = 396
        Me.btnClearVoiceDepTwr.AutoSize = True
        Me.btnClearVoiceDepTwr.Text = "Clear Voice Dep Twr"
        Me.btnClearVoiceDepTwr.UseVisualStyleBackColor = True
        '
        'btnClearVoiceDepartureGnd
        '
        Me.btnClearVoiceDepartureGnd.Name = "btnClearVoiceDepartureGnd"
        Me.btnClearVoiceDepartureGnd.TabIndex = 397
        Me.btnClearVoiceDepartureGnd.AutoSize = True
        Me.btnClearVoiceDepartureGnd.Text = "Clear Voice Departure Gnd"
        Me.btnClearVoiceDepartureGnd.UseVisualStyleBackColor = True
        '
        'btnClearClrDel
        '
        Me.btnClearClrDel.Name = "btnClearClrDel"
        Me.btnClearClrDel.TabIndex = 398
        Me.btnClearClrDel.AutoSize = True
        Me.btnClearClrDel.Text = "Clear Clr Del"
        Me.btnClearClrDel.UseVisualStyleBackColor = True
        '
        'btnClearVoicePilot
        '
        Me.btnClearVoicePilot.Name = "btnClearVoicePilot"
        Me.btnClearVoicePilot.TabIndex = 399
        Me.btnClearVoicePilot.AutoSize = True
        Me.btnClearVoicePilot.Text = "Clear Voice Pilot"
        Me.btnClearVoicePilot.UseVisualStyleBackColor = True
        '
        'btnClearVoiceATIS
        '
        Me.btnClearVoiceATIS.Name = "btnClearVoiceATIS"
        Me.btnClearVoiceATIS.TabIndex = 400
        Me.btnClearVoiceATIS.AutoSize = True
        Me.btnClearVoiceATIS.Text = "Clear Voice ATIS"
        Me.btnClearVoiceATIS.UseVisualStyleBackColor = True
        '
        'gbAirlineLookup
        '
        Me.gbAirlineLookup.Name = "gbAirlineLookup"
        Me.gbAirlineLookup.TabIndex = 401
        Me.gbAirlineLookup.AutoSize = True
        Me.gbAirlineLookup.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gbAirlineLookup.MinimumSize = New System.Drawing.Size(200, 0)
        Me.gbAirlineLookup.Text = "Airline Lookup"
        Dim flowgbAirlineLookup As New System.Windows.Forms.FlowLayoutPanel()
        flowgbAirlineLookup.AutoSize = True
        flowgbAirlineLookup.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowgbAirlineLookup.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowgbAirlineLookup.Location = New System.Drawing.Point(6, 19)
        flowgbAirlineLookup.Name = "flowgbAirlineLookup"
        flowgbAirlineLookup.WrapContents = False
        Me.gbAirlineLookup.Controls.Add(flowgbAirlineLookup)
        flowgbAirlineLookup.Controls.Add(Me.Label90)
        flowgbAirlineLookup.Controls.Add(Me.chklistAirlineSelect)
        flowgbAirlineLookup.Controls.Add(Me.Label91)
        flowgbAirlineLookup.Controls.Add(Me.txtAirlineCode)
        flowgbAirlineLookup.Controls.Add(Me.txtMaxNearbyWeatherDistance)
        '
        'chklistAirlineSelect
        '
        Me.chklistAirlineSelect.Name = "chklistAirlineSelect"
        Me.chklistAirlineSelect.TabIndex = 402
        Me.chklistAirlineSelect.CheckOnClick = True
        Me.chklistAirlineSelect.Size = New System.Drawing.Size(220, 154)
        '
        'txtAirlineCode
        '
        Me.txtAirlineCode.Name = "txtAirlineCode"
        Me.txtAirlineCode.TabIndex = 403
        Me.txtAirlineCode.Size = New System.Drawing.Size(220, 20)
        '
        'Label90
        '
        Me.Label90.Name = "Label90"
        Me.Label90.TabIndex = 404
        Me.Label90.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label90.AutoSize = True
        Me.Label90.Text = "list Airline Select:"
        '
        'Label91
        '
        Me.Label91.Name = "Label91"
        Me.Label91.TabIndex = 405
        Me.Label91.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label91.AutoSize = True
        Me.Label91.Text = "Airline Code:"
        '
        'txtMaxNearbyWeatherDistance
        '
        Me.txtMaxNearbyWeatherDistance.Name = "txtMaxNearbyWeatherDistance"
        Me.txtMaxNearbyWeatherDistance.TabIndex = 406
        Me.txtMaxNearbyWeatherDistance.Size = New System.Drawing.Size(220, 20)
        '
        'GroupBox61
        '
        Me.GroupBox61.Name = "GroupBox61"
        Me.GroupBox61.TabIndex = 407
        Me.GroupBox61.AutoSize = True
        Me.GroupBox61.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox61.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox61.Text = "Max Tailwind"
        Dim flowGroupBox61 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox61.AutoSize = True
        flowGroupBox61.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox61.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox61.Location = New System.Drawing.Point(6, 19)
        flowGroupBox61.Name = "flowGroupBox61"
        flowGroupBox61.WrapContents = False
        Me.GroupBox61.Controls.Add(flowGroupBox61)
        flowGroupBox61.Controls.Add(Me.Label95)
        flowGroupBox61.Controls.Add(Me.numMaxTailwind)
        flowGroupBox61.Controls.Add(Me.Label94)
        flowGroupBox61.Controls.Add(Me.numMaxCrosswind)
        '
        'Label95
        '
        Me.Label95.Name = "Label95"
        Me.Label95.TabIndex = 408
        Me.Label95.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label95.AutoSize = True
        Me.Label95.Text = "Max Tailwind:"
        '
        'Label94
        '
        Me.Label94.Name = "Label94"
        Me.Label94.TabIndex = 409
        Me.Label94.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label94.AutoSize = True
        Me.Label94.Text = "Max Crosswind:"
        '
        'numMaxTailwind
        '
        Me.numMaxTailwind.Name = "numMaxTailwind"
        Me.numMaxTailwind.TabIndex = 410
        Me.numMaxTailwind.Size = New System.Drawing.Size(80, 20)
        Me.numMaxTailwind.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numMaxTailwind.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'numMaxCrosswind
        '
        Me.numMaxCrosswind.Name = "numMaxCrosswind"
        Me.numMaxCrosswind.TabIndex = 411
        Me.numMaxCrosswind.Size = New System.Drawing.Size(80, 20)
        Me.numMaxCrosswind.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numMaxCrosswind.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'GroupBox62
        '
        Me.GroupBox62.Name = "GroupBox62"
        Me.GroupBox62.TabIndex = 412
        Me.GroupBox62.AutoSize = True
        Me.GroupBox62.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox62.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox62.Text = "CST Military"
        Dim flowGroupBox62 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox62.AutoSize = True
        flowGroupBox62.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox62.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox62.Location = New System.Drawing.Point(6, 19)
        flowGroupBox62.Name = "flowGroupBox62"
        flowGroupBox62.WrapContents = False
        Me.GroupBox62.Controls.Add(flowGroupBox62)
        flowGroupBox62.Controls.Add(Me.rbCST_Military)
        flowGroupBox62.Controls.Add(Me.rbCST_Airline)
        flowGroupBox62.Controls.Add(Me.rbCST_GA)
        flowGroupBox62.Controls.Add(Me.chkSilenceConnectTone)
        flowGroupBox62.Controls.Add(Me.Label50)
        '
        'rbCST_Military
        '
        Me.rbCST_Military.Name = "rbCST_Military"
        Me.rbCST_Military.TabIndex = 413
        Me.rbCST_Military.AutoSize = True
        Me.rbCST_Military.Text = "CST Military"
        Me.rbCST_Military.UseVisualStyleBackColor = True
        '
        'rbCST_Airline
        '
        Me.rbCST_Airline.Name = "rbCST_Airline"
        Me.rbCST_Airline.TabIndex = 414
        Me.rbCST_Airline.AutoSize = True
        Me.rbCST_Airline.Text = "CST Airline"
        Me.rbCST_Airline.UseVisualStyleBackColor = True
        '
        'rbCST_GA
        '
        Me.rbCST_GA.Name = "rbCST_GA"
        Me.rbCST_GA.TabIndex = 415
        Me.rbCST_GA.AutoSize = True
        Me.rbCST_GA.Text = "CST GA"
        Me.rbCST_GA.UseVisualStyleBackColor = True
        '
        'chkSilenceConnectTone
        '
        Me.chkSilenceConnectTone.Name = "chkSilenceConnectTone"
        Me.chkSilenceConnectTone.TabIndex = 416
        Me.chkSilenceConnectTone.AutoSize = True
        Me.chkSilenceConnectTone.Text = "Silence Connect Tone"
        Me.chkSilenceConnectTone.UseVisualStyleBackColor = True
        '
        'chkPTTHotKeyEnabled
        '
        Me.chkPTTHotKeyEnabled.Name = "chkPTTHotKeyEnabled"
        Me.chkPTTHotKeyEnabled.TabIndex = 417
        Me.chkPTTHotKeyEnabled.AutoSize = True
        Me.chkPTTHotKeyEnabled.Text = "PTT Hot Key Enabled"
        Me.chkPTTHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'chkMiniHotKeyEnabled
        '
        Me.chkMiniHotKeyEnabled.Name = "chkMiniHotKeyEnabled"
        Me.chkMiniHotKeyEnabled.TabIndex = 418
        Me.chkMiniHotKeyEnabled.AutoSize = True
        Me.chkMiniHotKeyEnabled.Text = "Mini Hot Key Enabled"
        Me.chkMiniHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'Label50
        '
        Me.Label50.Name = "Label50"
        Me.Label50.TabIndex = 419
        Me.Label50.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label50.AutoSize = True
        Me.Label50.Text = "Silence Connect Tone:"
        '
        'numFrequencyChangeTime
        '
        Me.numFrequencyChangeTime.Name = "numFrequencyChangeTime"
        Me.numFrequencyChangeTime.TabIndex = 420
        Me.numFrequencyChangeTime.Size = New System.Drawing.Size(80, 20)
        Me.numFrequencyChangeTime.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numFrequencyChangeTime.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'GroupBox63
        '
        Me.GroupBox63.Name = "GroupBox63"
        Me.GroupBox63.TabIndex = 421
        Me.GroupBox63.AutoSize = True
        Me.GroupBox63.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox63.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox63.Text = "Hide License Info"
        Dim flowGroupBox63 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox63.AutoSize = True
        flowGroupBox63.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox63.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox63.Location = New System.Drawing.Point(6, 19)
        flowGroupBox63.Name = "flowGroupBox63"
        flowGroupBox63.WrapContents = False
        Me.GroupBox63.Controls.Add(flowGroupBox63)
        flowGroupBox63.Controls.Add(Me.chkHideLicenseInfo)
        '
        'chkHideLicenseInfo
        '
        Me.chkHideLicenseInfo.Name = "chkHideLicenseInfo"
        Me.chkHideLicenseInfo.TabIndex = 422
        Me.chkHideLicenseInfo.AutoSize = True
        Me.chkHideLicenseInfo.Text = "Hide License Info"
        Me.chkHideLicenseInfo.UseVisualStyleBackColor = True
        '
        'GroupBox64
        '
        Me.GroupBox64.Name = "GroupBox64"
        Me.GroupBox64.TabIndex = 423
        Me.GroupBox64.AutoSize = True
        Me.GroupBox64.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox64.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox64.Text = ""
        Dim flowGroupBox64 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox64.AutoSize = True
        flowGroupBox64.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox64.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox64.Location = New System.Drawing.Point(6, 19)
        flowGroupBox64.Name = "flowGroupBox64"
        flowGroupBox64.WrapContents = False
        Me.GroupBox64.Controls.Add(flowGroupBox64)
        '
        'GroupBox65
        '
        Me.GroupBox65.Name = "GroupBox65"
        Me.GroupBox65.TabIndex = 424
        Me.GroupBox65.AutoSize = True
        Me.GroupBox65.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox65.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox65.Text = "XPDR Mode Key"
        Dim flowGroupBox65 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox65.AutoSize = True
        flowGroupBox65.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox65.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox65.Location = New System.Drawing.Point(6, 19)
        flowGroupBox65.Name = "flowGroupBox65"
        flowGroupBox65.WrapContents = False
        Me.GroupBox65.Controls.Add(flowGroupBox65)
        flowGroupBox65.Controls.Add(Me.LblXPDRHotKey)
        flowGroupBox65.Controls.Add(Me.btnXPDRModeKeySet)
        flowGroupBox65.Controls.Add(Me.chkXPDRModeKeyEnabled)
        flowGroupBox65.Controls.Add(Me.Label96)
        flowGroupBox65.Controls.Add(Me.btnXPDRModeKeyClr)
        '
        'LblXPDRHotKey
        '
        Me.LblXPDRHotKey.Name = "LblXPDRHotKey"
        Me.LblXPDRHotKey.TabIndex = 425
        Me.LblXPDRHotKey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LblXPDRHotKey.AutoSize = True
        Me.LblXPDRHotKey.Text = "XPDR Hot Key"
        '
        'btnXPDRModeKeySet
        '
        Me.btnXPDRModeKeySet.Name = "btnXPDRModeKeySet"
        Me.btnXPDRModeKeySet.TabIndex = 426
        Me.btnXPDRModeKeySet.AutoSize = True
        Me.btnXPDRModeKeySet.Text = "XPDR Mode Key Set"
        Me.btnXPDRModeKeySet.UseVisualStyleBackColor = True
        '
        'chkXPDRModeKeyEnabled
        '
        Me.chkXPDRModeKeyEnabled.Name = "chkXPDRModeKeyEnabled"
        Me.chkXPDRModeKeyEnabled.TabIndex = 427
        Me.chkXPDRModeKeyEnabled.AutoSize = True
        Me.chkXPDRModeKeyEnabled.Text = "XPDR Mode Key Enabled"
        Me.chkXPDRModeKeyEnabled.UseVisualStyleBackColor = True
        '
        'Label96
        '
        Me.Label96.Name = "Label96"
        Me.Label96.TabIndex = 428
        Me.Label96.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label96.AutoSize = True
        Me.Label96.Text = "XPDR Mode Key Clr:"
        '
        'btnXPDRModeKeyClr
        '
        Me.btnXPDRModeKeyClr.Name = "btnXPDRModeKeyClr"
        Me.btnXPDRModeKeyClr.TabIndex = 429
        Me.btnXPDRModeKeyClr.AutoSize = True
        Me.btnXPDRModeKeyClr.Text = "XPDR Mode Key Clr"
        Me.btnXPDRModeKeyClr.UseVisualStyleBackColor = True
        '
        'GroupBox66
        '
        Me.GroupBox66.Name = "GroupBox66"
        Me.GroupBox66.TabIndex = 430
        Me.GroupBox66.AutoSize = True
        Me.GroupBox66.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox66.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox66.Text = "XPDR Mode Button"
        Dim flowGroupBox66 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox66.AutoSize = True
        flowGroupBox66.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox66.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox66.Location = New System.Drawing.Point(6, 19)
        flowGroupBox66.Name = "flowGroupBox66"
        flowGroupBox66.WrapContents = False
        Me.GroupBox66.Controls.Add(flowGroupBox66)
        flowGroupBox66.Controls.Add(Me.Label97)
        flowGroupBox66.Controls.Add(Me.lblXPDRButtonNumber)
        flowGroupBox66.Controls.Add(Me.btnXPDRModeButtonSet)
        flowGroupBox66.Controls.Add(Me.chkXPDRModeButtonEnabled)
        flowGroupBox66.Controls.Add(Me.btnXPDRModeButtonClr)
        flowGroupBox66.Controls.Add(Me.Label100)
        '
        'Label97
        '
        Me.Label97.Name = "Label97"
        Me.Label97.TabIndex = 431
        Me.Label97.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label97.AutoSize = True
        Me.Label97.Text = "XPDR Button Number:"
        '
        'lblXPDRJoystickDeviceName
        '
        Me.lblXPDRJoystickDeviceName.Name = "lblXPDRJoystickDeviceName"
        Me.lblXPDRJoystickDeviceName.TabIndex = 432
        Me.lblXPDRJoystickDeviceName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblXPDRJoystickDeviceName.AutoSize = True
        Me.lblXPDRJoystickDeviceName.Text = "XPDR Joystick Device Name"
        '
        'lblXPDRButtonNumber
        '
        Me.lblXPDRButtonNumber.Name = "lblXPDRButtonNumber"
        Me.lblXPDRButtonNumber.TabIndex = 433
        Me.lblXPDRButtonNumber.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblXPDRButtonNumber.AutoSize = True
        Me.lblXPDRButtonNumber.Text = "XPDR Button Number"
        '
        'btnXPDRModeButtonSet
        '
        Me.btnXPDRModeButtonSet.Name = "btnXPDRModeButtonSet"
        Me.btnXPDRModeButtonSet.TabIndex = 434
        Me.btnXPDRModeButtonSet.AutoSize = True
        Me.btnXPDRModeButtonSet.Text = "XPDR Mode Button Set"
        Me.btnXPDRModeButtonSet.UseVisualStyleBackColor = True
        '
        'chkXPDRModeButtonEnabled
        '
        Me.chkXPDRModeButtonEnabled.Name = "chkXPDRModeButtonEnabled"
        Me.chkXPDRModeButtonEnabled.TabIndex = 435
        Me.chkXPDRModeButtonEnabled.AutoSize = True
        Me.chkXPDRModeButtonEnabled.Text = "XPDR Mode Button Enabled"
        Me.chkXPDRModeButtonEnabled.UseVisualStyleBackColor = True
        '
        'btnXPDRModeButtonClr
        '
        Me.btnXPDRModeButtonClr.Name = "btnXPDRModeButtonClr"
        Me.btnXPDRModeButtonClr.TabIndex = 436
        Me.btnXPDRModeButtonClr.AutoSize = True
        Me.btnXPDRModeButtonClr.Text = "XPDR Mode Button Clr"
        Me.btnXPDRModeButtonClr.UseVisualStyleBackColor = True
        '
        'Label100
        '
        Me.Label100.Name = "Label100"
        Me.Label100.TabIndex = 437
        Me.Label100.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label100.AutoSize = True
        Me.Label100.Text = "XPDR Mode Button Clr:"
        '
        'GroupBox67
        '
        Me.GroupBox67.Name = "GroupBox67"
        Me.GroupBox67.TabIndex = 438
        Me.GroupBox67.AutoSize = True
        Me.GroupBox67.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox67.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox67.Text = "Speech Asst Hot Key"
        Dim flowGroupBox67 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox67.AutoSize = True
        flowGroupBox67.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox67.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox67.Location = New System.Drawing.Point(6, 19)
        flowGroupBox67.Name = "flowGroupBox67"
        flowGroupBox67.WrapContents = False
        Me.GroupBox67.Controls.Add(flowGroupBox67)
        flowGroupBox67.Controls.Add(Me.lblSpchAsstHotKey)
        flowGroupBox67.Controls.Add(Me.btnSetSpeechAsstHotKey)
        flowGroupBox67.Controls.Add(Me.chkSpchAsstHotKeyEnabled)
        flowGroupBox67.Controls.Add(Me.Label98)
        flowGroupBox67.Controls.Add(Me.btnClearSpeechAsstHotKey)
        '
        'lblSpchAsstHotKey
        '
        Me.lblSpchAsstHotKey.Name = "lblSpchAsstHotKey"
        Me.lblSpchAsstHotKey.TabIndex = 439
        Me.lblSpchAsstHotKey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSpchAsstHotKey.AutoSize = True
        Me.lblSpchAsstHotKey.Text = "Spch Asst Hot Key"
        '
        'btnSetSpeechAsstHotKey
        '
        Me.btnSetSpeechAsstHotKey.Name = "btnSetSpeechAsstHotKey"
        Me.btnSetSpeechAsstHotKey.TabIndex = 440
        Me.btnSetSpeechAsstHotKey.AutoSize = True
        Me.btnSetSpeechAsstHotKey.Text = "Set Speech Asst Hot Key"
        Me.btnSetSpeechAsstHotKey.UseVisualStyleBackColor = True
        '
        'chkSpchAsstHotKeyEnabled
        '
        Me.chkSpchAsstHotKeyEnabled.Name = "chkSpchAsstHotKeyEnabled"
        Me.chkSpchAsstHotKeyEnabled.TabIndex = 441
        Me.chkSpchAsstHotKeyEnabled.AutoSize = True
        Me.chkSpchAsstHotKeyEnabled.Text = "Spch Asst Hot Key Enabled"
        Me.chkSpchAsstHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'Label98
        '
        Me.Label98.Name = "Label98"
        Me.Label98.TabIndex = 442
        Me.Label98.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label98.AutoSize = True
        Me.Label98.Text = "Clear Speech Asst Hot Key:"
        '
        'btnClearSpeechAsstHotKey
        '
        Me.btnClearSpeechAsstHotKey.Name = "btnClearSpeechAsstHotKey"
        Me.btnClearSpeechAsstHotKey.TabIndex = 443
        Me.btnClearSpeechAsstHotKey.AutoSize = True
        Me.btnClearSpeechAsstHotKey.Text = "Clear Speech Asst Hot Key"
        Me.btnClearSpeechAsstHotKey.UseVisualStyleBackColor = True
        '
        'GroupBox68
        '
        Me.GroupBox68.Name = "GroupBox68"
        Me.GroupBox68.TabIndex = 444
        Me.GroupBox68.AutoSize = True
        Me.GroupBox68.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox68.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox68.Text = "Conversation Text File"
        Dim flowGroupBox68 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox68.AutoSize = True
        flowGroupBox68.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox68.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox68.Location = New System.Drawing.Point(6, 19)
        flowGroupBox68.Name = "flowGroupBox68"
        flowGroupBox68.WrapContents = False
        Me.GroupBox68.Controls.Add(flowGroupBox68)
        flowGroupBox68.Controls.Add(Me.chkConversationTextFileEnabled)
        flowGroupBox68.Controls.Add(Me.btnConversationTextFilePath)
        flowGroupBox68.Controls.Add(Me.chkEliminateProgramClosingWarning)
        '
        'chkConversationTextFileEnabled
        '
        Me.chkConversationTextFileEnabled.Name = "chkConversationTextFileEnabled"
        Me.chkConversationTextFileEnabled.TabIndex = 445
        Me.chkConversationTextFileEnabled.AutoSize = True
        Me.chkConversationTextFileEnabled.Text = "Conversation Text File Enabled"
        Me.chkConversationTextFileEnabled.UseVisualStyleBackColor = True
        '
        'btnConversationTextFilePath
        '
        Me.btnConversationTextFilePath.Name = "btnConversationTextFilePath"
        Me.btnConversationTextFilePath.TabIndex = 446
        Me.btnConversationTextFilePath.AutoSize = True
        Me.btnConversationTextFilePath.Text = "Conversation Text File Path"
        Me.btnConversationTextFilePath.UseVisualStyleBackColor = True
        '
        'chkEliminateProgramClosingWarning
        '
        Me.chkEliminateProgramClosingWarning.Name = "chkEliminateProgramClosingWarning"
        Me.chkEliminateProgramClosingWarning.TabIndex = 447
        Me.chkEliminateProgramClosingWarning.AutoSize = True
        Me.chkEliminateProgramClosingWarning.Text = "Eliminate Program Closing Warning"
        Me.chkEliminateProgramClosingWarning.UseVisualStyleBackColor = True
        '
        'GroupBox70
        '
        Me.GroupBox70.Name = "GroupBox70"
        Me.GroupBox70.TabIndex = 448
        Me.GroupBox70.AutoSize = True
        Me.GroupBox70.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox70.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox70.Text = "Speech Output Hot Key"
        Dim flowGroupBox70 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox70.AutoSize = True
        flowGroupBox70.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox70.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox70.Location = New System.Drawing.Point(6, 19)
        flowGroupBox70.Name = "flowGroupBox70"
        flowGroupBox70.WrapContents = False
        Me.GroupBox70.Controls.Add(flowGroupBox70)
        flowGroupBox70.Controls.Add(Me.lblSpeechOutputHotKey)
        flowGroupBox70.Controls.Add(Me.btnSetSpeechOutputHotKey)
        flowGroupBox70.Controls.Add(Me.chkSpeechOutputHotKeyEnabled)
        flowGroupBox70.Controls.Add(Me.Label99)
        flowGroupBox70.Controls.Add(Me.btnSpeechOutputHotKeyClear)
        '
        'lblSpeechOutputHotKey
        '
        Me.lblSpeechOutputHotKey.Name = "lblSpeechOutputHotKey"
        Me.lblSpeechOutputHotKey.TabIndex = 449
        Me.lblSpeechOutputHotKey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSpeechOutputHotKey.AutoSize = True
        Me.lblSpeechOutputHotKey.Text = "Speech Output Hot Key"
        '
        'btnSetSpeechOutputHotKey
        '
        Me.btnSetSpeechOutputHotKey.Name = "btnSetSpeechOutputHotKey"
        Me.btnSetSpeechOutputHotKey.TabIndex = 450
        Me.btnSetSpeechOutputHotKey.AutoSize = True
        Me.btnSetSpeechOutputHotKey.Text = "Set Speech Output Hot Key"
        Me.btnSetSpeechOutputHotKey.UseVisualStyleBackColor = True
        '
        'chkSpeechOutputHotKeyEnabled
        '
        Me.chkSpeechOutputHotKeyEnabled.Name = "chkSpeechOutputHotKeyEnabled"
        Me.chkSpeechOutputHotKeyEnabled.TabIndex = 451
        Me.chkSpeechOutputHotKeyEnabled.AutoSize = True
        Me.chkSpeechOutputHotKeyEnabled.Text = "Speech Output Hot Key Enabled"
        Me.chkSpeechOutputHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'Label99
        '
        Me.Label99.Name = "Label99"
        Me.Label99.TabIndex = 452
        Me.Label99.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label99.AutoSize = True
        Me.Label99.Text = "Speech Output Hot Key Clear:"
        '
        'btnSpeechOutputHotKeyClear
        '
        Me.btnSpeechOutputHotKeyClear.Name = "btnSpeechOutputHotKeyClear"
        Me.btnSpeechOutputHotKeyClear.TabIndex = 453
        Me.btnSpeechOutputHotKeyClear.AutoSize = True
        Me.btnSpeechOutputHotKeyClear.Text = "Speech Output Hot Key Clear"
        Me.btnSpeechOutputHotKeyClear.UseVisualStyleBackColor = True
        '
        'GroupBox71
        '
        Me.GroupBox71.Name = "GroupBox71"
        Me.GroupBox71.TabIndex = 454
        Me.GroupBox71.AutoSize = True
        Me.GroupBox71.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox71.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox71.Text = "TERPSPDF File Folder Path"
        Dim flowGroupBox71 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox71.AutoSize = True
        flowGroupBox71.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox71.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox71.Location = New System.Drawing.Point(6, 19)
        flowGroupBox71.Name = "flowGroupBox71"
        flowGroupBox71.WrapContents = False
        Me.GroupBox71.Controls.Add(flowGroupBox71)
        flowGroupBox71.Controls.Add(Me.lblTERPSPDFFileFolderPath)
        flowGroupBox71.Controls.Add(Me.btnTERPSPDFFileFolderPath)
        flowGroupBox71.Controls.Add(Me.chkMatchSIMRwy)
        flowGroupBox71.Controls.Add(Me.chkDisableAutoDisconnect)
        flowGroupBox71.Controls.Add(Me.chkInfoActsAsTower)
        flowGroupBox71.Controls.Add(Me.Label101)
        flowGroupBox71.Controls.Add(Me.Label51)
        flowGroupBox71.Controls.Add(Me.chkForceSTARAssignment)
        flowGroupBox71.Controls.Add(Me.btnTestArrival)
        flowGroupBox71.Controls.Add(Me.chkUseRandomVoices)
        '
        'lblTERPSPDFFileFolderPath
        '
        Me.lblTERPSPDFFileFolderPath.Name = "lblTERPSPDFFileFolderPath"
        Me.lblTERPSPDFFileFolderPath.TabIndex = 455
        Me.lblTERPSPDFFileFolderPath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTERPSPDFFileFolderPath.AutoSize = True
        Me.lblTERPSPDFFileFolderPath.Text = "TERPSPDF File Folder Path"
        '
        'btnTERPSPDFFileFolderPath
        '
        Me.btnTERPSPDFFileFolderPath.Name = "btnTERPSPDFFileFolderPath"
        Me.btnTERPSPDFFileFolderPath.TabIndex = 456
        Me.btnTERPSPDFFileFolderPath.AutoSize = True
        Me.btnTERPSPDFFileFolderPath.Text = "TERPSPDF File Folder Path"
        Me.btnTERPSPDFFileFolderPath.UseVisualStyleBackColor = True
        '
        'chkMatchSIMRwy
        '
        Me.chkMatchSIMRwy.Name = "chkMatchSIMRwy"
        Me.chkMatchSIMRwy.TabIndex = 457
        Me.chkMatchSIMRwy.AutoSize = True
        Me.chkMatchSIMRwy.Text = "Match SIM Rwy"
        Me.chkMatchSIMRwy.UseVisualStyleBackColor = True
        '
        'chkDisableAutoDisconnect
        '
        Me.chkDisableAutoDisconnect.Name = "chkDisableAutoDisconnect"
        Me.chkDisableAutoDisconnect.TabIndex = 458
        Me.chkDisableAutoDisconnect.AutoSize = True
        Me.chkDisableAutoDisconnect.Text = "Disable Auto Disconnect"
        Me.chkDisableAutoDisconnect.UseVisualStyleBackColor = True
        '
        'chkIgnoreAirwayAltitudeRestrictions
        '
        Me.chkIgnoreAirwayAltitudeRestrictions.Name = "chkIgnoreAirwayAltitudeRestrictions"
        Me.chkIgnoreAirwayAltitudeRestrictions.TabIndex = 459
        Me.chkIgnoreAirwayAltitudeRestrictions.AutoSize = True
        Me.chkIgnoreAirwayAltitudeRestrictions.Text = "Ignore Airway Altitude Restrictions"
        Me.chkIgnoreAirwayAltitudeRestrictions.UseVisualStyleBackColor = True
        '
        'chkInfoActsAsTower
        '
        Me.chkInfoActsAsTower.Name = "chkInfoActsAsTower"
        Me.chkInfoActsAsTower.TabIndex = 460
        Me.chkInfoActsAsTower.AutoSize = True
        Me.chkInfoActsAsTower.Text = "Info Acts As Tower"
        Me.chkInfoActsAsTower.UseVisualStyleBackColor = True
        '
        'Label101
        '
        Me.Label101.Name = "Label101"
        Me.Label101.TabIndex = 461
        Me.Label101.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label101.AutoSize = True
        Me.Label101.Text = "Force STAR Assignment:"
        '
        'Label51
        '
        Me.Label51.Name = "Label51"
        Me.Label51.TabIndex = 462
        Me.Label51.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label51.AutoSize = True
        Me.Label51.Text = "Force STAR Assignment:"
        '
        'numMinChatterPause
        '
        Me.numMinChatterPause.Name = "numMinChatterPause"
        Me.numMinChatterPause.TabIndex = 463
        Me.numMinChatterPause.Size = New System.Drawing.Size(80, 20)
        Me.numMinChatterPause.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numMinChatterPause.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkForceSTARAssignment
        '
        Me.chkForceSTARAssignment.Name = "chkForceSTARAssignment"
        Me.chkForceSTARAssignment.TabIndex = 464
        Me.chkForceSTARAssignment.AutoSize = True
        Me.chkForceSTARAssignment.Text = "Force STAR Assignment"
        Me.chkForceSTARAssignment.UseVisualStyleBackColor = True
        '
        'btnTestArrival
        '
        Me.btnTestArrival.Name = "btnTestArrival"
        Me.btnTestArrival.TabIndex = 465
        Me.btnTestArrival.AutoSize = True
        Me.btnTestArrival.Text = "Test Arrival"
        Me.btnTestArrival.UseVisualStyleBackColor = True
        '
        'chkUseRandomVoices
        '
        Me.chkUseRandomVoices.Name = "chkUseRandomVoices"
        Me.chkUseRandomVoices.TabIndex = 466
        Me.chkUseRandomVoices.AutoSize = True
        Me.chkUseRandomVoices.Text = "Use Random Voices"
        Me.chkUseRandomVoices.UseVisualStyleBackColor = True
        '
        'GroupBox72
        '
        Me.GroupBox72.Name = "GroupBox72"
        Me.GroupBox72.TabIndex = 467
        Me.GroupBox72.AutoSize = True
        Me.GroupBox72.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox72.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox72.Text = "Random Voice"
        Dim flowGroupBox72 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox72.AutoSize = True
        flowGroupBox72.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox72.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox72.Location = New System.Drawing.Point(6, 19)
        flowGroupBox72.Name = "flowGroupBox72"
        flowGroupBox72.WrapContents = False
        Me.GroupBox72.Controls.Add(flowGroupBox72)
        flowGroupBox72.Controls.Add(Me.btnTestRandomVoice)
        flowGroupBox72.Controls.Add(Me.Label20)
        flowGroupBox72.Controls.Add(Me.cbRandomVoiceNames)
        flowGroupBox72.Controls.Add(Me.Label102)
        flowGroupBox72.Controls.Add(Me.btnDeleteRandomVoice)
        flowGroupBox72.Controls.Add(Me.btnAddRandomVoice)
        flowGroupBox72.Controls.Add(Me.btnEditRandomVoice)
        flowGroupBox72.Controls.Add(Me.Label103)
        flowGroupBox72.Controls.Add(Me.Label104)
        flowGroupBox72.Controls.Add(Me.chkDisplayRandomVoiceAssignments)
        flowGroupBox72.Controls.Add(Me.Label105)
        '
        'Label20
        '
        Me.Label20.Name = "Label20"
        Me.Label20.TabIndex = 468
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label20.AutoSize = True
        Me.Label20.Text = "Random Voice Names:"
        '
        'btnTestRandomVoice
        '
        Me.btnTestRandomVoice.Name = "btnTestRandomVoice"
        Me.btnTestRandomVoice.TabIndex = 469
        Me.btnTestRandomVoice.AutoSize = True
        Me.btnTestRandomVoice.Text = "Test Random Voice"
        Me.btnTestRandomVoice.UseVisualStyleBackColor = True
        '
        'cbRandomVoiceNames
        '
        Me.cbRandomVoiceNames.Name = "cbRandomVoiceNames"
        Me.cbRandomVoiceNames.TabIndex = 470
        Me.cbRandomVoiceNames.Size = New System.Drawing.Size(220, 20)
        Me.cbRandomVoiceNames.DataSource = Me.bsATCRandomVoices
        Me.cbRandomVoiceNames.DisplayMember = "Name"
        '
        'Label102
        '
        Me.Label102.Name = "Label102"
        Me.Label102.TabIndex = 471
        Me.Label102.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label102.AutoSize = True
        Me.Label102.Text = "Delete Random Voice:"
        '
        'btnDeleteRandomVoice
        '
        Me.btnDeleteRandomVoice.Name = "btnDeleteRandomVoice"
        Me.btnDeleteRandomVoice.TabIndex = 472
        Me.btnDeleteRandomVoice.AutoSize = True
        Me.btnDeleteRandomVoice.Text = "Delete Random Voice"
        Me.btnDeleteRandomVoice.UseVisualStyleBackColor = True
        '
        'btnAddRandomVoice
        '
        Me.btnAddRandomVoice.Name = "btnAddRandomVoice"
        Me.btnAddRandomVoice.TabIndex = 473
        Me.btnAddRandomVoice.AutoSize = True
        Me.btnAddRandomVoice.Text = "Add Random Voice"
        Me.btnAddRandomVoice.UseVisualStyleBackColor = True
        '
        'btnEditRandomVoice
        '
        Me.btnEditRandomVoice.Name = "btnEditRandomVoice"
        Me.btnEditRandomVoice.TabIndex = 474
        Me.btnEditRandomVoice.AutoSize = True
        Me.btnEditRandomVoice.Text = "Edit Random Voice"
        Me.btnEditRandomVoice.UseVisualStyleBackColor = True
        '
        'Label103
        '
        Me.Label103.Name = "Label103"
        Me.Label103.TabIndex = 475
        Me.Label103.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label103.AutoSize = True
        Me.Label103.Text = "Display Random Voice Assignments:"
        '
        'Label104
        '
        Me.Label104.Name = "Label104"
        Me.Label104.TabIndex = 476
        Me.Label104.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label104.AutoSize = True
        Me.Label104.Text = "Display Random Voice Assignments:"
        '
        'chkDisplayRandomVoiceAssignments
        '
        Me.chkDisplayRandomVoiceAssignments.Name = "chkDisplayRandomVoiceAssignments"
        Me.chkDisplayRandomVoiceAssignments.TabIndex = 477
        Me.chkDisplayRandomVoiceAssignments.AutoSize = True
        Me.chkDisplayRandomVoiceAssignments.Text = "Display Random Voice Assignments"
        Me.chkDisplayRandomVoiceAssignments.UseVisualStyleBackColor = True
        '
        'Label105
        '
        Me.Label105.Name = "Label105"
        Me.Label105.TabIndex = 478
        Me.Label105.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label105.AutoSize = True
        Me.Label105.Text = "Display Random Voice Assignments:"
        '
        'numSpeechRecognizedToneVolume
        '
        Me.numSpeechRecognizedToneVolume.Name = "numSpeechRecognizedToneVolume"
        Me.numSpeechRecognizedToneVolume.TabIndex = 479
        Me.numSpeechRecognizedToneVolume.Size = New System.Drawing.Size(80, 20)
        Me.numSpeechRecognizedToneVolume.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numSpeechRecognizedToneVolume.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'GroupBox69
        '
        Me.GroupBox69.Name = "GroupBox69"
        Me.GroupBox69.TabIndex = 480
        Me.GroupBox69.AutoSize = True
        Me.GroupBox69.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox69.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox69.Text = "Display Next ATC Waypoint"
        Dim flowGroupBox69 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox69.AutoSize = True
        flowGroupBox69.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox69.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox69.Location = New System.Drawing.Point(6, 19)
        flowGroupBox69.Name = "flowGroupBox69"
        flowGroupBox69.WrapContents = False
        Me.GroupBox69.Controls.Add(flowGroupBox69)
        flowGroupBox69.Controls.Add(Me.chkDisplayNextATCWaypoint)
        flowGroupBox69.Controls.Add(Me.Label106)
        flowGroupBox69.Controls.Add(Me.cbChatterRegion)
        flowGroupBox69.Controls.Add(Me.chkRandomizeApproachTypes)
        '
        'chkHotKeysRequireFocus
        '
        Me.chkHotKeysRequireFocus.Name = "chkHotKeysRequireFocus"
        Me.chkHotKeysRequireFocus.TabIndex = 481
        Me.chkHotKeysRequireFocus.AutoSize = True
        Me.chkHotKeysRequireFocus.Text = "Hot Keys Require Focus"
        Me.chkHotKeysRequireFocus.UseVisualStyleBackColor = True
        '
        'chkDisplayNextATCWaypoint
        '
        Me.chkDisplayNextATCWaypoint.Name = "chkDisplayNextATCWaypoint"
        Me.chkDisplayNextATCWaypoint.TabIndex = 482
        Me.chkDisplayNextATCWaypoint.AutoSize = True
        Me.chkDisplayNextATCWaypoint.Text = "Display Next ATC Waypoint"
        Me.chkDisplayNextATCWaypoint.UseVisualStyleBackColor = True
        '
        'cbChatterRegion
        '
        Me.cbChatterRegion.Name = "cbChatterRegion"
        Me.cbChatterRegion.TabIndex = 483
        Me.cbChatterRegion.Size = New System.Drawing.Size(220, 20)
        '
        'Label106
        '
        Me.Label106.Name = "Label106"
        Me.Label106.TabIndex = 484
        Me.Label106.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label106.AutoSize = True
        Me.Label106.Text = "Chatter Region:"
        '
        'chkRandomizeApproachTypes
        '
        Me.chkRandomizeApproachTypes.Name = "chkRandomizeApproachTypes"
        Me.chkRandomizeApproachTypes.TabIndex = 485
        Me.chkRandomizeApproachTypes.AutoSize = True
        Me.chkRandomizeApproachTypes.Text = "Randomize Approach Types"
        Me.chkRandomizeApproachTypes.UseVisualStyleBackColor = True
        '
        'GroupBox74
        '
        Me.GroupBox74.Name = "GroupBox74"
        Me.GroupBox74.TabIndex = 486
        Me.GroupBox74.AutoSize = True
        Me.GroupBox74.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox74.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox74.Text = "Launch Speech Assistant As Child Window"
        Dim flowGroupBox74 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox74.AutoSize = True
        flowGroupBox74.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox74.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox74.Location = New System.Drawing.Point(6, 19)
        flowGroupBox74.Name = "flowGroupBox74"
        flowGroupBox74.WrapContents = False
        Me.GroupBox74.Controls.Add(flowGroupBox74)
        flowGroupBox74.Controls.Add(Me.chkLaunchSpeechAssistantAsChildWindow)
        flowGroupBox74.Controls.Add(Me.chkPauseOnSIMPause)
        '
        'chkLaunchSpeechAssistantAsChildWindow
        '
        Me.chkLaunchSpeechAssistantAsChildWindow.Name = "chkLaunchSpeechAssistantAsChildWindow"
        Me.chkLaunchSpeechAssistantAsChildWindow.TabIndex = 487
        Me.chkLaunchSpeechAssistantAsChildWindow.AutoSize = True
        Me.chkLaunchSpeechAssistantAsChildWindow.Text = "Launch Speech Assistant As Child Window"
        Me.chkLaunchSpeechAssistantAsChildWindow.UseVisualStyleBackColor = True
        '
        'chkPauseOnSIMPause
        '
        Me.chkPauseOnSIMPause.Name = "chkPauseOnSIMPause"
        Me.chkPauseOnSIMPause.TabIndex = 488
        Me.chkPauseOnSIMPause.AutoSize = True
        Me.chkPauseOnSIMPause.Text = "Pause On SIM Pause"
        Me.chkPauseOnSIMPause.UseVisualStyleBackColor = True
        '
        'chkUseXPlane11Format
        '
        Me.chkUseXPlane11Format.Name = "chkUseXPlane11Format"
        Me.chkUseXPlane11Format.TabIndex = 489
        Me.chkUseXPlane11Format.AutoSize = True
        Me.chkUseXPlane11Format.Text = "Use X Plane 11 Format"
        Me.chkUseXPlane11Format.UseVisualStyleBackColor = True
        '
        'GroupBox75
        '
        Me.GroupBox75.Name = "GroupBox75"
        Me.GroupBox75.TabIndex = 490
        Me.GroupBox75.AutoSize = True
        Me.GroupBox75.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox75.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox75.Text = "XP Host IP Address"
        Dim flowGroupBox75 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox75.AutoSize = True
        flowGroupBox75.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox75.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox75.Location = New System.Drawing.Point(6, 19)
        flowGroupBox75.Name = "flowGroupBox75"
        flowGroupBox75.WrapContents = False
        Me.GroupBox75.Controls.Add(flowGroupBox75)
        flowGroupBox75.Controls.Add(Me.Label108)
        flowGroupBox75.Controls.Add(Me.txtXPHostIPAddress)
        flowGroupBox75.Controls.Add(Me.Label109)
        flowGroupBox75.Controls.Add(Me.btnSaveXPIPAddress)
        flowGroupBox75.Controls.Add(Me.chkUseXP115Traffic)
        '
        'txtXPHostIPAddress
        '
        Me.txtXPHostIPAddress.Name = "txtXPHostIPAddress"
        Me.txtXPHostIPAddress.TabIndex = 491
        Me.txtXPHostIPAddress.Size = New System.Drawing.Size(220, 20)
        '
        'Label108
        '
        Me.Label108.Name = "Label108"
        Me.Label108.TabIndex = 492
        Me.Label108.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label108.AutoSize = True
        Me.Label108.Text = "XP Host IP Address:"
        '
        'Label109
        '
        Me.Label109.Name = "Label109"
        Me.Label109.TabIndex = 493
        Me.Label109.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label109.AutoSize = True
        Me.Label109.Text = "Save XPIP Address:"
        '
        'btnSaveXPIPAddress
        '
        Me.btnSaveXPIPAddress.Name = "btnSaveXPIPAddress"
        Me.btnSaveXPIPAddress.TabIndex = 494
        Me.btnSaveXPIPAddress.AutoSize = True
        Me.btnSaveXPIPAddress.Text = "Save XPIP Address"
        Me.btnSaveXPIPAddress.UseVisualStyleBackColor = True
        '
        'chkUseXP115Traffic
        '
        Me.chkUseXP115Traffic.Name = "chkUseXP115Traffic"
        Me.chkUseXP115Traffic.TabIndex = 495
        Me.chkUseXP115Traffic.AutoSize = True
        Me.chkUseXP115Traffic.Text = "Use XP115 Traffic"
        Me.chkUseXP115Traffic.UseVisualStyleBackColor = True
        '
        'GroupBox76
        '
        Me.GroupBox76.Name = "GroupBox76"
        Me.GroupBox76.TabIndex = 496
        Me.GroupBox76.AutoSize = True
        Me.GroupBox76.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox76.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox76.Text = "Enable Copilot Respond To Radio Hot Key"
        Dim flowGroupBox76 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox76.AutoSize = True
        flowGroupBox76.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox76.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox76.Location = New System.Drawing.Point(6, 19)
        flowGroupBox76.Name = "flowGroupBox76"
        flowGroupBox76.WrapContents = False
        Me.GroupBox76.Controls.Add(flowGroupBox76)
        flowGroupBox76.Controls.Add(Me.chkEnableCopilotRespondToRadioHotKey)
        flowGroupBox76.Controls.Add(Me.btnSetCopilotRespondToRadioHotKey)
        flowGroupBox76.Controls.Add(Me.lblCopilotRespondToRadioKeyCode)
        flowGroupBox76.Controls.Add(Me.btnClearCopilotRespondToRadioHotKey)
        flowGroupBox76.Controls.Add(Me.Label115)
        '
        'chkEnableCopilotRespondToRadioHotKey
        '
        Me.chkEnableCopilotRespondToRadioHotKey.Name = "chkEnableCopilotRespondToRadioHotKey"
        Me.chkEnableCopilotRespondToRadioHotKey.TabIndex = 497
        Me.chkEnableCopilotRespondToRadioHotKey.AutoSize = True
        Me.chkEnableCopilotRespondToRadioHotKey.Text = "Enable Copilot Respond To Radio Hot Key"
        Me.chkEnableCopilotRespondToRadioHotKey.UseVisualStyleBackColor = True
        '
        'btnSetCopilotRespondToRadioHotKey
        '
        Me.btnSetCopilotRespondToRadioHotKey.Name = "btnSetCopilotRespondToRadioHotKey"
        Me.btnSetCopilotRespondToRadioHotKey.TabIndex = 498
        Me.btnSetCopilotRespondToRadioHotKey.AutoSize = True
        Me.btnSetCopilotRespondToRadioHotKey.Text = "Set Copilot Respond To Radio Hot Key"
        Me.btnSetCopilotRespondToRadioHotKey.UseVisualStyleBackColor = True
        '
        'lblCopilotRespondToRadioKeyCode
        '
        Me.lblCopilotRespondToRadioKeyCode.Name = "lblCopilotRespondToRadioKeyCode"
        Me.lblCopilotRespondToRadioKeyCode.TabIndex = 499
        Me.lblCopilotRespondToRadioKeyCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCopilotRespondToRadioKeyCode.AutoSize = True
        Me.lblCopilotRespondToRadioKeyCode.Text = "Copilot Respond To Radio Key Code"
        '
        'btnClearCopilotRespondToRadioHotKey
        '
        Me.btnClearCopilotRespondToRadioHotKey.Name = "btnClearCopilotRespondToRadioHotKey"
        Me.btnClearCopilotRespondToRadioHotKey.TabIndex = 500
        Me.btnClearCopilotRespondToRadioHotKey.AutoSize = True
        Me.btnClearCopilotRespondToRadioHotKey.Text = "Clear Copilot Respond To Radio Hot Key"
        Me.btnClearCopilotRespondToRadioHotKey.UseVisualStyleBackColor = True
        '
        'Label115
        '
        Me.Label115.Name = "Label115"
        Me.Label115.TabIndex = 501
        Me.Label115.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label115.AutoSize = True
        Me.Label115.Text = "Clear Copilot Respond To Radio Hot Key:"
        '
        'GroupBox77
        '
        Me.GroupBox77.Name = "GroupBox77"
        Me.GroupBox77.TabIndex = 502
        Me.GroupBox77.AutoSize = True
        Me.GroupBox77.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox77.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox77.Text = "Enable Copilot Respond To Radio Btn"
        Dim flowGroupBox77 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox77.AutoSize = True
        flowGroupBox77.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox77.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox77.Location = New System.Drawing.Point(6, 19)
        flowGroupBox77.Name = "flowGroupBox77"
        flowGroupBox77.WrapContents = False
        Me.GroupBox77.Controls.Add(flowGroupBox77)
        flowGroupBox77.Controls.Add(Me.chkEnableCopilotRespondToRadioBtn)
        flowGroupBox77.Controls.Add(Me.btnClearCopilotRespondToRadioBtn)
        flowGroupBox77.Controls.Add(Me.btnSetCopilotRespondToRadioBtn)
        flowGroupBox77.Controls.Add(Me.lblCopilotRespondToRadioBtnNumber)
        flowGroupBox77.Controls.Add(Me.lblCopilotRespondToRadioBtnJoystickDevice)
        flowGroupBox77.Controls.Add(Me.Label112)
        flowGroupBox77.Controls.Add(Me.Label113)
        flowGroupBox77.Controls.Add(Me.Label111)
        flowGroupBox77.Controls.Add(Me.lblXP115RootDir)
        flowGroupBox77.Controls.Add(Me.btnXP115RootDir)
        flowGroupBox77.Controls.Add(Me.btnInstallXP115Plugin)
        flowGroupBox77.Controls.Add(Me.Label110)
        flowGroupBox77.Controls.Add(Me.btnDeactivate)
        flowGroupBox77.Controls.Add(Me.btnWxRefresh)
        flowGroupBox77.Controls.Add(Me.chkAllowNegativeScreenLocations)
        flowGroupBox77.Controls.Add(Me.chkUseSlowXPLink)
        flowGroupBox77.Controls.Add(Me.chkEnableHiddenAcft)
        flowGroupBox77.Controls.Add(Me.btnReloadVoices)
        '
        'chkEnableCopilotRespondToRadioBtn
        '
        Me.chkEnableCopilotRespondToRadioBtn.Name = "chkEnableCopilotRespondToRadioBtn"
        Me.chkEnableCopilotRespondToRadioBtn.TabIndex = 503
        Me.chkEnableCopilotRespondToRadioBtn.AutoSize = True
        Me.chkEnableCopilotRespondToRadioBtn.Text = "Enable Copilot Respond To Radio Btn"
        Me.chkEnableCopilotRespondToRadioBtn.UseVisualStyleBackColor = True
        '
        'btnClearCopilotRespondToRadioBtn
        '
        Me.btnClearCopilotRespondToRadioBtn.Name = "btnClearCopilotRespondToRadioBtn"
        Me.btnClearCopilotRespondToRadioBtn.TabIndex = 504
        Me.btnClearCopilotRespondToRadioBtn.AutoSize = True
        Me.btnClearCopilotRespondToRadioBtn.Text = "Clear Copilot Respond To Radio Btn"
        Me.btnClearCopilotRespondToRadioBtn.UseVisualStyleBackColor = True
        '
        'btnSetCopilotRespondToRadioBtn
        '
        Me.btnSetCopilotRespondToRadioBtn.Name = "btnSetCopilotRespondToRadioBtn"
        Me.btnSetCopilotRespondToRadioBtn.TabIndex = 505
        Me.btnSetCopilotRespondToRadioBtn.AutoSize = True
        Me.btnSetCopilotRespondToRadioBtn.Text = "Set Copilot Respond To Radio Btn"
        Me.btnSetCopilotRespondToRadioBtn.UseVisualStyleBackColor = True
        '
        'lblCopilotRespondToRadioBtnNumber
        '
        Me.lblCopilotRespondToRadioBtnNumber.Name = "lblCopilotRespondToRadioBtnNumber"
        Me.lblCopilotRespondToRadioBtnNumber.TabIndex = 506
        Me.lblCopilotRespondToRadioBtnNumber.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCopilotRespondToRadioBtnNumber.AutoSize = True
        Me.lblCopilotRespondToRadioBtnNumber.Text = "Copilot Respond To Radio Btn Number"
        '
        'lblCopilotRespondToRadioBtnJoystickDevice
        '
        Me.lblCopilotRespondToRadioBtnJoystickDevice.Name = "lblCopilotRespondToRadioBtnJoystickDevice"
        Me.lblCopilotRespondToRadioBtnJoystickDevice.TabIndex = 507
        Me.lblCopilotRespondToRadioBtnJoystickDevice.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCopilotRespondToRadioBtnJoystickDevice.AutoSize = True
        Me.lblCopilotRespondToRadioBtnJoystickDevice.Text = "Copilot Respond To Radio Btn Joystick Device"
        '
        'Label112
        '
        Me.Label112.Name = "Label112"
        Me.Label112.TabIndex = 508
        Me.Label112.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label112.AutoSize = True
        Me.Label112.Text = "Copilot Respond To Radio Btn Joystick Device:"
        '
        'Label113
        '
        Me.Label113.Name = "Label113"
        Me.Label113.TabIndex = 509
        Me.Label113.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label113.AutoSize = True
        Me.Label113.Text = "XP115 Root Dir:"
        '
        'Label111
        '
        Me.Label111.Name = "Label111"
        Me.Label111.TabIndex = 510
        Me.Label111.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label111.AutoSize = True
        Me.Label111.Text = "XP115 Root Dir:"
        '
        'lblXP115RootDir
        '
        Me.lblXP115RootDir.Name = "lblXP115RootDir"
        Me.lblXP115RootDir.TabIndex = 511
        Me.lblXP115RootDir.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblXP115RootDir.AutoSize = True
        Me.lblXP115RootDir.Text = "XP115 Root Dir"
        '
        'btnXP115RootDir
        '
        Me.btnXP115RootDir.Name = "btnXP115RootDir"
        Me.btnXP115RootDir.TabIndex = 512
        Me.btnXP115RootDir.AutoSize = True
        Me.btnXP115RootDir.Text = "XP115 Root Dir"
        Me.btnXP115RootDir.UseVisualStyleBackColor = True
        '
        'btnInstallXP115Plugin
        '
        Me.btnInstallXP115Plugin.Name = "btnInstallXP115Plugin"
        Me.btnInstallXP115Plugin.TabIndex = 513
        Me.btnInstallXP115Plugin.AutoSize = True
        Me.btnInstallXP115Plugin.Text = "Install XP115 Plugin"
        Me.btnInstallXP115Plugin.UseVisualStyleBackColor = True
        '
        'Label110
        '
        Me.Label110.Name = "Label110"
        Me.Label110.TabIndex = 514
        Me.Label110.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label110.AutoSize = True
        Me.Label110.Text = "Deactivate:"
        '
        'btnDeactivate
        '
        Me.btnDeactivate.Name = "btnDeactivate"
        Me.btnDeactivate.TabIndex = 515
        Me.btnDeactivate.AutoSize = True
        Me.btnDeactivate.Text = "Deactivate"
        Me.btnDeactivate.UseVisualStyleBackColor = True
        '
        'btnWxRefresh
        '
        Me.btnWxRefresh.Name = "btnWxRefresh"
        Me.btnWxRefresh.TabIndex = 516
        Me.btnWxRefresh.AutoSize = True
        Me.btnWxRefresh.Text = "Wx Refresh"
        Me.btnWxRefresh.UseVisualStyleBackColor = True
        '
        'chkAllowNegativeScreenLocations
        '
        Me.chkAllowNegativeScreenLocations.Name = "chkAllowNegativeScreenLocations"
        Me.chkAllowNegativeScreenLocations.TabIndex = 517
        Me.chkAllowNegativeScreenLocations.AutoSize = True
        Me.chkAllowNegativeScreenLocations.Text = "Allow Negative Screen Locations"
        Me.chkAllowNegativeScreenLocations.UseVisualStyleBackColor = True
        '
        'chkUseSlowXPLink
        '
        Me.chkUseSlowXPLink.Name = "chkUseSlowXPLink"
        Me.chkUseSlowXPLink.TabIndex = 518
        Me.chkUseSlowXPLink.AutoSize = True
        Me.chkUseSlowXPLink.Text = "Use Slow XP Link"
        Me.chkUseSlowXPLink.UseVisualStyleBackColor = True
        '
        'chkEnableHiddenAcft
        '
        Me.chkEnableHiddenAcft.Name = "chkEnableHiddenAcft"
        Me.chkEnableHiddenAcft.TabIndex = 519
        Me.chkEnableHiddenAcft.AutoSize = True
        Me.chkEnableHiddenAcft.Text = "Enable Hidden Acft"
        Me.chkEnableHiddenAcft.UseVisualStyleBackColor = True
        '
        'btnReloadVoices
        '
        Me.btnReloadVoices.Name = "btnReloadVoices"
        Me.btnReloadVoices.TabIndex = 520
        Me.btnReloadVoices.AutoSize = True
        Me.btnReloadVoices.Text = "Reload Voices"
        Me.btnReloadVoices.UseVisualStyleBackColor = True
        '
        'GroupBox73
        '
        Me.GroupBox73.Name = "GroupBox73"
        Me.GroupBox73.TabIndex = 521
        Me.GroupBox73.AutoSize = True
        Me.GroupBox73.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox73.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox73.Text = "Play Chatter Hot Key"
        Dim flowGroupBox73 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox73.AutoSize = True
        flowGroupBox73.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox73.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox73.Location = New System.Drawing.Point(6, 19)
        flowGroupBox73.Name = "flowGroupBox73"
        flowGroupBox73.WrapContents = False
        Me.GroupBox73.Controls.Add(flowGroupBox73)
        flowGroupBox73.Controls.Add(Me.LblPlayChatterHotKey)
        flowGroupBox73.Controls.Add(Me.btnSetPlayChatterHotKey)
        flowGroupBox73.Controls.Add(Me.chkPlayChatterHotKeyEnabled)
        flowGroupBox73.Controls.Add(Me.Label107)
        flowGroupBox73.Controls.Add(Me.btnClearPlayChatterHotKey)
        '
        'LblPlayChatterHotKey
        '
        Me.LblPlayChatterHotKey.Name = "LblPlayChatterHotKey"
        Me.LblPlayChatterHotKey.TabIndex = 522
        Me.LblPlayChatterHotKey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LblPlayChatterHotKey.AutoSize = True
        Me.LblPlayChatterHotKey.Text = "Play Chatter Hot Key"
        '
        'btnSetPlayChatterHotKey
        '
        Me.btnSetPlayChatterHotKey.Name = "btnSetPlayChatterHotKey"
        Me.btnSetPlayChatterHotKey.TabIndex = 523
        Me.btnSetPlayChatterHotKey.AutoSize = True
        Me.btnSetPlayChatterHotKey.Text = "Set Play Chatter Hot Key"
        Me.btnSetPlayChatterHotKey.UseVisualStyleBackColor = True
        '
        'chkPlayChatterHotKeyEnabled
        '
        Me.chkPlayChatterHotKeyEnabled.Name = "chkPlayChatterHotKeyEnabled"
        Me.chkPlayChatterHotKeyEnabled.TabIndex = 524
        Me.chkPlayChatterHotKeyEnabled.AutoSize = True
        Me.chkPlayChatterHotKeyEnabled.Text = "Play Chatter Hot Key Enabled"
        Me.chkPlayChatterHotKeyEnabled.UseVisualStyleBackColor = True
        '
        'Label107
        '
        Me.Label107.Name = "Label107"
        Me.Label107.TabIndex = 525
        Me.Label107.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label107.AutoSize = True
        Me.Label107.Text = "Clear Play Chatter Hot Key:"
        '
        'btnClearPlayChatterHotKey
        '
        Me.btnClearPlayChatterHotKey.Name = "btnClearPlayChatterHotKey"
        Me.btnClearPlayChatterHotKey.TabIndex = 526
        Me.btnClearPlayChatterHotKey.AutoSize = True
        Me.btnClearPlayChatterHotKey.Text = "Clear Play Chatter Hot Key"
        Me.btnClearPlayChatterHotKey.UseVisualStyleBackColor = True
        '
        'GroupBox78
        '
        Me.GroupBox78.Name = "GroupBox78"
        Me.GroupBox78.TabIndex = 527
        Me.GroupBox78.AutoSize = True
        Me.GroupBox78.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox78.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox78.Text = "PTT Pressed Tone Volume"
        Dim flowGroupBox78 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox78.AutoSize = True
        flowGroupBox78.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox78.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox78.Location = New System.Drawing.Point(6, 19)
        flowGroupBox78.Name = "flowGroupBox78"
        flowGroupBox78.WrapContents = False
        Me.GroupBox78.Controls.Add(flowGroupBox78)
        flowGroupBox78.Controls.Add(Me.Label2)
        flowGroupBox78.Controls.Add(Me.numPTTPressedToneVolume)
        flowGroupBox78.Controls.Add(Me.btnPTTPressedToneTest)
        flowGroupBox78.Controls.Add(Me.Label114)
        flowGroupBox78.Controls.Add(Me.comboPTTPressedTone)
        flowGroupBox78.Controls.Add(Me.chkPTTPressedTone)
        flowGroupBox78.Controls.Add(Me.Label116)
        flowGroupBox78.Controls.Add(Me.numChatterVolume)
        flowGroupBox78.Controls.Add(Me.btnSetAllRandomVolumes)
        flowGroupBox78.Controls.Add(Me.Label117)
        flowGroupBox78.Controls.Add(Me.numAllRandomVolumes)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 528
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Text = "PTT Pressed Tone Volume:"
        '
        'numPTTPressedToneVolume
        '
        Me.numPTTPressedToneVolume.Name = "numPTTPressedToneVolume"
        Me.numPTTPressedToneVolume.TabIndex = 529
        Me.numPTTPressedToneVolume.Size = New System.Drawing.Size(80, 20)
        Me.numPTTPressedToneVolume.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numPTTPressedToneVolume.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'btnPTTPressedToneTest
        '
        Me.btnPTTPressedToneTest.Name = "btnPTTPressedToneTest"
        Me.btnPTTPressedToneTest.TabIndex = 530
        Me.btnPTTPressedToneTest.AutoSize = True
        Me.btnPTTPressedToneTest.Text = "PTT Pressed Tone Test"
        Me.btnPTTPressedToneTest.UseVisualStyleBackColor = True
        '
        'comboPTTPressedTone
        '
        Me.comboPTTPressedTone.Name = "comboPTTPressedTone"
        Me.comboPTTPressedTone.TabIndex = 531
        Me.comboPTTPressedTone.Size = New System.Drawing.Size(220, 20)
        '
        'Label114
        '
        Me.Label114.Name = "Label114"
        Me.Label114.TabIndex = 532
        Me.Label114.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label114.AutoSize = True
        Me.Label114.Text = "PTT Pressed Tone:"
        '
        'chkPTTPressedTone
        '
        Me.chkPTTPressedTone.Name = "chkPTTPressedTone"
        Me.chkPTTPressedTone.TabIndex = 533
        Me.chkPTTPressedTone.AutoSize = True
        Me.chkPTTPressedTone.Text = "PTT Pressed Tone"
        Me.chkPTTPressedTone.UseVisualStyleBackColor = True
        '
        'Label116
        '
        Me.Label116.Name = "Label116"
        Me.Label116.TabIndex = 534
        Me.Label116.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label116.AutoSize = True
        Me.Label116.Text = "Chatter Volume:"
        '
        'numChatterVolume
        '
        Me.numChatterVolume.Name = "numChatterVolume"
        Me.numChatterVolume.TabIndex = 535
        Me.numChatterVolume.Size = New System.Drawing.Size(80, 20)
        Me.numChatterVolume.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numChatterVolume.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'btnSetAllRandomVolumes
        '
        Me.btnSetAllRandomVolumes.Name = "btnSetAllRandomVolumes"
        Me.btnSetAllRandomVolumes.TabIndex = 536
        Me.btnSetAllRandomVolumes.AutoSize = True
        Me.btnSetAllRandomVolumes.Text = "Set All Random Volumes"
        Me.btnSetAllRandomVolumes.UseVisualStyleBackColor = True
        '
        'Label117
        '
        Me.Label117.Name = "Label117"
        Me.Label117.TabIndex = 537
        Me.Label117.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label117.AutoSize = True
        Me.Label117.Text = "All Random Volumes:"
        '
        'numAllRandomVolumes
        '
        Me.numAllRandomVolumes.Name = "numAllRandomVolumes"
        Me.numAllRandomVolumes.TabIndex = 538
        Me.numAllRandomVolumes.Size = New System.Drawing.Size(80, 20)
        Me.numAllRandomVolumes.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numAllRandomVolumes.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'GroupBox79
        '
        Me.GroupBox79.Name = "GroupBox79"
        Me.GroupBox79.TabIndex = 539
        Me.GroupBox79.AutoSize = True
        Me.GroupBox79.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox79.MinimumSize = New System.Drawing.Size(200, 0)
        Me.GroupBox79.Text = "Pronounce Whinds"
        Dim flowGroupBox79 As New System.Windows.Forms.FlowLayoutPanel()
        flowGroupBox79.AutoSize = True
        flowGroupBox79.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowGroupBox79.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowGroupBox79.Location = New System.Drawing.Point(6, 19)
        flowGroupBox79.Name = "flowGroupBox79"
        flowGroupBox79.WrapContents = False
        Me.GroupBox79.Controls.Add(flowGroupBox79)
        flowGroupBox79.Controls.Add(Me.chkPronounceWhinds)
        flowGroupBox79.Controls.Add(Me.Label118)
        flowGroupBox79.Controls.Add(Me.numWxRefreshTime)
        flowGroupBox79.Controls.Add(Me.chkOnlyDisplayAIRACDataAirports)
        flowGroupBox79.Controls.Add(Me.Label119)
        flowGroupBox79.Controls.Add(Me.numMinLandingRwyLength)
        flowGroupBox79.Controls.Add(Me.Label120)
        flowGroupBox79.Controls.Add(Me.numMinTakeoffRwyLength)
        flowGroupBox79.Controls.Add(Me.Label121)
        flowGroupBox79.Controls.Add(Me.numGoAroundDistance)
        flowGroupBox79.Controls.Add(Me.lblConversationTextFilePath)
        flowGroupBox79.Controls.Add(Me.chkConversationFileNewOnStartup)
        flowGroupBox79.Controls.Add(Me.Label122)
        flowGroupBox79.Controls.Add(Me.numExtendedFinalDist)
        flowGroupBox79.Controls.Add(Me.Label123)
        flowGroupBox79.Controls.Add(Me.numVectorLegDist)
        flowGroupBox79.Controls.Add(Me.numOnFinalSeparationSecs)
        flowGroupBox79.Controls.Add(Me.chkStartOnMainScreen)
        flowGroupBox79.Controls.Add(Me.chkEasyClearanceReadback)
        '
        'chkPronounceWhinds
        '
        Me.chkPronounceWhinds.Name = "chkPronounceWhinds"
        Me.chkPronounceWhinds.TabIndex = 540
        Me.chkPronounceWhinds.AutoSize = True
        Me.chkPronounceWhinds.Text = "Pronounce Whinds"
        Me.chkPronounceWhinds.UseVisualStyleBackColor = True
        '
        'numWxRefreshTime
        '
        Me.numWxRefreshTime.Name = "numWxRefreshTime"
        Me.numWxRefreshTime.TabIndex = 541
        Me.numWxRefreshTime.Size = New System.Drawing.Size(80, 20)
        Me.numWxRefreshTime.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numWxRefreshTime.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkOnlyDisplayAIRACDataAirports
        '
        Me.chkOnlyDisplayAIRACDataAirports.Name = "chkOnlyDisplayAIRACDataAirports"
        Me.chkOnlyDisplayAIRACDataAirports.TabIndex = 542
        Me.chkOnlyDisplayAIRACDataAirports.AutoSize = True
        Me.chkOnlyDisplayAIRACDataAirports.Text = "Only Display AIRAC Data Airports"
        Me.chkOnlyDisplayAIRACDataAirports.UseVisualStyleBackColor = True
        '
        'numMinLandingRwyLength
        '
        Me.numMinLandingRwyLength.Name = "numMinLandingRwyLength"
        Me.numMinLandingRwyLength.TabIndex = 543
        Me.numMinLandingRwyLength.Size = New System.Drawing.Size(80, 20)
        Me.numMinLandingRwyLength.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numMinLandingRwyLength.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.numMinLandingRwyLength.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'numMinTakeoffRwyLength
        '
        Me.numMinTakeoffRwyLength.Name = "numMinTakeoffRwyLength"
        Me.numMinTakeoffRwyLength.TabIndex = 544
        Me.numMinTakeoffRwyLength.Size = New System.Drawing.Size(80, 20)
        Me.numMinTakeoffRwyLength.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numMinTakeoffRwyLength.Maximum = New Decimal(New Integer() {20000, 0, 0, 0})
        Me.numMinTakeoffRwyLength.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label118
        '
        Me.Label118.Name = "Label118"
        Me.Label118.TabIndex = 545
        Me.Label118.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label118.AutoSize = True
        Me.Label118.Text = "Wx Refresh Time:"
        '
        'Label119
        '
        Me.Label119.Name = "Label119"
        Me.Label119.TabIndex = 546
        Me.Label119.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label119.AutoSize = True
        Me.Label119.Text = "Min Landing Rwy Length:"
        '
        'Label120
        '
        Me.Label120.Name = "Label120"
        Me.Label120.TabIndex = 547
        Me.Label120.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label120.AutoSize = True
        Me.Label120.Text = "Min Takeoff Rwy Length:"
        '
        'numGoAroundDistance
        '
        Me.numGoAroundDistance.Name = "numGoAroundDistance"
        Me.numGoAroundDistance.TabIndex = 548
        Me.numGoAroundDistance.Size = New System.Drawing.Size(80, 20)
        Me.numGoAroundDistance.DecimalPlaces = 1
        Me.numGoAroundDistance.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numGoAroundDistance.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label121
        '
        Me.Label121.Name = "Label121"
        Me.Label121.TabIndex = 549
        Me.Label121.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label121.AutoSize = True
        Me.Label121.Text = "Go Around Distance:"
        '
        'txtClimbDescentWarningInterval
        '
        Me.txtClimbDescentWarningInterval.Name = "txtClimbDescentWarningInterval"
        Me.txtClimbDescentWarningInterval.TabIndex = 550
        Me.txtClimbDescentWarningInterval.Size = New System.Drawing.Size(220, 20)
        '
        'Label122
        '
        Me.Label122.Name = "Label122"
        Me.Label122.TabIndex = 551
        Me.Label122.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label122.AutoSize = True
        Me.Label122.Text = "Extended Final Dist:"
        '
        'lblConversationTextFilePath
        '
        Me.lblConversationTextFilePath.Name = "lblConversationTextFilePath"
        Me.lblConversationTextFilePath.TabIndex = 552
        Me.lblConversationTextFilePath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblConversationTextFilePath.AutoSize = True
        Me.lblConversationTextFilePath.Text = "Conversation Text File Path"
        '
        'chkConversationFileNewOnStartup
        '
        Me.chkConversationFileNewOnStartup.Name = "chkConversationFileNewOnStartup"
        Me.chkConversationFileNewOnStartup.TabIndex = 553
        Me.chkConversationFileNewOnStartup.AutoSize = True
        Me.chkConversationFileNewOnStartup.Text = "Conversation File New On Startup"
        Me.chkConversationFileNewOnStartup.UseVisualStyleBackColor = True
        '
        'chkIgnoreSIDAltitudeRestrictions
        '
        Me.chkIgnoreSIDAltitudeRestrictions.Name = "chkIgnoreSIDAltitudeRestrictions"
        Me.chkIgnoreSIDAltitudeRestrictions.TabIndex = 554
        Me.chkIgnoreSIDAltitudeRestrictions.AutoSize = True
        Me.chkIgnoreSIDAltitudeRestrictions.Text = "Ignore SID Altitude Restrictions"
        Me.chkIgnoreSIDAltitudeRestrictions.UseVisualStyleBackColor = True
        '
        'chkCopilotChangesXPDR
        '
        Me.chkCopilotChangesXPDR.Name = "chkCopilotChangesXPDR"
        Me.chkCopilotChangesXPDR.TabIndex = 555
        Me.chkCopilotChangesXPDR.AutoSize = True
        Me.chkCopilotChangesXPDR.Text = "Copilot Changes XPDR"
        Me.chkCopilotChangesXPDR.UseVisualStyleBackColor = True
        '
        'numExtendedFinalDist
        '
        Me.numExtendedFinalDist.Name = "numExtendedFinalDist"
        Me.numExtendedFinalDist.TabIndex = 556
        Me.numExtendedFinalDist.Size = New System.Drawing.Size(80, 20)
        Me.numExtendedFinalDist.DecimalPlaces = 2
        Me.numExtendedFinalDist.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numExtendedFinalDist.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numExtendedFinalDist.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numExtendedFinalDist.Value = New Decimal(New Integer() {25, 0, 0, 131072})
        '
        'numVectorLegDist
        '
        Me.numVectorLegDist.Name = "numVectorLegDist"
        Me.numVectorLegDist.TabIndex = 557
        Me.numVectorLegDist.Size = New System.Drawing.Size(80, 20)
        Me.numVectorLegDist.DecimalPlaces = 1
        Me.numVectorLegDist.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.numVectorLegDist.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numVectorLegDist.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.numVectorLegDist.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'Label123
        '
        Me.Label123.Name = "Label123"
        Me.Label123.TabIndex = 558
        Me.Label123.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label123.AutoSize = True
        Me.Label123.Text = "Vector Leg Dist:"
        '
        'numOnFinalSeparationSecs
        '
        Me.numOnFinalSeparationSecs.Name = "numOnFinalSeparationSecs"
        Me.numOnFinalSeparationSecs.TabIndex = 559
        Me.numOnFinalSeparationSecs.Size = New System.Drawing.Size(80, 20)
        Me.numOnFinalSeparationSecs.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.numOnFinalSeparationSecs.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkFSSActsAsTower
        '
        Me.chkFSSActsAsTower.Name = "chkFSSActsAsTower"
        Me.chkFSSActsAsTower.TabIndex = 560
        Me.chkFSSActsAsTower.AutoSize = True
        Me.chkFSSActsAsTower.Text = "FSS Acts As Tower"
        Me.chkFSSActsAsTower.UseVisualStyleBackColor = True
        '
        'chkStartOnMainScreen
        '
        Me.chkStartOnMainScreen.Name = "chkStartOnMainScreen"
        Me.chkStartOnMainScreen.TabIndex = 561
        Me.chkStartOnMainScreen.AutoSize = True
        Me.chkStartOnMainScreen.Text = "Start On Main Screen"
        Me.chkStartOnMainScreen.UseVisualStyleBackColor = True
        '
        'chkEasyClearanceReadback
        '
        Me.chkEasyClearanceReadback.Name = "chkEasyClearanceReadback"
        Me.chkEasyClearanceReadback.TabIndex = 562
        Me.chkEasyClearanceReadback.AutoSize = True
        Me.chkEasyClearanceReadback.Text = "Easy Clearance Readback"
        Me.chkEasyClearanceReadback.UseVisualStyleBackColor = True
        '
        'chkATCAssignsSquawkCodes
        '
        Me.chkATCAssignsSquawkCodes.Name = "chkATCAssignsSquawkCodes"
        Me.chkATCAssignsSquawkCodes.TabIndex = 563
        Me.chkATCAssignsSquawkCodes.AutoSize = True
        Me.chkATCAssignsSquawkCodes.Text = "ATC Assigns Squawk Codes"
        Me.chkATCAssignsSquawkCodes.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Name = "Panel2"
        Me.Panel2.TabIndex = 564
        Me.Panel2.AutoSize = True
        Me.Panel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Dim flowPanel2 As New System.Windows.Forms.FlowLayoutPanel()
        flowPanel2.AutoSize = True
        flowPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        flowPanel2.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        flowPanel2.Name = "flowPanel2"
        flowPanel2.WrapContents = False
        Me.Panel2.Controls.Add(flowPanel2)
        '
        'btnRefreshSpeechOutputDevices
        '
        Me.btnRefreshSpeechOutputDevices.Name = "btnRefreshSpeechOutputDevices"
        Me.btnRefreshSpeechOutputDevices.TabIndex = 565
        Me.btnRefreshSpeechOutputDevices.AutoSize = True
        Me.btnRefreshSpeechOutputDevices.Text = "Refresh Speech Output Devices"
        Me.btnRefreshSpeechOutputDevices.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = ""
        '
        'dlgFolders
        '
        '
        'dlgSave
        '
        Me.dlgSave.FileName = ""
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(960, 680)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        CType(Me.numRadioBackgroundVolumePercent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxChatterPause, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedFSS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedUnicom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedDestTower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedDestGround, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedApproach, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedATCCtr4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedATCCtr3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedATCCtr2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedATCCtr1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedDeparture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedTower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedGround, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedClrDel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedPilot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeedATIS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndSilenceTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numInitialSilenceTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndSilenceTimeoutAmbiguous, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAltitudeChangeLeadTimeSecs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFSSVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUnicomVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDestTwrVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDestGndVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAppVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numATCVol4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numATCVol3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numATCVol2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numATCVol1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDepVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTwrVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numGndVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numClrDelVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPilotVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numATISVol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxTailwind, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMaxCrosswind, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numFrequencyChangeTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMinChatterPause, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsATCRandomVoices, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSpeechRecognizedToneVolume, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPTTPressedToneVolume, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numChatterVolume, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAllRandomVolumes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numWxRefreshTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMinLandingRwyLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMinTakeoffRwyLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numGoAroundDistance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numExtendedFinalDist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numVectorLegDist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOnFinalSeparationSecs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
