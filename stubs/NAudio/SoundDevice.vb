' Part of the STAND-IN for NAudio's Windows sound output: the stand-in sound card. It has one output
' device, which WaveOut, DirectSoundOut and WaveOutEvent list and play on. Where the environment variable
' P2A_SOUND_OUT names a folder, each playback is written there as a WAV file (named by the time it began
' and a running number, so the names sort in the order played; silence at its end is left out); with the
' variable unset, nothing is written.
Imports System.IO
Imports System.Threading

Namespace NAudio.Wave

    Friend NotInheritable Class SoundDevice
        Implements IDisposable

        Friend Const Name As String = "Stand-in sound output"
        Friend Const Count As Integer = 1

        Private Shared sPlayed As Integer
        Private ReadOnly mWriter As WaveFileWriter
        ' Silence read but not yet written: it is written only when sound follows it.
        Private mSilence As Long

        Private Sub New(writer As WaveFileWriter)
            mWriter = writer
            mWriter.Flush()
        End Sub

        ''' <summary>The WAV file of one playback, or Nothing where no folder is named.</summary>
        Friend Shared Function Open(format As WaveFormat) As SoundDevice
            Dim folder As String = Environment.GetEnvironmentVariable("P2A_SOUND_OUT")
            If String.IsNullOrEmpty(folder) Then Return Nothing
            Directory.CreateDirectory(folder)
            Dim fileName As String = String.Format("{0:yyyyMMdd-HHmmss-fff}-{1:0000}.wav", DateTime.Now, Interlocked.Increment(sPlayed))
            Return New SoundDevice(New WaveFileWriter(Path.Combine(folder, fileName), format))
        End Function

        ''' <summary>Writes what was played, at the volume it was played at (16-bit and float samples).</summary>
        Friend Sub Write(buffer() As Byte, count As Integer, volume As Single)
            Dim format As WaveFormat = mWriter.WaveFormat
            If volume <> 1.0F Then
                If format.Encoding = WaveFormatEncoding.IeeeFloat AndAlso format.BitsPerSample = 32 Then
                    For i As Integer = 0 To count - 4 Step 4
                        Array.Copy(BitConverter.GetBytes(BitConverter.ToSingle(buffer, i) * volume), 0, buffer, i, 4)
                    Next
                ElseIf format.Encoding = WaveFormatEncoding.Pcm AndAlso format.BitsPerSample = 16 Then
                    For i As Integer = 0 To count - 2 Step 2
                        Array.Copy(BitConverter.GetBytes(CShort(BitConverter.ToInt16(buffer, i) * volume)), 0, buffer, i, 2)
                    Next
                End If
            End If
            If Array.FindIndex(buffer, 0, count, Function(b) b <> 0) < 0 Then
                mSilence += count
                Return
            End If
            While mSilence > 0
                Dim zeros As Integer = CInt(Math.Min(mSilence, buffer.Length))
                mWriter.Write(New Byte(zeros - 1) {}, 0, zeros)
                mSilence -= zeros
            End While
            mWriter.Write(buffer, 0, count)
            mWriter.Flush()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mWriter.Dispose()
        End Sub

    End Class

End Namespace
