' Turns text into spoken radio audio for air traffic controllers and for the pilot, choosing each
' controller's voice, rate and volume from stored settings. SetATCVoice, helped by SetCenterVoice
' and ProcessVoiceAssignment, fills a controller's CurrentVoiceName, gender, rate and volume.
' PlayATCPhrase later reads those fields from gATCListener's current controller to configure the
' shared ATC synthesizer. Every phrase is first rendered synchronously into an in-memory wave
' stream, then played through one module-wide WaveOutEvent, mSpeechWaveOut, which is disposed and
' rebuilt for each phrase. When playback stops, a completion handler releases the audio interrupt,
' clears TTS_Speaking and pauses the radio background. It may then have the pilot voice speak the
' suggested reply, which is injected into the listener as pilot speech.
Imports System.Speech.Synthesis
Imports NAudio.Wave
Imports System.IO

Module modTTSGlobal

    'Global variables -------------------------------------------------
    Public gUseRandomVoices As Boolean
    ''' <summary>
    ''' When gDisplayRandomVoiceAssignments is set, each new random assignment is published as an
    ''' aqua text line naming the frequency and the voice. The flag above it, gUseRandomVoices,
    ''' decides what happens to a controller with no configured voice and no voice recorded for its
    ''' frequency: it gets a random voice when set, or only a role-specific gender when not.
    ''' </summary>
    Public gDisplayRandomVoiceAssignments As Boolean

    ''' <summary>
    ''' Per-role volume levels on the 0 to 100 scale of SpeechSynthesizer.Volume. Each is multiplied
    ''' by gVolume when applied, e.g. gTwrVolume 80 with gVolume 0.5 gives a synthesizer volume of
    ''' 40. SetCurrentControllerVolume writes its scaled result back into these fields.
    ''' </summary>
    Public gPilotVolume As Integer
    Public gClrDelVolume As Integer
    Public gFSSVolume As Integer
    Public gUnicomVolume As Integer
    Public gGndVolume As Integer
    Public gTwrVolume As Integer
    Public gDepVolume As Integer
    Public gATC1Volume As Integer
    Public gATC2Volume As Integer
    Public gATC3Volume As Integer
    Public gATC4Volume As Integer
    Public gAppVolume As Integer
    Public gDestGndVolume As Integer
    Public gDestTwrVolume As Integer
    Public gATISVolume As Integer

    ''' <summary>
    ''' Per-role speech rates, copied into ATCController.CurrentVoiceRate and from there into
    ''' SpeechSynthesizer.Rate, which accepts -10 to 10 with 0 as normal speed.
    ''' </summary>
    Public gSpeechRateClrDel As Integer
    Public gSpeechRatePilot As Integer
    Public gSpeechRateFSS As Integer
    Public gSpeechRateUnicom As Integer
    Public gSpeechRateGround As Integer
    Public gSpeechRateTower As Integer
    Public gSpeechRateDeparture As Integer
    Public gSpeechRateATCCtr1 As Integer
    Public gSpeechRateATCCtr2 As Integer
    Public gSpeechRateATCCtr3 As Integer
    Public gSpeechRateATCCtr4 As Integer
    Public gSpeechRateApproach As Integer
    Public gSpeechRateDestGround As Integer
    Public gSpeechRateDestTower As Integer
    Public gSpeechRateATIS As Integer

    'Local Module variables------------------------
    Friend mSpeechWaveOut As NAudio.Wave.WaveOutEvent
    ''' <summary>
    ''' Pilot voice synthesizer, created only by gPilotVoiceChanged and used for SayIt phrases.
    ''' Until that call has run it is Nothing, and SayItSpeak then goes straight to its catch path,
    ''' which injects the phrase without sound.
    ''' </summary>
    Private speechSynthesizerPilot As System.Speech.Synthesis.SpeechSynthesizer
    ''' <summary>
    ''' Created anew by each SpeakPhrase call and set back to Nothing at its end, so SetATCVolume
    ''' only finds it while SpeakPhrase is running.
    ''' </summary>
    Private speechSynthesizerPhrase As System.Speech.Synthesis.SpeechSynthesizer
    ''' <summary>
    ''' Settings key of the role last configured by SetATCVoice, SetCenterVoice or
    ''' SetCurrentControllerVolume; SetCurrentControllerVolume reads the stored level under this
    ''' key.
    ''' </summary>
    Private mCurrentRateKey As String
    ''' <summary>
    ''' Airport and voice remembered across SetATCVoice calls, so one airport's ATIS keeps the same
    ''' voice as long as the airport does not change.
    ''' </summary>
    Private mLastATISAirport As Airport
    Private mLastATISVoiceName As String

    'for NAudio looping play
    Private mLoopStream1 As nAudioLoopStream
    ''' <summary>
    ''' Holds the loop stream last built by CreateWaveInputStream; each successful call replaces it.
    ''' </summary>
    Private mWaveInputLoopStream As nAudioLoopStream
    Private mLoopStream3 As nAudioLoopStream

    Public mTonePlayerOutputStream As nAudioLoopStream

    'Our instance of a WaveOutEvent object for playing the ATC Pilot Announcement tone
    Private mAnnouncementTonePlayer As NAudio.Wave.WaveOutEvent
    ''' <summary>
    ''' Set True once a phrase has been rendered and is about to play. It is set back to False by
    ''' SpeakComplete, by Callback_BalloonSpeak, or by PlayATCPhrase when it finds no listener.
    ''' </summary>
    Public TTS_Speaking As Boolean
    ''' <summary>
    ''' Pre-selected voice entries. Each has a Name used as the lookup key, a VoiceName passed to
    ''' the synthesizer, and its own rate and volume. When the collection is empty, random picks
    ''' come from the installed voices instead.
    ''' </summary>
    Public gATCVoices As ATCVoices = New ATCVoices

    ''' <summary>
    ''' One long-lived synthesizer for all controller phrases; PlayATCPhrase resets its voice,
    ''' volume and rate before each phrase.
    ''' </summary>
    Private speechSynthesizerATC As SpeechSynthesizer = New SpeechSynthesizer

    ''' <summary>
    ''' Output device choice from settings. The players map it to a WaveOut device number as the
    ''' index minus one, never below -1, so the default -1 selects WaveOut's default device.
    ''' </summary>
    Public gSpeechOutputDeviceIndex As Integer = -1
    Public gSpeechOutputDeviceName As String = ""

    ''' <summary>
    ''' Rotates the Center voice assignments from 1 to 4
    ''' </summary>
    Private mCenterVoiceIndex As Integer = 0

    ''' <summary>
    ''' Applies a volume change to audio already in progress for the current controller. The level
    ''' comes from that controller's entry in gATCVoices, or 100 when it has none, and is scaled by
    ''' gVolume. Only a player that is playing and synthesizers that are speaking are changed; idle
    ''' ones take their volume the next time PlayATCPhrase or SpeakPhrase configures them.
    ''' </summary>
    Public Sub SetATCVolume()

        ' Nothing changes unless a listener with a current controller exists, since the level is
        ' looked up by that controller's voice name.
        If gATCListener Is Nothing = False Then
            If gATCListener.ATCController Is Nothing = False AndAlso gATCListener.ATCController.ATC Is Nothing = False Then

                'Find the Volume value for this ATC name in the Voices collection
                Dim qvv = From ATCVoice In gATCVoices.Voices
                          Where ATCVoice.Name = gATCListener.ATCController.ATC.CurrentVoiceName
                          Select ATCVoice
                Dim newVoice As ATCVoice = qvv.FirstOrDefault
                Dim newNewVolume As Integer
                ' Example: an entry with VoiceVolume 70 and gVolume 0.5 gives CInt(35.0) = 35;
                ' with no matching entry the level is 100 * 0.5 = 50.
                If newVoice Is Nothing = True Then
                    newNewVolume = CInt(100 * gVolume)
                Else
                    newNewVolume = CInt(newVoice.VoiceVolume * gVolume)
                End If

                'Set the volume of the wave player
                If mSpeechWaveOut Is Nothing = False AndAlso mSpeechWaveOut.PlaybackState = PlaybackState.Playing Then
                    ' WaveOutEvent volume runs from 0 to 1, so the 0 to 100 level is divided by
                    ' 100: 35 becomes 0.35.
                    mSpeechWaveOut.Volume = CSng(newNewVolume / 100)
                End If

                If speechSynthesizerPilot Is Nothing = False Then
                    If speechSynthesizerPilot.State = SynthesizerState.Speaking Then
                        ' The pilot synthesizer takes the pilot level, not the controller's.
                        speechSynthesizerPilot.Volume = CInt(gPilotVolume * gVolume)
                    End If
                End If

                'Set the Speech volume if speaking
                If speechSynthesizerATC Is Nothing = False Then
                    If speechSynthesizerATC.State = SynthesizerState.Speaking Then
                        speechSynthesizerATC.Volume = newNewVolume
                    End If
                End If

                'Set the Speech volume if speaking
                If speechSynthesizerPhrase Is Nothing = False Then
                    If speechSynthesizerPhrase.State = SynthesizerState.Speaking Then
                        speechSynthesizerPhrase.Volume = newNewVolume
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Lists installed voice names once each, in the order the synthesizer reports them. A
    ''' temporary synthesizer is used, so none of the module's synthesizers change state.
    ''' </summary>
    Public Function GetInstalledVoiceNames() As List(Of String)
        Using currentSynth As New System.Speech.Synthesis.SpeechSynthesizer
            Dim Voices = currentSynth.GetInstalledVoices()
            Dim Voices2 = (From Voice In Voices
                           Select Voice.VoiceInfo.Name).Distinct.ToList

            currentSynth.Dispose()
            Return Voices2
        End Using
    End Function

    ''' <summary>
    ''' Rebuilds gAssignedVoiceNames from every role's stored voice setting, skipping empty
    ''' settings. GetNewRandomVoiceName removes these names from its random pool, except when it
    ''' rebuilds the pool from gATCVoices after running out.
    ''' </summary>
    Public Sub LoadAssignedVoiceNames()
        gAssignedVoiceNames = New List(Of String)
        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCClnAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCClnAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCFSSAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCFSSAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCUnicomAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCUnicomAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCGndAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCGndAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCTwrAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCTwrAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCDepAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCDepAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCCt1AVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCCt1AVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCCt2AVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCCt2AVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCCt3AVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCCt3AVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCCt4AVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCCt4AVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCAppAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCAppAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCDestGndAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCDestGndAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCDestTwrAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCDestTwrAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCDestATISAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCDestATISAVVoice, ""))
        End If

        If String.IsNullOrEmpty(gAppDataMgr.GetValue(_ATCATISAVVoice, "")) = False Then
            gAssignedVoiceNames.Add(gAppDataMgr.GetValue(_ATCATISAVVoice, ""))
        End If
        ' Two roles set to the same voice leave one entry.
        gAssignedVoiceNames = gAssignedVoiceNames.Distinct.ToList
    End Sub

    ''' <summary>
    ''' Checks if the Wave player used for TTS is idle and ready for speaking a phrase or is not initialized
    ''' </summary>
    Public ReadOnly Property SynthWaveOutIdle() As Boolean
        Get

            ' A player that was never created, or was set to Nothing, counts as idle.
            If mSpeechWaveOut Is Nothing = True Then
                'The player used for speaking is disposed or has not been initialized, so it's idle
                Return True
            End If

            ' Only Stopped counts as idle; Playing and Paused both return False.
            If mSpeechWaveOut.PlaybackState = PlaybackState.Stopped Then
                Return True
            Else
                'Not Ready
                Return False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Sets up the speech synthesizer for pilot speech
    ''' </summary>
    Public Sub gPilotVoiceChanged()

        ' Replaces the pilot synthesizer with a fresh one so that a changed voice, rate or volume
        ' takes effect. Any error is only traced, and the new synthesizer keeps whatever settings
        ' it received before the error.
        Try
            If speechSynthesizerPilot Is Nothing Then
                speechSynthesizerPilot = New SpeechSynthesizer()
            Else
                speechSynthesizerPilot.Dispose()
                speechSynthesizerPilot = New SpeechSynthesizer()
            End If

            If speechSynthesizerPilot Is Nothing = True Then
                Trace.WriteLine("New Speech Synthesizer is Nothing")
            End If

            Dim culture As New Globalization.CultureInfo("en-us")
            Trace.WriteLine("speechSynthesizerPilot.SelectVoiceByHints Culture=" & culture.Name)

            ' A named pilot voice is tried first. If it is not installed, SelectVoice throws and
            ' an adult male en-US voice is chosen by hints instead.
            If String.IsNullOrEmpty(gPilotVoiceName) = False Then
                Trace.WriteLine("Using speechSynthesizerPilot.SelectVoice gPilotVoiceName = " & gPilotVoiceName)
                Try
                    speechSynthesizerPilot.SelectVoice(gPilotVoiceName)
                Catch ex As Exception
                    Trace.WriteLine("speechSynthesizerPilot.SelectVoice on voice " & gP2AVersionName & " failed so using default SelectVoiceByHints")
                    speechSynthesizerPilot.SelectVoiceByHints(VoiceGender.Male, VoiceAge.Adult, 1, culture)
                End Try

            Else
                Trace.WriteLine("gPilotVoiceName is empty so speechSynthesizerPilot.SelectVoiceByHints")
                Try
                    ' With no pilot voice named, the pilot takes the current controller's gender
                    ' when that is not Male, so a female controller gives a female pilot voice; in
                    ' every other case the pilot voice is male.
                    If gATCListener Is Nothing = False AndAlso gATCListener.ATCController Is Nothing = False AndAlso gATCListener.ATCController.ATC Is Nothing = False AndAlso gATCListener.ATCController.ATC.CurrentVoiceGender <> VoiceGender.Male Then
                        speechSynthesizerPilot.SelectVoiceByHints(gATCListener.ATCController.ATC.CurrentVoiceGender, VoiceAge.Adult, 1, culture)
                    Else
                        speechSynthesizerPilot.SelectVoiceByHints(VoiceGender.Male, VoiceAge.Adult, 1, culture)
                    End If
                Catch ex As Exception
                    Trace.WriteLine("speechSynthesizerPilot.SelectVoiceByHints SpeechAPI LIB==>5.4 Required")
                    speechSynthesizerPilot.SelectVoiceByHints(VoiceGender.Male, VoiceAge.Adult, 1, culture)
                End Try
            End If

            If speechSynthesizerPilot Is Nothing = True Then
                Trace.WriteLine("New Speech Synthesizer is Nothing")
            End If

            speechSynthesizerPilot.Rate = gSpeechRatePilot
            ' A pilot level of 0 is read as unset and replaced by 100, so this setting cannot mute
            ' the pilot. Example: 100 with gVolume 0.8 gives 80.
            If gPilotVolume = 0 Then gPilotVolume = 100
            speechSynthesizerPilot.Volume = CInt(gPilotVolume * gVolume)

        Catch ex As Exception
            Trace.WriteLine("gPilotVoiceChanged TTS error->" & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Speaks a phrase in a named voice, rate and volume without touching the settings of the ATC
    ''' or pilot synthesizers. A new synthesizer is made for each call. Because SynthSpeakPhrase
    ''' renders the whole phrase before playback starts, disposing the synthesizer at the end does
    ''' not cut the audio, which plays from the memory stream. CInt rounds Rate to the nearest whole
    ''' number, e.g. 1.6 becomes 2.
    ''' </summary>
    Public Sub SpeakPhrase(ByVal Phrase As String, ByVal Rate As Single, ByVal Volume As Integer, ByVal voiceName As String, ByVal PlayBackgnd As Boolean, Optional ByVal SpeakCompleteEventHandler As EventHandler(Of StoppedEventArgs) = Nothing)

        'A separate speech synthesizer is used so it does not affect the other speech synthesizers
        speechSynthesizerPhrase = New SpeechSynthesizer
        SyncLock speechSynthesizerPhrase
            Try
                speechSynthesizerPhrase.SelectVoice(voiceName)
                speechSynthesizerPhrase.Volume = Volume
                speechSynthesizerPhrase.Rate = CInt(Rate)

                SynthSpeakPhrase(speechSynthesizerPhrase, Phrase, PlayBackgnd, SpeakCompleteEventHandler)
            Catch ex As Exception
                ' An unknown voice name makes SelectVoice throw. In that case nothing is rendered
                ' or played, and no completion handler is attached.
                Trace.WriteLine("Init Cockpit Voices failure voice=" & voiceName)
                Trace.WriteLine(ex.ToString)
            End Try
        End SyncLock
        speechSynthesizerPhrase.Dispose()
        speechSynthesizerPhrase = Nothing

    End Sub

    ''' <summary>
    ''' Sends the Phrase parameter to the speech synthesizer for speech
    ''' </summary>
    ''' <param name="synth"></param>
    ''' <param name="Phrase"></param>
    ''' <param name="PlayBckgnd"></param>
    ''' <param name="SpeakCompleteEventHandler"></param>
    Public Sub SynthSpeakPhrase(ByVal synth As SpeechSynthesizer, ByVal Phrase As String, ByVal PlayBckgnd As Boolean, Optional ByVal SpeakCompleteEventHandler As EventHandler(Of StoppedEventArgs) = Nothing)

        Dim speechStream As New MemoryStream()
        Try
            synth.SetOutputToWaveStream(speechStream)

            ' Speak is synchronous: it returns only after the whole phrase has been written to the
            ' stream as wave data. The delay before any sound is heard therefore grows with the
            ' length of the phrase.
            synth.Speak(Phrase)
            TTS_Speaking = True

            'Dispose of any previous player
            If mSpeechWaveOut Is Nothing = False Then
                ' The previous player is disposed even while it is still playing, so a new phrase
                ' cuts off the one before it.
                mSpeechWaveOut.Dispose()
            End If

            'Seek to the beginning before creating the reader
            Dim littlePos As Long = speechStream.Seek(0, SeekOrigin.Begin)

            ' The stream now begins with a wave header, which WaveFileReader reads to learn the
            ' audio format.
            Dim spraw As New WaveFileReader(speechStream)

            'Make a new player so the output device can be modified between uses
            mSpeechWaveOut = New WaveOutEvent()

            ' Example: gSpeechOutputDeviceIndex 3 gives device 2, while 0 or the default -1 give
            ' -1, WaveOut's default device. An index not below DirectSoundOut.Devices.Count leaves
            ' the player on its own default.
            If gSpeechOutputDeviceIndex < DirectSoundOut.Devices.Count Then
                mSpeechWaveOut.DeviceNumber = Math.Max(gSpeechOutputDeviceIndex - 1, -1)
            End If

            ' Exactly one handler is attached: the caller's or SpeakComplete. When the caller
            ' supplies one, the audio interrupt and TTS_Speaking are released only if that handler
            ' does so itself.
            If SpeakCompleteEventHandler Is Nothing = False Then
                AddHandler mSpeechWaveOut.PlaybackStopped, SpeakCompleteEventHandler
            Else
                AddHandler mSpeechWaveOut.PlaybackStopped, AddressOf SpeakComplete
            End If

            ' Init binds the reader to the output device and has to come before Play.
            mSpeechWaveOut.Init(spraw)

            ' The radio background starts just before the voice so that both begin together; the
            ' completion handlers pause it again.
            If PlayBckgnd = True Then PlayRadioBackground()

            ' Play returns at once while the audio keeps playing. PlaybackStopped fires when the
            ' audio ends or the player is stopped.
            mSpeechWaveOut.Play()

        Catch ex As Exception
            Trace.WriteLine("Init Cockpit Voices")
            Trace.WriteLine(ex.ToString)
            ' Nothing could be played (e.g. no output device): the phrase ends here, so what the
            ' end of playback releases (the audio interrupt, the speaking flag) is released now.
            ' A caller's own handler is not run: it may start the next phrase (the ATIS repeats
            ' itself), which could not be played either.
            SpeakComplete(Nothing, Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' Pilot-voice counterpart of SynthSpeakPhrase, using the same render-then-play steps. It
    ''' differs in three ways: it sets the pilot volume on the synthesizer, it never starts the
    ''' radio background, and it has no Try block. Any failure therefore reaches SayItSpeak, whose
    ''' catch injects the phrase without sound.
    ''' </summary>
    Public Sub SynthSpeakSayItPhrase(ByVal synth As SpeechSynthesizer, ByVal Phrase As String, Optional ByVal SpeakCompleteEventHandler As EventHandler(Of StoppedEventArgs) = Nothing)

        Dim speechStream As New MemoryStream()

        synth.SetOutputToWaveStream(speechStream)
        ' The volume is set before Speak so that it applies to the rendered audio; e.g. pilot
        ' level 90 with gVolume 0.5 renders at 45.
        synth.Volume = CInt(gPilotVolume * gVolume)

        synth.Speak(Phrase)
        TTS_Speaking = True

        'Dispose of any previous player
        If mSpeechWaveOut Is Nothing = False Then
            mSpeechWaveOut.Dispose()
        End If

        'Seek to the beginning before creating the reader
        speechStream.Seek(0, SeekOrigin.Begin)

        Dim spraw As New WaveFileReader(speechStream)

        'Make a new player so the output device can be modified between uses
        mSpeechWaveOut = New WaveOutEvent()

        ' Same device mapping as in SynthSpeakPhrase.
        If gSpeechOutputDeviceIndex < DirectSoundOut.Devices.Count Then
            mSpeechWaveOut.DeviceNumber = Math.Max(gSpeechOutputDeviceIndex - 1, -1)
        End If

        ' SayItSpeak passes Callback_BalloonSpeak here, so SpeakComplete does not run for pilot
        ' phrases started that way.
        If SpeakCompleteEventHandler Is Nothing = False Then
            AddHandler mSpeechWaveOut.PlaybackStopped, SpeakCompleteEventHandler
        Else
            AddHandler mSpeechWaveOut.PlaybackStopped, AddressOf SpeakComplete
        End If

        mSpeechWaveOut.Init(spraw)

        mSpeechWaveOut.Play()

    End Sub

    ''' <summary>
    ''' Stops speaking if speaking
    ''' </summary>
    Public Sub StopSpeakingPhrase()
        ' Stops only a player that is playing or paused. In NAudio, stopping raises
        ' PlaybackStopped, so the phrase's completion handler still runs and releases the speaking
        ' state.
        If mSpeechWaveOut Is Nothing = False Then
            If mSpeechWaveOut.PlaybackState <> PlaybackState.Stopped Then
                mSpeechWaveOut.Stop()
                PauseRadioBackground()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike StopSpeakingPhrase, this stops the player whatever its state, and it pauses the
    ''' background even when nothing was playing.
    ''' </summary>
    Public Sub StopTTSSpeech()
        If mSpeechWaveOut Is Nothing = False Then
            mSpeechWaveOut.Stop()
            PauseRadioBackground()
        End If
    End Sub

    ''' <summary>
    ''' Picks a random voice for a controller. The pool is the gATCVoices names, or the installed
    ''' voices when that collection is empty, minus the role-assigned names and the names already
    ''' handed out in gUsedVoiceNames. Example: installed A, B, C and D, with A assigned and B and C
    ''' used, leaves only D. When the pool is empty, the used list is cleared and the pool is
    ''' rebuilt without that exclusion, so voices start being reused.
    ''' </summary>
    Private Sub GetNewRandomVoiceName(ByRef controller As ATCController)

        ' The assigned names are loaded the first time a random pick is needed.
        If gAssignedVoiceNames Is Nothing = True Then
            LoadAssignedVoiceNames()
        End If

        If gATCVoices.Voices.Count = 0 Then
            'Use the Installed Voices minus the assigned voices as the source if there are no pre-selected voices specified

            gAvailableVoiceNames.AddRange(gInstalledVoiceNames)

            If gAssignedVoiceNames Is Nothing = False Then
                ' Except also drops duplicate names, so each remaining voice has an equal chance
                ' of being picked.
                gAvailableVoiceNames = gAvailableVoiceNames.Except(gAssignedVoiceNames).ToList
            End If

            If gUsedVoiceNames Is Nothing = False Then
                If gUsedVoiceNames.Count > 0 Then
                    gAvailableVoiceNames = gAvailableVoiceNames.Except(gUsedVoiceNames).ToList
                End If
            End If

        Else
            'Use the Pre-selected Voice collection
            gAvailableVoiceNames = (From Voice In gATCVoices.Voices Select Voice.Name).ToList

            'Remove the assigned voices from the ATC voices before selecting a voice
            If gAssignedVoiceNames Is Nothing = False Then
                gAvailableVoiceNames = gAvailableVoiceNames.Except(gAssignedVoiceNames).ToList
            End If

            'Remove the used voices from the available voices for selecting a voice
            If gUsedVoiceNames Is Nothing = False Then
                If gUsedVoiceNames.Count > 0 Then
                    gAvailableVoiceNames = gAvailableVoiceNames.Except(gUsedVoiceNames).ToList
                End If
            End If

        End If

        ' Continuing the example: once D is also used, the pool is empty. Clearing gUsedVoiceNames
        ' lets B, C and D be picked again, while A stays excluded.
        If gAvailableVoiceNames.Count = 0 Then
            'No Names available so exclude only the assigned ones and allow reassignment

            gUsedVoiceNames.Clear()

            If gATCVoices.Voices.Count > 0 Then
                'Pre-Selected are available
                gAvailableVoiceNames = (From Voice In gATCVoices.Voices Select Voice.Name).ToList
            Else
                'Voices are Not pre-selected
                gAvailableVoiceNames.AddRange(gInstalledVoiceNames)

                If gAssignedVoiceNames Is Nothing = False Then
                    gAvailableVoiceNames = gAvailableVoiceNames.Except(gAssignedVoiceNames).ToList
                End If
            End If
        End If

        If gAvailableVoiceNames.Count > 0 Then
            'Randomly pick an available voice
            Dim i As Integer = New Random().Next(0, gAvailableVoiceNames.Count)

            controller.CurrentVoiceName = gAvailableVoiceNames(i)
        Else
            ' Last resort when even the rebuilt pool is empty: the first installed voice.
            controller.CurrentVoiceName = gInstalledVoiceNames(0)
        End If

        ' Recording the pick lets later calls for the same frequency reuse it through
        ' ProcessVoiceAssignment. An existing key is not overwritten, as when
        ' ProcessVoiceAssignment found an empty name under it; in that case the pick is not added
        ' to gUsedVoiceNames either.
        If gFreqVoices.ContainsKey(controller.ShortNameAndFreq) = False Then
            gUsedVoiceNames.Add(controller.CurrentVoiceName)
            gFreqVoices.Add(controller.ShortNameAndFreq, controller.CurrentVoiceName)
        End If

    End Sub

    ''' <summary>
    ''' Decides the controller's voice name in priority order. First comes the role's configured
    ''' Voice, then the voice already recorded for the controller's short name and frequency, then a
    ''' random pick when gUseRandomVoices is set. Failing all of these, no name is set and only
    ''' defaultGender is stored, which PlayATCPhrase then uses to choose a voice by hints. The name
    ''' is expected to be empty on entry, as SetATCVoice leaves it.
    ''' </summary>
    Private Sub ProcessVoiceAssignment(ByVal controller As ATCController, ByVal Voice As String, ByVal defaultGender As VoiceGender)

        If String.IsNullOrEmpty(Voice) = False Then
            controller.CurrentVoiceName = Voice
        Else
            If gFreqVoices.ContainsKey(controller.ShortNameAndFreq) = True Then
                controller.CurrentVoiceName = gFreqVoices(controller.ShortNameAndFreq)
                ' An empty name stored for a frequency leads to a fresh random voice, even when
                ' gUseRandomVoices is off.
                If String.IsNullOrEmpty(controller.CurrentVoiceName) = True Then
                    'Voice name is intentionally removed so create a new entry
                    GetNewRandomVoiceName(controller)

                    If gDisplayRandomVoiceAssignments Then
                        PublishPhrase("Updating Voice assignment for " & controller.ShortNameAndFreq & ", " & controller.CurrentVoiceName & " using SetCurrentATCVoice", Color.Aqua)
                    End If
                End If
            Else
                If gUseRandomVoices = True Then
                    GetNewRandomVoiceName(controller)
                    If gDisplayRandomVoiceAssignments Then
                        PublishPhrase("Updating Voice assignment for " & controller.ShortNameAndFreq & ", " & controller.CurrentVoiceName & " using SetCurrentATCVoice", Color.Aqua)
                    End If
                Else
                    'Use the voice assigned to the CurrentVoiceGender
                    controller.CurrentVoiceGender = defaultGender
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills a controller's voice name, gender, rate and volume for its role before it speaks. Each
    ''' role follows one pattern. It reads that role's configured voice and lets
    ''' ProcessVoiceAssignment choose a name. It then takes rate and volume from the role's globals
    ''' when a voice was configured, and from the matching gATCVoices entry otherwise. With no
    ''' matching entry, it uses rate 0 and 80 scaled by gVolume, e.g. 80 with gVolume 0.75 gives 60.
    ''' </summary>
    Public Sub SetATCVoice(ATC As ATCController)

        ' Defaults come first, so every branch starts from an empty name, rate 1, volume 80 scaled
        ' by gVolume and a male voice, and ProcessVoiceAssignment sees no name carried over from
        ' before.
        ATC.CurrentVoiceName = ""
        ATC.CurrentVoiceRate = 1
        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
        ATC.CurrentVoiceGender = VoiceGender.Male

        ' Installed voices are listed once and kept for random selection.
        If gInstalledVoiceNames Is Nothing = True Then
            gInstalledVoiceNames = GetInstalledVoiceNames()
        End If

        ' Select Case runs only the first Case that matches, so a type listed under two cases
        ' takes the earlier one. _TAC_Ground_VFR goes to Clearance Delivery, and _TAC_Ground_IFR
        ' and _Launch_Site go to Ground rather than Tower.
        Select Case ATC.Type
            Case ATCControllerType.App_Dep
                Dim VoiceName As String
                ' For the combined approach/departure controller, departure and takeoff states use
                ' the Approach voice setting, and every other state uses the Departure setting.
                ' The rate and volume below follow the same split.
                If (From State In {FlightState.DepartureVFR, FlightState.DepartureIFR, FlightState.TakeoffVFR, FlightState.TakeoffIFR}).Contains(gATCFlt.State.State) = True Then
                    VoiceName = gAppDataMgr.GetValue(_ATCAppAVVoice, "")
                Else
                    VoiceName = gAppDataMgr.GetValue(_ATCDepAVVoice, "")
                End If
                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Female)
                If String.IsNullOrEmpty(VoiceName) = False Then
                    'Use the single assigned voice instead of selecting the first available of the non-assigned installed voices

                    If (From State In {FlightState.DepartureVFR, FlightState.DepartureIFR, FlightState.TakeoffVFR, FlightState.TakeoffIFR}).Contains(gATCFlt.State.State) = True Then
                        'Use the Approach Voice Rate and Volume
                        ATC.CurrentVoiceRate = gSpeechRateApproach
                        ATC.CurrentVoiceVolume = CInt(gAppVolume * gVolume)
                        mCurrentRateKey = _ATCAppAVRate
                    Else
                        'Use the Departure Voice Rate and Volume
                        ATC.CurrentVoiceRate = gSpeechRateDeparture
                        ATC.CurrentVoiceVolume = CInt(gDepVolume * gVolume)
                        mCurrentRateKey = _ATCDepAVRate
                    End If

                Else

                    ' The lookup is by ATCVoice.Name, and a match replaces CurrentVoiceName with
                    ' the entry's VoiceName, so an entry's Name need not equal the installed
                    ' voice's name.
                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    ' With no entry, the recorded or random name is kept, but the rate falls back
                    ' to 0 and the volume to 80. The gender becomes Female, which matters only
                    ' when the name is empty.
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Female
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            ' Approach-style types share the Approach voice setting, rate and volume.
            Case ATCControllerType.Approach, ATCControllerType._TAC_Approach, ATCControllerType._TAC_Departure, ATCControllerType._International_Arrival
                Dim VoiceName As String
                VoiceName = gAppDataMgr.GetValue(_ATCAppAVVoice, "")
                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                If String.IsNullOrEmpty(VoiceName) = False Then
                    'Use the single assigned voice instead of selecting the first available of the non-assigned installed voices

                    'Assign Approach Voice Rate and Volume
                    ATC.CurrentVoiceRate = gSpeechRateApproach
                    ATC.CurrentVoiceVolume = CInt(gAppVolume * gVolume)
                    mCurrentRateKey = _ATCAppAVRate
                Else
                    'Get the VoiceCollection to find the Approach Voice name to use instead of a random voice name
                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Male
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            Case ATCControllerType.ClearanceDelivery, ATCControllerType.Remote_ClrDel, ATCControllerType._TAC_Ground_VFR
                'a pre-selected voice does not need the randomizer
                Dim VoiceName As String
                VoiceName = gAppDataMgr.GetValue(_ATCClnAVVoice, "")
                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Female)
                ' A configured voice always takes the Clearance Delivery rate and volume globals,
                ' whatever gATCVoices holds.
                If String.IsNullOrEmpty(VoiceName) = False Then
                    'Use the single assigned voice instead of selecting the first available of the non-assigned installed voices
                    'Clearance Delivery Voice Rate and Volume

                    ATC.CurrentVoiceRate = gSpeechRateClrDel
                    ATC.CurrentVoiceVolume = CInt(gClrDelVolume * gVolume)
                    mCurrentRateKey = _ATCClnAVRate

                Else
                    'Get the VoiceCollection to find the Clearance Delivery voice name to use instead of a random voice name
                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Female
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            Case ATCControllerType.Center
                ' Each Center call moves to the next of four voice slots; see SetCenterVoice.
                SetCenterVoice(ATC)

            Case ATCControllerType.Ground, ATCControllerType._Launch_Site, ATCControllerType._TAC_Ground_IFR, ATCControllerType._TAC_Ground_VFR
                Dim VoiceName As String
                ' A destination controller uses the destination Ground voice only when the flight
                ' plan's departure and destination ICAO codes differ, compared without regard to
                ' case. When the flight returns to the same field, the departure Ground voice is
                ' kept.
                If ATC.IsDestinationController = True AndAlso gATCFlightPlan Is Nothing = False Then
                    If gATCFlightPlan.DepartureAirportICAOCode.ToUpper() <> gATCFlightPlan.DestinationAirportICAOCode.ToUpper() Then
                        VoiceName = gAppDataMgr.GetValue(_ATCDestGndAVVoice, "")
                    Else
                        VoiceName = gAppDataMgr.GetValue(_ATCGndAVVoice, "")
                    End If
                Else
                    VoiceName = gAppDataMgr.GetValue(_ATCGndAVVoice, "")
                End If
                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                If String.IsNullOrEmpty(VoiceName) = False Then
                    'Use the single assigned voice instead of selecting the first available of the non-assigned installed voices

                    If ATC.IsDestinationController = True Then
                        'Assign Destination Ground Voice Rate and Volume
                        ATC.CurrentVoiceRate = gSpeechRateDestGround
                        ATC.CurrentVoiceVolume = CInt(gDestGndVolume * gVolume)
                        mCurrentRateKey = _ATCDestGndAVRate
                    Else
                        'Assign Ground Voice Rate and Volume
                        ATC.CurrentVoiceRate = gSpeechRateGround
                        ATC.CurrentVoiceVolume = CInt(gGndVolume * gVolume)
                        mCurrentRateKey = _ATCGndAVRate
                    End If
                Else
                    'Get the VoiceCollection to find the Ground voice name to use instead of a random voice name
                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Male
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            ' Same destination rule as Ground, using the Tower settings. Of the types listed here,
            ' _TAC_Ground_IFR and _Launch_Site are matched by the Ground case first.
            Case ATCControllerType.Tower, ATCControllerType._TAC_Ground_IFR, ATCControllerType._TAC_Tower, ATCControllerType._TAC_Arrival_Tower, ATCControllerType._TAC_Local_Tower, ATCControllerType._Launch_Site, ATCControllerType._Local, ATCControllerType._Arriving_Tower
                Dim VoiceName As String
                If ATC.IsDestinationController = True AndAlso gATCFlightPlan Is Nothing = False Then
                    If gATCFlightPlan.DepartureAirportICAOCode.ToUpper() <> gATCFlightPlan.DestinationAirportICAOCode.ToUpper() Then
                        VoiceName = gAppDataMgr.GetValue(_ATCDestTwrAVVoice, "")
                    Else
                        VoiceName = gAppDataMgr.GetValue(_ATCTwrAVVoice, "")
                    End If
                Else
                    VoiceName = gAppDataMgr.GetValue(_ATCTwrAVVoice, "")
                End If
                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                If String.IsNullOrEmpty(VoiceName) = False Then
                    'Use the single assigned voice instead of selecting the first available of the non-assigned installed voices

                    If ATC.IsDestinationController = True Then
                        'Assign Destination Tower Voice Rate and Volume
                        ATC.CurrentVoiceRate = gSpeechRateDestTower
                        ATC.CurrentVoiceVolume = CInt(gDestTwrVolume * gVolume)
                        mCurrentRateKey = _ATCDestTwrAVRate
                    Else
                        'Assign Tower Voice Rate and Volume
                        ATC.CurrentVoiceRate = gSpeechRateTower
                        ATC.CurrentVoiceVolume = CInt(gTwrVolume * gVolume)
                        mCurrentRateKey = _ATCTwrAVRate
                    End If
                Else
                    'Get the VoiceCollection to find the Tower voice name to use instead of a random voice name
                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Female
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            ' ATIS voices are set up only when gP2AProvidesATIS is on. Otherwise the controller
            ' keeps the defaults set above, and nothing is spoken here.
            Case ATCControllerType.ATIS, ATCControllerType.Arrival_ATIS, ATCControllerType._ATIS_Departure
                If gP2AProvidesATIS = True Then
                    ' This setting does not become the voice name; it only decides further down
                    ' whether the ATIS rate and volume globals apply. The name comes from
                    ' gATISVoiceName or from the assignment logic.
                    Dim VoiceName As String = gAppDataMgr.GetValue(_ATCATISAVVoice, "")

                    ' On the first ATIS call the current airport is remembered, so the
                    ' same-airport test can match as soon as a voice has been stored.
                    If mLastATISAirport Is Nothing = True Then
                        mLastATISAirport = ATC.Airport
                    End If

                    ' Voice priority: first a fixed gATISVoiceName, then the voice remembered for
                    ' the same airport (compared by ICAO code), then a fresh assignment for a new
                    ' airport or when no voice is remembered. Example: the first call at an
                    ' airport has no remembered voice and takes the third branch; a later call
                    ' there takes the second.
                    If String.IsNullOrEmpty(gATISVoiceName) = False Then
                        ATC.CurrentVoiceName = gATISVoiceName
                    ElseIf ATC.Airport Is Nothing = False AndAlso mLastATISAirport Is Nothing = False AndAlso ATC.Airport.ICAO_Code = mLastATISAirport.ICAO_Code AndAlso String.IsNullOrEmpty(mLastATISVoiceName) = False Then
                        'Same airport so keep the same ATIS voice
                        ATC.CurrentVoiceName = mLastATISVoiceName
                    ElseIf (ATC.Airport Is Nothing = False AndAlso mLastATISAirport Is Nothing = False AndAlso ATC.Airport.ICAO_Code <> mLastATISAirport.ICAO_Code) OrElse String.IsNullOrEmpty(mLastATISVoiceName) = True Then
                        'New airport or no ATIS voice yet so assign a voice
                        ProcessVoiceAssignment(ATC, "", VoiceGender.Male)
                        mLastATISVoiceName = ATC.CurrentVoiceName
                        mLastATISAirport = ATC.Airport
                    End If

                    ' The remembered voice is refreshed from whatever name was chosen, including
                    ' gATISVoiceName. When no branch above matched, as with a controller that has
                    ' no airport, this stores the empty default name.
                    mLastATISVoiceName = ATC.CurrentVoiceName

                    If String.IsNullOrEmpty(VoiceName) = False Then
                        'Assign ATIS Voice Rate and Volume
                        ATC.CurrentVoiceRate = gSpeechRateATIS
                        ATC.CurrentVoiceVolume = CInt(gATISVolume * gVolume)
                        mCurrentRateKey = _ATCATISAVRate
                    Else
                        'Get the VoiceCollection to find the ATIS voice name to use instead of a random voice name
                        Dim Voice = (From ATCVoice In gATCVoices.Voices
                                     Where ATCVoice.Name = ATC.CurrentVoiceName
                                     Select ATCVoice).FirstOrDefault
                        If Voice Is Nothing = True Then
                            'No voice with the name specified - use the Random ATCVoice for the ATC call again
                            ATC.CurrentVoiceGender = VoiceGender.Female
                            ATC.CurrentVoiceRate = 0
                            ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                        Else
                            ATC.CurrentVoiceName = Voice.VoiceName

                            ATC.CurrentVoiceRate = Voice.VoiceRate
                            ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                        End If
                    End If

                    If ATC.Airport Is Nothing = False Then
                        ' Speaking starts as soon as the voice is set, and only when the
                        ' controller has an airport.
                        ATISStartSpeaking(ATC.Airport)
                    End If
                End If

            Case ATCControllerType.Departure
                Dim VoiceName As String
                ' Departure uses its own setting and, unlike App_Dep, does not look at the flight
                ' state.
                VoiceName = gAppDataMgr.GetValue(_ATCDepAVVoice, "")
                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                If String.IsNullOrEmpty(VoiceName) = False Then
                    'Use the single assigned voice instead of selecting the first available of the non-assigned installed voices

                    'Departure Voice Rate and Volume
                    ATC.CurrentVoiceRate = gSpeechRateDeparture
                    ATC.CurrentVoiceVolume = CInt(gDepVolume * gVolume)
                    mCurrentRateKey = _ATCDepAVRate
                Else

                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Male
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            ' UNICOM, MULTICOM and CTAF share one voice setting, rate and volume.
            Case ATCControllerType.UNICOM, ATCControllerType.MULTICOM, ATCControllerType.CTAF
                Dim VoiceName As String
                VoiceName = gAppDataMgr.GetValue(_ATCUnicomAVVoice, "")

                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                If String.IsNullOrEmpty(VoiceName) = False Then

                    'Assign Unicom Voice Rate and Volume
                    ATC.CurrentVoiceRate = gSpeechRateUnicom
                    ATC.CurrentVoiceVolume = CInt(gUnicomVolume * gVolume)
                    mCurrentRateKey = _ATCUnicomAVRate
                Else
                    'Get the VoiceCollection to find the Unicom voice name to use instead of a random voice name
                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Female
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            ' The FSS settings also cover the remote transmitter type.
            Case ATCControllerType.FSS, ATCControllerType._Center_AF_Center_Remote_AF_Transmitter
                Dim VoiceName As String
                VoiceName = gAppDataMgr.GetValue(_ATCFSSAVVoice, "")

                ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                If String.IsNullOrEmpty(VoiceName) = False Then
                    'Use the single assigned voice instead of selecting the first available of the non-assigned installed voices

                    'Assign Flight Service Voice Rate and Volume
                    ATC.CurrentVoiceRate = gSpeechRateFSS
                    ATC.CurrentVoiceVolume = CInt(gFSSVolume * gVolume)
                    mCurrentRateKey = _ATCFSSAVRate
                Else

                    'Get the VoiceCollection to find the FSS voice name to use instead of a random voice name
                    Dim Voice = (From ATCVoice In gATCVoices.Voices
                                 Where ATCVoice.Name = ATC.CurrentVoiceName
                                 Select ATCVoice).FirstOrDefault
                    If Voice Is Nothing = True Then
                        'No voice with the name specified - use the Random ATCVoice for the ATC call again
                        ATC.CurrentVoiceGender = VoiceGender.Female
                        ATC.CurrentVoiceRate = 0
                        ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                    Else
                        ATC.CurrentVoiceName = Voice.VoiceName

                        ATC.CurrentVoiceRate = Voice.VoiceRate
                        ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                    End If
                End If

            ' None gets only the defaults with a male gender and no name, so PlayATCPhrase picks a
            ' voice by hints.
            Case ATCControllerType.None
                ATC.CurrentVoiceGender = VoiceGender.Male

            Case Else
                ' Any other type has no configured voice, so its name comes from the frequency
                ' record or a random pick, followed by the gATCVoices lookup.
                ProcessVoiceAssignment(ATC, "", VoiceGender.Male)
                Dim Voice = (From ATCVoice In gATCVoices.Voices
                             Where ATCVoice.Name = ATC.CurrentVoiceName
                             Select ATCVoice).FirstOrDefault
                If Voice Is Nothing = True Then
                    'No voice with the name specified - use the Random ATCVoice for the ATC call again
                    ATC.CurrentVoiceGender = VoiceGender.Female
                    ATC.CurrentVoiceRate = 0
                    ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                Else
                    ATC.CurrentVoiceName = Voice.VoiceName

                    ATC.CurrentVoiceRate = Voice.VoiceRate
                    ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Gives successive Center controllers different configured voices by advancing
    ''' mCenterVoiceIndex on every call: 0 to 1 on the first call, then 2, 3, 4 and back to 1. The
    ''' slot's rate and volume globals are applied first. When the slot has no configured voice,
    ''' they are overwritten from gATCVoices or by the fallback of rate 0 and volume 80.
    ''' </summary>
    Private Sub SetCenterVoice(ATC As ATCController)
        If ATC Is Nothing = False Then
            'Rotate through the four Center voices
            mCenterVoiceIndex += 1
            If mCenterVoiceIndex > 4 Then
                mCenterVoiceIndex = 1
            End If

            Dim VoiceName As String = ""
            Select Case mCenterVoiceIndex
                Case 1
                    VoiceName = gAppDataMgr.GetValue(_ATCCt1AVVoice, "")
                    ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                    ATC.CurrentVoiceRate = gSpeechRateATCCtr1
                    ATC.CurrentVoiceVolume = CInt(gATC1Volume * gVolume)
                    mCurrentRateKey = _ATCCt1AVRate
                Case 2
                    VoiceName = gAppDataMgr.GetValue(_ATCCt2AVVoice, "")
                    ' Slot 2 defaults to a female voice; the other slots default to male.
                    ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Female)
                    ATC.CurrentVoiceRate = gSpeechRateATCCtr2
                    ATC.CurrentVoiceVolume = CInt(gATC2Volume * gVolume)
                    mCurrentRateKey = _ATCCt2AVRate
                Case 3
                    VoiceName = gAppDataMgr.GetValue(_ATCCt3AVVoice, "")
                    ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                    ATC.CurrentVoiceRate = gSpeechRateATCCtr3
                    ATC.CurrentVoiceVolume = CInt(gATC3Volume * gVolume)
                    mCurrentRateKey = _ATCCt3AVRate
                Case 4
                    VoiceName = gAppDataMgr.GetValue(_ATCCt4AVVoice, "")
                    ProcessVoiceAssignment(ATC, VoiceName, VoiceGender.Male)
                    ATC.CurrentVoiceRate = gSpeechRateATCCtr4
                    ATC.CurrentVoiceVolume = CInt(gATC4Volume * gVolume)
                    mCurrentRateKey = _ATCCt4AVRate
            End Select

            ' VoiceName holds the chosen slot's setting, so this tests whether that slot had a
            ' configured voice.
            If String.IsNullOrEmpty(VoiceName) = True Then
                'Get the VoiceCollection to find the Center voice name to use instead of a random voice name
                Dim Voice = (From ATCVoice In gATCVoices.Voices
                             Where ATCVoice.Name = ATC.CurrentVoiceName
                             Select ATCVoice).FirstOrDefault
                If Voice Is Nothing = True Then
                    ATC.CurrentVoiceGender = VoiceGender.Male
                    ATC.CurrentVoiceRate = 0
                    ATC.CurrentVoiceVolume = CInt(80 * gVolume)
                Else
                    ATC.CurrentVoiceName = Voice.VoiceName

                    ATC.CurrentVoiceRate = Voice.VoiceRate
                    ATC.CurrentVoiceVolume = CInt(Voice.VoiceVolume * gVolume)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads a controller's volume from stored settings. It picks the settings key for the
    ''' controller's role and reads the number stored there, or 60 if missing. It scales that number
    ''' by gVolume and writes the result to both the controller and the role's global. Example: a
    ''' stored 70 with gVolume 0.5 gives 35 in both places. Types not listed leave the controller
    ''' unchanged.
    ''' </summary>
    Public Sub SetCurrentControllerVolume(ATC As ATCController)

        If ATC Is Nothing = False Then
            Select Case ATC.Type
                Case ATCControllerType.App_Dep
                    If (From State In {FlightState.DepartureVFR, FlightState.DepartureIFR, FlightState.TakeoffVFR, FlightState.TakeoffIFR}).Contains(gATCFlt.State.State) = True Then
                        mCurrentRateKey = _ATCAppAVRate
                        ' Val reads the leading number of the string and gives 0 for text that
                        ' does not start with a number, so a bad setting silences the voice
                        ' instead of throwing.
                        Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                        ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                        gAppVolume = ATC.CurrentVoiceVolume
                    Else
                        mCurrentRateKey = _ATCDepAVRate
                        Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                        ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                        gDepVolume = ATC.CurrentVoiceVolume
                    End If

                Case ATCControllerType.Approach
                    mCurrentRateKey = _ATCAppAVRate
                    Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                    ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                    gAppVolume = ATC.CurrentVoiceVolume

                Case ATCControllerType.ATIS, ATCControllerType._ATIS_Departure, ATCControllerType.Arrival_ATIS
                    mCurrentRateKey = _ATCATISAVRate
                    Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                    ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                    gATISVolume = ATC.CurrentVoiceVolume

                Case ATCControllerType.Center
                    ' Center uses the slot that SetCenterVoice picked last. While the index is
                    ' still 0, before any Center assignment, nothing changes.
                    Select Case mCenterVoiceIndex
                        Case 1
                            mCurrentRateKey = _ATCCt1AVRate
                            Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                            ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                            gATC1Volume = ATC.CurrentVoiceVolume
                        Case 2
                            mCurrentRateKey = _ATCCt2AVRate
                            Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                            ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                            gATC2Volume = ATC.CurrentVoiceVolume
                        Case 3
                            mCurrentRateKey = _ATCCt3AVRate
                            Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                            ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                            gATC3Volume = ATC.CurrentVoiceVolume
                        Case 4
                            mCurrentRateKey = _ATCCt4AVRate
                            Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                            ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                            gATC4Volume = ATC.CurrentVoiceVolume
                    End Select

                ' As in SetATCVoice, _TAC_Ground_VFR matches here first. _Launch_Site, unlike in
                ' SetATCVoice, reaches the Tower case below.
                Case ATCControllerType.ClearanceDelivery, ATCControllerType.Remote_ClrDel, ATCControllerType._TAC_Ground_VFR
                    mCurrentRateKey = _ATCClnAVRate
                    Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                    ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                    gClrDelVolume = ATC.CurrentVoiceVolume

                Case ATCControllerType._TAC_Ground_IFR, ATCControllerType.Ground
                    ' Destination controllers use the destination key whether or not the departure
                    ' and destination airports differ.
                    If ATC.IsDestinationController = True Then
                        mCurrentRateKey = _ATCDestGndAVRate
                        Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                        ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                        gDestGndVolume = ATC.CurrentVoiceVolume
                    Else
                        mCurrentRateKey = _ATCGndAVRate
                        Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                        ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                        gGndVolume = ATC.CurrentVoiceVolume
                    End If

                Case ATCControllerType.Tower, ATCControllerType._TAC_Tower, ATCControllerType._TAC_Arrival_Tower, ATCControllerType._Launch_Site, ATCControllerType._TAC_Local_Tower, ATCControllerType._Local, ATCControllerType._Arriving_Tower
                    If ATC.IsDestinationController = True Then
                        mCurrentRateKey = _ATCDestTwrAVRate
                        Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                        ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                        gDestTwrVolume = ATC.CurrentVoiceVolume
                    Else
                        mCurrentRateKey = _ATCTwrAVRate
                        Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                        ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                        gTwrVolume = ATC.CurrentVoiceVolume
                    End If

                Case ATCControllerType.Departure
                    mCurrentRateKey = _ATCDepAVRate
                    Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                    ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                    gDepVolume = ATC.CurrentVoiceVolume

                Case ATCControllerType.UNICOM, ATCControllerType.MULTICOM, ATCControllerType.CTAF
                    mCurrentRateKey = _ATCUnicomAVRate
                    Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                    ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                    gUnicomVolume = ATC.CurrentVoiceVolume

                Case ATCControllerType.FSS, ATCControllerType._Center_AF_Center_Remote_AF_Transmitter
                    mCurrentRateKey = _ATCFSSAVRate
                    Dim newVolume As Double = Val(gAppDataMgr.GetValue(mCurrentRateKey, "60"))

                    ATC.CurrentVoiceVolume = CInt(newVolume * gVolume)
                    gFSSVolume = ATC.CurrentVoiceVolume

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Stops the current speech, setting ATISStopSpeak before the stop. The test is on the ATC
    ''' synthesizer, which is created with the module's fields.
    ''' </summary>
    Public Sub KillATCSpeak()

        If speechSynthesizerATC Is Nothing = False Then
            ATISStopSpeak = True
            StopSpeakingPhrase()
        End If

    End Sub

    ''' <summary>
    ''' Speaks a phrase as the listener's current controller. It selects that controller's voice, or
    ''' one by gender when the name is empty, and applies the controller's volume and rate to the
    ''' shared ATC synthesizer. It then renders the phrase, starts playback, and optionally
    ''' publishes the text with the suggested response. With no listener or controller, it only
    ''' releases the audio state that a finished phrase would release.
    ''' </summary>
    Public Sub PlayATCPhrase(ByVal Phrase As String, ByVal Publish As Boolean, ByVal PlayBkgnd As Boolean, Optional ByVal SugResp As String = "", Optional ByVal SpeakCompleteEventHandler As EventHandler(Of StoppedEventArgs) = Nothing)

        Try

            If gATCListener Is Nothing = False AndAlso gATCListener.ATCController Is Nothing = False AndAlso gATCListener.ATCController.ATC Is Nothing = False Then

                If String.IsNullOrEmpty(gATCListener.ATCController.ATC.CurrentVoiceName) = True Then
                    'No voice name so select a voice by gender
                    Dim culture As New Globalization.CultureInfo("en-us")
                    ' SelectVoiceByHints takes the closest installed voice; the gender comes from
                    ' SetATCVoice or ProcessVoiceAssignment.
                    speechSynthesizerATC.SelectVoiceByHints(gATCListener.ATCController.ATC.CurrentVoiceGender, VoiceAge.Adult, 1, culture)
                Else
                    ' SelectVoice is called only when the name differs from the current voice, so
                    ' consecutive phrases from the same controller skip reselection.
                    If speechSynthesizerATC.Voice.Name <> gATCListener.ATCController.ATC.CurrentVoiceName Then
                        Try
                            speechSynthesizerATC.SelectVoice(gATCListener.ATCController.ATC.CurrentVoiceName)
                        Catch ex As Exception
                            Trace.WriteLine("SelectVoice on " & gATCListener.ATCController.ATC.CurrentVoiceName & " failed for " & gATCListener.ATCController.ATC.TypeName & " so using male human voice as default ")
                            Trace.WriteLine(ex.ToString)

                            Dim culture As New Globalization.CultureInfo("en-us")
                            speechSynthesizerATC.SelectVoiceByHints(VoiceGender.Male, VoiceAge.Adult, 1, culture)

                        End Try
                    End If

                End If

                ' CurrentVoiceVolume was already scaled by gVolume in SetATCVoice or
                ' SetCurrentControllerVolume, so it is used as is.
                speechSynthesizerATC.Volume = CInt(gATCListener.ATCController.ATC.CurrentVoiceVolume)
                speechSynthesizerATC.Rate = CInt(gATCListener.ATCController.ATC.CurrentVoiceRate)

                If SpeakCompleteEventHandler Is Nothing Then
                    SynthSpeakPhrase(speechSynthesizerATC, Phrase, PlayBkgnd)
                Else
                    SynthSpeakPhrase(speechSynthesizerATC, Phrase, PlayBkgnd, SpeakCompleteEventHandler)
                End If

                'this sends the message to the Pilot text box and to the audio announcement player
                If Publish = True Then
                    ' Publishing runs after SynthSpeakPhrase returns, which is once rendering is
                    ' done and playback has started, so the text appears as the audio begins.
                    gATCListener.PublishPhrase(Phrase, SugResp, False)
                End If

            Else

                'no ATC Listener
                UnInterruptAudio()
                ' Leaves the interrupt, the speaking flag and the background as they would be
                ' after a finished phrase.
                TTS_Speaking = False
                PauseRadioBackground()

            End If

        Catch ex As Exception
            Trace.WriteLine("PlayATCPhrase error: " & Now.TimeOfDay.ToString & ", " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Default PlaybackStopped handler for controller phrases. SynthSpeakPhrase's failure path also
    ''' calls it directly, with Nothing arguments, which it does not use. It releases the audio
    ''' interrupt, clears TTS_Speaking and pauses the background. Then, if the copilot answers the
    ''' radio, it speaks the last suggested phrase in the pilot voice.
    ''' </summary>
    Private Sub SpeakComplete(ByVal sender As Object, ByVal e As StoppedEventArgs)
        Trace.WriteLine("SpeakComplete IN " & Now.ToString)

        Try
            ' If mSpeechWaveOut is Nothing this throws, and the catch skips the release steps
            ' below.
            mSpeechWaveOut.Stop()

            Trace.WriteLine("SpeakComplete " & gLastSuggestedPhrase & " at " & Now.ToString)

            'Allow other ATC Speak commands to be heard
            UnInterruptAudio()
            TTS_Speaking = False
            PauseRadioBackground()

            'Speak the Suggested Response
            If gCopilotRespondsToRadio = True Then
                ' Only a suggested phrase that starts with the balloon command marker and does not
                ' contain "ident", in any case, is spoken. An empty phrase matches the first Case
                ' and does nothing.
                Select Case True
                    Case String.IsNullOrEmpty(gLastSuggestedPhrase)
                    Case Else
                        If gLastSuggestedPhrase.StartsWith(_PhraseBalloon_Command) = True Then
                            If gLastSuggestedPhrase.ToLower.Contains("ident") = False Then
                                ' SayItSpeak attaches its own completion, Callback_BalloonSpeak,
                                ' so this chain ends after the pilot phrase.
                                SayItSpeak(gLastSuggestedPhrase)
                            End If
                        End If
                End Select

            End If

        Catch ex As Exception
            Trace.WriteLine("SpeakComplete error " & Now.TimeOfDay.ToString & ", " & ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Speaks the SayIt phrase using TTS and passes it on as pilot speech when done
    ''' </summary>
    ''' <param name="SayItPhrase"></param>
    Public Sub SayItSpeak(ByVal SayItPhrase As String)
        ' Skips a phrase equal to the last one spoken within 15 seconds. Example: the same text
        ' again after 10 seconds is dropped, while after 20 seconds it is spoken.
        Try
            'Prevent SayIt from repeating the same phrase too often
            If Now.Subtract(gLastSayItTime).TotalSeconds < 15 Then
                If SayItPhrase = gLastSayItPhrase Then
                    Exit Sub
                End If
            End If

            'Remove the SayIt Header and store the command for reference
            If SayItPhrase.StartsWith(_PhraseBalloon_Command) = True Then
                ' Marker-prefixed phrases are kept with their marker. A phrase equal to the newest
                ' entry is skipped, so repeats in a row are stored once.
                If gRecentSayItPhrases.Count > 0 Then
                    If gRecentSayItPhrases.Last.Phrase <> SayItPhrase Then
                        Dim newComm As New GrammarData
                        newComm.Phrase = SayItPhrase
                        newComm.PhraseName = "SayIt"
                        gRecentSayItPhrases.Add(newComm)
                    End If
                Else
                    Dim newComm As New GrammarData
                    newComm.Phrase = SayItPhrase
                    newComm.PhraseName = "SayIt"
                    gRecentSayItPhrases.Add(newComm)
                End If

                ' Keeps the list at ten entries: adding an eleventh drops the oldest.
                If gRecentSayItPhrases.Count > 10 Then
                    gRecentSayItPhrases.RemoveAt(0)
                End If

            End If

            ' Every occurrence of the marker is removed, not only the leading one, before the text
            ' is spoken and injected.
            SayItPhrase = SayItPhrase.Replace(_PhraseBalloon_Command, "")

            Trace.WriteLine("Saying " & SayItPhrase & " at " & Now.ToString)

            ' Audio is interrupted before playback; Callback_BalloonSpeak releases it when
            ' playback stops.
            InterruptAudio()
            'Speaks what the pilot says and injects it into the pilot queue for analysis
            Try
                SynthSpeakSayItPhrase(speechSynthesizerPilot, SayItPhrase, AddressOf Callback_BalloonSpeak)
            Catch ex As Exception
                ' The pilot's voice could not be played (e.g. no output device): the phrase still
                ' goes to the listener, as at the end of playback.
                Trace.WriteLine("SayIt playback error " & ex.Message)
                ' Set here as well, so the injected phrase and the 15-second repeat check both see
                ' this phrase.
                gLastSayItPhrase = SayItPhrase
                gLastSayItTime = Now
                Callback_BalloonSpeak(Nothing, Nothing)
                Exit Sub
            End Try

            ' Callback_BalloonSpeak injects gLastSayItPhrase, so it has to be set here; Play
            ' returns while the audio is still playing, so this line runs before the callback.
            gLastSayItPhrase = SayItPhrase
            gLastSayItTime = Now

        Catch ex As Exception
            Trace.WriteLine("SayIt error " & Now.TimeOfDay.ToString & ", " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Completion for pilot phrases: it hands gLastSayItPhrase to the listener as if the pilot had
    ''' said it, then releases the same audio state as SpeakComplete. SayItSpeak's failure path also
    ''' calls it with Nothing arguments, which it does not use.
    ''' </summary>
    Private Sub Callback_BalloonSpeak(ByVal sender As Object, ByVal e As StoppedEventArgs)
        Try
            If gATCListener Is Nothing = False Then
                gATCListener.InjectPilotSpeech(gLastSayItPhrase)

                Trace.WriteLine("Balloon Speak Complete " & Now.ToString)

            End If

            ' The release runs even when there is no listener.
            UnInterruptAudio()
            TTS_Speaking = False
            PauseRadioBackground()

        Catch ex As Exception
            Trace.WriteLine("BalloonSpeakComplete error " & Now.TimeOfDay.ToString & ", " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a looping source for a wave file at the given volume. It returns Nothing when the name
    ''' is empty, when the file does not exist, or when the name does not end in lowercase ".wav";
    ''' EndsWith is case-sensitive here, so ".WAV" is refused. The returned stream is also stored in
    ''' mWaveInputLoopStream, replacing any earlier one.
    ''' </summary>
    Public Function CreateWaveInputStream(ByVal fileName As String, ByVal volumeSetting As Single) As nAudioLoopStream

        Dim LoadFileName As String = fileName

        If Not String.IsNullOrEmpty(LoadFileName) Then
            If LoadFileName.EndsWith(".wav") Then
                If IO.File.Exists(LoadFileName) Then
                    Dim playerLoopStream As NAudio.Wave.AudioFileReader
                    playerLoopStream = New NAudio.Wave.AudioFileReader(LoadFileName)
                    ' AudioFileReader volume multiplies the samples: 1.0 leaves them unchanged and
                    ' 0.5 halves their amplitude.
                    playerLoopStream.Volume = volumeSetting

                    mWaveInputLoopStream = New nAudioLoopStream(playerLoopStream)
                    Return mWaveInputLoopStream

                End If

            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Outputs the configured Sound file to the speaker at the configured volume
    ''' </summary>
    Public Sub PlaySpeechRecognizedTone()

        ' With no tone file configured, no sound is played.
        If String.IsNullOrEmpty(gSpeechRecognizedToneFileName) = False Then
            PlaySystemSound(gSpeechRecognizedToneFileName, gSpeechRecognizedToneVolume)
        End If

    End Sub

End Module
