Partial Public Class frmConfig

    ' Settings keys the option handlers save under. Each is the key the program reads the same
    ' setting back with: a plain key where the reading code names one (frmConfig.LoadVoiceSettings, frmFPExport,
    ' modGlobalSpeech, frmP2AMain.P2AMainLoad's NameOf keys); the keys frmP2AMain.GetDBSettings reads through acab are
    ' in frmConfig.AcabSettingsKeys.vb.

#Region "Settings keys read with a plain key"
    ' ATC voices (frmConfig.LoadVoiceSettings LoadVoiceSettings)
    Private Const APP_DATA_PARM_NAME_GROUND_VOICE_NAME As String = "GroundVoice"
    Private Const APP_DATA_PARM_NAME_CLR_DEL_VOICE_NAME As String = "ClearanceDeliveryVoice"
    Private Const APP_DATA_PARM_NAME_APPR_VOICE_NAME As String = "ApproachVoice"
    Private Const APP_DATA_PARM_NAME_UNICOM_VOICE_NAME As String = "UnicomVoice"
    Private Const APP_DATA_PARM_NAME_DEST_TWR_VOICE_NAME As String = "DestinationTowerVoice"
    Private Const APP_DATA_PARM_NAME_DEST_GND_VOICE_NAME As String = "DestinationGroundVoice"
    Private Const APP_DATA_PARM_NAME_FSS_VOICE_NAME As String = "FSSVoice"

    ' Tones (modGlobalSpeech SetUpRadioSwapToneInfo, SetUpSpeechRecognizedToneInfo and the PTT
    ' tone set-up)
    Private Const APP_DATA_PARM_NAME_RADIO_SWAP_TONE_FILENAME As String = SpeechSynthesisForm.gRadioSwapToneFileKey
    Private Const APP_DATA_PARM_NAME_PLAY_COM_SWAP_TONE As String = SpeechSynthesisForm.gPlayComRadioSwapToneKey
    Private Const APP_DATA_PARM_NAME_PLAY_PTT_PRESSED_TONE As String = "PlayPTTPressedTone"
    Private Const APP_DATA_PARM_NAME_PTT_PRESSED_TONE_FILENAME As String = "PTTPressedToneFileName"
    Private Const APP_DATA_PARM_NAME_PTT_PRESSED_TONE_VOLUME As String = "PTTPressedToneVolume"
    Private Const APP_DATA_PARM_NAME_SPEECH_RECOGNIZED_TONE_FILE_NAME As String = SpeechRecogOptionsForm.gSpeechRecognizedToneFileKey
    Private Const APP_DATA_PARM_NAME_SPEECH_RECOGNIZED_VOLUME As String = SpeechRecogOptionsForm.gSpeechRecognizedToneVolumeKey
    Private Const APP_DATA_PARM_NAME_PLAY_SPEECH_RECOGNIZED_TONE As String = SpeechRecogOptionsForm.gPlaySpeechToneKey
    ' The radio background noise file (modGlobalSpeech's background player reads it)
    Private Const KEY_RADIO_BACKGROUND_FILENAME As String = "RadioBackgroundToneLocalFile"
    Private Const eRadioBackgroundNoiseFileName As String = KEY_RADIO_BACKGROUND_FILENAME
    ' The folder the tone files are listed from, under the system drive's root
    Private Const cRadioToneFilePath As String = SpeechRecogOptionsForm.gToneFileDir
    ' The inline grammar help switch, saved by chkShowGrammarHelp (frmConfig.ATCSettings) under this key
    Private Const eoInlineGrammarShow As String = "SHOWINLINEGRAMMARHELP"

    ' Flight plan export folders (frmFPExport reads them)
    Private Const KEY_FSXFLTPLNPATH As String = "FSXFltPlanPath"
    Private Const KEY_P3DFLTPLNPATH As String = "P3DFltPlanPath"

    ' Aircraft limits and options frmP2AMain.P2AMainLoad reads under their globals' names
    Private Const KEY_ACFT_CROSSWIND As String = NameOf(gAcftMaxCrosswind)
    Private Const KEY_ACFT_TAILWIND As String = NameOf(gAcftMaxTailwind)
    Private Const KEY_ACFT_MIN_TAKEOFF_RWY As String = NameOf(gAcftMinTakeoffRwyLength)
    Private Const KEY_ACFT_MIN_LANDING_RWY As String = NameOf(gAcftMinLandingRwyLength)
    Private Const KEY_HIDE_LICENSE_INFO As String = NameOf(gHideLicenseInfo)
    Private Const KEY_PRONOUNCE_WHINDS As String = NameOf(gPronounceWhinds)
    Private Const KEY_LAUNCH_SPEECHASSISTANT_ASCHILDWINDOW As String = NameOf(gLaunchSpeechAssistantAsChildWindow)
    Private Const KEY_CONVERSATION_TEXT_FILE_ENABLED As String = NameOf(gConversationTextFileEnabled)
    Private Const KEY_CONVERSATION_TEXT_FILE_PATH As String = NameOf(gConversationTextFilePath)
#End Region

#Region "Settings keys frmP2AMain.InitApplicationParameters reads through its cph* names"
    ' Saved under their globals' names, as frmP2AMain.P2AMainLoad does for its options.
    Private Const KEY_XPLANE_IP_ADDRESS As String = NameOf(gXPIPAddress)
    Private Const APP_DATA_PARAM_TRAFFIC_NOJOY_INTEVAL_SECONDS As String = NameOf(gTrafficNoJoyAlertIntervalSeconds)
    Private Const APP_DATA_PARAM_TRAFFIC_NOJOY_INTEVAL_DISTANCE_NM As String = NameOf(gTrafficNoJoyAlertDistanceInterval)
    Private Const APP_DATA_PARAM_TRAFFIC_SIGHTED_INTEVAL_SECONDS As String = NameOf(gTrafficSightedAlertIntervalSeconds)
    Private Const APP_DATA_PARAM_TRAFFIC_PROXIMITY_NM As String = NameOf(gTrafficAlertProximity)
    Private Const APP_DATA_PARAM_TRAFFIC_PROXIMITY_ALT_SEP_FT As String = NameOf(gTrafficVertSeparationFt)
    Private Const APP_DATA_PARAM_TRAFFIC_ALERTS_AIRBORNE_ENABLED As String = NameOf(gAirborneTrafficAlertsEnabled)
#End Region

#Region "Settings keys only frmConfig.ChatterAudioFiles reads back"
    ' The designated audio file of each controller and the chatter root folder: written by the
    ' browse/clear buttons and read back by SetUpVoicePaths.
    Private Const eVoicePath2CD As String = "VoicePath2CD"
    Private Const eVoicePath2GND As String = "VoicePath2GND"
    Private Const eVoicePath2DstGND As String = "VoicePath2DstGND"
    Private Const eVoicePath2TWR As String = "VoicePath2TWR"
    Private Const eVoicePath2DstTower As String = "VoicePath2DstTower"
    Private Const eVoicePath2DEP As String = "VoicePath2DEP"
    Private Const eVoicePath2CTR As String = "VoicePath2CTR"
    Private Const eVoicePath2APP As String = "VoicePath2APP"
    Private Const eVoicePath2UNICOM As String = "VoicePath2UNICOM"
    Private Const eVoicePath2FSS As String = "VoicePath2FSS"
    Private Const eRootATCC As String = "RootATCChatterFolder"

    ' The file types the audio browse buttons offer (the chatter folders hold Wav and Mp3 files)
    Private Const eAudioFileFilter As String = "Audio files (*.wav;*.mp3)|*.wav;*.mp3|All files (*.*)|*.*"
#End Region

End Class
