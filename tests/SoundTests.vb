Imports P2A2021
Imports NAudio.Wave
Imports NAudio.Wave.SampleProviders

''' <summary>
''' What the program plays reaches the sound device (its stand-in writes each playback as a WAV file
''' into the folder P2A_SOUND_OUT names), to its end and at its pace, and what waits for the end of a
''' playback runs.
''' </summary>
Public Class SoundTests
    Implements IDisposable

    ' The tones' and chatter files' rate tells them from the controllers' speech.
    Private Const ToneRate As Integer = 16000
    Private ReadOnly mOut As String = IO.Path.Combine(IO.Path.GetTempPath(), "P2ASound" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("P2A_SOUND_OUT", mOut)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("P2A_SOUND_OUT", Nothing)
    End Sub

    ' The settings window takes a change of the pilot voice's volume and rate, kept under the names
    ' their string look-ups give, and closes with its close box.
    <Fact>
    Public Sub SettingsWindowKeepsThePilotsVolumeAndRateAndCloses()
        RunWithin(30,
            Sub()
                gCallSign = New CallSign
                gCallSign.Load()
                Using main As New frmP2AMain, frm = OpenSettingsWindow(main)
                    Dim volume = If(frm.numPilotVol.Value < frm.numPilotVol.Maximum, frm.numPilotVol.Value + 1, frm.numPilotVol.Value - 1)
                    Dim rate = If(frm.numSpeedPilot.Value < frm.numSpeedPilot.Maximum, frm.numSpeedPilot.Value + 1, frm.numSpeedPilot.Value - 1)
                    frm.numPilotVol.Value = volume
                    frm.numSpeedPilot.Value = rate

                    frm.Close()

                    Assert.True(frm.IsDisposed)
                    Assert.Equal(CInt(volume), gPilotVolume)
                    Assert.Equal(CStr(volume), gAppDataMgr.GetValue(A.StringTable.Lookup(109271), ""))
                    Assert.Equal(CInt(rate), gSpeechRatePilot)
                    Assert.Equal(CStr(rate), gAppDataMgr.GetValue(A.StringTable.Lookup(109211), ""))
                End Using
            End Sub)
    End Sub

    ' A voice's Test button in the settings window (the main window's Config) speaks its phrase in
    ' that voice to the end, at the pace of the sound, and the end of the playback releases the
    ' speech.
    <Fact>
    Public Sub VoiceTestButtonIsSpokenToTheEnd()
        RunWithin(60,
            Sub()
                Using main As New frmP2AMain, frm = OpenSettingsWindow(main)
                    frm.cbTowerVoice.SelectedIndex = 0
                    Commit(frm.cbTowerVoice)
                    ShowTabOf(frm.btnTstTower)
                    Dim clock = Stopwatch.StartNew()

                    frm.btnTstTower.PerformClick()

                    Assert.True(TTS_Speaking)
                    Assert.True(PumpUntil(Function() Not TTS_Speaking, 30))
                    Dim spoken = Assert.Single(Played())
                    Assert.True(spoken > TimeSpan.FromSeconds(0.5))
                    Assert.True(clock.Elapsed >= spoken)
                    frm.Close()
                End Using
            End Sub)
    End Sub

    ' The COM swap tone's Test button in the settings window plays the tone file, all of it.
    <Fact>
    Public Sub ComSwapToneTestPlaysTheToneFile()
        RunWithin(30,
            Sub()
                Using main As New frmP2AMain, frm = OpenSettingsWindow(main)
                    gRadioSwapToneFileName = WriteTone(IO.Path.Combine(mOut, "tone"), "beep.wav", 0.5)
                    ShowTabOf(frm.btnTestComRadioSwapTone)

                    frm.btnTestComRadioSwapTone.PerformClick()

                    Assert.True(PumpUntil(Function() Played(ToneRate).Count = 1 AndAlso Played(ToneRate)(0) >= TimeSpan.FromSeconds(0.5), 10))
                    Assert.Equal(0.5, Played(ToneRate)(0).TotalSeconds, 2)
                End Using
            End Sub)
    End Sub

    ' Chatter: the main window's PLAY button plays the chatter files of the tuned controller's
    ' folder (by controller type: the folder under the sound folder, named as the program's string
    ' look-ups name it), the next one when one has ended.
    <Fact>
    Public Sub PlayButtonPlaysTheControllersChatterFilesOneAfterAnother()
        RunWithin(60,
            Sub()
                Using main As New frmP2AMain
                    Try
                        main.Show()
                        Application.DoEvents()
                        StartSessionAtSanFrancisco(withPlan:=False)
                        gRadioStack.Com1Freq = 118.2F
                        gSoundDirectory = IO.Path.Combine(mOut, "Sound")
                        IO.Directory.CreateDirectory(gSoundDirectory & A.StringTable.Lookup(101102))
                        Dim folder = gSoundDirectory & A.StringTable.Lookup(265835) & gATCListener.ATCController.ATC.TypeCode
                        WriteTone(folder, "one.wav", 0.3)
                        WriteTone(folder, "two.wav", 0.6)
                        gChatterOption = "Selective"
                        gMinChatterPause = 0
                        gMaxChatterPause = 0
                        gPlayChatter = False

                        main.btnPlayChatter.PerformClick()

                        Assert.True(PumpUntil(Function() Played(ToneRate).Take(2).Sum(Function(t) t.TotalSeconds) >= 0.89, 20))
                        Assert.Equal({0.3, 0.6}, Played(ToneRate).Take(2).Select(Function(t) Math.Round(t.TotalSeconds, 1)).OrderBy(Function(t) t))
                    Finally
                        If gPlayChatter Then main.btnPlayChatter.PerformClick()
                        gSoundDirectory = Nothing
                        gChatterOption = Nothing
                        EndSession()
                    End Try
                End Using
            End Sub)
    End Sub

    ' COM1 retuned from San Francisco's ATIS straight to Oakland's: Oakland's broadcast is played
    ' to its end before it is said again, not restarted over and over.
    <Fact>
    Public Sub AtisRetunedToAnotherAtisIsPlayedToItsEnd()
        RunWithin(90,
            Sub()
                Dim providesAtis = gP2AProvidesATIS
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    gP2AProvidesATIS = True ' the setting's default, as the start-up loads it
                    gRadioStack.Com1Freq = 118.85F
                    Assert.True(PumpUntil(Function() Played().Count > 0, 10))
                    Dim before = Played().Count
                    Dim spoken = Function() Played().Skip(before).Where(Function(t) t > TimeSpan.FromSeconds(0.5)).ToList

                    gRadioStack.Com1Freq = 133.775F

                    Assert.True(PumpUntil(Function() spoken().Count >= 2, 60))
                    Assert.True(spoken()(0) > TimeSpan.FromSeconds(10))
                Finally
                    If gRadioStack IsNot Nothing Then gRadioStack.Com1Freq = 118.2F
                    gP2AProvidesATIS = providesAtis
                    EndSession()
                End Try
            End Sub)
    End Sub

    ''' <summary>How long each sound played so far sounds (all, or those of one sample rate), in the order played.</summary>
    Private Function Played(Optional sampleRate As Integer = 0) As List(Of TimeSpan)
        Dim sounds As New List(Of TimeSpan)
        If Not IO.Directory.Exists(mOut) Then Return sounds
        For Each f In IO.Directory.GetFiles(mOut, "*.wav").OrderBy(Function(n) n)
            Try
                Using s As New IO.FileStream(f, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite), wav As New WaveFileReader(s)
                    If sampleRate = 0 OrElse wav.WaveFormat.SampleRate = sampleRate Then sounds.Add(wav.TotalTime)
                End Using
            Catch ex As IO.EndOfStreamException
                ' a playback that has just begun on another thread: its file has no header yet
            End Try
        Next
        Return sounds
    End Function

    Private Shared Function WriteTone(folder As String, name As String, seconds As Double) As String
        IO.Directory.CreateDirectory(folder)
        Dim file = IO.Path.Combine(folder, name)
        WaveFileWriter.CreateWaveFile16(file, New SignalGenerator(ToneRate, 1) With {.Frequency = 800, .Gain = 0.5}.Take(TimeSpan.FromSeconds(seconds)))
        Return file
    End Function

    Private Shared Function PumpUntil(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim giveUp = Date.Now.AddSeconds(seconds)
        While Not done() AndAlso Date.Now < giveUp
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    ''' <summary>A choice committed in a list, as the user's click commits it.</summary>
    Private Shared Sub Commit(list As ComboBox)
        Raise(list, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>Brings the settings tab holding the control to the front, as the user does to reach it.</summary>
    Private Shared Sub ShowTabOf(c As Control)
        Dim page As Control = c
        While Not TypeOf page Is TabPage
            page = page.Parent
        End While
        CType(page.Parent, TabControl).SelectedTab = CType(page, TabPage)
        Application.DoEvents()
    End Sub
End Class
