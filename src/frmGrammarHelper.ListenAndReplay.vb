Imports NAudio.Wave

''' <summary>
''' The grammar helper's Listen and Replay Audio buttons, and what it does when shown or hidden.
''' </summary>
Partial Public Class frmGrammarHelper

    ' Plays the last utterance back (Replay Audio)
    Private mReplayOut As WaveOutEvent

    ''' <summary>
    ''' Shown again: the plan's airports are brought up to date. Hidden: listening stops, so the
    ''' practice recogniser lets the microphone go.
    ''' </summary>
    Private Sub frmGrammarHelper_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then
            GPSFlightPlanChanged(gGPSFlightPlan)
        Else
            StopListening()
            btnListen.Text = "Listen"
        End If
    End Sub

    ''' <summary>Listen: continuous practice recognition on and off (the recogniser is built on first use).</summary>
    Private Sub btnListen_Click(sender As Object, e As EventArgs) Handles btnListen.Click
        If mContinuousListening Then
            StopListening()
            btnListen.Text = "Listen"
        Else
            If RecoEng Is Nothing Then LoadPilotGrammar()
            Listen()
            btnListen.Text = "Stop"
        End If
    End Sub

    ''' <summary>Replay Audio: plays the last recognised (or rejected) utterance.</summary>
    Private Sub btnReplayLastAudio_Click(sender As Object, e As EventArgs) Handles btnReplayLastAudio.Click
        If mRecognizedAudio Is Nothing Then Exit Sub
        Dim ms As New IO.MemoryStream
        mRecognizedAudio.WriteToWaveStream(ms)
        ms.Position = 0
        If mReplayOut IsNot Nothing Then mReplayOut.Dispose()
        mReplayOut = New WaveOutEvent
        Dim reader As New WaveFileReader(ms)
        AddHandler mReplayOut.PlaybackStopped, Sub(s, a) reader.Dispose()
        mReplayOut.Init(reader)
        mReplayOut.Play()
    End Sub

End Class
