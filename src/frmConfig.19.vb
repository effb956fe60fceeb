Partial Public Class frmConfig

    ''' <summary>
    ''' The copilot-respond-to-radio key or joystick button was pressed while the settings window is
    ''' open: the Copilot Responds To Radio option is switched (its CheckedChanged saves it).
    ''' </summary>
    Private Sub CopilotRespondToRadioBtn_Checked(sender As Object, e As EventArgs)
        If chkCopilotRespondsToRadio.InvokeRequired Then
            chkCopilotRespondsToRadio.Invoke(New Action(Sub() chkCopilotRespondsToRadio.Checked = Not chkCopilotRespondsToRadio.Checked))
        Else
            chkCopilotRespondsToRadio.Checked = Not chkCopilotRespondsToRadio.Checked
        End If
    End Sub

End Class
