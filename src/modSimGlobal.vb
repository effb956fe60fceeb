Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Speech.Synthesis
Imports NAudio.Wave

Partial Module modSimGlobal
    ''' <summary>
    ''' While this is Nothing, RefreshAITraffic returns at once.
    ''' </summary>
    Public gSim As P2ASimulatorFSUIPC

    Public gGPS As New GPS
    Public gAcft As simAcft
    Public gRadioStack As simRadioStack
    Public gDirectToWpt As FPWpt = Nothing      'used if you're getting direct to instructions to a fp waypoint
    ''' <summary>
    ''' Declared without a type, so these two are Object and any arithmetic on them is late-bound.
    ''' </summary>
    Public gMaxATCFreqDistance = 250                      'beyond this distance, skip listening to ATC calls or managing planes.
    Public gMinFreqDistance = 25

    Public gAITrafficRefreshInProgress As Boolean
    Public gCancelPause As Boolean
    Public gDebuggingSim As Boolean

    Public gPTTJoyNum As Short = 0
    Public gPTTBtnNum As Short = 0          'push to talk button.
    Public gPTTJoyName As String            'joystick name
    Public gPTTJoyGuid As Guid              'joysticks can change numbers on you between sessions, so tie it to the GUID of the joystick, not to the stick number
    Public gPTTKeyCode As Keys              'Which key is used as PTT (if not using a joystick button for PTT)
    Public gPTTKeyMod As Keys               'Modifier key (control, alt, shift)

    Public gSayItJoyNum As Short = 0        'which joystick has the sayit button?
    Public gSayItBtnNum As Short = 0        'which button on the joystick activates sayit function (listen to transmission again)
    Public gSayItJoyName As String          'Name of the joystick with the sayit button
    Public gSayItJoyGuid As Guid            'joysticks can change numbers on you between sessions, so tie it to the GUID of the joystick, not to the stick number
    Public gToggleChatterJoyName As String
    Public gToggleChatterJoyGuid As Guid

    Public gSayItKeyCode As Keys
    Public gSayItKeyMod As Keys
    Public gPlayChatterKeyCode As Keys      'key to play additional chatter
    Public gPlayChatterKeyMod As Keys       'modifier key (shift, ctrl, alt) to play additional chatter
    Public gSpchAsstKeyCode As Keys         'key to toggle speech assistant on/off
    Public gSpchAsstKeyMod As Keys          'modifier key (shift, ctrl, alt) to toggle speech assistant on/off
    Public gSpeechOutputKeyCode As Keys     'secondary speech output key (if using radio 2, press to listen on radio 2)
    Public gSpeechOutputKeyMod As ModifierKeys  'Modifier key (shift, ctrl, alt) to use speech output key on second COM

    Public gXPDRJoyNum As Short = 0         'Joystick (by windows #) used for xpdr identification
    Public gXPDRBtnNum As Short = 0         'button to enable xpdr identification (like the PTT button)
    Public gXPDRJoyName As String           'Name of Joystick with the XPDR button
    Public gXPDRJoyGuid As Guid             'joysticks can change numbers on you between sessions, so tie it to the GUID of the joystick, not to the stick number
    Public gXPDRKeyCode As Keys             'keyboard button code to trigger xpdr PTT
    Public gXPDRKeyMod As Keys              'modifier key (shift, alt, ctrl) for xpdr PTT

    Public gMiniKeyMod As ModifierKeys
    Public gMiniKeyCode As Keys
    Public gMiniJoyNum As Short = 0         'number associated with joystick X by windows
    Public gMiniBtnNum As Short = 0         'number of button that controls minimize function
    Public gMiniJoyName As String           'name of joystick that controls minimize function
    Public gMiniJoyGuid As Guid             'joystick guid for joysticks that control minimize function

    Public gHotKeysRequireFocus As Boolean          'Hot view buttons (F1,F2, etc) require P2A to have focus or not
    Public gSpchAsstHotKeyEnabled As Boolean        'is the speech assistant hotkey currently enabled?
    Public gSayItHotKeyEnabled As Boolean           'is the sayit hotkey currently enabled?
    Public gPlayChatterHotKeyEnabled As Boolean     'is the play chatter key currently enabled?
    Public gEnableToggleChatterJoystick As Boolean
    Public gSpeechOutputHotKeyEnabled As Boolean    'can use alternate stored radio stack (com2, etc.) to speak to ATC
    Public gSayItJoystickBtnEnabled As Boolean      'allow pilot to press joystick button to repeat last ATC transmission
    Public gXPDRHotKeyEnabled As Boolean            'enable hot key to identify transponder when pressed
    Public gXPDRJoystickBtnEnabled As Boolean       'enable joystick button to identify transponder when pressed
    Public gMiniHotKeyEnabled As Boolean            'enable hotkey to minimize/maximize the program
    Public gMiniJoystickBtnEnabled As Boolean       'enable joystick button to minimize/maximize the program
    Public gPTTJoystickBtnEnabled As Boolean        'enable joystick button to control PTT
    Public gPTTHotKeyEnabled As Boolean             'enable hot key (keyboard) to control PTT

    Public gEnableCopilotRespondToRadioBtn As Boolean
    Public gEnableCopilotRespondToRadioHotKey As Boolean
    Public gCopilotRespondToRadioJoyName As String
    Public gCopilotRespondToRadioJoyGuid As Guid
    Public gCopilotRespondToRadioBtnNum As Short = 0
    Public gCopilotRespondToRadioJoyNum As Short = 0
    Public gCopilotRespondToRadioKeyCode As Keys
    Public gCopilotRespondToRadioKeyMod As Keys

    Public gIgnoreAvionicsSwitch As Boolean         'starting default value for next acft set up.
    Public gIgnoreBatterySwitch As Boolean          'flag if ignore battery status or not.
    Public gEliminateProgramClosingWarning As Boolean
    Public gEnableHiddenAcft As Boolean
    Public gDisableAutoDisconnect As Boolean            'sim disconnects if simconnect goes down unless this is true
    Public gAllowNegativeScreenLocations As Boolean
    Public gStartOnMainScreen As Boolean
    Public gXPIPAddress As String
    Public gUseXP115Traffic As Boolean                  'use native xplane traffic model.  Must have P2A XPLink drivers to access.
    Public gXP115RootDir As String                      'where is root xplane directory

    Public gP2AXPLinkAvailable As Boolean               'does the sim have access to P2A XPLink drivers?
    Public gAirborneTrafficAlertsEnabled As Boolean
    Public gKillTrafficAlerts As Boolean
    Public gSimVersion As String
    Public gXPLink As P2A_XPLink.XPLinkClient

    Public Event gAITrafficAdded As gAITrafficAddedEventHandler
    Public Event gAITrafficRemoved As gAITrafficRemovedEventHandler
    Public Event gAIGroundTrafficAdded As gAIGroundTrafficAddedEventHandler
    Public Event gAIAirborneTrafficAdded As gAIAirborneTrafficAddedEventHandler
    Public Event gAIGroundTrafficRemoved As gAIGroundTrafficRemovedEventHandler
    Public Event gAIAirborneTrafficRemoved As gAIAirborneTrafficRemovedEventHandler

    Public Property AITrafficFinalSeparationSeconds As Decimal      'how long we should keep between airplanes so they aren't right on top of one another at end of final.

    Public Property AllAITraffic As New List(Of simAIAcft)               'this is the master list.

    ''' <summary>
    ''' Starts at module load, not at the minimum date. A refresh in the first second after the
    ''' module is first touched returns without doing anything.
    ''' </summary>
    Private lastDateTimeRan As Date = Date.Now            'see below
    ''' <summary>
    ''' ReadOnly only stops the list from being swapped for another one. Its contents can still
    ''' change, so code holding a reference always sees the current traffic.
    ''' </summary>
    Public ReadOnly Property gTrafficAirborne As New List(Of simAIAcft)
    Public ReadOnly Property gTrafficGround As New List(Of simAIAcft)
    Public ReadOnly Property gAITrafficOnFinal As New List(Of simAIAcft)
    Public ReadOnly Property gAITrafficOnOppositeFinal As New List(Of simAIAcft)
    Public ReadOnly Property gAITrafficOnTakeoff As New List(Of simAIAcft)
    Public ReadOnly Property gAITrafficOnRunway As New List(Of simAIAcft)    'traffic is within acceptible runway boundaries
    Public ReadOnly Property gAITrafficOnOrOverRunway As New List(Of simAIAcft)  'traffic is overlapping the runway, but may be outside acceptible boundaries
    ''' <summary>
    ''' Unlike the lists above, these can be reassigned. Anyone who kept the old reference will then
    ''' no longer see updates.
    ''' </summary>
    Public Property gNewGroundTraffic As New List(Of simAIAcft)
    Public Property gRemovedGroundTraffic As New List(Of simAIAcft)
    Public Property gNewAirborneTraffic As New List(Of simAIAcft)
    Public Property gRemovedAirborneTraffic As New List(Of simAIAcft)



    ''' <summary>
    ''' Clears the lists in place instead of replacing them. This is so references held elsewhere
    ''' see them empty.
    ''' </summary>
    Public Sub OnSimDisconnected()
        AllAITraffic.Clear()
        gNewGroundTraffic.Clear()
        gRemovedGroundTraffic.Clear()
        gNewAirborneTraffic.Clear()
        gRemovedAirborneTraffic.Clear()
        gTrafficAirborne.Clear()
        gTrafficGround.Clear()
    End Sub
    ''' <summary>
    ''' Does nothing until a simulator is connected, or while a refresh is marked in progress. Calls
    ''' closer together than 1000 ms are dropped, not queued. For example, a call 400 ms after the
    ''' last run returns, and one 1000 ms or more after it runs.
    ''' </summary>
    Public Sub RefreshAITraffic()
        If gSim Is Nothing Then Return
        If gAITrafficRefreshInProgress Then Return

        'only refresh every 1 second at the most.
        If Date.Now.Subtract(lastDateTimeRan).TotalMilliseconds < 1000 Then Return
        ' The stamp is taken before the routine is chosen and run, so the one-second gap is
        ' measured from the start of the last run. A run that throws still counts toward the
        ' throttle.
        lastDateTimeRan = Date.Now


        ' The version string picks the routine. X-Plane uses the XP115 traffic routine only when
        ' XPLink is available and the user chose it. Any version that is neither XP nor MSFS2020,
        ' including Nothing, falls through to the P3D routine.
        If gSimVersion = P2ASimVersions.XP Then
            'let's separate the traffic generation routines here for xplane then so things make more sense later.

            If gP2AXPLinkAvailable AndAlso gUseXP115Traffic Then
                RefreshAITrafficXP115()
            Else
                RefreshAITrafficXP()
            End If

        ElseIf gSimVersion = P2ASimVersions.MSFS2020 Then
            RefreshAITrafficMSFS()
        Else
            RefreshAITrafficP3D()
        End If

    End Sub

    ''' <summary>
    ''' Declare Auto binds the Unicode versions of these user32 functions on Windows NT-based
    ''' systems.
    ''' </summary>
    Private Declare Auto Function GetForegroundWindow Lib "user32.dll" () As IntPtr

    ''' <summary>
    ''' cch is the buffer size including the terminating null. The StringBuilder capacity must be at
    ''' least cch, or the text is written past the buffer.
    ''' </summary>
    Private Declare Auto Function GetWindowText Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal cch As Integer) As Integer
    Private Declare Auto Function GetWindowTextLength Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer
End Module
