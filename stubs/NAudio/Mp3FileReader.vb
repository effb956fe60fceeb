' STAND-IN for NAudio's Mp3FileReader, whose MP3 decoder is Windows' (the ACM codec): the frames are decoded
' by the NLayer package instead, into 32-bit float samples at the file's rate and channels. Only the
' members the program calls and those of a WaveStream.
Imports NLayer

Namespace NAudio.Wave

    Public Class Mp3FileReader
        Inherits WaveStream

        Private ReadOnly mFile As MpegFile
        Private ReadOnly mFormat As WaveFormat

        Public Sub New(mp3FileName As String)
            mFile = New MpegFile(mp3FileName)
            mFormat = WaveFormat.CreateIeeeFloatWaveFormat(mFile.SampleRate, mFile.Channels)
        End Sub

        Public Overrides ReadOnly Property WaveFormat As WaveFormat
            Get
                Return mFormat
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Return ToBytes(mFile.Duration)
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Return ToBytes(mFile.Time)
            End Get
            Set(value As Long)
                mFile.Time = TimeSpan.FromSeconds(value / mFormat.AverageBytesPerSecond)
            End Set
        End Property

        Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
            Return mFile.ReadSamples(buffer, offset, count - count Mod mFormat.BlockAlign)
        End Function

        Private Function ToBytes(time As TimeSpan) As Long
            Return CLng(time.TotalSeconds * mFormat.SampleRate) * mFormat.BlockAlign
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then mFile.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
