Imports NAudio.Wave

''' <summary>
''' Plays a wave stream (chatter, radio background, tones) with an optional loop and a volume
''' factor. With EnableLooping the source starts over at its end; otherwise it plays once. Stop makes
''' the next Read return 0, which ends playback in the output device.
''' </summary>
Public Class nAudioLoopStream
    Inherits WaveStream

    Private ReadOnly mSource As WaveStream
    Private mStopped As Boolean

    Public Sub New(SourceStream As WaveStream)
        mSource = SourceStream
        EnableLooping = False
        Volume = 1.0F
    End Sub

    ''' <summary>Start over at the end of the source.</summary>
    Public Property EnableLooping As Boolean

    ''' <summary>Factor applied to every sample, 1.0 plays the source as it is.</summary>
    Public Property Volume As Single

    Public Overrides ReadOnly Property WaveFormat As WaveFormat
        Get
            Return mSource.WaveFormat
        End Get
    End Property

    Public Overrides ReadOnly Property Length As Long
        Get
            Return mSource.Length
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Return mSource.Position
        End Get
        Set(value As Long)
            mSource.Position = value
        End Set
    End Property

    Public Sub [Stop]()
        mStopped = True
    End Sub

    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        If mStopped Then Return 0
        Dim totalRead As Integer = 0
        While totalRead < count
            Dim n As Integer = mSource.Read(buffer, offset + totalRead, count - totalRead)
            If n = 0 Then
                If mSource.Position = 0 OrElse Not EnableLooping Then Exit While
                mSource.Position = 0
            End If
            totalRead += n
        End While
        ApplyVolume(buffer, offset, totalRead)
        Return totalRead
    End Function

    Private Sub ApplyVolume(buffer() As Byte, offset As Integer, count As Integer)
        If Volume = 1.0F OrElse count <= 0 Then Return
        Dim fmt As WaveFormat = mSource.WaveFormat
        If fmt.Encoding = WaveFormatEncoding.IeeeFloat AndAlso fmt.BitsPerSample = 32 Then
            For i As Integer = offset To offset + count - 4 Step 4
                Dim s As Single = BitConverter.ToSingle(buffer, i) * Volume
                Dim b() As Byte = BitConverter.GetBytes(s)
                Array.Copy(b, 0, buffer, i, 4)
            Next
        ElseIf fmt.BitsPerSample = 16 Then
            For i As Integer = offset To offset + count - 2 Step 2
                Dim v As Integer = CInt(BitConverter.ToInt16(buffer, i) * Volume)
                v = Math.Max(CInt(Short.MinValue), Math.Min(CInt(Short.MaxValue), v))
                Dim b() As Byte = BitConverter.GetBytes(CShort(v))
                buffer(i) = b(0)
                buffer(i + 1) = b(1)
            Next
        End If
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso mSource IsNot Nothing Then
            mSource.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
