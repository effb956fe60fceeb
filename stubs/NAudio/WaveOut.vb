' STAND-IN for NAudio's WaveOut (winmm.dll, Windows-only): only its list of output devices, which holds the
' stand-in sound card's one device (SoundDevice).
Namespace NAudio.Wave

    Public Class WaveOut

        Public Shared ReadOnly Property DeviceCount As Integer
            Get
                Return SoundDevice.Count
            End Get
        End Property

        Public Shared Function GetCapabilities(devNumber As Integer) As WaveOutCapabilities
            If devNumber < -1 OrElse devNumber >= DeviceCount Then Throw New MmException(MmResult.BadDeviceId, "waveOutGetDevCaps")
            Return New WaveOutCapabilities(SoundDevice.Name)
        End Function

    End Class

    Public Structure WaveOutCapabilities

        Friend Sub New(productName As String)
            Me.ProductName = productName
        End Sub

        Public ReadOnly Property ProductName As String

    End Structure

End Namespace
