' STAND-IN for NAudio's DirectSoundOut (its devices are listed by dsound.dll, Windows-only): only its list of
' output devices, which are those of the stand-in sound card (WaveOut, in this folder's project).
' NAudio.Core holds a DirectSoundOut of its own, and a class of the same name in another library would be
' ambiguous to the program; so this file is compiled with the program (src/P2A2021.vbproj links it), where
' it takes the place of NAudio.Core's.
Namespace Global.NAudio.Wave

    Friend Class DirectSoundOut

        Public Shared ReadOnly Property Devices As IEnumerable(Of DirectSoundDeviceInfo)
            Get
                Return From n In Enumerable.Range(0, WaveOut.DeviceCount) Select New DirectSoundDeviceInfo With {.Description = WaveOut.GetCapabilities(n).ProductName}
            End Get
        End Property

    End Class

End Namespace
