' STAND-IN for NAudio's WaveOutEvent (wave output through winmm.dll, Windows-only), playing on the stand-in
' sound card (SoundDevice): Play reads the provider given to Init to its end at the pace of its wave format,
' so a sound takes as long as it would sound; Pause holds it, Stop ends it, and PlaybackStopped is raised
' when it has ended, posted to the synchronization context of the thread that made the player (as the real
' one does), or on the playback thread where that thread had none. Volume scales what is played. What is
' played goes to the card's WAV file, if any (SoundDevice). Only the members the program calls.
Imports System.Threading

Namespace NAudio.Wave

    Public Class WaveOutEvent
        Implements IDisposable

        Private ReadOnly mLock As New Object
        Private ReadOnly mContext As SynchronizationContext = SynchronizationContext.Current
        Private mProvider As IWaveProvider
        Private mState As PlaybackState = PlaybackState.Stopped
        ' Each Play from stopped is a new run; Stop moves the number on, which ends the run's thread.
        Private mRun As Integer
        Private mVolume As Single = 1.0F

        Public Event PlaybackStopped As EventHandler(Of StoppedEventArgs)

        ''' <summary>-1 is the default device, 0 to WaveOut.DeviceCount - 1 a device.</summary>
        Public Property DeviceNumber As Integer = -1

        Public Property Volume As Single
            Get
                Return mVolume
            End Get
            Set(value As Single)
                If value < 0 OrElse value > 1 Then Throw New ArgumentOutOfRangeException(NameOf(value), "Volume must be between 0.0 and 1.0")
                mVolume = value
            End Set
        End Property

        Public ReadOnly Property PlaybackState As PlaybackState
            Get
                Return mState
            End Get
        End Property

        Public Sub Init(waveProvider As IWaveProvider)
            If mState <> PlaybackState.Stopped Then Throw New InvalidOperationException("Can't re-initialize during playback")
            If DeviceNumber < -1 OrElse DeviceNumber >= WaveOut.DeviceCount Then Throw New MmException(MmResult.BadDeviceId, "waveOutOpen")
            mProvider = waveProvider
        End Sub

        Public Sub Play()
            If mProvider Is Nothing Then Throw New InvalidOperationException("Must call Init first")
            SyncLock mLock
                If mState = PlaybackState.Stopped Then
                    mRun += 1
                    Dim run As Integer = mRun
                    Dim provider As IWaveProvider = mProvider
                    Dim playback As New Thread(Sub() PlayRun(run, provider)) With {.IsBackground = True, .Name = "WaveOutEvent"}
                    playback.Start()
                End If
                mState = PlaybackState.Playing
                Monitor.PulseAll(mLock)
            End SyncLock
        End Sub

        Public Sub Pause()
            SyncLock mLock
                If mState = PlaybackState.Playing Then mState = PlaybackState.Paused
                Monitor.PulseAll(mLock)
            End SyncLock
        End Sub

        Public Sub [Stop]()
            SyncLock mLock
                If mState = PlaybackState.Stopped Then Return
                mState = PlaybackState.Stopped
                mRun += 1
                Monitor.PulseAll(mLock)
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub

        ''' <summary>
        ''' One playback: a tenth of a second is read at a time, and the next read waits until the clock
        ''' (held while paused) has reached the end of what was read before.
        ''' </summary>
        Private Sub PlayRun(run As Integer, provider As IWaveProvider)
            Dim failure As Exception = Nothing
            Dim output As SoundDevice = Nothing
            Try
                Dim format As WaveFormat = provider.WaveFormat
                output = SoundDevice.Open(format)
                Dim chunk As Integer = Math.Max(1, format.AverageBytesPerSecond \ 10 \ format.BlockAlign) * format.BlockAlign
                Dim buffer(chunk - 1) As Byte
                Dim played As Long = 0
                Dim clock As New Stopwatch
                Do
                    SyncLock mLock
                        clock.Stop()
                        While mRun = run AndAlso mState = PlaybackState.Paused
                            Monitor.Wait(mLock)
                        End While
                        If mRun <> run Then Exit Do
                        clock.Start()
                    End SyncLock

                    Dim count As Integer = provider.Read(buffer, 0, chunk)
                    If count <= 0 Then Exit Do
                    If output IsNot Nothing Then output.Write(buffer, count, mVolume)
                    played += count

                    Dim due As Long = played * 1000 \ format.AverageBytesPerSecond
                    SyncLock mLock
                        While mRun = run AndAlso mState = PlaybackState.Playing AndAlso clock.ElapsedMilliseconds < due
                            Monitor.Wait(mLock, CInt(Math.Max(1, due - clock.ElapsedMilliseconds)))
                        End While
                    End SyncLock
                Loop
            Catch ex As Exception
                failure = ex
            Finally
                If output IsNot Nothing Then output.Dispose()
            End Try

            SyncLock mLock
                If mRun = run Then mState = PlaybackState.Stopped
            End SyncLock
            Dim args As New StoppedEventArgs(failure)
            If mContext Is Nothing Then
                RaiseEvent PlaybackStopped(Me, args)
            Else
                mContext.Post(Sub(state) RaiseEvent PlaybackStopped(Me, args), Nothing)
            End If
        End Sub

    End Class

End Namespace
