' Stand-in for System.Speech (System.Speech.Synthesis), which is Windows-only and absent in mono.
' Speaks through Debian's espeak-ng when the executable is present (its --stdout WAV is re-wrapped as a
' proper RIFF 16-bit PCM mono file); without it, writes a silent WAV whose length follows the text
' (about 60 ms a character at rate 0). The voices offered are espeak-ng English variants.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace System.Speech.Synthesis

    Public Enum VoiceGender
        NotSet = 0
        Male = 1
        Female = 2
        Neutral = 3
    End Enum

    Public Enum VoiceAge
        NotSet = 0
        Child = 10
        Teen = 15
        Adult = 30
        Senior = 65
    End Enum

    Public Enum SynthesizerState
        Ready = 0
        Speaking = 1
        Paused = 2
    End Enum

    ''' <summary>
    ''' Unlike the System.Speech class, this VoiceInfo has no Description, AdditionalInfo or
    ''' SupportedAudioFormats properties.
    ''' </summary>
    Public Class VoiceInfo
        Friend Sub New(name As String, id As String, gender As VoiceGender, age As VoiceAge, culture As CultureInfo, espeakVoice As String)
            Me.Name = name
            Me.Id = id
            Me.Gender = gender
            Me.Age = age
            Me.Culture = culture
            Me.EspeakVoice = espeakVoice
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Id As String
        Public ReadOnly Property Gender As VoiceGender
        Public ReadOnly Property Age As VoiceAge
        Public ReadOnly Property Culture As CultureInfo
        Friend ReadOnly Property EspeakVoice As String
    End Class

    ''' <summary>
    ''' This InstalledVoice has no Enabled property, so every listed voice counts as usable, whereas
    ''' System.Speech lets a voice be disabled through it.
    ''' </summary>
    Public Class InstalledVoice
        Friend Sub New(info As VoiceInfo)
            VoiceInfo = info
        End Sub
        Public ReadOnly Property VoiceInfo As VoiceInfo
    End Class

    Public NotInheritable Class SpeechSynthesizer
        Implements IDisposable

        Private Shared ReadOnly sVoices As VoiceInfo() = {
            New VoiceInfo("en-US male 1", "espeak-ng:en-us+m3", VoiceGender.Male, VoiceAge.Adult, New CultureInfo("en-US"), "en-us+m3"),
            New VoiceInfo("en-US male 2", "espeak-ng:en-us+m1", VoiceGender.Male, VoiceAge.Adult, New CultureInfo("en-US"), "en-us+m1"),
            New VoiceInfo("en-US female 1", "espeak-ng:en-us+f3", VoiceGender.Female, VoiceAge.Adult, New CultureInfo("en-US"), "en-us+f3"),
            New VoiceInfo("en-US female 2", "espeak-ng:en-us+f2", VoiceGender.Female, VoiceAge.Adult, New CultureInfo("en-US"), "en-us+f2"),
            New VoiceInfo("en-GB male 1", "espeak-ng:en-gb+m2", VoiceGender.Male, VoiceAge.Adult, New CultureInfo("en-GB"), "en-gb+m2"),
            New VoiceInfo("en-GB female 1", "espeak-ng:en-gb+f4", VoiceGender.Female, VoiceAge.Adult, New CultureInfo("en-GB"), "en-gb+f4")}

        Private Const SampleRate As Integer = 22050
        Private Shared ReadOnly sEspeakPath As String = FindEspeak()

        ''' <summary>
        ''' A new synthesizer always starts on the first listed voice ("en-US male 1"), where
        ''' System.Speech starts on the system's default voice.
        ''' </summary>
        Private mVoice As VoiceInfo = sVoices(0)
        Private mRate As Integer
        Private mVolume As Integer = 100
        Private mOutput As Stream
        Private mState As SynthesizerState = SynthesizerState.Ready
        Private mDisposed As Boolean

        Public Function GetInstalledVoices() As ReadOnlyCollection(Of InstalledVoice)
            ' The same six voices come back whether or not espeak-ng was found at startup, while
            ' System.Speech lists the voices actually installed on the machine.
            Return New ReadOnlyCollection(Of InstalledVoice)(sVoices.Select(Function(v) New InstalledVoice(v)).ToList)
        End Function

        Public ReadOnly Property Voice As VoiceInfo
            Get
                Return mVoice
            End Get
        End Property

        ''' <summary>-10 (slowest) to 10 (fastest).</summary>
        Public Property Rate As Integer
            Get
                Return mRate
            End Get
            Set(value As Integer)
                If value < -10 OrElse value > 10 Then Throw New ArgumentOutOfRangeException(NameOf(value))
                mRate = value
            End Set
        End Property

        ''' <summary>0 to 100.</summary>
        Public Property Volume As Integer
            Get
                Return mVolume
            End Get
            Set(value As Integer)
                If value < 0 OrElse value > 100 Then Throw New ArgumentOutOfRangeException(NameOf(value))
                mVolume = value
            End Set
        End Property

        ''' <summary>
        ''' State reads Speaking only while a synchronous Speak call runs and is never Paused, since
        ''' this stub has no Pause, Resume or SpeakAsync as System.Speech does.
        ''' </summary>
        Public ReadOnly Property State As SynthesizerState
            Get
                Return mState
            End Get
        End Property

        ''' <summary>Selects an installed voice by name; an unknown name throws ArgumentException.</summary>
        Public Sub SelectVoice(name As String)
            Dim v As VoiceInfo = sVoices.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.Ordinal))
            If v Is Nothing Then Throw New ArgumentException("Cannot set voice. No matching voice is installed or the voice was disabled.", NameOf(name))
            mVoice = v
        End Sub

        ''' <summary>Picks the best voice for gender, age and culture (the alternate-th of equal matches); never fails.</summary>
        Public Sub SelectVoiceByHints(gender As VoiceGender, age As VoiceAge, voiceAlternate As Integer, culture As CultureInfo)
            Dim scored = sVoices.Select(Function(v) New With {
                .Voice = v,
                .Score = If(culture IsNot Nothing AndAlso String.Equals(v.Culture.Name, culture.Name, StringComparison.OrdinalIgnoreCase), 4,
                            If(culture IsNot Nothing AndAlso v.Culture.TwoLetterISOLanguageName = culture.TwoLetterISOLanguageName, 2, 0)) +
                         If(gender = VoiceGender.NotSet OrElse v.Gender = gender, 8, 0) +
                         If(age = VoiceAge.NotSet OrElse v.Age = age, 1, 0)}).ToList
            Dim best As Integer = scored.Max(Function(s) s.Score)
            Dim candidates = scored.Where(Function(s) s.Score = best).Select(Function(s) s.Voice).ToList
            Dim idx As Integer = Math.Max(0, voiceAlternate - 1) Mod candidates.Count
            mVoice = candidates(idx)
        End Sub

        ''' <summary>Speak writes a WAV file (RIFF, 16-bit PCM mono) into the stream from where it stands.</summary>
        Public Sub SetOutputToWaveStream(audioDestination As Stream)
            If audioDestination Is Nothing Then Throw New ArgumentNullException(NameOf(audioDestination))
            mOutput = audioDestination
        End Sub

        ''' <summary>Speaks the text, synchronously, into the output set by SetOutputToWaveStream (without one, the speech goes nowhere).</summary>
        Public Sub Speak(textToSpeak As String)
            If mDisposed Then Throw New ObjectDisposedException(NameOf(SpeechSynthesizer))
            If textToSpeak Is Nothing Then Throw New ArgumentNullException(NameOf(textToSpeak))
            mState = SynthesizerState.Speaking
            Try
                Dim pcm As Byte() = Nothing
                If sEspeakPath IsNot Nothing AndAlso textToSpeak.Trim.Length > 0 Then pcm = RunEspeak(textToSpeak)
                If pcm Is Nothing Then pcm = Silence(textToSpeak)
                If mOutput IsNot Nothing Then WriteWave(mOutput, pcm)
            Finally
                mState = SynthesizerState.Ready
            End Try
        End Sub

        Private Shared Function FindEspeak() As String
            For Each p As String In {"/usr/bin/espeak-ng", "/usr/local/bin/espeak-ng"}
                If File.Exists(p) Then Return p
            Next
            Return Nothing
        End Function

        ''' <summary>Words a minute for espeak-ng: 175 at rate 0, three times faster at +10, three times slower at -10.</summary>
        Private Function EspeakSpeed() As Integer
            Return CInt(Math.Max(80, Math.Min(450, 175 * Math.Pow(3, mRate / 10.0))))
        End Function

        Private Function RunEspeak(text As String) As Byte()
            Try
                Dim psi As New ProcessStartInfo(sEspeakPath) With {
                    .UseShellExecute = False,
                    .RedirectStandardOutput = True,
                    .RedirectStandardError = True,
                    .CreateNoWindow = True}
                ' Text goes as one argument; -- ends the options so text that starts with "-" stays text.
                psi.Arguments = "-v " & mVoice.EspeakVoice & " -s " & EspeakSpeed().ToString(CultureInfo.InvariantCulture) &
                                " -a " & mVolume.ToString(CultureInfo.InvariantCulture) & " --stdout -- " & QuoteArgument(text)
                Using p As Process = Process.Start(psi)
                    Dim ms As New MemoryStream
                    Dim errTask = p.StandardError.ReadToEndAsync()
                    p.StandardOutput.BaseStream.CopyTo(ms)
                    p.WaitForExit()
                    If p.ExitCode <> 0 Then Return Nothing
                    Return ExtractPcm(ms.ToArray)
                End Using
            Catch ex As Exception
                Trace.WriteLine("System.Speech stand-in: espeak-ng failed: " & ex.Message)
                Return Nothing
            End Try
        End Function

        Private Shared Function QuoteArgument(s As String) As String
            Dim sb As New StringBuilder("""")
            Dim backslashes As Integer = 0
            For Each c As Char In s.Replace(ControlChars.Cr, " "c).Replace(ControlChars.Lf, " "c)
                If c = "\"c Then
                    backslashes += 1
                ElseIf c = """"c Then
                    sb.Append("\"c, backslashes * 2 + 1)
                    sb.Append(c)
                    backslashes = 0
                Else
                    If backslashes > 0 Then sb.Append("\"c, backslashes)
                    backslashes = 0
                    sb.Append(c)
                End If
            Next
            If backslashes > 0 Then sb.Append("\"c, backslashes * 2)
            sb.Append(""""c)
            Return sb.ToString
        End Function

        ''' <summary>The samples after espeak-ng's "data" header (its streamed header carries no true lengths); Nothing if not 16-bit mono at 22050 Hz.</summary>
        Private Shared Function ExtractPcm(wav As Byte()) As Byte()
            If wav.Length < 44 OrElse Encoding.ASCII.GetString(wav, 0, 4) <> "RIFF" Then Return Nothing
            Dim pos As Integer = 12
            Dim channels As Integer = 0, rate As Integer = 0, bits As Integer = 0
            While pos + 8 <= wav.Length
                Dim id As String = Encoding.ASCII.GetString(wav, pos, 4)
                Dim size As Integer = BitConverter.ToInt32(wav, pos + 4)
                If id = "fmt " Then
                    channels = BitConverter.ToInt16(wav, pos + 10)
                    rate = BitConverter.ToInt32(wav, pos + 12)
                    bits = BitConverter.ToInt16(wav, pos + 22)
                ElseIf id = "data" Then
                    If channels <> 1 OrElse bits <> 16 OrElse rate <> SampleRate Then Return Nothing
                    Dim start As Integer = pos + 8
                    Dim len As Integer = (wav.Length - start) And Not 1
                    Dim pcm(len - 1) As Byte
                    Buffer.BlockCopy(wav, start, pcm, 0, len)
                    Return pcm
                End If
                If size < 0 OrElse pos + 8 + size > wav.Length Then Exit While
                pos += 8 + size + (size And 1)
            End While
            Return Nothing
        End Function

        ''' <summary>Silence as long as the text would take: about 60 ms a character at rate 0.</summary>
        Private Function Silence(text As String) As Byte()
            Dim ms As Double = Math.Max(1, text.Length) * 60.0 / Math.Pow(3, mRate / 10.0)
            Dim samples As Integer = CInt(SampleRate * ms / 1000.0)
            Return New Byte(samples * 2 - 1) {}
        End Function

        Private Shared Sub WriteWave(s As Stream, pcm As Byte())
            Dim w As New BinaryWriter(s, Encoding.ASCII, True)
            w.Write(Encoding.ASCII.GetBytes("RIFF"))
            w.Write(36 + pcm.Length)
            w.Write(Encoding.ASCII.GetBytes("WAVE"))
            w.Write(Encoding.ASCII.GetBytes("fmt "))
            w.Write(16)
            w.Write(CShort(1))              ' PCM
            w.Write(CShort(1))              ' mono
            w.Write(SampleRate)
            w.Write(SampleRate * 2)         ' bytes a second
            w.Write(CShort(2))              ' block align
            w.Write(CShort(16))             ' bits a sample
            w.Write(Encoding.ASCII.GetBytes("data"))
            w.Write(pcm.Length)
            w.Write(pcm)
            w.Flush()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mOutput = Nothing
            mDisposed = True
        End Sub

    End Class

End Namespace
