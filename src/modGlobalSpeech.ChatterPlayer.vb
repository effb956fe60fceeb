' Plays background radio chatter files through NAudio and lets speech, muting and other callers
' pause it. A chatter file is opened with a WAV or MP3 reader, wrapped in either an
' nAudioLoopStream or a WaveChannel32, and handed to one shared WaveOutEvent. The two mChatterUses
' flags record which wrapper is live, so StopPlayChatter tears down the matching set. File choice
' walks mChatterFiles either in order or randomly, and the last played name is stored per folder
' in gChatterDataMgr so a later start can resume from it. Playback only starts or resumes while
' gAudioInterruptCount is below 1 and gAudioIsMuted is False. The module also builds clock-bearing
' phrases, reads word lists from grammar files and loads PTT tone settings.
Option Explicit On

Imports System.IO
Imports System.Speech.AudioFormat

Imports NAudio
Imports System.Threading
Imports NAudio.Wave

Imports System.Runtime.InteropServices
Imports System.Speech.Synthesis
Imports System.Xml

Partial Public Module modGlobalSpeech

#Region "Public Declarations"

#Region "General Declarations"

#End Region

#Region "PTT pressed tone declarations"

#End Region

#Region "Audio Muting and Interrupting Declarations"

    ''' <summary>
    ''' Nesting counter of outstanding interrupts: each InterruptAudio adds one, each
    ''' UnInterruptAudio removes one (never below zero), and chatter may play only while it is below
    ''' 1.
    ''' </summary>
    Public Property gAudioInterruptCount As Int32

#End Region

#Region "Background Chatter Play Routines"

#End Region

#End Region

#Region "Private Declarations"

    ''' <summary>
    ''' Decoder for the current chatter file; it is disposed and set to Nothing by both stop
    ''' routines before a new file is opened.
    ''' </summary>
    Private mChatterReader As WaveStream
    ''' <summary>
    ''' Only one of the loop stream and the channel is live at a time, as recorded by the two
    ''' mChatterUses flags.
    ''' </summary>
    Private mChatterLoopStream As nAudioLoopStream
    Private mChatterChannel As Wave.WaveChannel32
    ''' <summary>
    ''' Single output device shared by both playback paths; the stop routines dispose it and set it
    ''' to Nothing, so each new load creates a fresh one.
    ''' </summary>
    Private mChatterWaveOut As Wave.WaveOutEvent

    'Chatter Specific Regions
    Private mChatterUsesLoopStream As Boolean
    Private mChatterUsesWaveChannel As Boolean

    ''' <summary>
    ''' Re-entry guard: while a load is in progress, further load requests are ignored rather than
    ''' queued.
    ''' </summary>
    Private mChatterLoading As Boolean
    Private mChatterOutputInitialized As Boolean

    ''' <summary>
    ''' Set to True before the device is stopped and cleared only after a new Init succeeds.
    ''' </summary>
    Private mChatterStopRequested As Boolean

    Private mChatterFolder As String
    Private mChatterFiles As List(Of String)
    ''' <summary>
    ''' Declared as Object but holds an Int32 position in mChatterFiles, so the comparisons and
    ''' arithmetic on it are late bound; -1 means no valid entry.
    ''' </summary>
    Private mChatterIndex As Object
#End Region

#Region "BackGround Chatter Play Routines"

    ''' <summary>
    ''' Chooses a starting file in mChatterFolder. If a saved last-played name for that folder
    ''' exists in the list, the index points at it; otherwise the index starts at 0. Exits quietly
    ''' when no folder is set, chatter is off or the folder is missing.
    ''' </summary>
    Private Sub RandomChatterFromCirDirOnce()

        Try

            If Not String.IsNullOrEmpty(mChatterFolder) Then
                If gPlayChatter Then
                    If Not IO.Directory.Exists(mChatterFolder) Then
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If

                'we may try and play the same chatter file twice right at startup; therefore ...
                mChatterFiles.Clear()

                LoadChatterFiles()

                mChatterIndex = 0

                If mChatterFiles.Count > 0 Then

                    ' The key uses mChatterFolder verbatim, while GetNextRandomChatterFile saves
                    ' under IO.Path.GetDirectoryName of the file, so a match needs the two strings
                    ' to be identical (for example, no trailing backslash on the folder).
                    Dim lastChatterFileFullPath As String = modP2ADataGlobal.gChatterDataMgr.GetValue("LastChatterPlayed-" & mChatterFolder, "")

                    Dim lastPTChatterFileFullPath As String

                    If Not String.IsNullOrEmpty(lastChatterFileFullPath) Then
                        lastPTChatterFileFullPath = mChatterFolder & "\" & lastChatterFileFullPath

                        ' IndexOf returns -1 when the saved file is no longer in the list; the
                        ' range check below turns that into 0.
                        Dim chatterPlayIndex As Int32 = mChatterFiles.IndexOf(lastPTChatterFileFullPath)
                        mChatterIndex = chatterPlayIndex
                    Else
                        mChatterIndex = 0
                    End If

                    If mChatterIndex >= mChatterFiles.Count OrElse mChatterIndex < 0 Then
                        mChatterIndex = 0
                    End If

                    PlayCurrentChatterFile()
                Else
                    ' With an empty list the fallback goes straight to the WaveChannel32 path
                    ' using GetRandomChatterFile.
                    PlayChatterOnceNAudioWaveChannel32(GetRandomChatterFile())
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("Error w/RandomChatterFromCirDirOnce-Method")
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

#Region "PlayChatterNAudioLoopStream"

    ''' <summary>
    ''' Validates the file, stops any current chatter and prepares a looping output. This method
    ''' does not call Play; in the shown code only UnmuteAudio and UnInterruptAudio start a device
    ''' that is initialized but stopped.
    ''' </summary>
    Private Sub PlayChatterOnceNAudioLoopStream(AudioFilePath As String)

        Try

            If Not String.IsNullOrEmpty(AudioFilePath) Then
                If gPlayChatter Then
                    If Not IO.File.Exists(AudioFilePath) Then
                        StopPlayChatter()
                        Exit Sub
                    End If

                    ' The extension check is case-insensitive because of ToUpper, so "a.mp3" and
                    ' "A.MP3" both pass.
                    If Not {".MP3", ".WAV"}.Contains(System.IO.Path.GetExtension(AudioFilePath).ToUpper()) Then 'deterimine if audio file is an unsupported type first
                        StopPlayChatter()
                        Exit Sub
                    End If
                Else
                    StopPlayChatter()
                    Exit Sub
                End If
            Else
                StopPlayChatter()
                Exit Sub
            End If

            If Not mChatterLoading Then
                mChatterLoading = True

                Try
                    StopPlayChatter()

                    If System.IO.Path.GetExtension(AudioFilePath).ToUpper() = ".WAV" Then
                        mChatterReader = New WaveFileReader(AudioFilePath)

                    ElseIf System.IO.Path.GetExtension(AudioFilePath).ToUpper() = ".MP3" Then
                        mChatterReader = New Wave.Mp3FileReader(AudioFilePath)
                    End If

                    mChatterLoopStream = New nAudioLoopStream(mChatterReader)
                    ' Effective level is the master scale times the chatter percentage, e.g.
                    ' gVolume 0.5 and gChatterVolume 80 give 0.5 * 80 / 100 = 0.4.
                    mChatterLoopStream.Volume = gVolume * gChatterVolume / 100

                    mChatterUsesLoopStream = True
                    mChatterUsesWaveChannel = False

                    'naudio loop adjustment
                    If mChatterWaveOut Is Nothing Then
                        mChatterWaveOut = New Wave.WaveOutEvent()
                    End If

                    If gSpeechOutputDeviceIndex < DirectSoundOut.Devices.Count Then
                        ' Shifts by one and clamps to -1, the WaveOut default device: index 0 maps
                        ' to -1 and index 3 maps to device 2. An index at or past the DirectSound
                        ' device count leaves DeviceNumber unchanged.
                        mChatterWaveOut.DeviceNumber = Math.Max(gSpeechOutputDeviceIndex - 1, -1)
                    End If

                    mChatterWaveOut.Init(mChatterLoopStream)

                    mChatterOutputInitialized = True

                    mChatterStopRequested = False
                Catch ex As Exception
                    Trace.WriteLine("Error w/PlayChatterOnceNAudioLoopStream-Method")
                    Trace.WriteLine(ex.ToString)
                End Try

                mChatterLoading = False
            End If
        Catch ex As Exception
            Trace.WriteLine("Error w/PlayChatterNAudioLoopOnceStrean-Method")
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

#End Region

#Region "PlayChatterNAudioWaveChannel32"
    ''' <summary>
    ''' Plays a single pass of a chatter file through a WaveChannel32 and hooks PlaybackStopped to
    ''' ChatterPlaybackStopped. An invalid file, or chatter being switched off, stops current
    ''' chatter; an absent or inoperative radio stack returns before anything is stopped, so the
    ''' current chatter keeps playing.
    ''' </summary>
    Private Sub PlayChatterOnceNAudioWaveChannel32(AudioFilePath As String)

        Try
            If Not String.IsNullOrEmpty(AudioFilePath) Then
                If gPlayChatter Then
                    If Not IO.File.Exists(AudioFilePath) Then
                        StopNAudioWaveChannel32PlayChatter()
                        Exit Sub
                    End If

                    If Not {".MP3", ".WAV"}.Contains(System.IO.Path.GetExtension(AudioFilePath).ToUpper()) Then
                        StopNAudioWaveChannel32PlayChatter() 'not a chatter file extension so return
                        Exit Sub
                    End If
                Else
                    StopNAudioWaveChannel32PlayChatter()
                    Exit Sub
                End If
            Else
                StopNAudioWaveChannel32PlayChatter()
                Exit Sub
            End If

            If modSimGlobal.gRadioStack Is Nothing OrElse Not modSimGlobal.gRadioStack.IsOperative Then Return

            If Not mChatterLoading Then
                mChatterLoading = True

                Try
                    StopNAudioWaveChannel32PlayChatter()
                    If System.IO.Path.GetExtension(AudioFilePath).ToUpper() = ".WAV" Then
                        mChatterReader = New WaveFileReader(AudioFilePath)

                    ElseIf System.IO.Path.GetExtension(AudioFilePath).ToUpper() = ".MP3" Then
                        mChatterReader = New Wave.Mp3FileReader(AudioFilePath)
                    Else
                        Exit Sub
                    End If

                    mChatterChannel = New WaveChannel32(mChatterReader)
                    ' Without zero padding the channel reports the end of the file, so the device
                    ' stops and raises PlaybackStopped instead of playing silence indefinitely.
                    mChatterChannel.PadWithZeroes = False
                    mChatterChannel.Volume = gVolume * gChatterVolume / 100

                    mChatterUsesWaveChannel = True
                    mChatterUsesLoopStream = False

                    If mChatterWaveOut Is Nothing Then
                        mChatterWaveOut = New Wave.WaveOutEvent()
                    End If

                    If gSpeechOutputDeviceIndex < DirectSoundOut.Devices.Count Then
                        mChatterWaveOut.DeviceNumber = Math.Max(gSpeechOutputDeviceIndex - 1, -1)
                    End If

                    ' Removing the handler before adding it keeps exactly one subscription, even
                    ' if the same device object is reused.
                    RemoveHandler mChatterWaveOut.PlaybackStopped, AddressOf ChatterPlaybackStopped
                    AddHandler mChatterWaveOut.PlaybackStopped, AddressOf ChatterPlaybackStopped
                    mChatterWaveOut.Init(mChatterChannel)

                    mChatterOutputInitialized = True

                    mChatterStopRequested = False
                Catch ex As Exception
                    Trace.WriteLine("Error w/PlayChatterNAudioWaveChannel23-Method" & ex.ToString)
                End Try

                mChatterLoading = False

                ' Play is skipped while interrupted or muted; UnmuteAudio or UnInterruptAudio
                ' starts the initialized device later.
                If gAudioInterruptCount < 1 AndAlso Not gAudioIsMuted Then
                    mChatterWaveOut.Play()
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine("Error w/PlayChatterNAudioWaveChannel23-Method")
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

#End Region

#End Region

#Region "Audio Files Play Routines"

    ''' <summary>
    ''' Advances to the next file and plays it. In random mode the file just played is removed, so
    ''' each file plays once before the list is reloaded. In sequential mode the index wraps, e.g.
    ''' with 3 files an index of 2 becomes 3 and then 0.
    ''' </summary>
    Private Sub GetNextRandomChatterFile()

        Try
            If gRandomizeChatterOrder Then
                If mChatterIndex > -1 Then
                    If mChatterIndex < mChatterFiles.Count Then
                        mChatterFiles.RemoveAt(CInt(mChatterIndex))
                    End If
                End If

                If mChatterFiles.Count = 0 Then LoadChatterFiles()

                ' Random.Next(0, 0) returns 0 when the reload still finds no files; the Count
                ' check below then falls back to GetRandomChatterFile.
                mChatterIndex = New Random().Next(0, mChatterFiles.Count)
            Else
                mChatterIndex += 1

                If mChatterIndex >= mChatterFiles.Count OrElse mChatterIndex < 0 Then
                    mChatterIndex = 0
                End If
            End If

            If mChatterFiles.Count > 0 Then
                If mChatterIndex < mChatterFiles.Count Then
                    Dim chatterDirSpec = IO.Path.GetDirectoryName(mChatterFiles(CInt(mChatterIndex)))
                    Dim chatterFileSpec = IO.Path.GetFileName(mChatterFiles(CInt(mChatterIndex)))
                    ' Stores only the file name, keyed by its directory, which is the form
                    ' RandomChatterFromCirDirOnce rebuilds into a full path.
                    modP2ADataGlobal.gChatterDataMgr.SetValue("LastChatterPlayed-" & chatterDirSpec, chatterFileSpec, True)

                    PlayChatterOnceNAudioWaveChannel32(mChatterFiles(CInt(mChatterIndex)))
                Else
                    PlayChatterOnceNAudioWaveChannel32(GetRandomChatterFile())
                End If
            Else
                PlayChatterOnceNAudioWaveChannel32(GetRandomChatterFile())
            End If
        Catch ex As Exception
            Trace.WriteLine("Error w/modP2A.GetNextRandomChatterFile-Method")
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

#End Region

#Region "Audio Muting and AudioInterrupt Private Methods"

    ''' <summary>
    ''' Routes to the stop routine for whichever wrapper is live; if neither flag is set, nothing is
    ''' stopped.
    ''' </summary>
    Private Sub StopPlayChatter()

        Try
            If mChatterUsesLoopStream Then
                StopNAudioLoopStreamPlayChatter()
            ElseIf mChatterUsesWaveChannel Then
                StopNAudioWaveChannel32PlayChatter()
            End If
        Catch ex As Exception
            Trace.WriteLine("Error w/StopNaudioLoopPlayChatter-Method")
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Pause keeps the stream position, so unmuting continues the same file rather than restarting
    ''' it.
    ''' </summary>
    Public Sub MuteAudio()

        gAudioIsMuted = True

        If mChatterWaveOut IsNot Nothing Then
            mChatterWaveOut.Pause()
        End If

    End Sub

    ''' <summary>
    ''' Resumes only from Paused or Stopped, and only when no interrupt is outstanding, so unmuting
    ''' during speech leaves chatter silent until the last UnInterruptAudio.
    ''' </summary>
    Public Sub UnmuteAudio()

        gAudioIsMuted = False

        If mChatterWaveOut IsNot Nothing Then
            If {PlaybackState.Paused, PlaybackState.Stopped}.Contains(mChatterWaveOut.PlaybackState) Then
                If gAudioInterruptCount < 1 Then
                    mChatterWaveOut.Play()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calls may nest: two InterruptAudio calls need two UnInterruptAudio calls before chatter
    ''' resumes.
    ''' </summary>
    Public Sub InterruptAudio()

        gAudioInterruptCount += 1
        Trace.WriteLine("gAudioInterruptCount = " & CStr(gAudioInterruptCount) & " InterruptAudio at " & Now.ToLongTimeString())

        If mChatterWaveOut IsNot Nothing Then
            mChatterWaveOut.Pause()
            Trace.WriteLine("Audio paused at " & Now.ToLongTimeString())
        End If

    End Sub

    Public Sub UnInterruptAudio()

        ' The floor at zero means surplus UnInterruptAudio calls cannot bank credit against later
        ' interrupts.
        If gAudioInterruptCount > 0 Then
            gAudioInterruptCount -= 1
        End If

        Trace.WriteLine("gAudioInterruptCount = " & CStr(gAudioInterruptCount) & " UnInterruptAudio at " & Now.ToLongTimeString())

        ' For example, after two interrupts and one release the count is 1, so chatter stays
        ' paused; the second release brings it to 0 and resumes play if not muted.
        If gAudioInterruptCount < 1 AndAlso Not gAudioIsMuted AndAlso mChatterWaveOut IsNot Nothing AndAlso mChatterWaveOut.PlaybackState <> PlaybackState.Playing Then
            mChatterWaveOut.Play()
            Trace.WriteLine("Audio resumed at " & Now.ToLongTimeString())
        End If

    End Sub

    ''' <summary>
    ''' Order matters: the device is stopped before the streams it reads are disposed, and is
    ''' disposed last.
    ''' </summary>
    Private Sub StopNAudioLoopStreamPlayChatter()

        mChatterStopRequested = True

        If Not IsNothing(mChatterWaveOut) Then
            mChatterWaveOut.Stop()
        End If

        If mChatterReader IsNot Nothing Then
            mChatterReader.Dispose()
            mChatterReader = Nothing
        End If

        If mChatterLoopStream IsNot Nothing Then
            mChatterLoopStream.Dispose()
            mChatterLoopStream = Nothing
        End If

        If Not IsNothing(mChatterWaveOut) Then
            mChatterWaveOut.Dispose()
            mChatterWaveOut = Nothing
        End If

    End Sub

#End Region

#Region "Volume Control Methods"

    Public Sub VolumeUp() 'can be called from thread

        ' Steps by 0.05 up to about 1.0; the new level is applied to the live stream and saved
        ' under "MFSVolumeScale".
        If gVolume <= 0.95 Then gVolume += 0.05

        If mChatterLoopStream IsNot Nothing Then
            mChatterLoopStream.Volume = gVolume * gChatterVolume / 100
        ElseIf mChatterChannel IsNot Nothing Then
            mChatterChannel.Volume = gVolume * gChatterVolume / 100
        End If

        modP2ADataGlobal.gAppDataMgr.SetValue("MFSVolumeScale", CStr(gVolume), True)

    End Sub

    ''' <summary>
    ''' Reapplies the current gVolume and gChatterVolume product to whichever chatter stream exists,
    ''' for use after either value changes.
    ''' </summary>
    Public Sub RefreshChatterVolume()

        If mChatterLoopStream IsNot Nothing Then
            mChatterLoopStream.Volume = gVolume * gChatterVolume / 100
        ElseIf mChatterChannel IsNot Nothing Then
            mChatterChannel.Volume = gVolume * gChatterVolume / 100
        End If

    End Sub

    Public Sub VolumeDown() 'can be called from thread

        ' Steps down by 0.05 toward 0; the guard stops the value going negative.
        If gVolume >= 0.05 Then gVolume -= 0.05

        If mChatterLoopStream IsNot Nothing Then
            mChatterLoopStream.Volume = gVolume * gChatterVolume / 100
        ElseIf mChatterChannel IsNot Nothing Then
            mChatterChannel.Volume = gVolume * gChatterVolume / 100
        End If

        modP2ADataGlobal.gAppDataMgr.SetValue("MFSVolumeScale", CStr(gVolume), True)

    End Sub

    Private Sub PlayChatterSWL2Callback(sender As Object, e As System.EventArgs)

    End Sub

#End Region

#Region "ChatterPlay and ClockBearingPhrase Helper Methods"

    ''' <summary>
    ''' Same teardown order as the loop-stream version, but disposes the WaveChannel32 instead.
    ''' </summary>
    Private Sub StopNAudioWaveChannel32PlayChatter()

        mChatterStopRequested = True

        If Not IsNothing(mChatterWaveOut) Then
            mChatterWaveOut.Stop()
        End If

        If mChatterReader IsNot Nothing Then
            mChatterReader.Dispose()
            mChatterReader = Nothing
        End If

        If mChatterChannel IsNot Nothing Then
            mChatterChannel.Dispose()
            mChatterChannel = Nothing
        End If

        If Not IsNothing(mChatterWaveOut) Then
            mChatterWaveOut.Dispose()
            mChatterWaveOut = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Turns an absolute bearing into a clock position relative to the aircraft's true heading,
    ''' e.g. bearing 90 with heading 30 gives 60 degrees, 60 / 30 = 2, "two o'clock".
    ''' </summary>
    Public Function GetClockBearingPhrase(Bearing As Int32) As String

        Dim retBearing As Int32 = Bearing - gAcft.TrueHeading
        ' A single +360 wraps differences down to -359, e.g. bearing 10 with heading 350 gives
        ' -340, then 20.
        If retBearing < 0 Then retBearing += 360

        ' Math.Round rounds halves to even by default, so 15 degrees (0.5) gives 0 and then 12
        ' o'clock, while 45 degrees (1.5) gives 2.
        Dim phrBearing As Int32 = CInt(Math.Round(retBearing / 30, 0))

        ' Both 0 and results near 360 (e.g. 355 / 30 rounds to 12) come out as twelve o'clock.
        If phrBearing = 0 Then phrBearing = 12

        Return GenerateMediumNumberPhonetic(phrBearing) & " o'clock"

    End Function

#End Region

    ''' <summary>
    ''' Reads a word list from a grammar file. Only the first "rule" element is searched; among its
    ''' direct children the one whose trimmed id matches RuleName exactly (case-sensitive) is
    ''' chosen. The trimmed inner text of each child of that match's first child is returned. A
    ''' missing file, rule or match gives an empty list.
    ''' </summary>
    Public Function GetRuleWordList(GRXMLFilePath As String, RuleName As String) As List(Of String)

        Dim lstRuleWord As New List(Of String)()

        If IO.File.Exists(GRXMLFilePath) Then
            Dim xmlDoc = New XmlDocument()
            ' With no resolver, external DTDs and entities referenced by the file are not fetched
            ' while loading.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(GRXMLFilePath)

            Dim xmlNodeSet As XmlNodeList = xmlDoc.GetElementsByTagName("rule")
            Dim rootNode As XmlNode = xmlNodeSet(0)

            If rootNode IsNot Nothing Then
                Dim keyNode As XmlNode = Nothing

                For Each cnode As XmlNode In rootNode.ChildNodes
                    If cnode.Attributes IsNot Nothing Then
                        If cnode.Attributes("id") IsNot Nothing Then
                            If cnode.Attributes("id").Value.Trim = RuleName Then
                                keyNode = cnode
                                Exit For
                            End If
                        End If
                    End If
                Next

                If keyNode IsNot Nothing Then
                    keyNode = keyNode.FirstChild

                    For Each cnode As XmlNode In keyNode.ChildNodes
                        lstRuleWord.Add(cnode.InnerText.Trim())
                    Next
                End If
            End If
        End If

        Return lstRuleWord
    End Function

    Public Sub SetUpPTTPressedToneInfo()

        gPlayPTTPressedTone = modP2ADataGlobal.gAppDataMgr.GetBooleanValue("PlayPTTPressedTone", False).Value

        'PTT Tone Driectory first
        If String.IsNullOrEmpty(gToneFileDir) Then gToneFileDir = System.IO.Path.GetPathRoot(Environment.SystemDirectory & System.IO.Path.DirectorySeparatorChar) & "windows\media"

        gPTTPressedToneFileName = modP2ADataGlobal.gAppDataMgr.GetValue("PTTPressedToneFileName", "")

        ' The stored value is read back as text or a number and converted with CSng; 0.01 is used
        ' when the setting is absent.
        gPTTPressedToneVolume = CSng(modP2ADataGlobal.gAppDataMgr.GetValue("PTTPressedToneVolume", 0.01))

    End Sub

End Module
