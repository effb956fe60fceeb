' Lets the user bind one joystick device and one button to one of five actions chosen by
' TargetName: PTT, Mini-commands, SayIt, Transponder or RespondToRadio. When the form becomes
' visible it lists the DirectInput devices from the simJoystick object, preselects the saved
' device and shows the saved button. The user then picks a device and either presses a button on
' it, which arrives through the ButtonPressed event, or types a number. mActiveDevice and
' mButtonValue hold the choice until Set copies it into the shared globals, saves each value
' through gAppDataMgr and reinitialises joystick handling; TargetName must be set before the form
' is shown, because both loading and saving branch on it.
Imports P2A2021.modSimGlobal
Imports P2A2021.modP2AEventGlobal
Imports P2A2021.modP2ADataGlobal
Imports System.Diagnostics
Public Class frmJoystickButtonSet

    ''' <summary>
    ''' Supplies the device list and the button events; its Devices order is also the combo box
    ''' order, so one index addresses both.
    ''' </summary>
    Private WithEvents mJoystk As New simJoystick    'joystick object

    ''' <summary>
    ''' Index of the chosen device in mJoystk.Devices and cbJoystick, or -1 when nothing is
    ''' selected; only the combo box change handler assigns it.
    ''' </summary>
    Private mActiveDevice As Integer
    ''' <summary>
    ''' Button number to save: seeded from the saved global when loading, then replaced by a pressed
    ''' button or a typed number.
    ''' </summary>
    Private mButtonValue As Integer
    Private mTargetName As String

    ''' <summary>
    ''' Sets a label's text from any thread; off the UI thread it re-enters itself through Invoke,
    ''' so the assignment runs on the thread that owns the label.
    ''' </summary>
    Private Sub _setLabel(txt As String, lbl As Label) 'string
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If lbl.InvokeRequired Then
            Dim d As New SetlabelCallback(AddressOf _setLabel)
            ' The object array must follow the delegate's parameter order, text first and label
            ' second.
            lbl.Invoke(d, New Object() {txt, lbl})
        Else
            lbl.Text = txt
        End If
    End Sub
    Private Delegate Sub SetlabelCallback(ByVal txt As String, ByVal lbl As Label)

    ''' <summary>
    ''' Same marshalling as _setLabel but for text boxes, so ButtonPressed can write the button
    ''' number here whatever thread raises it.
    ''' </summary>
    Private Sub setTextBox(ByVal txtBox As TextBox, ByVal txt As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If txtBox.InvokeRequired Then
            Dim d As New SetTextBoxCallback(AddressOf setTextBox)
            ' Here the text box comes first in the array, matching SetTextBoxCallback.
            txtBox.Invoke(d, New Object() {txtBox, txt})
        Else
            txtBox.Text = txt
        End If
    End Sub
    Private Delegate Sub SetTextBoxCallback(ByVal txtBox As TextBox, ByVal txt As String)

    ''' <summary>
    ''' Rebuilds the device list and restores the saved binding for TargetName. Assigning
    ''' SelectedIndex raises SelectedIndexChanged when the index changes, so the handler below also
    ''' updates mActiveDevice and the joystick's active device.
    ''' </summary>
    Private Sub LoadJoystickNames()
        Dim dev As SharpDX.DirectInput.DeviceInstance

        cbJoystick.Items.Clear()

        'Loop through the available devices to get those
        'that are flight sticks
        For Each dev In mJoystk.Devices
            ' Each entry is the instance name plus the device type name, so a gamepad named Pad
            ' shows as "Pad (Gamepad)"; entries are added in Devices order, so list positions
            ' match device indices.
            cbJoystick.Items.Add(dev.InstanceName & " (" & System.Enum.GetName(GetType(SharpDX.DirectInput.DeviceType), dev.Type) & ")")
        Next

        ' A TargetName matching none of the cases leaves the list unselected and the button box
        ' unchanged.
        Select Case TargetName
            Case "PTT"
                ' PTT and RespondToRadio show the stored number as is, even -1; the other three
                ' targets show "----" for any number below 0.
                Call setTextBox(Me.txtJoyBtnNumber, CStr(gPTTBtnNum))
                'show the current device
                Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceGuid = gPTTJoyGuid)
                ' Lookup is by GUID first; FindIndex returns -1 when no device has it, which
                ' leaves no selection, and only then is the saved instance name tried. For
                ' example, if the GUID is gone but the name matches the third device, index 2 is
                ' selected and gPTTJoyNum becomes 2.
                If Me.cbJoystick.SelectedItem Is Nothing Then
                    If Not String.IsNullOrEmpty(gPTTJoyName) Then
                        Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceName = gPTTJoyName)
                    End If
                End If
                mButtonValue = gPTTBtnNum
                ' The device number is taken from whatever selection resulted, -1 included, so the
                ' global follows the current device list rather than the saved number.
                gPTTJoyNum = CShort(Me.cbJoystick.SelectedIndex)
                mJoystk.ActiveDeviceIndex = gPTTJoyNum
            ' Mini-commands, SayIt and Transponder use the same GUID-then-name lookup as PTT.
            Case "Mini-commands"
                If gMiniBtnNum > -1 Then
                    Call setTextBox(Me.txtJoyBtnNumber, CStr(gMiniBtnNum))
                Else
                    Call setTextBox(Me.txtJoyBtnNumber, "----")
                End If
                'show the current device
                Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceGuid = gMiniJoyGuid)
                If Me.cbJoystick.SelectedItem Is Nothing Then
                    If Not String.IsNullOrEmpty(gMiniJoyName) Then
                        Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceName = gMiniJoyName)
                    End If
                End If
                gMiniJoyNum = CShort(Me.cbJoystick.SelectedIndex)
                mButtonValue = gMiniBtnNum
                mJoystk.ActiveDeviceIndex = gMiniJoyNum
            Case "SayIt"
                If gSayItBtnNum > -1 Then
                    Call setTextBox(Me.txtJoyBtnNumber, CStr(gSayItBtnNum))
                Else
                    Call setTextBox(Me.txtJoyBtnNumber, "----")
                End If
                'show the current device
                Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceGuid = gSayItJoyGuid)
                If Me.cbJoystick.SelectedItem Is Nothing Then
                    If Not String.IsNullOrEmpty(gSayItJoyName) Then
                        Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceName = gSayItJoyName)
                    End If
                End If
                gSayItJoyNum = CShort(Me.cbJoystick.SelectedIndex)
                mButtonValue = gSayItBtnNum
                mJoystk.ActiveDeviceIndex = gSayItJoyNum
            Case "Transponder"
                If gXPDRBtnNum > -1 Then
                    Call setTextBox(Me.txtJoyBtnNumber, CStr(gXPDRBtnNum))
                Else
                    Call setTextBox(Me.txtJoyBtnNumber, "----")
                End If
                'show the current device
                Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceGuid = gXPDRJoyGuid)
                If Me.cbJoystick.SelectedItem Is Nothing Then
                    If Not String.IsNullOrEmpty(gXPDRJoyName) Then
                        Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceName = gXPDRJoyName)
                    End If
                End If
                gXPDRJoyNum = CShort(Me.cbJoystick.SelectedIndex)
                mButtonValue = gXPDRBtnNum
                mJoystk.ActiveDeviceIndex = gXPDRJoyNum
            Case "RespondToRadio"
                Call setTextBox(Me.txtJoyBtnNumber, CStr(gCopilotRespondToRadioBtnNum))
                'show the current device
                Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceGuid = gCopilotRespondToRadioJoyGuid)
                If Me.cbJoystick.SelectedItem Is Nothing Then
                    If Not String.IsNullOrEmpty(gCopilotRespondToRadioJoyName) Then
                        Me.cbJoystick.SelectedIndex = mJoystk.Devices.FindIndex(Function(d As SharpDX.DirectInput.DeviceInstance) d.InstanceName = gCopilotRespondToRadioJoyName)
                    End If
                End If
                mButtonValue = gCopilotRespondToRadioBtnNum
                gCopilotRespondToRadioJoyNum = CShort(Me.cbJoystick.SelectedIndex)
                mJoystk.ActiveDeviceIndex = gCopilotRespondToRadioJoyNum
        End Select

    End Sub

    ''' <summary>
    ''' Keeps mActiveDevice and the joystick's active device in step with the combo box; runs both
    ''' for user picks and for the selections made in LoadJoystickNames.
    ''' </summary>
    Private Sub cbJoystick_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbJoystick.SelectedIndexChanged

        mActiveDevice = Me.cbJoystick.SelectedIndex
        Me.mJoystk.ActiveDeviceIndex = mActiveDevice
    End Sub

    ''' <summary>
    ''' Typed input is read with Val, which keeps leading digits: "12a" gives 12 and an empty box
    ''' gives 0.
    ''' </summary>
    Private Sub txtJoyBtnNumber_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJoyBtnNumber.Validated

        ' "----" marks no button, so mButtonValue keeps the -1 it was loaded with; Val would read it as 0.
        If txtJoyBtnNumber.Text <> "----" Then mButtonValue = Val(txtJoyBtnNumber.Text)

    End Sub

    ''' <summary>
    ''' Closes without touching any global or saved setting; mActiveDevice and mButtonValue are
    ''' discarded.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Commits the choice for TargetName: the device index, its GUID and name, and the button
    ''' number go into the globals and are each written through gAppDataMgr.SetValue. DialogResult
    ''' is OK even when TargetName matches no case.
    ''' </summary>
    Private Sub btnSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSet.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        'global variables to hold joystick device number and button number
        Select Case TargetName
            Case "PTT"
                gPTTJoyNum = mActiveDevice
                ' NameOf turns the variable into its own key, so gPTTJoyNum is saved under
                ' "gPTTJoyNum"; renaming the global changes the saved key.
                gAppDataMgr.SetValue(NameOf(gPTTJoyNum), CStr(mActiveDevice), True)
                ' The index is checked against the combo count, which was built from Devices; with
                ' no valid device the GUID becomes Guid.Empty and the name "(None)".
                If mActiveDevice > -1 AndAlso mActiveDevice < cbJoystick.Items.Count Then
                    gPTTJoyGuid = mJoystk.Devices(mActiveDevice).InstanceGuid
                    gPTTJoyName = mJoystk.Devices(mActiveDevice).InstanceName
                Else
                    gPTTJoyGuid = Guid.Empty
                    gPTTJoyName = "(None)"
                End If
                gAppDataMgr.SetValue(NameOf(gPTTJoyGuid), gPTTJoyGuid.ToString, True)
                gAppDataMgr.SetValue(NameOf(gPTTJoyName), gPTTJoyName, True)

                ' CShort narrows the Integer for the Short global; a value of -1 stays -1.
                gPTTBtnNum = CShort(mButtonValue)
                gAppDataMgr.SetValue(NameOf(gPTTBtnNum), CStr(mButtonValue), True)
            Case "RespondToRadio"
                gCopilotRespondToRadioJoyNum = mActiveDevice
                ' This target uses literal keys without the g prefix, unlike the NameOf keys of
                ' the other targets.
                gAppDataMgr.SetValue("CopilotRespondToRadioJoyNum", CStr(mActiveDevice), True)

                If mActiveDevice > -1 AndAlso mActiveDevice < cbJoystick.Items.Count Then
                    gCopilotRespondToRadioJoyGuid = mJoystk.Devices(mActiveDevice).InstanceGuid
                    gCopilotRespondToRadioJoyName = mJoystk.Devices(mActiveDevice).InstanceName
                Else
                    gCopilotRespondToRadioJoyGuid = Guid.Empty
                    gCopilotRespondToRadioJoyName = "(None)"
                End If
                gAppDataMgr.SetValue("CopilotRespondToRadioJoyName", gCopilotRespondToRadioJoyName, True)
                gAppDataMgr.SetValue("CopilotRespondToRadioJoyGuid", gCopilotRespondToRadioJoyGuid.ToString, True)

                gCopilotRespondToRadioBtnNum = CShort(mButtonValue)
                gAppDataMgr.SetValue("CopilotRespondToRadioBtnNum", CStr(mButtonValue), True)
                ' Called after the globals are set, so it sees the new binding.
                InitCopilotRespondToRadioJoyStick()

            Case "Mini-commands"
                gMiniJoyNum = mActiveDevice
                gAppDataMgr.SetValue(NameOf(gMiniJoyNum), CStr(mActiveDevice), True)

                If mActiveDevice > -1 AndAlso mActiveDevice < cbJoystick.Items.Count Then
                    gMiniJoyGuid = mJoystk.Devices(mActiveDevice).InstanceGuid
                    gMiniJoyName = mJoystk.Devices(mActiveDevice).InstanceName
                Else
                    gMiniJoyGuid = Guid.Empty
                    gMiniJoyName = "(None)"
                End If
                gAppDataMgr.SetValue(NameOf(gMiniJoyName), gMiniJoyName, True)
                gAppDataMgr.SetValue(NameOf(gMiniJoyGuid), gMiniJoyGuid.ToString, True)

                gMiniBtnNum = CShort(mButtonValue)
                gAppDataMgr.SetValue(NameOf(gMiniBtnNum), CStr(mButtonValue), True)
            Case "SayIt"
                gSayItJoyNum = mActiveDevice
                gAppDataMgr.SetValue(NameOf(gSayItJoyNum), CStr(mActiveDevice), True)

                If mActiveDevice > -1 AndAlso mActiveDevice < cbJoystick.Items.Count Then
                    gSayItJoyGuid = mJoystk.Devices(mActiveDevice).InstanceGuid
                    gSayItJoyName = mJoystk.Devices(mActiveDevice).InstanceName
                Else
                    gSayItJoyGuid = Guid.Empty
                    gSayItJoyName = "(None)"
                End If
                gAppDataMgr.SetValue(NameOf(gSayItJoyName), gSayItJoyName, True)
                gAppDataMgr.SetValue(NameOf(gSayItJoyGuid), gSayItJoyGuid.ToString, True)

                gSayItBtnNum = CShort(mButtonValue)
                gAppDataMgr.SetValue(NameOf(gSayItBtnNum), CStr(mButtonValue), True)
                gSayItJoystickBtnEnabled = True 'since we just made this assignment, use this button
                ' The enabled flag is saved too, so assigning a button turns the SayIt button on.
                gAppDataMgr.SetBooleanValue(NameOf(gSayItJoystickBtnEnabled), True, True)
            Case "Transponder"
                gXPDRJoyNum = mActiveDevice
                gAppDataMgr.SetValue(NameOf(gXPDRJoyNum), CStr(mActiveDevice), True)

                If mActiveDevice > -1 AndAlso mActiveDevice < cbJoystick.Items.Count Then
                    gXPDRJoyGuid = mJoystk.Devices(mActiveDevice).InstanceGuid
                    gXPDRJoyName = mJoystk.Devices(mActiveDevice).InstanceName
                Else
                    gXPDRJoyGuid = Guid.Empty
                    gXPDRJoyName = "(None)"
                End If
                gAppDataMgr.SetValue(NameOf(gXPDRJoyName), gXPDRJoyName, True)
                gAppDataMgr.SetValue(NameOf(gXPDRJoyGuid), gXPDRJoyGuid.ToString, True)

                gXPDRBtnNum = CShort(mButtonValue)
                gAppDataMgr.SetValue(NameOf(gXPDRBtnNum), CStr(mButtonValue), True)
                ' As with SayIt, assigning a button also turns the transponder button on and saves
                ' that flag.
                gXPDRJoystickBtnEnabled = True
                gAppDataMgr.SetBooleanValue(NameOf(gXPDRJoystickBtnEnabled), True, True)

        End Select

        ' Every target ends here: gSim, when it exists, reinitialises joysticks after the globals
        ' change, and then the form closes.
        If Not gSim Is Nothing Then gSim.InitJoyStick()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each showing reloads the device list and the saved binding, so a TargetName changed between
    ''' showings takes effect. gSettingJoystick stays True only while the form is visible.
    ''' </summary>
    Private Sub frmAssignKeys_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        'resource to load joystick names into combo list
        If Me.Visible Then
            Call LoadJoystickNames()
            'disable the joy lib timer (only allow it run if using the transponder callout)
            gSettingJoystick = True
        Else
            gSettingJoystick = False
        End If
    End Sub

    ''' <summary>
    ''' Each press overwrites both the text box and mButtonValue, so the last button pressed before
    ''' Set wins.
    ''' </summary>
    Private Sub mJoystk_ButtonPressed(sender As Object, e As JoystickButtonPressedEventArgs) Handles mJoystk.ButtonPressed
        'This routine reading from the joystick class object
        Call setTextBox(Me.txtJoyBtnNumber, CStr(e.ButtonNumber))
        mButtonValue = e.ButtonNumber
        Trace.WriteLine("Button " & CStr(e.ButtonNumber) & " pressed on " & e.Joystick.Information.InstanceName)

    End Sub

    ''' <summary>
    ''' Chooses which binding the form edits; the value must equal one of the Case labels exactly as
    ''' written, such as "Mini-commands" with its hyphen.
    ''' </summary>
    Public Property TargetName As String
        Get
            Return mTargetName
        End Get
        Set(value As String)
            mTargetName = value
        End Set
    End Property

End Class
