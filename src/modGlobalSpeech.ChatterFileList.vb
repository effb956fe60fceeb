Partial Public Module modGlobalSpeech

    ' Chatter file list of the chatter folder (names as the chatter player in modGlobalSpeech.ChatterPlayer uses them).

    ''' <summary>Fills the chatter list with the .wav and .mp3 files of the chatter folder and its sub-folders.</summary>
    Private Sub LoadChatterFiles()
        If mChatterFiles Is Nothing Then mChatterFiles = New List(Of String)
        If String.IsNullOrEmpty(mChatterFolder) OrElse Not IO.Directory.Exists(mChatterFolder) Then Return
        For Each f As String In IO.Directory.GetFiles(mChatterFolder, "*.*", IO.SearchOption.AllDirectories)
            Dim ext As String = IO.Path.GetExtension(f).ToLower
            If ext = ".wav" OrElse ext = ".mp3" Then mChatterFiles.Add(f)
        Next
        If gRandomizeChatterOrder Then
            Dim rnd As New Random
            mChatterFiles = mChatterFiles.OrderBy(Function(x) rnd.Next).ToList
        End If
    End Sub

    ''' <summary>Plays the chatter file at the current index of the list.</summary>
    Private Sub PlayCurrentChatterFile()
        If mChatterFiles Is Nothing OrElse mChatterFiles.Count = 0 Then Return
        Dim i As Integer = CInt(mChatterIndex)
        If i < 0 OrElse i >= mChatterFiles.Count Then i = 0
        PlayChatterOnceNAudioWaveChannel32(mChatterFiles(i))
    End Sub

    ''' <summary>A random chatter file of the chatter folder, or "" when it holds none.</summary>
    Private Function GetRandomChatterFile() As String
        If String.IsNullOrEmpty(mChatterFolder) OrElse Not IO.Directory.Exists(mChatterFolder) Then Return ""
        Dim files = IO.Directory.GetFiles(mChatterFolder, "*.*", IO.SearchOption.AllDirectories).
                        Where(Function(f) {".wav", ".mp3"}.Contains(IO.Path.GetExtension(f).ToLower)).ToList
        If files.Count = 0 Then Return ""
        Return files(New Random().Next(0, files.Count))
    End Function

    ''' <summary>
    ''' A chatter file ended: after a pause between the minimum and maximum chatter pause (seconds)
    ''' the next file plays, while chatter is on. A stop on request (the stop routines set mChatterStopRequested) plays
    ''' nothing more.
    ''' </summary>
    Private Sub ChatterPlaybackStopped(sender As Object, e As NAudio.Wave.StoppedEventArgs)
        If mChatterStopRequested Then Return
        If Not gPlayChatter OrElse gAudioIsMuted Then Return
        Dim pause As Integer = New Random().Next(Math.Max(0, gMinChatterPause), Math.Max(gMinChatterPause, gMaxChatterPause) + 1)
        Task.Delay(pause * 1000).ContinueWith(Sub(t)
                                                  If gPlayChatter AndAlso Not gAudioIsMuted Then GetNextRandomChatterFile()
                                              End Sub)
    End Sub

End Module
