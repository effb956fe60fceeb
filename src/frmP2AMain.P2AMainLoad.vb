' Runs the main form's startup: it reads the saved settings through gAppDataMgr into the program's
' global variables, prepares the conversation log file, builds the window title and sets up speech
' output, voices and the simulator connection object. It then reads the push-to-talk, say-it,
' transponder, mini-window, copilot and hotkey bindings, registers the keys that depend on them,
' and attaches handlers for the sim connection, waypoint and timer events. Last come the timer and
' form initialisers, in a fixed order, followed by StartMainTimer, so the timer only starts once
' the form is set up.
Imports Microsoft.Win32
Imports System.Speech.Synthesis
Imports Equin.ApplicationFramework  ' BindingListView
Imports GMap.NET.WindowsForms
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports System.Runtime.InteropServices  ' DLLImport
Imports System.Net.Http
Imports System.ServiceProcess
Imports System.Web
Imports System.Data.Entity

Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    Private Sub P2AMain_Load()

        gConversationTextFileEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gConversationTextFileEnabled), False))
        gConversationFileNewOnStartup = CBool(gAppDataMgr.GetBooleanValue(NameOf(gConversationFileNewOnStartup), False))
        gConversationTextFilePath = gAppDataMgr.GetValue(NameOf(gConversationTextFilePath), "")

        If gConversationTextFileEnabled Then
            If IO.File.Exists(gConversationTextFilePath) Then
                ' With "new file on startup" set, the previous log's text is copied to "Old
                ' Conversation.txt" in the same folder, replacing any earlier copy because append
                ' is False, and the log is then deleted. A session therefore keeps only one
                ' archived conversation.
                If gConversationFileNewOnStartup Then
                    If IO.File.Exists(gConversationTextFilePath) Then
                        Dim sDirectory As String = IO.Path.GetDirectoryName(gConversationTextFilePath)
                        Using reader As IO.StreamReader = New IO.StreamReader(gConversationTextFilePath)
                            Using writer As IO.StreamWriter = New IO.StreamWriter(sDirectory + "\Old Conversation.txt", False)
                                writer.Write(reader.ReadToEnd())
                            End Using
                        End Using
                        IO.File.Delete(gConversationTextFilePath)
                    End If
                End If
                ' AppendText creates the log again after the delete above. Three blank lines and a
                ' header mark where this session starts. This whole block runs only when the
                ' configured file already exists, so a missing file is neither archived nor
                ' written here.
                Using sw As IO.StreamWriter = IO.File.AppendText(gConversationTextFilePath)
                    sw.Write(vbCrLf)
                    sw.Write(vbCrLf)
                    sw.Write(vbCrLf)
                    sw.Write("<head>Pilot2ATC Started<head>")
                    sw.Dispose()
                End Using
            End If
        End If

        gLaunchSpeechAssistantAsChildWindow = gAppDataMgr.GetBooleanValue(NameOf(gLaunchSpeechAssistantAsChildWindow), False)


        Dim PlaceOnTop As Boolean? = gAppDataMgr.GetBooleanValue("BROUGHT_TO_FRONT", False)
        ' A Nothing value counts as False here. The button colour shows the state: lime when the
        ' window stays on top, white when it does not.
        If PlaceOnTop Then
            btnOnTop.ForeColor = Color.Lime
            Me.TopMost = True
        Else
            btnOnTop.ForeColor = Color.White
            Me.TopMost = False
        End If

        ' begin Pilot2ATC specific startup

        Me.Text = "Pilot to ATC " & gP2AVersionName
        ' With no AIRAC cycle loaded, the title falls back to a fixed navdata label instead of the
        ' provider and cycle.
        If Not String.IsNullOrEmpty(gAIRACCycle) Then
            Me.Text &= ", Navdata: " & gAIRACProvider & " " & gAIRACCycle
        Else
            Me.Text &= ", Navdata: Circa 2022"
        End If

        Trace.WriteLine("P2A Startup " & Me.Text)

        ' load the weather conditions on startup
        XPWeather.OnSecondTimerFired()

        gSpeechOutputDeviceName = gAppDataMgr.GetValue(NameOf(gSpeechOutputDeviceName), "")
        ' An empty stored device name is turned into "Default" before it is applied.
        If String.IsNullOrEmpty(gSpeechOutputDeviceName) Then gSpeechOutputDeviceName = "Default"
        Dim isOK As Boolean = SetSpeechOutputDevice(gSpeechOutputDeviceName)

        LoadAssignedVoiceNames()
        gPilotVoiceChanged()

        ' The simulator object is created before the key and joystick setup and before the event
        ' handlers that follow.
        gSim = New P2ASimulatorFSUIPC

        InitSpeechOutputKey()

        InitCopilotRespondToRadioJoyStick()

        AddHandler SpeechOutputKeyPressed, AddressOf OnSpeechOutputKeyPressed
        AddHandler PublishRequestReceived, AddressOf OnPublishRequestReceived

        Dim ysnStayCentered As Boolean? = gAppDataMgr.GetBooleanValue("StayCenteredOnZoom", False)
        ' If no value is stored, staying centred on zoom is turned off.
        If Not ysnStayCentered.HasValue Then
            gStayCenteredOnZoom = False
        Else
            gStayCenteredOnZoom = ysnStayCentered.Value
        End If
        gRandomizeChatterOrder = gAppDataMgr.GetBooleanValue(NameOf(gRandomizeChatterOrder), False)

        gPlayChatter = gAppDataMgr.GetBooleanValue(NameOf(gPlayChatter), False)

        ' The button colour shows the stored chatter state: green when on, black when off.
        If gPlayChatter Then
            btnPlayChatter.BackColor = Color.Green
        Else
            btnPlayChatter.BackColor = Color.Black
        End If

        gPronounceWhinds = gAppDataMgr.GetBooleanValue(NameOf(gPronounceWhinds), True)

        ' Snaps the stored volume to a multiple of 5. For example "87" gives 87/5 = 17.4, which
        ' rounds to 17, so 85. Math.Round's default rounding sends an exact half to the even
        ' number, so "92.5" gives 18.5, then 18, so 90.
        gChatterVolume = Math.Round(Val(gAppDataMgr.GetValue(NameOf(gChatterVolume), "90")) / 5, 0) * 5

        ' The maximum pause is never below 5, so a stored "3" becomes 5.
        gMaxChatterPause = Math.Max(Val(gAppDataMgr.GetValue(NameOf(gMaxChatterPause), "50")), 5)

        ' The minimum pause is held between 1 and the maximum just computed. With a maximum of 50,
        ' a stored "60" becomes 50 and a stored "0" becomes 1.
        gMinChatterPause = Math.Max(Math.Min(Val(gAppDataMgr.GetValue(NameOf(gMinChatterPause), "15")), gMaxChatterPause), 1)

        ' Val of an empty string is 0, so units default to 0 when nothing is stored.
        gUnitsOfMeasure = CInt(Val(gAppDataMgr.GetValue("UnitsOfMeasure", "")))

        Dim sVal As String = gAppDataMgr.GetValue(NameOf(gVFRPatternSizeAdjustment), "")

        ' When nothing is stored, gVFRPatternSizeAdjustment keeps the value it already had.
        ' gDirectToPauseSeconds below works the same way.
        If Not String.IsNullOrEmpty(sVal) Then
            gVFRPatternSizeAdjustment = CInt(Val(sVal))
        End If

        sVal = gAppDataMgr.GetValue(NameOf(gDirectToPauseSeconds), "")

        If Not String.IsNullOrEmpty(sVal) Then
            gDirectToPauseSeconds = Val(sVal)
        End If

        gGoAroundDistance = Val(gAppDataMgr.GetValue(NameOf(gGoAroundDistance), "4000"))

        gVFRSquawkCode = gAppDataMgr.GetValue(NameOf(gVFRSquawkCode), "7000")

        ' The weather refresh time is never below 5.
        gWXRefreshTime = Math.Max(5, Val(gAppDataMgr.GetValue(NameOf(gWXRefreshTime), "5")))

        sVal = gAppDataMgr.GetValue(NameOf(gMaxNearbyWxDist), "")
        ' An empty stored value falls back to a range of 100. The crosswind and tailwind limits
        ' below fall back to 18 and 10 in the same way.
        If Not String.IsNullOrEmpty(sVal) Then
            gMaxNearbyWxDist = CInt(Val(sVal))
        Else
            gMaxNearbyWxDist = 100
        End If

        sVal = gAppDataMgr.GetValue(NameOf(gAcftMaxCrosswind), "")
        If Not String.IsNullOrEmpty(sVal) Then
            gAcftMaxCrosswind = CInt(Val(sVal))
        Else
            gAcftMaxCrosswind = 18
        End If

        sVal = gAppDataMgr.GetValue(NameOf(gAcftMaxTailwind), "")
        If Not String.IsNullOrEmpty(sVal) Then
            gAcftMaxTailwind = CInt(Val(sVal))
        Else
            gAcftMaxTailwind = 10
        End If

        gAcftMinLandingRwyLength = CInt(Val(gAppDataMgr.GetValue(NameOf(gAcftMinLandingRwyLength), "3000")))

        gAcftMinTakeoffRwyLength = CInt(Val(gAppDataMgr.GetValue(NameOf(gAcftMinTakeoffRwyLength), "5000")))

        gPrefRwyCrosswind = CInt(Val(gAppDataMgr.GetValue(NameOf(gPrefRwyCrosswind), "15")))

        gPrefRwyTailwind = CInt(Val(gAppDataMgr.GetValue(NameOf(gPrefRwyTailwind), 0)))

        gHideLicenseInfo = CBool(gAppDataMgr.GetBooleanValue(NameOf(gHideLicenseInfo), False))

        gPTTBtnNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gPTTBtnNum), "0")))
        gPTTJoyNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gPTTJoyNum), "0")))
        Dim joyName As String = gAppDataMgr.GetValue(NameOf(gPTTJoyName), "")
        If Not String.IsNullOrEmpty(joyName) Then
            ' The name is cut just before the first ")" and then trimmed. For example "Stick (USB)
            ' 2" becomes "Stick (USB". The say-it, transponder and mini names below are cut the
            ' same way but are not trimmed.
            If joyName.Contains(")") Then
                gPTTJoyName = joyName.Substring(0, joyName.IndexOf(")")).Trim
            Else
                gPTTJoyName = joyName
            End If
        Else
            gPTTJoyName = ""
        End If
        ' A missing entry parses as the empty GUID. Stored text that is not a valid GUID makes
        ' Guid.Parse throw a FormatException.
        gPTTJoyGuid = Guid.Parse(gAppDataMgr.GetValue(NameOf(gPTTJoyGuid), Guid.Empty.ToString()))
        sVal = gAppDataMgr.GetValue(NameOf(gPTTKeyCode), "")
        ' The push-to-talk key code and modifier are overwritten only when a value is stored. The
        ' say-it and later keys instead become 0 when nothing is stored, because Val("") is 0.
        If Not String.IsNullOrEmpty(sVal) Then
            gPTTKeyCode = CInt(Val(sVal))
        End If
        sVal = gAppDataMgr.GetValue(NameOf(gPTTKeyMod), "")
        If Not String.IsNullOrEmpty(sVal) Then
            gPTTKeyMod = CInt(Val(sVal))
        End If

        gPTTJoystickBtnEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gPTTJoystickBtnEnabled), False))
        gPTTHotKeyEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gPTTHotKeyEnabled), False))

        gEnableCopilotRespondToRadioBtn = CBool(gAppDataMgr.GetBooleanValue(NameOf(gEnableCopilotRespondToRadioBtn), False))
        gEnableCopilotRespondToRadioHotKey = CBool(gAppDataMgr.GetBooleanValue(NameOf(gEnableCopilotRespondToRadioHotKey), False))
        ' The key is registered once its enable flag is read; the key and the joystick button switch
        ' the copilot's answering (OnCopilotRespondToRadioButtonPressed).
        InitCopilotRespondToRadioKey()
        ' This handler is attached after InitCopilotRespondToRadioKey, so the key is registered
        ' before button presses are handled.
        AddHandler CopilotRespondToRadioButtonPressed, AddressOf OnCopilotRespondToRadioButtonPressed

        gSayItBtnNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gSayItBtnNum), "0")))
        gSayItJoyNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gSayItJoyNum), "0")))
        joyName = gAppDataMgr.GetValue(NameOf(gSayItJoyName), "")
        If Not String.IsNullOrEmpty(joyName) Then
            If joyName.Contains(")") Then
                gSayItJoyName = joyName.Substring(0, joyName.IndexOf(")"))
            Else
                gSayItJoyName = joyName
            End If
        Else
            gSayItJoyName = ""
        End If
        gSayItJoyGuid = Guid.Parse(gAppDataMgr.GetValue(NameOf(gSayItJoyGuid), Guid.Empty.ToString()))
        gSayItKeyCode = CInt(Val(gAppDataMgr.GetValue(NameOf(gSayItKeyCode), "")))
        gSayItKeyMod = CInt(Val(gAppDataMgr.GetValue(NameOf(gSayItKeyMod), "")))
        gSayItHotKeyEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gSayItHotKeyEnabled), False))
        gPlayChatterHotKeyEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gPlayChatterHotKeyEnabled), False))

        gSpchAsstKeyCode = CInt(Val(gAppDataMgr.GetValue(NameOf(gSpchAsstKeyCode), "")))
        gSpchAsstKeyMod = CInt(Val(gAppDataMgr.GetValue(NameOf(gSpchAsstKeyMod), "")))

        gPlayChatterKeyCode = CInt(Val(gAppDataMgr.GetValue(NameOf(gPlayChatterKeyCode), "")))
        gPlayChatterKeyMod = CInt(Val(gAppDataMgr.GetValue(NameOf(gPlayChatterKeyMod), "")))

        gSpchAsstHotKeyEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gSpchAsstHotKeyEnabled), False))

        gSpeechOutputKeyCode = CInt(Val(gAppDataMgr.GetValue(NameOf(gSpeechOutputKeyCode), "")))
        gSpeechOutputKeyMod = CInt(Val(gAppDataMgr.GetValue(NameOf(gSpeechOutputKeyMod), "")))
        gSpeechOutputHotKeyEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gSpeechOutputHotKeyEnabled), False))

        ' Unlike the other flags, this one defaults to True, so hotkeys need the window focused
        ' unless the setting says otherwise.
        gHotKeysRequireFocus = CBool(gAppDataMgr.GetBooleanValue(NameOf(gHotKeysRequireFocus), True))


        gSayItJoystickBtnEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gSayItJoystickBtnEnabled), False))

        gXPDRBtnNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gXPDRBtnNum), "0")))
        gXPDRJoyNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gXPDRJoyNum), "0")))
        joyName = gAppDataMgr.GetValue(NameOf(gXPDRJoyName), "")
        If Not String.IsNullOrEmpty(joyName) Then
            If joyName.Contains(")") Then
                gXPDRJoyName = joyName.Substring(0, joyName.IndexOf(")"))
            Else
                gXPDRJoyName = joyName
            End If
        Else
            gXPDRJoyName = ""
        End If
        gXPDRJoyGuid = Guid.Parse(gAppDataMgr.GetValue(NameOf(gXPDRJoyGuid), Guid.Empty.ToString()))
        gXPDRKeyCode = CInt(Val(gAppDataMgr.GetValue(NameOf(gXPDRKeyCode), "")))
        gXPDRKeyMod = CInt(Val(gAppDataMgr.GetValue(NameOf(gXPDRKeyMod), "")))
        gXPDRHotKeyEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gXPDRHotKeyEnabled), False))
        gXPDRJoystickBtnEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gXPDRJoystickBtnEnabled), False))

        ' mini
        gMiniBtnNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gMiniBtnNum), "0")))
        gMiniJoyNum = CShort(Val(gAppDataMgr.GetValue(NameOf(gMiniJoyNum), "0")))
        joyName = gAppDataMgr.GetValue(NameOf(gMiniJoyName), "")
        If Not String.IsNullOrEmpty(joyName) Then
            If joyName.Contains(")") Then
                gMiniJoyName = joyName.Substring(0, joyName.IndexOf(")"))
            Else
                gMiniJoyName = joyName
            End If
        Else
            gMiniJoyName = ""
        End If
        gMiniJoyGuid = Guid.Parse(gAppDataMgr.GetValue(NameOf(gMiniJoyGuid), Guid.Empty.ToString()))
        ' The mini-window key is read from the "MiniKeyValue" and "MiniKeyModifier" entries, not
        ' from entries named after the variables.
        gMiniKeyCode = CInt(Val(gAppDataMgr.GetValue("MiniKeyValue", "")))
        gMiniKeyMod = CInt(Val(gAppDataMgr.GetValue("MiniKeyModifier", "")))

        gMinimizeToTaskBar = CBool(gAppDataMgr.GetBooleanValue(NameOf(gMinimizeToTaskBar), False))
        gMinimizeBtnToTaskBar = CBool(gAppDataMgr.GetBooleanValue(NameOf(gMinimizeBtnToTaskBar), False))

        gMiniJoystickBtnEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gMiniJoystickBtnEnabled), False))
        gMiniHotKeyEnabled = CBool(gAppDataMgr.GetBooleanValue(NameOf(gMiniHotKeyEnabled), False))

        ' The mini key is set up only after all of its button, joystick and enable settings above
        ' have been read.
        gInitMiniKey()

        AddHandler gSimConnected, AddressOf OnSimConnected

        AddHandler gActiveATCWaypointChanged, AddressOf OnActiveATCWaypointChanged

        ' The weather routine, already called once directly during startup, now also runs on every
        ' main-timer tick.
        AddHandler gMainSecondTimerFired, AddressOf XPWeather.OnSecondTimerFired

        ' The timer and the form state, layout, handlers and data are set up in this order before
        ' StartMainTimer runs.
        InitTimer()
        InitMainFormState()
        InitMainFormLayout()
        InitMainFormHandlers()
        InitMainFormData()

        StartMainTimer(Me)

        ' When nothing is stored, the radio background volume becomes 0, because Val("") is 0.
        gRadioBackgroundVolumePercent = Val(gAppDataMgr.GetValue(NameOf(gRadioBackgroundVolumePercent), ""))

    End Sub

End Class
