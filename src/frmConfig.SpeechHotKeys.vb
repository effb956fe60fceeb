Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary
Imports FSUIPC
Imports System.Runtime.InteropServices
Imports System.Speech.Synthesis

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created on demand, disposed after each use and rebuilt on the next click.
    ''' </summary>
    Private mfrmJoyBtnSet As frmJoystickButtonSet   ' form for setting joystick buttons
    ''' <summary>
    ''' Created once and reused by every set hot key button. ShowDialog hides rather than disposes
    ''' it, so the same instance can be shown again.
    ''' </summary>
    Private mfrmHotKeySet As frmHotKeySet           ' form for setting keystrokes

    Private Sub btnClearMiniJoystick_Click(sender As Object, e As EventArgs) Handles btnClearMiniJoystick.Click
        ' clear the mini joystick button - setting num to -1 disables joystick button handling
        gMiniBtnNum = -1
        ' -1 is the "no button" value and is stored as the string "-1".
        gAppDataMgr.SetValue(My.Resources.MiniBtnNum, CStr(-1), True)     ' written as a string
        gMiniJoyNum = -1                    ' clear the Mini joystick number too
        gAppDataMgr.SetValue(My.Resources.MiniJoyNum, CStr(-1), True)     ' written as a string
        gMiniJoyName = ""       ' clear the Mini joystick name
        gAppDataMgr.SetValue(My.Resources.MiniJoyName, "", True)
        chkMiniJoystickBtnEnabled.Checked = False    ' Uncheck the Mini joystick enabled checkbox
        gAppDataMgr.SetBooleanValue(My.Resources.ChkMiniJoyBtnEnabled, False, True)
        gMiniJoystickBtnEnabled = False
        lblMinJoyName.Text = gcNone     ' reset the label on this form
        lblMinJoyBtnNum.Text = gcNotAvail   ' clear the label on this form that shows the min joystick button assigned to control the Min-joystick
    End Sub

    ''' <summary>
    ''' Refreshes the Say It controls from the globals after a set dialog returns OK.
    ''' </summary>
    Private Sub InitSayItInfo()
        ' set the state of the control checkboxes and labels based on the gSayIt variables
        chkSayItHotKeyEnabled.Checked = gSayItHotKeyEnabled
        ' Setting Checked here can raise CheckedChanged, which saves the flag and activates or
        ' deactivates the key in gSim.
        chkSayItJoystickBtnEnabled.Checked = gSayItJoystickBtnEnabled
        ' When the joystick button is disabled, the device name label keeps whatever it last
        ' showed. Only the button number is reset.
        If gSayItJoystickBtnEnabled Then     ' if we're using a joystick button
            lblSayItJoystickDeviceName.Text = gSayItJoyName
            lblSayItButtonNumber.Text = CStr(gSayItBtnNum)
        Else
            lblSayItButtonNumber.Text = gcNotAvail
        End If
        If gSayItHotKeyEnabled Then ' if we're using a hot key
            ' frmHotKeySet stores Ctrl, Alt and Shift as RButton, LButton and MButton (2, 1, 4).
            Select Case gSayItKeyMod    ' show modifier followed by Key
                Case System.Windows.Forms.Keys.RButton
                    LblSayItHotKey.Text = "Ctrl-" & gSayItKeyCode.ToString
                Case System.Windows.Forms.Keys.LButton
                    LblSayItHotKey.Text = "Alt-" & gSayItKeyCode.ToString
                Case System.Windows.Forms.Keys.MButton
                    LblSayItHotKey.Text = "Shift-" & gSayItKeyCode.ToString
                Case Else   ' if no modifier show only the Key
                    LblSayItHotKey.Text = gSayItKeyCode.ToString
            End Select
        Else
            LblSayItHotKey.Text = gcNotAvail
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the Play Chatter controls from the globals after a set dialog returns OK.
    ''' </summary>
    Private Sub InitPlayChatterInfo()
        ' set the state of the control checkboxes and labels based on the gPlayChatter variables
        chkPlayChatterHotKeyEnabled.Checked = gPlayChatterHotKeyEnabled
        If gPlayChatterHotKeyEnabled Then ' if we're using a hot key
            Select Case gPlayChatterKeyMod    ' show modifier followed by Key
                Case System.Windows.Forms.Keys.RButton
                    LblPlayChatterHotKey.Text = "Ctrl-" & gPlayChatterKeyCode.ToString
                Case System.Windows.Forms.Keys.LButton
                    LblPlayChatterHotKey.Text = "Alt-" & gPlayChatterKeyCode.ToString
                Case System.Windows.Forms.Keys.MButton
                    LblPlayChatterHotKey.Text = "Shift-" & gPlayChatterKeyCode.ToString
                Case Else   ' if no modifier show only the Key
                    LblPlayChatterHotKey.Text = gPlayChatterKeyCode.ToString
            End Select
        Else
            LblPlayChatterHotKey.Text = gcNotAvail
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the Speech Assistant controls from the globals after a set dialog returns OK.
    ''' </summary>
    Private Sub InitSpchAsstInfo()
        ' set the state of the control checkboxes and labels based on the gSpchAsst hotkey variables
        chkSpchAsstHotKeyEnabled.Checked = gSpchAsstHotKeyEnabled
        If gSpchAsstHotKeyEnabled Then ' if we're using a hot key
            Select Case gSpchAsstKeyMod    ' show modifier followed by Key
                Case System.Windows.Forms.Keys.RButton
                    lblSpchAsstHotKey.Text = "Ctrl-" & gSpchAsstKeyCode.ToString
                Case System.Windows.Forms.Keys.LButton
                    lblSpchAsstHotKey.Text = "Alt-" & gSpchAsstKeyCode.ToString
                Case System.Windows.Forms.Keys.MButton
                    lblSpchAsstHotKey.Text = "Shift-" & gSpchAsstKeyCode.ToString
                Case Else   ' if no modifier show only the Key
                    lblSpchAsstHotKey.Text = gSpchAsstKeyCode.ToString
            End Select
        Else
            lblSpchAsstHotKey.Text = gcNotAvail
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the Speech Output controls from the globals after a set dialog returns OK.
    ''' </summary>
    Private Sub InitSpeechOutputInfo()
        ' set the state of the control checkboxes and labels based on the gSpeechOutput hotkey variables
        chkSpeechOutputHotKeyEnabled.Checked = gSpeechOutputHotKeyEnabled
        If gSpeechOutputHotKeyEnabled Then ' if we're using a hot key
            Select Case gSpeechOutputKeyMod    ' show modifier followed by Key
                Case ModifierKeys.Control
                    lblSpeechOutputHotKey.Text = "Ctrl-" & gSpeechOutputKeyCode.ToString
                Case ModifierKeys.Alt
                    lblSpeechOutputHotKey.Text = "Alt-" & gSpeechOutputKeyCode.ToString
                Case ModifierKeys.Shift
                    lblSpeechOutputHotKey.Text = "Shift-" & gSpeechOutputKeyCode.ToString
                Case Else   ' if no modifier show only the Key
                    lblSpeechOutputHotKey.Text = gSpeechOutputKeyCode.ToString
            End Select
        Else
            lblSpeechOutputHotKey.Text = gcNotAvail
        End If
    End Sub

    Private Sub btnRefreshSpeechOutputDevices_Click(sender As Object, e As EventArgs) Handles btnRefreshSpeechOutputDevices.Click
        ' refresh button to force an updated list of audio output devices
        cbSpeechOutputDevice.DataSource = modGlobalSpeech.SpeechOutputDeviceNames
        ' Must follow the DataSource assignment, because rebinding the list resets the selection.
        cbSpeechOutputDevice.SelectedItem = gSpeechOutputDeviceName
    End Sub

    Private Sub btnClearSayItJoyBtn_Click(sender As Object, e As EventArgs) Handles btnClearSayItJoyBtn.Click
        ' -1 means no joystick or button is assigned. Both values are reset together so neither is
        ' left pointing at an old device.
        gSayItJoyNum = -1       ' clear the Joystick number for Say It! button
        gSayItBtnNum = -1       ' clear the Joystick button number for Say It! button
        gAppDataMgr.SetValue(My.Resources.SayItJoyNum, CStr(-1), True)     ' written as a string
        gAppDataMgr.SetValue(My.Resources.SayItBtnNum, CStr(-1), True)     ' written as a string
        gSayItJoyName = ""       ' clear the Joystick name
        gAppDataMgr.SetValue(My.Resources.SayItJoyName, "", True)
        chkSayItJoystickBtnEnabled.Checked = False    ' Uncheck the joystick enabled checkbox
        gAppDataMgr.SetBooleanValue(My.Resources.chkSayItJoyBtnEnabled, False, True)
        gSayItJoystickBtnEnabled = False
        lblSayItJoystickDeviceName.Text = gcNone      ' reset the label on this form
        lblSayItButtonNumber.Text = gcNone            ' clear the label on this form that shows the joystick button assigned to Say It!
    End Sub

    Private Sub btnClearSayItHotKey_Click(sender As Object, e As EventArgs) Handles btnClearSayItHotKey.Click
        gSayItKeyCode = Keys.None           ' clear the Keycode
        gSayItKeyMod = Keys.None            ' clear the modifier
        gAppDataMgr.SetValue(My.Resources.SayItKeyName, "", True)
        ' Stored as "0", which the set handlers read back through Val as no key.
        gAppDataMgr.SetValue(My.Resources.SayItKeyCode, CStr(0), True)     ' 0 to clear
        gAppDataMgr.SetValue(My.Resources.SayItKeyMod, CStr(0), True)     ' 0 to clear
        gAppDataMgr.SetBooleanValue(My.Resources.ChkSayItHotKeyEnabled, False, True)
        ' Unchecking raises chkSayItHotKeyEnabled_CheckedChanged, which saves False again and
        ' deactivates the key in gSim when gSim exists.
        chkSayItHotKeyEnabled.Checked = False          ' Uncheck the Hotkey enabled button
        gSayItHotKeyEnabled = False
        LblSayItHotKey.Text = gcNone      ' clear the text for sayItHotKey
    End Sub

    Private Sub btnSetSpeechAsstHotKey_Click(sender As Object, e As EventArgs) Handles btnSetSpeechAsstHotKey.Click
        If mfrmHotKeySet Is Nothing Then    ' create the sub-form if it's not already created
            mfrmHotKeySet = New frmHotKeySet
        End If
        ' TargetName selects which action's settings the dialog writes.
        mfrmHotKeySet.TargetName = My.Resources.cmbTargetNameSpchAsst
        mfrmHotKeySet.TopMost = True   ' set the form to be on top
        ' The dialog writes the new key into the stored settings under the resource named by
        ' TargetName. Enabling below is then decided by reading SpchAsstKeyCode back from storage,
        ' not from the dialog.
        gSim.mSpchAsstKey.ClearHotKeyRegistrations()      ' have to clear it otherwise the form won't see any pressed key!
        If mfrmHotKeySet.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Val returns 0 for an empty or non-numeric string. So a missing entry (default "") or
            ' one cleared to "0" both count as no key assigned.
            If Val(gAppDataMgr.GetValue(My.Resources.SpchAsstKeyCode, "")) <> 0 Then     ' if there is a KeyCode type of assignment
                gSpchAsstHotKeyEnabled = True      ' then we've set the hot key
            Else
                gSpchAsstHotKeyEnabled = False        ' otherwise it wasn't set so turn it off
            End If
            ' The enabled flag is saved only when the dialog returns OK. Cancel leaves the stored
            ' flag as it was.
            gAppDataMgr.SetBooleanValue(My.Resources.ChkSpchAsstHotKeyEnabled, gSpchAsstHotKeyEnabled, True)
            If gSpchAsstHotKeyEnabled AndAlso chkSpchAsstHotKeyEnabled.Checked Then gSim.InitSpchAsstKey() ' no CheckedChanged follows, so register the key here
            ' Setting Checked raises CheckedChanged only when the value changes. That handler
            ' saves the flag again and activates or deactivates the Speech Assistant key in gSim.
            InitSpchAsstInfo()
        ElseIf gSpchAsstHotKeyEnabled Then
            gSim.InitSpchAsstKey()      ' register the old key again
        End If
    End Sub

    Private Sub btnClearSpeechAsstHotKey_Click(sender As Object, e As EventArgs) Handles btnClearSpeechAsstHotKey.Click
        gSpchAsstKeyCode = Keys.None           ' clear the Keycode
        gSpchAsstKeyMod = Keys.None            ' clear the modifier
        gAppDataMgr.SetValue(My.Resources.SpchAsstKeyName, "", True)              ' written as a string
        ' Stored as "0", which the set handlers read back through Val as no key.
        gAppDataMgr.SetValue(My.Resources.SpchAsstKeyCode, CStr(0), True)          ' zero to clear
        gAppDataMgr.SetValue(My.Resources.SpchAsstKeyMod, CStr(0), True)          ' zero to clear
        gAppDataMgr.SetBooleanValue(My.Resources.ChkSpchAsstHotKeyEnabled, False, True)
        ' Unchecking raises chkSpchAsstHotKeyEnabled_CheckedChanged, which saves False again and
        ' deactivates the key in gSim when gSim exists.
        chkSpchAsstHotKeyEnabled.Checked = False          ' Uncheck the Hotkey enabled button
        gSpchAsstHotKeyEnabled = False
        lblSpchAsstHotKey.Text = gcNone      ' clear the text for SpchAsstHotKey
    End Sub

    Private Sub btnSetSpeechOutputHotKey_Click(sender As Object, e As EventArgs) Handles btnSetSpeechOutputHotKey.Click
        If mfrmHotKeySet Is Nothing Then    ' create the sub-form if it's not already created
            mfrmHotKeySet = New frmHotKeySet
        End If
        mfrmHotKeySet.TargetName = My.Resources.cmbTargetNameSpeechOutput
        mfrmHotKeySet.TopMost = True   ' set the form to be on top
        ' This clears the speech output key held by this form, not one reached through gSim as the
        ' other hot keys are.
        mSpeechOutputKey.ClearHotKeyRegistrations()      ' have to clear it otherwise the form won't see any pressed key!
        If mfrmHotKeySet.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Same test as the other set handlers: Val("") and Val("0") are both 0, so only a
            ' nonzero stored key code enables the hot key.
            If Val(gAppDataMgr.GetValue(My.Resources.SpeechOutputKeyCode, "")) <> 0 Then    ' were we able to set a new hot key?
                gSpeechOutputHotKeyEnabled = True      ' then enable it
            Else
                gSpeechOutputHotKeyEnabled = False     ' it wasn't set, turn if off
            End If
            gAppDataMgr.SetBooleanValue(My.Resources.ChkSpeechOutputHotKeyEnabled, gSpeechOutputHotKeyEnabled, True)
            InitSpeechOutputInfo()                      ' fill in relevant info
        Else
            ' Registrations were cleared before the dialog opened. On cancel the stored key is
            ' registered again.
            InitSpeechOutputKey()       ' if we failed re-do the old key
        End If
    End Sub

    Private Sub btnSpeechOutputHotKeyClear_Click(sender As Object, e As EventArgs) Handles btnSpeechOutputHotKeyClear.Click
        ' Clear the SpeechOutput hotkey associations saved earlier
        gSpeechOutputKeyCode = Keys.None           ' clear the Keycode
        gSpeechOutputKeyMod = ModifierKeys.None            ' clear the modifier
        gAppDataMgr.SetValue(My.Resources.SpeechOutputKeyName, "", True)      ' written as a string
        ' Keys.None is 0, so this stores "0", the same cleared value the other clear handlers
        ' write.
        gAppDataMgr.SetValue(My.Resources.SpeechOutputKeyCode, CStr(Keys.None), True)     ' written as a string
        gAppDataMgr.SetValue(My.Resources.SpeechOutputKeyMod, CStr(0), True)     ' written as a string
        gAppDataMgr.SetBooleanValue(My.Resources.ChkSpeechOutputHotKeyEnabled, False, True)
        ' Unchecking raises chkSpeechOutputHotKeyEnabled_CheckedChanged, which saves False again
        ' and deactivates the key in gSim when gSim exists.
        chkSpeechOutputHotKeyEnabled.Checked = False          ' Uncheck the Hotkey enabled button
        gSpeechOutputHotKeyEnabled = False
        lblSpeechOutputHotKey.Text = gcNone      ' clear the text for SpeechOutputHotKey
    End Sub

    Private Sub chkSpchAsstHotKeyEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkSpchAsstHotKeyEnabled.CheckedChanged
        gSpchAsstHotKeyEnabled = chkSpchAsstHotKeyEnabled.Checked
        gAppDataMgr.SetBooleanValue(My.Resources.ChkSpchAsstHotKeyEnabled, gSpchAsstHotKeyEnabled, True)       ' save this setting
        ' if the app is running (strange if it's not!) then enable or disable it for SpchAsstHotKey
        If gSpchAsstHotKeyEnabled Then
            ' When gSim is Nothing only the saved flag changes. No key is registered or removed.
            If gSim IsNot Nothing Then gSim.InitSpchAsstKey()
        Else
            If gSim IsNot Nothing Then gSim.DeactivateSpchAsstKey()
        End If
    End Sub

    Private Sub chkSpeechOutputHotKeyEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkSpeechOutputHotKeyEnabled.CheckedChanged
        gSpeechOutputHotKeyEnabled = chkSpeechOutputHotKeyEnabled.Checked
        gAppDataMgr.SetBooleanValue(My.Resources.ChkSpeechOutputHotKeyEnabled, gSpeechOutputHotKeyEnabled, True)       ' save this setting
        ' if the app is running (strange if it's not!) then enable or disable it for SpeechOutputHotKey
        If gSpeechOutputHotKeyEnabled Then
            ' When gSim is Nothing only the saved flag changes. No key is registered or removed.
            If gSim IsNot Nothing Then gSim.InitSpeechOutputKey()
        Else
            If gSim IsNot Nothing Then gSim.DeactivateSpeechOutputKey()
        End If
    End Sub

    Private Sub btnSetSayItHotKey_Click(sender As Object, e As EventArgs) Handles btnSetSayItHotKey.Click
        If mfrmHotKeySet Is Nothing Then    ' create the sub-form if it's not already created
            mfrmHotKeySet = New frmHotKeySet
        End If
        mfrmHotKeySet.TargetName = My.Resources.cmbTargetNameSayIt
        mfrmHotKeySet.TopMost = True   ' set the form to be on top
        gSim.mSayItKey.ClearHotKeyRegistrations()      ' have to clear it otherwise the form won't see any pressed key!
        If mfrmHotKeySet.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If Val(gAppDataMgr.GetValue(My.Resources.SayItKeyCode, "")) <> 0 Then     ' if there is a KeyCode type of assignment
                gSayItHotKeyEnabled = True      ' then we've set the hot key
            Else
                gSayItHotKeyEnabled = False        ' otherwise it wasn't set so turn it off
            End If
            ' The enabled flag is saved only when the dialog returns OK. Cancel leaves the stored
            ' flag as it was.
            gAppDataMgr.SetBooleanValue(My.Resources.ChkSayItHotKeyEnabled, gSayItHotKeyEnabled, True)
            If gSayItHotKeyEnabled AndAlso chkSayItHotKeyEnabled.Checked Then gSim.InitSayItKey() ' no CheckedChanged follows, so register the key here
            InitSayItInfo()
        ElseIf gSayItHotKeyEnabled Then
            gSim.InitSayItKey()      ' register the old key again
        End If
    End Sub

    Private Sub btnSetSayItButton_Click(sender As Object, e As EventArgs) Handles btnSetSayItButton.Click
        ' create a form to get joystick button press
        If mfrmJoyBtnSet Is Nothing OrElse mfrmJoyBtnSet.IsDisposed Then
            mfrmJoyBtnSet = New frmJoystickButtonSet
        End If
        mfrmJoyBtnSet.TargetName = My.Resources.mSayIt
        mfrmJoyBtnSet.TopMost = True
        ' The joystick dialog stores its own settings. On OK the labels are refreshed from the
        ' globals.
        If mfrmJoyBtnSet.ShowDialog() = DialogResult.OK Then
            InitSayItInfo() ' set the text box, etc.
        End If
        ' ShowDialog only hides the form on close, so it is disposed here explicitly. This runs on
        ' both OK and cancel.
        mfrmJoyBtnSet.Dispose()     ' free the resources
    End Sub

    Private Sub chkSayItHotKeyEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkSayItHotKeyEnabled.CheckedChanged
        gSayItHotKeyEnabled = chkSayItHotKeyEnabled.Checked
        gAppDataMgr.SetBooleanValue(My.Resources.ChkSayItHotKeyEnabled, gSayItHotKeyEnabled, True)       ' save this setting
        ' if the app is running (strange if it's not!) then enable or disable it for SayItHotKey
        If gSayItHotKeyEnabled Then
            ' When gSim is Nothing only the saved flag changes. No key is registered or removed.
            If gSim IsNot Nothing Then gSim.InitSayItKey()
        Else
            If gSim IsNot Nothing Then gSim.DeactivateSayItKey()
        End If
    End Sub

    Private Sub btnSetPlayChatterHotKey_Click(sender As Object, e As EventArgs) Handles btnSetPlayChatterHotKey.Click
        If mfrmHotKeySet Is Nothing Then    ' create the sub-form if it's not already created
            mfrmHotKeySet = New frmHotKeySet
        End If
        mfrmHotKeySet.TargetName = My.Resources.mPlayChatter         ' set hot key for this action
        mfrmHotKeySet.TopMost = True   ' set the form to be on top
        gSim.mPlayChatterKey.ClearHotKeyRegistrations()      ' have to clear it otherwise the form won't see any pressed key!
        If mfrmHotKeySet.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If Val(gAppDataMgr.GetValue(My.Resources.PlayChatterKeyCode, "")) <> 0 Then     ' if there is a KeyCode type of assignment
                gPlayChatterHotKeyEnabled = True      ' then we've set the hot key
            Else
                gPlayChatterHotKeyEnabled = False        ' otherwise it wasn't set so turn it off
            End If
            ' The enabled flag is saved only when the dialog returns OK. Cancel leaves the stored
            ' flag as it was.
            gAppDataMgr.SetBooleanValue(My.Resources.ChkPlayChatterHotKeyEnabled, gPlayChatterHotKeyEnabled, True)
            If gPlayChatterHotKeyEnabled AndAlso chkPlayChatterHotKeyEnabled.Checked Then gSim.InitPlayChatterKey() ' no CheckedChanged follows, so register the key here
            InitPlayChatterInfo()
        ElseIf gPlayChatterHotKeyEnabled Then
            gSim.InitPlayChatterKey()      ' register the old key again
        End If
    End Sub

    Private Sub btnClearPlayChatterHotKey_Click(sender As Object, e As EventArgs) Handles btnClearPlayChatterHotKey.Click
        gPlayChatterKeyCode = Keys.None           ' clear the Keycode
        gPlayChatterKeyMod = Keys.None            ' clear the modifier
        gAppDataMgr.SetValue(My.Resources.PlayChatterKeyName, "", True)
        ' Stored as "0", which the set handlers read back through Val as no key.
        gAppDataMgr.SetValue(My.Resources.PlayChatterKeyCode, CStr(0), True)     ' 0 to clear
        gAppDataMgr.SetValue(My.Resources.PlayChatterKeyMod, CStr(0), True)     ' 0 to clear
        gAppDataMgr.SetBooleanValue(My.Resources.ChkPlayChatterHotKeyEnabled, False, True)
        chkPlayChatterHotKeyEnabled.Checked = False          ' Uncheck the Hotkey enabled button
        gPlayChatterHotKeyEnabled = False
        LblPlayChatterHotKey.Text = gcNone      ' clear the text for PlayChatterHotKey
    End Sub

End Class
