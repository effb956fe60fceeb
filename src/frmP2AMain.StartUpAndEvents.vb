''' <summary>
''' The main window's start-up pieces (called from frmP2AMain_Load and P2AMain_Load), the handlers
''' of its buttons and of the simulator, key and flight-plan events, and the windows it opens.
''' </summary>
Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    'Windows opened from the main window
    Private objXPDR As frmXPNDR
    Private objNavFreq As frmNavFreq
    Private objAutoPilot As frmAutoPilot
    Private objTERPsWin As frmTERPs
    Private objFlightPlanning As ucFltPln

    ' Mini mode (ToggleFullSize): the full-size and mini-size geometry each side keeps for the
    ' other to restore.
    Private FullSizeHeight As Integer
    Private FullSizeWidth As Integer
    Private FullSizeLocation As Point
    Private BottomSplitterDistance As Integer
    Private MiniSizeHeight As Integer
    Private MiniSizeWidth As Integer
    Private MiniSizeLocation As Point
    Private MiniSizeBottomSplitterDistance As Integer

    ' Standard pressure the altimeter double-click sets: millibars, and inches of mercury.
    Private Const BARO_DEFAULT_VALUE As String = "1013.25"
    Private Const BARO_DEFAULT_VALUE_29 As String = "29.92"

#Region "Settings keys InitApplicationParameters and LoadOptionValues read"
    ' Each setting is kept under its global's name, as P2AMain_Load does for its options and as
    ' frmConfig saves the traffic and X-Plane options.
    Private Const cphATISVolume As String = NameOf(gATISVolume)
    Private Const cphAppVolume As String = NameOf(gAppVolume)
    Private Const cphPilotVolume As String = NameOf(gPilotVolume)
    Private Const cphClrDelVolume As String = NameOf(gClrDelVolume)
    Private Const cphFSSVolume As String = NameOf(gFSSVolume)
    Private Const cphUnicomVolume As String = NameOf(gUnicomVolume)
    Private Const cphGndVolume As String = NameOf(gGndVolume)
    Private Const cphTwrVolume As String = NameOf(gTwrVolume)
    Private Const cphDepVolume As String = NameOf(gDepVolume)
    Private Const cphATC1Volume As String = NameOf(gATC1Volume)
    Private Const cphATC2Volume As String = NameOf(gATC2Volume)
    Private Const cphATC3Volume As String = NameOf(gATC3Volume)
    Private Const cphATC4Volume As String = NameOf(gATC4Volume)
    Private Const cphDestGndVolume As String = NameOf(gDestGndVolume)
    Private Const cphDestTwrVolume As String = NameOf(gDestTwrVolume)
    Private Const cphSpeechRateApproach As String = NameOf(gSpeechRateApproach)
    Private Const cphSpeechRateClrDel As String = NameOf(gSpeechRateClrDel)
    Private Const cphSpeechRatePilot As String = NameOf(gSpeechRatePilot)
    Private Const cphSpeechRateFSS As String = NameOf(gSpeechRateFSS)
    Private Const cphSpeechRateUnicom As String = NameOf(gSpeechRateUnicom)
    Private Const cphSpeechRateGround As String = NameOf(gSpeechRateGround)
    Private Const cphSpeechRateTower As String = NameOf(gSpeechRateTower)
    Private Const cphSpeechRateDeparture As String = NameOf(gSpeechRateDeparture)
    Private Const cphSpeechRateATCCtr1 As String = NameOf(gSpeechRateATCCtr1)
    Private Const cphSpeechRateATCCtr2 As String = NameOf(gSpeechRateATCCtr2)
    Private Const cphSpeechRateATCCtr3 As String = NameOf(gSpeechRateATCCtr3)
    Private Const cphSpeechRateATCCtr4 As String = NameOf(gSpeechRateATCCtr4)
    Private Const cphSpeechRateDestGround As String = NameOf(gSpeechRateDestGround)
    Private Const cphSpeechRateDestTower As String = NameOf(gSpeechRateDestTower)
    Private Const cphSpeechRateATIS As String = NameOf(gSpeechRateATIS)
    Private Const cphPilotVoiceName As String = NameOf(gPilotVoiceName)
    Private Const cphATISVoiceName As String = NameOf(gATISVoiceName)
    Private Const cphAircraftAlerts As String = NameOf(gAirborneTrafficAlertsEnabled)
    Private Const cphAITrafficFinalSeparationSeconds As String = NameOf(AITrafficFinalSeparationSeconds)
    Private Const cphXPIPAddress As String = NameOf(gXPIPAddress)
    Private Const cphUseXP115Traffic As String = NameOf(gUseXP115Traffic)
    Private Const cphXP115RootDir As String = NameOf(gXP115RootDir)
    Private Const cphTrafficNoJoyAlertIntervalSeconds As String = NameOf(gTrafficNoJoyAlertIntervalSeconds)
    Private Const cphTrafficSightedAlertIntervalSeconds As String = NameOf(gTrafficSightedAlertIntervalSeconds)
    Private Const cphTrafficNoJoyAlertDistIntervalNM As String = NameOf(gTrafficNoJoyAlertDistanceInterval)
    Private Const cphTrafficAlertProximity As String = NameOf(gTrafficAlertProximity)
    Private Const cphTrafficVertSeparatinFt As String = NameOf(gTrafficVertSeparationFt)

    ''' <summary>
    ''' The file LoadATCVoices reads the ATC voices from (in the user's application data, where
    ''' frmConfig and frmRandomVoiceEdit save them).
    ''' </summary>
    Private Const ATISVoiceName As String = "ATCVoices.xml"
#End Region

#Region "Start-up"

    ''' <summary>
    ''' Runs first in frmP2AMain_Load: the UI context the thread-safe helpers post to, the saved
    ''' settings and the navigation data (the window title shows its AIRAC cycle), then the window's
    ''' own start (P2AMain_Load). SetupSimConnect, which follows in the Load, reads the X-Plane
    ''' options LoadOptionValues sets.
    ''' </summary>
    Private Sub StartUp()
        SynchContext = TryCast(Threading.SynchronizationContext.Current, WindowsFormsSynchronizationContext)
        If SynchContext Is Nothing Then SynchContext = New WindowsFormsSynchronizationContext
        m_SyncContext = SynchContext

        InitApplicationParameters()
        LoadOptionValues()
        LoadATCVoices()

        Trace.WriteLine("Loading navigation data")
        FlightData.BackupBaseDBFile()
        FlightData.Init()

        P2AMain_Load()
    End Sub

    ''' <summary>
    ''' The GPS screen follows the main one-second timer (the timer only ticks with a simulator that
    ''' is not paused): it shows the waypoint the GPS's own tracking has sequenced on passage
    ''' (gGPS.onSecondTimerFired), with no nearest-waypoint search.
    ''' </summary>
    Private Sub InitTimer()
        RemoveHandler gMainSecondTimerFired, AddressOf OnMainSecondTimerFired
        AddHandler gMainSecondTimerFired, AddressOf OnMainSecondTimerFired
    End Sub

    Private Sub OnMainSecondTimerFired()
        UIBindingSourceAction(bsGPS, AddressOf UpdateBindingSource)
    End Sub

    ''' <summary>
    ''' Start state of the window: the remaining saved preferences and the call sign (GetDBSettings,
    ''' which needs gUnitsOfMeasure that P2AMain_Load has read by now; it also shows or hides the
    ''' assigned frequency / STAR / approach labels), phrase tooltips, the GPS state log and the
    ''' pause button.
    ''' </summary>
    Private Sub InitMainFormState()
        ' Some defaults there come through the hidden look-up (acab) and are no numbers, so a failed
        ' read is traced and the start-up goes on with the settings read so far.
        Try
            GetDBSettings()
        Catch ex As Exception
            Trace.WriteLine("GetDBSettings: " & ex.Message)
        End Try
        ' The pilot's call sign, which GetDBSettings loads last.
        If gCallSign Is Nothing Then
            gCallSign = New CallSign
            gCallSign.Load()
        End If
        If ttPhrases Is Nothing Then ttPhrases = New ToolTip
        If mConvGPSList Is Nothing Then mConvGPSList = New List(Of String)
        SimPausedChanged(False)
    End Sub

    ''' <summary>
    ''' Puts the moving map in the left pane (which places the splitter for it), then restores the
    ''' saved size, place and splitters.
    ''' </summary>
    Private Sub InitMainFormLayout()
        frmP2AMainBetter_GlobalMapDisplaysRefresh(1)
        LoadFormSettings()
    End Sub

    ''' <summary>
    ''' The handlers of global events the window follows for its whole life (the simulator's own
    ''' events are joined on connect, OnSimConnected).
    ''' </summary>
    Private Sub InitMainFormHandlers()
        RemoveHandler gSimDisconnected, AddressOf OnMainSimDisconnected
        AddHandler gSimDisconnected, AddressOf OnMainSimDisconnected
    End Sub

    ''' <summary>
    ''' Binds the data that exists at start-up (GPS, simulator status) and shows the call sign.
    ''' </summary>
    Private Sub InitMainFormData()
        LateBindControls()
        BindLiveDisplays()
        If gCallSign IsNot Nothing Then UpdateCallSignDisplays(gCallSign.FullCallSign)
    End Sub

    ''' <summary>
    ''' The radio, transponder and altimeter displays follow bsRadioStack and bsAcft (their sources
    ''' are set on connect, and the half-second poll resets them). The altitude and speed displays
    ''' are bound on connect, in the mode the pilot last chose (ApplySavedDisplayModes). The GPS
    ''' displays follow bsGPS (gGPS, set by LateBindControls); FROM and TCT have no member on GPS.
    ''' </summary>
    Private Sub BindLiveDisplays()
        freqDispComActive.DataBindings.Add("TextFreq", bsRadioStack, "ActiveComFreq", True)
        freqDispComActive.DataBindings.Add("TextFreqName", bsRadioStack, "ActiveComChnl", True)
        freqDispComSTBY.DataBindings.Add("TextFreq", bsRadioStack, "StbyComFreq", True)
        freqDispComSTBY.DataBindings.Add("TextFreqName", bsRadioStack, "StbyComChnl", True)
        freqDisplayActiveNav.DataBindings.Add("TextFreq", bsRadioStack, "ActiveNavFreq", True)
        freqDisplayActiveNav.DataBindings.Add("TextFreqName", bsRadioStack, "ActiveNavChnl", True)
        freqDisplaySTBYNav.DataBindings.Add("TextFreq", bsRadioStack, "StbyNavFreq", True)
        freqDisplaySTBYNav.DataBindings.Add("TextFreqName", bsRadioStack, "StbyNavChnl", True)
        dispXPDR.DataBindings.Add("BotText", bsRadioStack, "TransponderCode", True, DataSourceUpdateMode.Never, "", "0000")
        dispXPDRMode.DataBindings.Add("BotText", bsRadioStack, "TransponderMode", True, DataSourceUpdateMode.Never)
        btnAltimeter.DataBindings.Add("BotText", bsAcft, "FormattedAltimeterSetting", True, DataSourceUpdateMode.Never)
        btnFLT.DataBindings.Add("BotText", bsGPS, "ElapsedTimerString", True, DataSourceUpdateMode.Never)
        btnWPT.DataBindings.Add("BotText", bsGPS, "NextWayPointIdentifier", True, DataSourceUpdateMode.Never)
        btnTRK.DataBindings.Add("BotText", bsGPS, "DesiredTrackToNextWaypointString", True, DataSourceUpdateMode.Never)
        btnDestDist.DataBindings.Add("BotText", bsGPS, "DistanceToDestination", True, DataSourceUpdateMode.Never, "", "F1")
        btnDestETE.DataBindings.Add("BotText", bsGPS, "FormattedTimeToDestination", True, DataSourceUpdateMode.Never)
        Btn2LineDisplay6.DataBindings.Add("BotText", bsGPS, "FormattedTimeToNextWaypoint", True, DataSourceUpdateMode.Never)
        dispTimeToTOD.DataBindings.Add("BotText", bsGPS, "FormattedTimeToTOD", True, DataSourceUpdateMode.Never)
    End Sub

    ''' <summary>
    ''' Binds the altitude and speed displays in the saved modes (gAltitudeDisp, gAirspeedDisp, read
    ''' by GetDBSettings): each click handler steps to the mode after the one it holds.
    ''' </summary>
    Private Sub ApplySavedDisplayModes()
        mAltitudeDisp = CType(gAltitudeDisp - 1, AltitudeDisplay)
        OnAltitudeDisplayClicked(dispAltitude, EventArgs.Empty)
        gSpeedDisp = CType(gAirspeedDisp - 1, SpeedDisplay)
        OnAirspeedDisplayClicked(dispAirspeed, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Loads the compass rose the map and the direct-to window draw at VORs. Rose 1 is the 120-pixel
    ''' rose, the only one there is.
    ''' </summary>
    Private Sub LoadCompass(roseNumber As Integer)
        If gCompassRoseIcon Is Nothing Then gCompassRoseIcon = My.Resources.CompassRose120
    End Sub

    ''' <summary>
    ''' The airline data (ICAO code, name, call sign) the call signs and gate assignment read, from
    ''' Airlines.txt beside the program, when the navigation data did not already load it.
    ''' </summary>
    Private Sub SetUpUDCData()
        If Airlines.Count = 0 Then FlightData.ReadAirlineCodes()
    End Sub

    ''' <summary>The saved preferences frmP2AMain.GetDBSettings.vb reads.</summary>
    Partial Private Sub GetDBSettings()
    End Sub

    ''' <summary>
    ''' Called on connect (PerformSimConnect) and declared nowhere; what it updates is not given by
    ''' the code, so the call does nothing.
    ''' </summary>
    Partial Private Sub UpdateTransientAirports()
    End Sub

#End Region

#Region "Global event handlers"

    ''' <summary>
    ''' The simulator session started (StartSimSession): joins the simulator's buttons and keys and
    ''' the radio stack to the window and binds the live data. ShutDownApp detaches them again.
    ''' </summary>
    Private Sub OnSimConnected()
        If gSim IsNot Nothing Then
            RemoveHandler gSim.PTTButtonPressed, AddressOf gSim_OnPTT
            RemoveHandler gSim.PTTButtonReleased, AddressOf gSim_OnPTTReleased
            RemoveHandler gSim.SayItButtonPressed, AddressOf gSim_OnSayIt
            RemoveHandler gSim.PlayChatterHotKeyPressed, AddressOf gSim_OnToggleChatter
            RemoveHandler gSim.MiniButtonPressed, AddressOf gSim_OnMiniButton_Pressed
            RemoveHandler gSim.SpchAsstKeyPressed, AddressOf gSim_OnSpchAsst_Key_Pressed
            RemoveHandler gSim.HalfSecondTimerFired, AddressOf gSim_OnHalfSecondTimerFired
            AddHandler gSim.PTTButtonPressed, AddressOf gSim_OnPTT
            AddHandler gSim.PTTButtonReleased, AddressOf gSim_OnPTTReleased
            AddHandler gSim.SayItButtonPressed, AddressOf gSim_OnSayIt
            AddHandler gSim.PlayChatterHotKeyPressed, AddressOf gSim_OnToggleChatter
            AddHandler gSim.MiniButtonPressed, AddressOf gSim_OnMiniButton_Pressed
            AddHandler gSim.SpchAsstKeyPressed, AddressOf gSim_OnSpchAsst_Key_Pressed
            AddHandler gSim.HalfSecondTimerFired, AddressOf gSim_OnHalfSecondTimerFired
        End If
        If gATCListener IsNot Nothing Then
            AddHandler gATCListener.PilotInteractionStarted, AddressOf OnPilotInteractionStarted
            AddHandler gATCListener.ATCControllerChanged, AddressOf OnATCControllerChanged
        End If
        If gRadioStack IsNot Nothing Then
            RemoveHandler gRadioStack.PropertyChanged, AddressOf gRadioStack_PropertyChanged
            AddHandler gRadioStack.PropertyChanged, AddressOf gRadioStack_PropertyChanged
            ' The radio displays (transponder, NAV, battery) are bound to bsRadioStack.
            bsRadioStack.DataSource = gRadioStack
        End If
        LateBindControls()
        PerformSimConnect()
    End Sub

    ''' <summary>
    ''' The simulator link went away without the F7 button (ShutDownApp is joined to it on
    ''' connect); only the connect button is reset here.
    ''' </summary>
    Private Sub OnMainSimDisconnected()
        UIAction(btnConnect, Sub(c As Control) c.BackColor = Color.Black)
    End Sub

    ''' <summary>
    ''' A call heard by ATC (the pilot's) or a controller's reply goes into the conversation, as
    ''' the requests published to PublishRequestReceived do.
    ''' </summary>
    Private Sub OnPilotInteractionStarted(Phrase As String, SuggestedPhrase As String, PilotTalking As Boolean)
        OnPublishRequestReceived(Phrase, If(PilotTalking, Color.Gold, Color.Lime))
    End Sub

    ''' <summary>Another controller is tuned: the Say It lists offer its phrases.</summary>
    Private Sub OnATCControllerChanged(NewCtlr As ATCController)
        UIAction(Of frmP2AMain)(Me, Sub(c As Control) SetupGrammarLists())
    End Sub

    Private Sub gSim_OnPTT(sender As Object, e As EventArgs)
        UIAction(btnPTT, Sub(c As Control) c.ForeColor = Color.Lime)
    End Sub

    Private Sub gSim_OnPTTReleased(sender As Object, e As EventArgs)
        UIAction(btnPTT, Sub(c As Control) c.ForeColor = Color.White)
    End Sub

    Private Sub gSim_OnSayIt(sender As Object, e As EventArgs)
        UIAction(Of frmP2AMain)(Me, Sub(c As Control) OnJBD7CopilotPressed(sender, e))
    End Sub

    Private Sub gSim_OnToggleChatter(sender As Object, e As EventArgs)
        UIAction(Of frmP2AMain)(Me, Sub(c As Control) OnPlayChatterKeyPressed(sender, e))
    End Sub

    Private Sub gSim_OnMiniButton_Pressed(sender As Object, e As EventArgs)
        OnJBD1MiniPressed(sender, e)
    End Sub

    Private Sub gSim_OnSpchAsst_Key_Pressed(sender As Object, e As EventArgs)
        UIAction(Of frmP2AMain)(Me, Sub(c As Control) OnJBD5PltKeyPressed(sender, e))
    End Sub

    ''' <summary>The live displays follow the simulator's half-second poll.</summary>
    Private Sub gSim_OnHalfSecondTimerFired()
        RefreshBindingSources()
    End Sub

    Private Sub gGPS_OnGPSStateChanged(OldState As GPSState, NewState As GPSState)
        OnNewGPSState(NewState, OldState)
    End Sub

    ''' <summary>The mini-mode hotkey (gMiniKey, F12 by default).</summary>
    Private Sub gMiniKey_KeyPressed(sender As Object, e As EventArgs)
        OnF12KeyPressed(sender, e)
    End Sub

    Private Sub GPSFlightPlanChanged(NewFltPlan As FltPlan)
        UpdateGPSPanels(NewFltPlan)
    End Sub

    ''' <summary>The pilot's call sign changed: new spoken variants and the call-sign box.</summary>
    Private Sub CallSignChanged(NewCallSign As CallSign)
        GenerateValidCallSigns()
        If NewCallSign IsNot Nothing Then UpdateCallSignDisplays(NewCallSign.FullCallSign)
    End Sub

    Private Sub OnActiveATCWaypointChanged(Wpt As FPWpt)
        UIAction(Of frmP2AMain)(Me, Sub(c As Control) SetMapCenterWaypointName(Wpt))
    End Sub

    ''' <summary>A hint line (the next ATC waypoint) in the conversation text.</summary>
    Private Sub sbHint(sText As String, clr As Color)
        AddConversationText(sText & vbCrLf, clr)
    End Sub

    Private Sub UpdateBindingSource(bs As BindingSource)
        bs.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' The text of a Say It phrase as the pilot says it, once GeneratePhrase has filled it in: a
    ''' call-sign mark (****) left unfilled goes (the call sign is then appended after) and the
    ''' brackets of optional words go; the words stay. A phrase said before (the Recent list keeps it
    ''' with the Say It header and its closing ", over") loses those, which saying it adds again.
    ''' </summary>
    Private Function ClearControllerInputOutputText(sPhrase As String) As String
        If sPhrase Is Nothing Then Return ""
        Dim s As String = sPhrase.Replace(_PhraseBalloon_Command, "").Replace("****", "").Replace("[", "").Replace("]", "")
        If s.EndsWith(", over") Then s = s.Substring(0, s.Length - ", over".Length)
        Return String.Join(" ", s.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    ''' <summary>Empties the in-memory GPS state log when the speech assistant is hidden.</summary>
    Private Sub ClearAppLogs()
        If mConvGPSList IsNot Nothing Then mConvGPSList.Clear()
    End Sub

    ' Settings keys of the altitude and airspeed display modes
    Private Const gVarNameAltitudeDisplay As String = NameOf(gAltitudeDisp)
    Private Const gVarNameGroundSpeedDisplay As String = NameOf(gAirspeedDisp)

    Private Sub UpdateCallSignDisplays(sCallSign As String)
        SetCallSignText(sCallSign)
    End Sub

    Private Sub OutputMessage(sMessage As String, clr As Color)
        AddConversationText(sMessage & vbCrLf, clr)
    End Sub

    ''' <summary>The mini key or button when not minimising: brings the window back in front.</summary>
    Private Sub BringMainWindowToFinal()
        UIAction(Of frmP2AMain)(Me, Sub(c As Control)
                                        Dim f As Form = CType(c, Form)
                                        If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
                                        f.Show()
                                        f.BringToFront()
                                        f.Activate()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Keeps the main window's phrase panel width (read back by LoadFormSettings).
    ''' </summary>
    Private Sub SavePhraseWindowData()
        gAppDataMgr.SetValue(My.Resources.ParmData_ConvWidth, CStr(splitSpeechAssistant.SplitterDistance), True)
    End Sub

#End Region

#Region "Main window buttons"

    Private Sub btnXPDR_Click(sender As Object, e As EventArgs)
        btnXPDR_Code_Click(sender, e)
    End Sub

    ''' <summary>Says the phrase selected in the Say It list, as a click on it does.</summary>
    Private Sub btnSayIt_Click(sender As Object, e As EventArgs) Handles btnSayIt.Click
        btnSayIt.ForeColor = Color.White
        If bsPhrases.Current Is Nothing Then Exit Sub
        mPhraseSelected = True
        OnPhraseLbSelectedIndexChanged(lbPhrases, e)
    End Sub

    ''' <summary>A click on a phrase of the Say It list says it.</summary>
    Private Sub lbPhrases_MouseClick(sender As Object, e As MouseEventArgs) Handles lbPhrases.MouseClick
        If lbPhrases.IndexFromPoint(e.Location) = ListBox.NoMatches Then Exit Sub
        mPhraseSelected = True
        OnPhraseLbSelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' A phrase type picked by the user: its phrase names go into the names list (the phrases
    ''' themselves follow the type through PhraseTypeChanged).
    ''' </summary>
    Private Sub cbPhraseTypes_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbPhraseTypes.SelectionChangeCommitted
        If cbPhraseTypes.SelectedItem Is Nothing Then Exit Sub
        Dim t As SpeechInteractionType = CType(cbPhraseTypes.SelectedItem, SpeechInteractionType)
        cbPhraseNames.DataSource = PhrasesForTunedController().Where(Function(g) g.Type = t).Select(Function(g) g.PhraseName).Distinct.ToList
    End Sub

    ''' <summary>A phrase name narrows the phrase list to the phrases of that name.</summary>
    Private Sub cbPhraseNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPhraseNames.SelectedIndexChanged, cbPhraseNames.SelectionChangeCommitted
        If cbPhraseNames.SelectedItem Is Nothing OrElse cbPhraseTypes.SelectedItem Is Nothing Then Exit Sub
        Dim t As SpeechInteractionType = CType(cbPhraseTypes.SelectedItem, SpeechInteractionType)
        Dim sName As String = CStr(cbPhraseNames.SelectedItem)
        Dim phrases As List(Of GrammarData) = PhrasesForTunedController().Where(Function(g) g.Type = t AndAlso g.PhraseName = sName).ToList
        UIBindingSourceAction(bsPhrases, Sub(bs) bs.DataSource = phrases)
    End Sub

    ''' <summary>Push-to-talk with the mouse: listens while the button is held.</summary>
    Private Sub btnPTT_MouseDown(sender As Object, e As MouseEventArgs) Handles btnPTT.MouseDown
        If gATCListener Is Nothing Then Exit Sub
        btnPTT.ForeColor = Color.Lime
        gATCListener.Listen(sender, e)
    End Sub

    Private Sub btnPTT_MouseUp(sender As Object, e As MouseEventArgs) Handles btnPTT.MouseUp
        btnPTT.ForeColor = Color.White
        If gATCListener Is Nothing Then Exit Sub
        gATCListener.StopListening(sender, e)
    End Sub

#End Region

#Region "Windows"

    ''' <summary>Config: opens the settings window, or hides it when it is showing.</summary>
    Private Sub btnConfig_Click(sender As Object, e As EventArgs) Handles btnConfig.Click
        If frmConfig Is Nothing OrElse frmConfig.IsDisposed Then
            frmConfig = New P2A2021.frmConfig
            AddHandler frmConfig.FormClosed, AddressOf OnConfigClosed
            AddHandler frmConfig.ShowAssignedFreqChanged, AddressOf ShowHideAssignedFreq
            AddHandler frmConfig.MiniKeyCodeChanged, AddressOf OnMiniKeyCodeChanged
        End If
        If frmConfig.Visible Then
            frmConfig.Hide()
            btnConfig.ForeColor = Color.White
        Else
            btnConfig.ForeColor = Color.Lime
            frmConfig.Show(Me)
            frmConfig.BringToFront()
        End If
    End Sub

    ''' <summary>Direct: the direct-to dialog (a second click hides it).</summary>
    Private Sub btnDirect_Click(sender As Object, e As EventArgs) Handles btnDirect.Click
        ShowDirecToDialog()
    End Sub

    Private Sub OnConfigClosed(sender As Object, e As FormClosedEventArgs)
        btnConfig.ForeColor = Color.White
    End Sub

    Private Sub OnMiniKeyCodeChanged(MiniKeyCode As Keys, MiniKeyMod As Keys)
        If MiniKeyCode <> Keys.None Then gMiniKey.RegisterHotKey(MiniKeyCode, CType(CInt(MiniKeyMod), ModifierKeys), True)
    End Sub

    ''' <summary>
    ''' Taxiway Maint: the taxiway, gate and airport-data window, on the airport shown in the info
    ''' window (its Load reads gInfoObject) or else the nearest airport.
    ''' </summary>
    Private Sub btnTaxiMnt_Click(sender As Object, e As EventArgs) Handles btnTaxiMnt.Click
        If m_frmTaxiwayGateMnt IsNot Nothing AndAlso Not m_frmTaxiwayGateMnt.IsDisposed Then
            If m_frmTaxiwayGateMnt.WindowState = FormWindowState.Minimized Then m_frmTaxiwayGateMnt.WindowState = FormWindowState.Normal
            m_frmTaxiwayGateMnt.BringToFront()
            Exit Sub
        End If
        If String.IsNullOrEmpty(gTaxiMntAptCode) AndAlso Not TypeOf gInfoObject Is Airport Then
            Dim apt As Airport = CurrentAirport()
            If apt IsNot Nothing Then gTaxiMntAptCode = apt.ICAO_Code
        End If
        OpenTaxiwayGateMnt()
    End Sub

    Private Sub OpenTaxiwayGateMnt()
        m_frmTaxiwayGateMnt = New frmTaxiwayGateMnt
        AddHandler m_frmTaxiwayGateMnt.FormClosed, AddressOf OnTaxiwayGateMntClosed
        btnTaxiMnt.ForeColor = Color.Lime
        m_frmTaxiwayGateMnt.Show(Me)
    End Sub

    ''' <summary>
    ''' An import that timed out closes the window asking to be opened again (gTaxiMntReopen, with
    ''' the airport in gTaxiMntAptCode).
    ''' </summary>
    Private Sub OnTaxiwayGateMntClosed(sender As Object, e As FormClosedEventArgs)
        btnTaxiMnt.ForeColor = Color.White
        m_frmTaxiwayGateMnt = Nothing
        If gTaxiMntReopen Then OpenTaxiwayGateMnt()
    End Sub

    ''' <summary>Ctlr Maint: the ATC controllers and frequencies of the current airport.</summary>
    Private Sub btnCtlrMnt_Click(sender As Object, e As EventArgs) Handles btnCtlrMnt.Click
        Dim apt As Airport = Nothing
        If TypeOf gInfoObject Is Airport Then apt = CType(gInfoObject, Airport) Else apt = CurrentAirport()
        Using frm As New frmEditFreq
            If apt IsNot Nothing Then frm.CurrentAirportID = apt.Id
            frm.TopMost = True
            frm.ShowDialog(Me)
            If frm.DlgResult = DialogResult.OK AndAlso apt IsNot Nothing Then apt.RefreshControllers()
        End Using
    End Sub

    ''' <summary>DB Maint: the grammar manager (the phrases and the grammar database).</summary>
    Private Sub btnDBMnt_Click(sender As Object, e As EventArgs) Handles btnDBMnt.Click
        Dim frm As New frmGrammarMgr
        frm.Show(Me)
    End Sub

    ''' <summary>
    ''' The airport the maintenance windows start on: the nearest one on the ground, else the flight
    ''' plan's departure airport.
    ''' </summary>
    Private Function CurrentAirport() As Airport
        If gAcft IsNot Nothing AndAlso gAcft.OnGround AndAlso gAcft.NearestLandAirport IsNot Nothing Then Return gAcft.NearestLandAirport
        If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.DepartureAirport IsNot Nothing Then Return gGPSFlightPlan.DepartureAirport
        If gAcft IsNot Nothing Then Return gAcft.NearestLandAirport
        Return Nothing
    End Function

    ''' <summary>Import FPL: the paste-a-plan / SimBrief dialog (it hides itself after an import).</summary>
    Private Sub btnFPLImporter_Click(sender As Object, e As EventArgs) Handles btnFPLImporter.Click
        If m_frmFPLPaste Is Nothing OrElse m_frmFPLPaste.IsDisposed Then m_frmFPLPaste = New frmFPLPaste
        m_frmFPLPaste.TopMost = True
        m_frmFPLPaste.ShowDialog(Me)
    End Sub

    ''' <summary>Info: the airport information window (btnInfo_Click()).</summary>
    Private Sub LaunchInfoWindow()
        btnInfo_Click()
    End Sub

    ''' <summary>FPL: the flight-plan panel in the right pane of the main splitter.</summary>
    Private Sub LaunchFlightPlannerWindow()
        If objFlightPlanning Is Nothing OrElse objFlightPlanning.IsDisposed Then objFlightPlanning = New ucFltPln() With {.SynchContext = SynchContext}

        objFlightPlanning.LoadFlightPlan(gGPSFlightPlan)

        If Not splitMain.Panel2.Controls.Contains(objFlightPlanning) Then
            splitMain.Panel2.Controls.Clear()
            splitMain.Panel2.Controls.Add(objFlightPlanning)
        End If
        objFlightPlanning.Dock = DockStyle.Fill
        ' The plan gets at least its minimum width; the map keeps its own minimum and 25 pixels.
        Dim mapMin As Integer = If(ucMap1 IsNot Nothing, ucMap1.MinimumSize.Width, 0)
        splitMain.SplitterDistance = Math.Max(mapMin, Math.Max(splitMain.Width - objFlightPlanning.MinimumSize.Width, 25))
    End Sub

#End Region

End Class

''' <summary>Titles of the main window's displays (the airspeed title as the designer sets it).</summary>
Public Module modTextData
    Public Const Airspeed As String = "MACH/IAS"
End Module
