Partial Public Class frmConfig

    ' Loaders frmConfig_Load runs for the settings pages, each built from the page's own set-up
    ' routines.

    ''' <summary>The hot keys of Play Chatter, the Speech Assistant and Speech Output.</summary>
    Private Sub LoadHotKeySettings()
        InitPlayChatterInfo()
        InitSpchAsstInfo()
        InitSpeechOutputInfo()
    End Sub

    ''' <summary>
    ''' The joystick buttons with their hot keys: Say It, PTT, copilot respond to radio,
    ''' transponder and mini panel.
    ''' </summary>
    Private Sub LoadJoystickSettings()
        InitSayItInfo()
        LoadPTTValues()
        LoadCopilotRespondToRadio()
        ShowXPDRControls()
        ShowMiniControls()
    End Sub

    ''' <summary>
    ''' The radio tones (COM swap, PTT pressed, speech recognized) and the radio background volume.
    ''' </summary>
    Private Sub LoadRadioSettings()
        SetUpToneCollections()
    End Sub

    ''' <summary>
    ''' The designated controller audio files, the chatter option and the radio background file.
    ''' </summary>
    Private Sub LoadAudioSettings()
        SetUpVoicePaths()
    End Sub

    ''' <summary>The traffic alert intervals, distances and switch.</summary>
    Private Sub LoadTrafficSettings()
        AddTrafficAlertsTab()
    End Sub

    ''' <summary>The recognizer's silence timeouts.</summary>
    Private Sub LoadSpeechRecognitionSettings()
        LoadSilenceTimeouts()
    End Sub

    ''' <summary>
    ''' The copilot's frequency change time; its switches are set with the other options in
    ''' LoadInvisibleFeatures.
    ''' </summary>
    Private Sub LoadCopilotSettings()
        numFrequencyChangeTime.Value = gFreqChangeTime
    End Sub

    ''' <summary>
    ''' The speech output hot key switches to the next output device (frmP2AMain's
    ''' OnSpeechOutputKeyPressed, attached first); the device list here follows it.
    ''' </summary>
    Private Sub SpeechOutputKeyPressed(sender As Object, e As EventArgs)
        If cbSpeechOutputDevice.InvokeRequired Then
            cbSpeechOutputDevice.Invoke(New Action(Sub() cbSpeechOutputDevice.SelectedItem = gSpeechOutputDeviceName))
        Else
            cbSpeechOutputDevice.SelectedItem = gSpeechOutputDeviceName
        End If
    End Sub

End Class
