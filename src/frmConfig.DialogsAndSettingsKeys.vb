Partial Public Class frmConfig

    ' Names frmConfig.PTTHotKeys, frmConfig.XPDRMiniHotKeys and frmConfig.XP115PluginAndDeactivate use that no piece declares.

#Region "Set-up dialogs"
    ''' <summary>
    ''' The hot key setter of the transponder and mini panel keys: the one frmConfig.SpeechHotKeys keeps for
    ''' the other keys (created once and reused).
    ''' </summary>
    Private Property myFrmHK As frmHotKeySet
        Get
            Return mfrmHotKeySet
        End Get
        Set(value As frmHotKeySet)
            mfrmHotKeySet = value
        End Set
    End Property

    ''' <summary>
    ''' The joystick button setter of the transponder and mini panel buttons: the one frmConfig.SpeechHotKeys
    ''' keeps (disposed after each use and made again on the next click).
    ''' </summary>
    Private Property myFrmBtn As frmJoystickButtonSet
        Get
            Return mfrmJoyBtnSet
        End Get
        Set(value As frmJoystickButtonSet)
            mfrmJoyBtnSet = value
        End Set
    End Property

    ''' <summary>
    ''' The main window, whose chatter button follows the chatter switch: the window that showed
    ''' this one (btnConfig_Click shows it with itself as owner), else the application's main form.
    ''' </summary>
    Private ReadOnly Property frmMain As frmP2AMain
        Get
            Return If(TryCast(Me.Owner, frmP2AMain), My.Forms.frmP2AMain)
        End Get
    End Property

    ''' <summary>
    ''' The program settings the deactivate button reads the licence key from: the licence
    ''' settings frmConfig_Load loads (frmConfig.StoredOptionValues).
    ''' </summary>
    Private ReadOnly Property mAppSettings As AppSettings
        Get
            Return p2aUpdateMonitor
        End Get
    End Property
#End Region

#Region "Labels of the PTT and copilot assignments"
    ' What the labels show (and the cleared modifier settings hold) for no assignment: the texts
    ' frmConfig.SpeechHotKeys shows for the same state of the mini panel button.
    Private Const NONE_SELECTED As String = gcNone
    Private Const NOT_DEFINED_CODE As String = gcNotAvail
    ' The copilot button number when none is stored: the global's own start value.
    Private Const CopilotRespondToRadioBtnDefault As String = "0"
#End Region

#Region "Settings keys and files of frmConfig.XP115PluginAndDeactivate"
    ' Saved under their globals' names, the keys frmP2AMain.StartUpAndEvents's cph* names read back at start-up.
    Private Const KEY_USE_XP115_TFC As String = NameOf(gUseXP115Traffic)
    Private Const mXPlaneRoot As String = NameOf(gXP115RootDir)
    Private Const SET_TFC_FINAL_SEP_SECS As String = NameOf(AITrafficFinalSeparationSeconds)

    ''' <summary>The key GetDBSettings (frmP2AMain.GetDBSettings) reads gATCAssignsSquawkCodes with.</summary>
    Private ReadOnly Property ATC_ASSIGNS_SQUAWKS As String
        Get
            Return acab("2e216e66-4bcb-4027-9e67-5e018dbb9b9b")
        End Get
    End Property

    ' The ATC voices file, the one the start-up loads (LoadATCVoices) and the voice editors save.
    Private Const ATC_VOICES_FILE As String = "ATCVoices.xml"

    ' The folder under the X-Plane root the plugin is copied into ("Missing Aircraft Folder" when
    ' absent), named as X-Plane names it; the chosen path is compared with it in lower case.
    Private Const AC_DROP_DIR As String = "\Aircraft"
#End Region

End Class
