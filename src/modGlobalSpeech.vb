' Holds the shared state for radio speech and its audio playback, and the code that plays tones
' and feeds queued ATC exchanges to speech. AddToExchangeQueue appends SpeechExchange items to
' gSpeechExchangeQueue, and ProcessNextInSpeechQueue drains it on repeated calls. On most calls it
' speaks one exchange through SayPhrase. When off the assigned frequency and a hand-off response
' is waiting, it merges every queued exchange into one transmission. PlaySystemSound shares a
' single WaveOutEvent and reader pair, so a new tone stops whatever tone was playing before it.
' gAudioFlag and gControllerChanging decide whether a call may speak at all.
Imports System.IO
Imports System.Speech.Synthesis
Imports NAudio.Wave
Imports System.Text.RegularExpressions

Partial Public Module modGlobalSpeech

    Public gVolume As Single = 0.9
    Private gTTS_Speaking As Boolean = False
    Private gSynthWaveOutIdle As Boolean = False
    Private gVoxAuthKey As String = ""

    Public Event PublishRequestReceived As PublishRequestReceivedEventHandler

    ' ========================== All directly speech related stuff

    Public gATCListener As ATCListener
    Public Property gRecentSayItPhrases As New List(Of GrammarData)
    ''' <summary>
    ''' ProcessNextInSpeechQueue removes one item per call. The exception is the off-frequency
    ''' hand-off, which empties the queue in a single call.
    ''' </summary>
    Public Property gSpeechExchangeQueue As New List(Of SpeechExchange)   ' All speech goes though the speech queue!
    Public gLastTransmissions As New Dictionary(Of String, String)
    Public gAssignFreqTime As Date?

    Public gATCFlt As New ATCFlt()
    Public gATC As ATC

    Public gLocalVORs As New List(Of VOR)
    Public gLocalNDBs As New List(Of NDB)
    Public gLocalFixes As New List(Of NavFix)
    Public gLastSuggestedPhrase As String

    Public gFreqVoices As New Dictionary(Of String, String)
    Public gInstalledVoiceNames As New List(Of String)
    Public gAssignedVoiceNames As New List(Of String)
    Public gAvailableVoiceNames As New List(Of String)
    Public gUsedVoiceNames As New List(Of String)

    Public gDebuggingSpeech As Boolean

    Public gAlertMsgFileName As String = "​FlightSim Commander.wav"

    Public gGrammarState As GrammarState

    Public gPlaySpeechTone As Boolean

    Public gPlayPTTPressedTone As Boolean
    Public gPlayComRadioSwapTone As Boolean
    '=============================
    Public gToneFileDir As String
    Public gSpeechRecognizedToneFileName As String
    Public gSpeechRecognizedToneVolume As Single
    Public gPTTPressedToneFileName As String
    Public gPTTPressedToneVolume As Single
    Public gRadioSwapToneFileName As String
    Public gAudioIsMuted As Boolean
    Public gRadioBackgroundVolumePercent As Integer
    Public gRandomizeChatterOrder As Boolean
    Public gChatterVolume As Integer
    Public gMaxChatterPause As Integer
    Public gMinChatterPause As Integer
    Public gPlayChatter As Boolean
    Public gChatterOption As String
    Public gDefaultChatterRegion As String
    Public gInitialSilenceTimeout As Integer
    Public gEndSilenceTimeout As Integer
    Public gEndSIlenceTimeoutAmbiguous As Integer
    Public gDepartureRadius As Integer = 15
    Public gApproachRadius As Integer = 35
    Public gATCCenterRadius As Integer = 40
    Public gTowerRadius As Integer = 5
    Public gControllerNameRadius As Integer = 25
    Public gDescentIncrement As Integer
    Public gTargetAltitude As Integer
    Public gTargetDescentWpt As FPWpt
    Public gNextAssignedAltitude As Integer
    Public gValidCallSigns As New List(Of String)

    Public gCopilotRespondsToRadio As Boolean
    Public gCopilotChangesFrequencies As Boolean
    Public gCopilotChangesXPDR As Boolean

    Public gInfoFreq As Boolean

    Public gPilotVoiceName As String
    Public gATISVoiceName As String

    'Last phrase and phrase time
    Public gLastSayItTime As DateTime
    Public gLastSayItPhrase As String
    Public gLaunchSpeechAssistantAsChildWindow As Boolean
    Public gPronounceWhinds As Boolean

    ''' <summary>
    ''' gWaveOut and gMP3File are owned by PlaySystemSound, which stops and disposes them before it
    ''' creates their replacements.
    ''' </summary>
    Private gWaveOut As WaveOutEvent
    Private gMP3File As AudioFileReader
    Private gPaused As Boolean
    ''' <summary>
    ''' gAudioFlag is the re-entrancy guard for ProcessNextInSpeechQueue. It is set at the start of
    ''' a pass and cleared in Finally, even when the pass throws.
    ''' </summary>
    Private gAudioFlag As Boolean
    Private gChatterLoopFlag As Boolean
    Private gChatterLoopFlag2 As Boolean
    Private gATIS_file_timer As Integer
    Private gChatterInterrupt As Boolean
    ''' <summary>
    ''' This counts calls to ProcessNextInSpeechQueue made while gAudioInterruptCount is above zero.
    ''' It returns to 0 whenever no interrupt is active or an override fires.
    ''' </summary>
    Private m_AggressiveAudioOverride_secs As Integer
    Public ATISInfoName As String
    Dim gATISLoopCount As Integer
    Private gThisAirport As Airport
    Private gATISMsgTime As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Index 0 is an empty entry, so the letters start at position 1.
    ''' </summary>
    Dim gATISMsg As Object = {"", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z", "A", "B", "C", "D", "E", "F", "G", "H"}
    Public ATISStopSpeak As Boolean
    Public ATISPhrase As String

    'METAR Variables
    Private gWxMetar As METAR = Nothing
    Private gMETARSpeakStop As Boolean

    'Chatter audio variables
    Private gChatterReader As WaveStream
    Private gChatterLoopStream As nAudioLoopStream
    Private gChatterChannel As WaveChannel32
    Private gChatterWaveOut As WaveOutEvent

    'Clearance variables
    Private gAirborne As Boolean
    Private gStopReadback As Boolean

    Private gChatterFiles As New List(Of String)
    Private gChatterIndex As Object = 0
    Private gLastClearancePhrase As String
    Private gChatterPauses As New List(Of Integer)
    Private gBackgroundWaveOut As WaveOutEvent
    Private gBackgroundLoopStream As nAudioLoopStream


    'TTS audio variables
    Public Sub PlaySystemSound(wavFileName As String, Optional volume As Decimal = 1.0)

        Dim updatedPath As String
        ' For a bare file name, GetDirectoryName returns an empty string and Directory.Exists
        ' gives False, so the name is resolved under gToneFileDir. gToneFileDir is joined with
        ' plain concatenation and needs its own trailing separator.
        If System.IO.Directory.Exists(Path.GetDirectoryName(wavFileName)) Then
            'wav file includes the full path
            updatedPath = wavFileName
        Else
            'Assume that path is packakge path
            updatedPath = gToneFileDir & wavFileName
        End If
        ' A missing file is skipped silently and nothing is logged.
        If File.Exists(updatedPath) Then
            Try
                If gWaveOut IsNot Nothing Then gWaveOut.Stop()
                If gMP3File IsNot Nothing Then gMP3File.Dispose()
                gMP3File = New AudioFileReader(updatedPath)

                ' WaveChannel32 applies the volume. The Decimal argument is converted to the
                ' channel's Single volume, so the default of 1.0 means full level.
                Dim stream = New WaveChannel32(gMP3File)
                stream.Volume = volume
                If gWaveOut IsNot Nothing Then
                    gWaveOut.Stop()
                    gWaveOut.Dispose()
                End If
                gWaveOut = New WaveOutEvent

                ' gSpeechOutputDeviceIndex is offset by one and floored at -1, the system default
                ' device. For example, 0 gives -1 and 3 gives device 2. When the index is not
                ' below the DirectSound device count, DeviceNumber keeps the new WaveOutEvent's
                ' own default.
                If gSpeechOutputDeviceIndex < DirectSoundOut.Devices.Count() Then
                    gWaveOut.DeviceNumber = Math.Max((gSpeechOutputDeviceIndex - 1), -1)  'Note, system default device = -1
                End If

                gWaveOut.Init(stream)
                gWaveOut.Play()
            Catch e As Exception
                Trace.WriteLine("Play Sound File " & e.ToString())
            End Try
        End If


    End Sub


    Public Async Function AddToExchangeQueue(Exch As SpeechExchange) As Task

        'Special circumstance
        While Regex.IsMatch(Exch.ATCSpeech, "readback correct\s+NOT\s+" & gATCFlt.CallSign)
            Await Task.Delay(100)
        End While

        gSpeechExchangeQueue.Add(Exch)

    End Function

    Public Property gPausedForSpeechSlot As Boolean
    Public Property gControllerChanged As Boolean
    Public Property gBypassSpeechPauseCheck As Boolean

    Private mControllerChanging As Boolean = False

    Public Property gControllerChanging As Boolean
        Get
            Return mControllerChanging
        End Get
        Set(value As Boolean)
            mControllerChanging = value
            ' Every change to the flag is traced with a timestamp, including setting it to the
            ' value it already holds.
            Trace.WriteLine("Controller changing: " & value.ToString & " at " & Now.ToString)
        End Set
    End Property

    Public Sub ProcessNextInSpeechQueue()

        'Aggressive - if we've been aggressive enough for long enough - find a way to deactivate
        If gAudioInterruptCount > 0 Then
            ' Trace of the shorter path: the first call after an interrupt sees 0 and stores 1,
            ' and the eleventh call stores 11. The twelfth call passes the >10 test if METAR
            ' speech is not stopping, TTS is idle, and the controller is not ATIS, ASOS or AWOS.
            ' Otherwise the override waits until the seventy-second call, when the counter exceeds
            ' 70.
            If m_AggressiveAudioOverride_secs > 70 OrElse (m_AggressiveAudioOverride_secs > 10 AndAlso Not gMETARSpeakStop AndAlso ((Not TTS_Speaking OrElse SynthWaveOutIdle) AndAlso
                    Not {ATCControllerType.ATIS, ATCControllerType.ASOS, ATCControllerType.AWOS}.Contains(gATCListener.ATCController.ATC.Type.Value))) Then
                m_AggressiveAudioOverride_secs = 0 'Give the next audio interrupt a clean slate
                UnInterruptAudio()
                PauseRadioBackground()
            Else
                m_AggressiveAudioOverride_secs += 1
            End If
        Else
            m_AggressiveAudioOverride_secs = 0 'Give the next audio interrupt a clean slate
        End If

        ' While a controller change is pending, speech is held until some queued ATCSpeech carries
        ' a hand-off or termination phrase. That exchange clears the flag so the queue can drain
        ' again.
        If gControllerChanging Then
            For Each Exch In gSpeechExchangeQueue
                If StringContainsOneOf(Exch.ATCSpeech,
                        {" resume own navigation", " radar service terminated", " contact ",
                        " GOAWAY ",
                        " CLMBPC ",
                        " Frequency change approved",
                        " monitoring advisory frequency"}.ToList) Then
                    gControllerChanging = False
                    Exit For
                End If
            Next
        End If

        If gControllerChanging Then Exit Sub

        If gSpeechExchangeQueue.Count < 1 Then Exit Sub 'Nothing to do

        ' don't re-enter
        If gAudioInterruptCount <= 0 AndAlso Not gAudioFlag Then
            Try
                gAudioFlag = True
                Dim ExchNext As SpeechExchange
                Dim nextActiveExch As SpeechExchange

                ' On the assigned frequency, the first instruction-type exchange (contact, climb
                ' or descend, squawk, runway, and so on) is spoken ahead of older items. Off
                ' frequency, only an exchange whose suggested response starts with "Contact " is
                ' chosen for the merge path.
                If gATC.AssignedFreq = ShortFreq(gRadioStack.ActiveComFrequency) Then
                    ExchNext = gSpeechExchangeQueue.Find(Function(exch) (exch.ATCSpeech.Contains("Contact ") OrElse
                         exch.ATCSpeech.StartsWith("Resume own navigation") OrElse
                         exch.ATCSpeech.StartsWith("Radar service terminated") OrElse
                         exch.ATCSpeech.StartsWith("descend and maintain") OrElse
                         exch.ATCSpeech.StartsWith("climb and maintain") OrElse
                         exch.ATCSpeech.StartsWith("maintain VFR") OrElse
                         exch.ATCSpeech.StartsWith("Please squawk") OrElse
                         exch.ATCSpeech.Contains("runway")))
                Else
                    'Off assigned frequency - pop any handoff user response
                    nextActiveExch = gSpeechExchangeQueue.Find(Function(exch) exch.SuggestedResponse.StartsWith("Contact "))
                End If


                If nextActiveExch Is Nothing Then
                    ' ExchNext is still Nothing here whenever no priority match was found,
                    ' including every off-frequency pass. In that case the oldest item is taken in
                    ' FIFO order.
                    If ExchNext Is Nothing Then
                        ExchNext = gSpeechExchangeQueue(0)
                        gSpeechExchangeQueue.RemoveAt(0)
                    ElseIf gSpeechExchangeQueue.IndexOf(ExchNext) > -1 Then
                        gSpeechExchangeQueue.RemoveAt(gSpeechExchangeQueue.IndexOf(ExchNext))
                    End If
                    ' An exchange with empty ATCSpeech is dequeued but never spoken.
                    If Not String.IsNullOrEmpty(ExchNext.ATCSpeech) Then
                        SayPhrase(ExchNext.CallSign, ExchNext.ATCSpeech, ExchNext.SuggestedResponse, True)
                    End If
                Else
                    gSpeechExchangeQueue.Remove(nextActiveExch)
                    Dim activeCallSign As String = gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                    Dim activeSuggestedResponse As String = "Number one "
                    If gSpeechExchangeQueue.Count > 0 Then
                        ' Pending "Contact Ground on " exchanges are discarded before the merge,
                        ' and the count is not used.
                        Dim removedCount = gSpeechExchangeQueue.RemoveAll(Function(exch) exch.ATCSpeech.StartsWith("Contact Ground on "))
                        Do While gSpeechExchangeQueue.Count > 0
                            Dim ActiveSpeechExchange As SpeechExchange = gSpeechExchangeQueue(0)
                            gSpeechExchangeQueue.RemoveAt(0)
                            NormalizeSpeech(ActiveSpeechExchange.ATCSpeech)
                            ' Each remaining ATCSpeech is appended after " and ". For example, one
                            ' leftover item with speech "X" and response "Number one Y" gives
                            ' "<call sign> and X" and "Number one Y".
                            activeCallSign &= " and " & ActiveSpeechExchange.ATCSpeech
                            activeSuggestedResponse &= ActiveSpeechExchange.SuggestedResponse.Replace("Number one ", "")
                        Loop
                    End If
                    NormalizeSpeech(nextActiveExch.ATCSpeech)
                    ExchNext = New SpeechExchange(gATCFlt.CallSign, "", "", False)
                    ' The hand-off speech is appended directly, with no separator, after the
                    ' merged prefix. Its response is added after removing any "Number one "
                    ' prefix.
                    ExchNext.ATCSpeech = activeCallSign & nextActiveExch.ATCSpeech
                    ExchNext.SuggestedResponse = activeSuggestedResponse & nextActiveExch.SuggestedResponse.Replace("Number one ", "")
                    ' If the merged response contains no call sign accepted by
                    ' PhraseContainsValidCallSign, the preferred spoken call sign is appended so
                    ' the reply still names the aircraft.
                    If Not gATCFlt.PhraseContainsValidCallSign(ExchNext.SuggestedResponse) Then
                        ExchNext.SuggestedResponse &= " and " & gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                    End If
                    SayPhrase(ExchNext.CallSign, ExchNext.ATCSpeech, ExchNext.SuggestedResponse, True)
                End If

            Catch e As Exception
                Trace.WriteLine("ProcessNextInSpeechQueue " & Now.TimeOfDay.ToString & ": " & e.ToString)
            Finally
                gAudioFlag = False
            End Try
        End If

    End Sub

    Public Sub PublishPhrase(Phrase As String, TxtColor As Drawing.Color)
        ' Subscribers to PublishRequestReceived receive the phrase and its colour. With no
        ' handlers attached, the call does nothing.
        RaiseEvent PublishRequestReceived(Phrase, TxtColor)
    End Sub

End Module
