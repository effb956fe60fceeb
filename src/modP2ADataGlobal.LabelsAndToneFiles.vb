Partial Public Module modP2ADataGlobal

    ' What the settings labels show for an assignment that was cleared (no joystick, no key) and
    ' for a part that is switched off.
    Public Const gcNone As String = "None"
    Public Const gcNotAvail As String = "N/A"

    ' The .wav tone files found in the tone folder (frmConfig's SetUpToneCollections), offered by
    ' the radio-swap, PTT-pressed and speech-recognized tone lists.
    Public gAudioFileList As New List(Of String)

End Module
