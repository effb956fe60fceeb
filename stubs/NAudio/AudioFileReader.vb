' STAND-IN for NAudio's AudioFileReader, which reads what Windows' codecs read: here a WAV or AIFF file
' through NAudio.Core's readers and an MP3 file through the stand-in Mp3FileReader (any other file is read
' as WAV, and fails as an unreadable one), handed out as 32-bit float samples with a volume factor. Only
' the members the program calls and those of a WaveStream.
Imports System.IO
Imports NAudio.Wave.SampleProviders

Namespace NAudio.Wave

    Public Class AudioFileReader
        Inherits WaveStream

        Private ReadOnly mReader As WaveStream
        Private ReadOnly mChannel As SampleChannel
        Private mSamples() As Single = New Single() {}

        Public Sub New(fileName As String)
            Select Case Path.GetExtension(fileName).ToLowerInvariant()
                Case ".mp3"
                    mReader = New Mp3FileReader(fileName)
                Case ".aif", ".aiff"
                    mReader = New AiffFileReader(fileName)
                Case Else
                    mReader = New WaveFileReader(fileName)
            End Select
            mChannel = New SampleChannel(mReader, False)
        End Sub

        ''' <summary>Factor applied to every sample, 1.0 reads the file as it is.</summary>
        Public Property Volume As Single
            Get
                Return mChannel.Volume
            End Get
            Set(value As Single)
                mChannel.Volume = value
            End Set
        End Property

        Public Overrides ReadOnly Property WaveFormat As WaveFormat
            Get
                Return mChannel.WaveFormat
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Return (mReader.Length \ mReader.WaveFormat.BlockAlign) * WaveFormat.BlockAlign
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Return (mReader.Position \ mReader.WaveFormat.BlockAlign) * WaveFormat.BlockAlign
            End Get
            Set(value As Long)
                mReader.Position = (value \ WaveFormat.BlockAlign) * mReader.WaveFormat.BlockAlign
            End Set
        End Property

        Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
            If mSamples.Length < count \ 4 Then mSamples = New Single(count \ 4 - 1) {}
            Dim samples As Integer = mChannel.Read(mSamples, 0, count \ 4)
            System.Buffer.BlockCopy(mSamples, 0, buffer, offset, samples * 4)
            Return samples * 4
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then mReader.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
