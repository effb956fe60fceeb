Partial Public Class frmConfig

    ''' <summary>
    ''' The copilot-respond-to-radio key or joystick button was pressed while the settings window is
    ''' open: the main window has switched the Copilot Responds To Radio option, and the box follows
    ''' it (its CheckedChanged applies the option's rules).
    ''' </summary>
    Private Sub CopilotRespondToRadioBtn_Checked(sender As Object, e As EventArgs)
        If chkCopilotRespondsToRadio.InvokeRequired Then
            chkCopilotRespondsToRadio.Invoke(New Action(Sub() chkCopilotRespondsToRadio.Checked = gCopilotRespondsToRadio))
        Else
            chkCopilotRespondsToRadio.Checked = gCopilotRespondsToRadio
        End If
    End Sub

End Class
