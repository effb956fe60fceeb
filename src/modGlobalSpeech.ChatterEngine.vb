Partial Public Module modGlobalSpeech

    ' The chatter engine as LoadControllerAudio drives it: the chatter player of modGlobalSpeech.ChatterPlayer
    ' (its folder mChatterFolder, file list mChatterFiles and index mChatterIndex) loaded from the folder LoadControllerAudio
    ' chose (sPath), or left without recorded chatter.

    ''' <summary>
    ''' Releases the chatter files: stops the chatter playing (its reader and output are disposed),
    ''' empties the file list and forgets the chatter folder, so nothing plays until a folder is
    ''' loaded again.
    ''' </summary>
    Private Sub InitializeChatterData()
        StopPlayChatter()
        If mChatterFiles IsNot Nothing Then mChatterFiles.Clear()
        mChatterFolder = ""
        mChatterIndex = 0
    End Sub

    ''' <summary>
    ''' The chatter engine's state: True while chatter is switched on and the audio is not muted.
    ''' </summary>
    Private Function GetChatterEngineState() As Boolean
        Return gPlayChatter AndAlso Not gAudioIsMuted
    End Function

    ''' <summary>
    ''' Puts the chatter engine back to its default, without recorded chatter (chatter option "None",
    ''' an unknown option, or no chatter folder for this controller): the chatter files are released
    ''' and nothing plays until LoadControllerAudio finds a folder. Chatter stays switched on or off
    ''' as it was (bActive, from GetChatterEngineState).
    ''' </summary>
    Private Sub InitChatterEngine(bActive As Boolean)
        InitializeChatterData()
        If bActive Then Trace.WriteLine("Chatter: no recorded chatter for this controller")
    End Sub

    ''' <summary>
    ''' Makes the folder LoadControllerAudio chose (sPath) the chatter folder, fills the chatter list
    ''' from it and plays from the last file played there (RandomChatterFromCirDirOnce); the next
    ''' files follow when each one ends.
    ''' </summary>
    Private Sub PopulateFilesList()
        If mChatterFiles Is Nothing Then mChatterFiles = New List(Of String)
        mChatterFolder = sPath
        RandomChatterFromCirDirOnce()
    End Sub

End Module
