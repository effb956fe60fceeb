''' <summary>
''' Edits one random ATC voice (ActiveVoice): its name, the installed voice it speaks with, rate
''' and volume. OK writes the values back, adds a new voice to gATCVoices and saves the voice file;
''' Cancel leaves the voice unchanged.
''' </summary>
Public Class frmRandomVoiceEdit

    Public Property ActiveVoice As ATCVoice

    Private Sub frmRandomVoiceEdit_Load(sender As Object, e As EventArgs) Handles Me.Load
        cbVoiceName.Items.Clear()
        Try
            For Each v As String In GetInstalledVoiceNames()
                cbVoiceName.Items.Add(v)
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
        If ActiveVoice Is Nothing Then ActiveVoice = New ATCVoice With {.Name = "", .VoiceRate = 0, .VoiceVolume = 75}
        txtName.Text = ActiveVoice.Name
        cbVoiceName.Text = ActiveVoice.VoiceName
        numRate.Value = Math.Max(numRate.Minimum, Math.Min(numRate.Maximum, CDec(ActiveVoice.VoiceRate)))
        numVolume.Value = Math.Max(numVolume.Minimum, Math.Min(numVolume.Maximum, CDec(ActiveVoice.VoiceVolume)))
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' A voice needs a name and an installed voice to speak with.
        If String.IsNullOrWhiteSpace(txtName.Text) OrElse String.IsNullOrWhiteSpace(cbVoiceName.Text) Then
            Me.DialogResult = DialogResult.None
            Exit Sub
        End If
        ActiveVoice.Name = txtName.Text.Trim
        ActiveVoice.VoiceName = cbVoiceName.Text
        ActiveVoice.VoiceRate = CSng(numRate.Value)
        ActiveVoice.VoiceVolume = CInt(numVolume.Value)
        If gATCVoices IsNot Nothing Then
            If Not gATCVoices.Voices.Contains(ActiveVoice) Then gATCVoices.Voices.Add(ActiveVoice)
            gATCVoices.Save("ATCVoices.xml")
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
