''' <summary>
''' The speech assistant as a separate window (the main window's docked assistant panel is the
''' other form). The main window sizes and places it and restores its three splitters (splitMain,
''' splitPhrases, splitPhraseBuilder) from the saved layout; a distance of 0 collapses a pane.
''' Closing only hides it, so the main window can show it again.
''' </summary>
Public Class frmSpeechAssistant

    Private Sub frmSpeechAssistant_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
