' Other names under which single pieces of the program call the one hidden string table
' (A.StringTable.Lookup, same offsets). Each forwards to it; nothing is decoded here.

Friend NotInheritable Class EncodedStrings
    Friend Shared Function GetString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class SRVariable
    Friend Shared Function Item(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class Demangler
    Friend Shared Function Secret_Map(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class EncryptedStrings
    Friend Shared Function [Get](index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Friend NotInheritable Class StringDecoder
    Friend Shared Function GetString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

Partial Public Module modGlobalSpeech
    Private Function GetResString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function

    Private Function LoadResString(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Module

' P2ATxtCode("key"): a string-keyed look-up into the same hidden strings, used once, inside
' Airport.AssignRunwayApproachAndSTAR, which the arrival set-up (Airport.ArrivalDepartureSetup.vb) needs. Nothing is
' decoded: like StringTableDecoder it fails at run time, and the strings stay unavailable.
Partial Public Class Airport
    Private Shared Function P2ATxtCode(key As String) As String
        Throw New NotSupportedException("The hidden string table is not available in this build.")
    End Function
End Class

' T.TPhrase(n): one more name for the table's look-up, used by FltPlan.RatesAndPlanStatus.vb.
Friend NotInheritable Class T
    Friend Shared Function TPhrase(index As Int32) As String
        Return Global.A.StringTable.Lookup(index)
    End Function
End Class

' mHStr("key"): the string-keyed look-up the X-Plane 11 export (FltPlan.XPlane11FMSExport.vb) reads its record
' texts through. Nothing is decoded: it fails at run time, and the strings stay unavailable.
Partial Public Class FltPlan
    Private Shared Function mHStr(key As String) As String
        Throw New NotSupportedException("The hidden string table is not available in this build.")
    End Function
End Class

' acab("guid"): the look-up through which the start-up's settings (frmP2AMain.GetDBSettings.vb) and the
' settings window name their settings keys, and a few of their defaults. The texts behind the GUIDs
' are hidden and are not recovered: each setting is kept under its GUID in braces, so what the
' settings window saves is what the start-up reads, while settings saved under the hidden names are
' not found; a hidden default reads as no number (Val gives 0).
<Global.Microsoft.VisualBasic.HideModuleName()>
Friend Module SettingsKeyLookup
    Friend Function acab(key As String) As String
        Return "{" & key & "}"
    End Function
End Module

' Holders of hidden constants: the obfuscator replaced these named texts (settings keys, messages,
' menu texts) with entries of its hidden string table, and the program's sources declare none of them.
' They are not recovered: like acab("guid"), each stands as its own name in braces, so a setting
' saved under one is read back under the same name, and a message shows the name, not the hidden text.
' Only the files whose members a job needs read them (README, "Hidden strings").

<Global.Microsoft.VisualBasic.HideModuleName()>
Friend Module HiddenMainWindowConstants
    Friend Const gcALC3A1C9 As String = "{gcALC3A1C9}"
    Friend Const gcALC88321C As String = "{gcALC88321C}"
    Friend Const gcALF004412 As String = "{gcALF004412}"
    Friend Const gcALF04A3F4 As String = "{gcALF04A3F4}"
    Friend Const gcALF080DCB As String = "{gcALF080DCB}"
    Friend Const gcALF14E6D6 As String = "{gcALF14E6D6}"
    Friend Const gcALF26121F As String = "{gcALF26121F}"
    Friend Const gcALF295BEE5 As String = "{gcALF295BEE5}"
    Friend Const gcALF2A6F148 As String = "{gcALF2A6F148}"
    Friend Const gcALF31EE7D As String = "{gcALF31EE7D}"
    Friend Const gcALF3EE22D As String = "{gcALF3EE22D}"
    Friend Const gcALF45C40B As String = "{gcALF45C40B}"
    Friend Const gcALF4EB92E5 As String = "{gcALF4EB92E5}"
    Friend Const gcALF4FBE6D As String = "{gcALF4FBE6D}"
    Friend Const gcALF539DBE1 As String = "{gcALF539DBE1}"
    Friend Const gcALF5A28F06 As String = "{gcALF5A28F06}"
    Friend Const gcALF5B53RF As String = "{gcALF5B53RF}"
    Friend Const gcALF6BDB9F As String = "{gcALF6BDB9F}"
    Friend Const gcALF70A450 As String = "{gcALF70A450}"
    Friend Const gcALF71053B As String = "{gcALF71053B}"
    Friend Const gcALF721126 As String = "{gcALF721126}"
    Friend Const gcALF7AF5EE As String = "{gcALF7AF5EE}"
    Friend Const gcALF7F77BE As String = "{gcALF7F77BE}"
    Friend Const gcALF85D11E As String = "{gcALF85D11E}"
    Friend Const gcALF86B89E As String = "{gcALF86B89E}"
    Friend Const gcALF9605791 As String = "{gcALF9605791}"
    Friend Const gcALFBB5177 As String = "{gcALFBB5177}"
    Friend Const gcALFBB5F0A As String = "{gcALFBB5F0A}"
    Friend Const gcALFC2AA87 As String = "{gcALFC2AA87}"
    Friend Const gcALFD945B5 As String = "{gcALFD945B5}"
    Friend Const gcALFF1793B As String = "{gcALFF1793B}"
End Module

Friend Module ConstantsP2A2021
    Friend Const AppPln_ATCRadarVectorsStr As String = "{ConstantsP2A2021.AppPln_ATCRadarVectorsStr}"
    Friend Const ATCState_BasedOnPilotSelectedApproach As String = "{ConstantsP2A2021.ATCState_BasedOnPilotSelectedApproach}"
    Friend Const bsFltPln_DfltFlPlName As String = "{ConstantsP2A2021.bsFltPln_DfltFlPlName}"
    Friend Const BuggyDisplayFlightPLan As String = "{ConstantsP2A2021.BuggyDisplayFlightPLan}"
    Friend Const Context_AddWYPT As String = "{ConstantsP2A2021.Context_AddWYPT}"
    Friend Const Context_AirportEnd As String = "{ConstantsP2A2021.Context_AirportEnd}"
    Friend Const Context_AirportStart As String = "{ConstantsP2A2021.Context_AirportStart}"
    Friend Const Context_bksToNDB As String = "{ConstantsP2A2021.Context_bksToNDB}"
    Friend Const Context_bksToVOR As String = "{ConstantsP2A2021.Context_bksToVOR}"
    Friend Const Context_bksToWaypoint As String = "{ConstantsP2A2021.Context_bksToWaypoint}"
    Friend Const Context_ToDepOf As String = "{ConstantsP2A2021.Context_ToDepOf}"
    Friend Const Context_ToDestOf As String = "{ConstantsP2A2021.Context_ToDestOf}"
    Friend Const Context_UserCreatedFix As String = "{ConstantsP2A2021.Context_UserCreatedFix}"
    Friend Const gOverlays_FlightPlanOvl As String = "{ConstantsP2A2021.gOverlays_FlightPlanOvl}"
    Friend Const ussFix_UserFixSuffix As String = "{ConstantsP2A2021.ussFix_UserFixSuffix}"
End Module

Friend NotInheritable Class ControlStr
    Friend Const ChatterVolume As String = "{ControlStr.ChatterVolume}"
    Friend Const ClearanceDeliveryVoice As String = "{ControlStr.ClearanceDeliveryVoice}"
    Friend Const DefaultChatterRegion As String = "{ControlStr.DefaultChatterRegion}"
    Friend Const FSSVoice As String = "{ControlStr.FSSVoice}"
    Friend Const GroundVoice As String = "{ControlStr.GroundVoice}"
    Friend Const HotKeysRequireFocus As String = "{ControlStr.HotKeysRequireFocus}"
    Friend Const MaxChatterPause As String = "{ControlStr.MaxChatterPause}"
    Friend Const MinChatterPause As String = "{ControlStr.MinChatterPause}"
    Friend Const MiniJoystickBtnEnabled As String = "{ControlStr.MiniJoystickBtnEnabled}"
    Friend Const MinimizeBtnToTaskBar As String = "{ControlStr.MinimizeBtnToTaskBar}"
    Friend Const MinimizeHotKeyEnabled As String = "{ControlStr.MinimizeHotKeyEnabled}"
    Friend Const MinimizeHotKeySwitch As String = "{ControlStr.MinimizeHotKeySwitch}"
    Friend Const MinimizeKeyModifier As String = "{ControlStr.MinimizeKeyModifier}"
    Friend Const MinimizeKeyName As String = "{ControlStr.MinimizeKeyName}"
    Friend Const MinimizeKeyValue As String = "{ControlStr.MinimizeKeyValue}"
    Friend Const MinimizeSwitch As String = "{ControlStr.MinimizeSwitch}"
    Friend Const MinimizeToTaskBar As String = "{ControlStr.MinimizeToTaskBar}"
    Friend Const PlayChatter As String = "{ControlStr.PlayChatter}"
    Friend Const PlayChatterHotKeyEnabled As String = "{ControlStr.PlayChatterHotKeyEnabled}"
    Friend Const RandomizeChatterOrder As String = "{ControlStr.RandomizeChatterOrder}"
    Friend Const SayItJoystickBtnEnabled As String = "{ControlStr.SayItJoystickBtnEnabled}"
    Friend Const StrAltPlus As String = "{ControlStr.StrAltPlus}"
    Friend Const StrCtrlPlus As String = "{ControlStr.StrCtrlPlus}"
    Friend Const StrNone As String = "{ControlStr.StrNone}"
    Friend Const StrNotAssigned As String = "{ControlStr.StrNotAssigned}"
    Friend Const StrNotSet As String = "{ControlStr.StrNotSet}"
    Friend Const StrShftPlus As String = "{ControlStr.StrShftPlus}"
    Friend Const UnicomVoice As String = "{ControlStr.UnicomVoice}"
    Friend Const XPDRFunction As String = "{ControlStr.XPDRFunction}"
    Friend Const XPDRHotKeyEnabled As String = "{ControlStr.XPDRHotKeyEnabled}"
    Friend Const XPDRHotKeyFunction As String = "{ControlStr.XPDRHotKeyFunction}"
    Friend Const XPDRHotKeyModifier As String = "{ControlStr.XPDRHotKeyModifier}"
    Friend Const XPDRHotKeyName As String = "{ControlStr.XPDRHotKeyName}"
    Friend Const XPDRHotKeyValue As String = "{ControlStr.XPDRHotKeyValue}"
    Friend Const XPDRJoystickBtnEnabled As String = "{ControlStr.XPDRJoystickBtnEnabled}"
    Friend Const XPDRJoystickBtnNumber As String = "{ControlStr.XPDRJoystickBtnNumber}"
    Friend Const XPDRJoystickName As String = "{ControlStr.XPDRJoystickName}"
    Friend Const XPDRJoystickNumber As String = "{ControlStr.XPDRJoystickNumber}"
End Class

Friend NotInheritable Class ApplicationData
    Friend Const kConfigCopilotRespondToRadioHotKeyCode As String = "{ApplicationData.kConfigCopilotRespondToRadioHotKeyCode}"
    Friend Const kConfigCopilotRespondToRadioHotKeyMod As String = "{ApplicationData.kConfigCopilotRespondToRadioHotKeyMod}"
    Friend Const kConfigCopilotRespondToRadioHotKeyModStr As String = "{ApplicationData.kConfigCopilotRespondToRadioHotKeyModStr}"
    Friend Const kConfigMP3FileFSS As String = "{ApplicationData.kConfigMP3FileFSS}"
    Friend Const kConfigMP3FileUnicom As String = "{ApplicationData.kConfigMP3FileUnicom}"
    Friend Const kConfigPTTHotKeyCode As String = "{ApplicationData.kConfigPTTHotKeyCode}"
    Friend Const kConfigPTTHotKeyMod As String = "{ApplicationData.kConfigPTTHotKeyMod}"
    Friend Const kConfigPTTHotKeyModStr As String = "{ApplicationData.kConfigPTTHotKeyModStr}"
    Friend Const kConfigRootATCChatterFolder As String = "{ApplicationData.kConfigRootATCChatterFolder}"
    Friend Const kCopilotRespondToRadioBtnNum As String = "{ApplicationData.kCopilotRespondToRadioBtnNum}"
    Friend Const kCopilotRespondToRadioJoyGuid As String = "{ApplicationData.kCopilotRespondToRadioJoyGuid}"
    Friend Const kCopilotRespondToRadioJoyName As String = "{ApplicationData.kCopilotRespondToRadioJoyName}"
    Friend Const kEnableCopilotRespondToRadioBtn As String = "{ApplicationData.kEnableCopilotRespondToRadioBtn}"
    Friend Const kEnableCopilotRespondToRadioHotKey As String = "{ApplicationData.kEnableCopilotRespondToRadioHotKey}"
    Friend Const kPTTBtnNum As String = "{ApplicationData.kPTTBtnNum}"
    Friend Const kPTTHotKeyEnabled As String = "{ApplicationData.kPTTHotKeyEnabled}"
    Friend Const kPTTJoyGuid As String = "{ApplicationData.kPTTJoyGuid}"
    Friend Const kPTTJoyName As String = "{ApplicationData.kPTTJoyName}"
    Friend Const kPTTJoyNum As String = "{ApplicationData.kPTTJoyNum}"
    Friend Const kPTTJoystickBtnEnabled As String = "{ApplicationData.kPTTJoystickBtnEnabled}"
End Class

Friend NotInheritable Class P2ASettingNames
    ' These two are the plain names the start-up reads them under (frmP2AMain.P2AMainLoad.vb).
    Friend Const CONVER_FILE_NEW_EACH_FLT As String = NameOf(gConversationFileNewOnStartup)
    Friend Const DEFAULT_GO_AROUND_DISTANCE As String = NameOf(gGoAroundDistance)
    Friend Const VECTOR_DISTANCE As String = "{P2ASettingNames.VECTOR_DISTANCE}"
    Friend Const VECTOR_EXT_FINAL_DIST As String = "{P2ASettingNames.VECTOR_EXT_FINAL_DIST}"
End Class

Friend NotInheritable Class ResourceStringsEng
    Friend Const ATCNoFlightPlan As String = "{ResourceStringsEng.ATCNoFlightPlan}"
    Friend Const ArmPTTCommand As String = "{ResourceStringsEng.ArmPTTCommand}"
    Friend Const GenericTest As String = "{ResourceStringsEng.GenericTest}"
    Friend Const HandledTriggerPrefix As String = "{ResourceStringsEng.HandledTriggerPrefix}"
    Friend Const HoldShortLanguage As String = "{ResourceStringsEng.HoldShortLanguage}"
    Friend Const PlanStateDoesNotPermitTransfer As String = "{ResourceStringsEng.PlanStateDoesNotPermitTransfer}"
End Class

Friend NotInheritable Class IAppDataMgr
    Friend NotInheritable Class KeyValues
        Friend Const Sim_To_Import_From As String = "{IAppDataMgr.KeyValues.Sim_To_Import_From}"
        Friend Const gFSXRootFolder As String = "{IAppDataMgr.KeyValues.gFSXRootFolder}"
        Friend Const gMSFSRootFolder As String = "{IAppDataMgr.KeyValues.gMSFSRootFolder}"
        Friend Const gP3DRootFolder As String = "{IAppDataMgr.KeyValues.gP3DRootFolder}"
        Friend Const gXPlaneRootFolder As String = "{IAppDataMgr.KeyValues.gXPlaneRootFolder}"
    End Class
End Class
