' Event handlers for the configuration form's Controls, Chatter and Misc tabs. Each handler copies
' a control's state into a shared global, then saves it through gAppDataMgr under a ControlStr
' key. Where gSim exists, a handler re-registers or deactivates that object's key bindings, so the
' change takes effect at once. The Set buttons open shared binding dialogs (myFrmBtn, myFrmHK)
' and, on OK, call ShowXPDRControls or ShowMiniControls to rebuild the labels from the globals.
' Hot key registrations are cleared before a hot key dialog opens and are restored after it
' closes.
#Region "Imports"

Imports Microsoft.Win32
Imports System.Management
Imports P2A2021.Extensions
Imports System.Net.Http
Imports System.Web.Script.Serialization
Imports System.Globalization.CultureInfo
#End Region

Partial Public Class frmConfig

#Region "Controls Tab"

#Region "Play Chatter"

    ''' <summary>
    ''' Saves the flag first, then updates gSim's play-chatter key only when gSim exists; with no
    ''' gSim the change is only persisted and takes effect whenever the key is next initialised.
    ''' </summary>
    Private Sub chkPlayChatterHotKeyEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkPlayChatterHotKeyEnabled.CheckedChanged
        modSimGlobal.gPlayChatterHotKeyEnabled = chkPlayChatterHotKeyEnabled.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.PlayChatterHotKeyEnabled, modSimGlobal.gPlayChatterHotKeyEnabled,
                                    True)
        If modSimGlobal.gPlayChatterHotKeyEnabled Then
            If modSimGlobal.gSim IsNot Nothing Then
                modSimGlobal.gSim.InitPlayChatterKey()
            End If
            ' Only the label side is lower-cased, so this matches only if
            ' ControlStr.StrNotAssigned is itself lower case; a match blanks the placeholder text.
            If LblPlayChatterHotKey.Text.ToLower() = ControlStr.StrNotAssigned Then
                LblPlayChatterHotKey.Text = ""
                Exit Sub
            End If
        Else
            ' Disabling removes the live key binding, while the saved assignment is left as it is.
            If modSimGlobal.gSim IsNot Nothing Then
                modSimGlobal.gSim.DeactivatePlayChatterKey()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The focus requirement applies to the say-it, speech-assistant and XPDR keys, so each of the
    ''' three is initialised again to pick up the new setting.
    ''' </summary>
    Private Sub chkHotKeysRequireFocus_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkHotKeysRequireFocus.CheckedChanged
        modSimGlobal.gHotKeysRequireFocus = chkHotKeysRequireFocus.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.HotKeysRequireFocus, modSimGlobal.gHotKeysRequireFocus, True)
        If modSimGlobal.gSim IsNot Nothing Then
            modSimGlobal.gSim.InitSayItKey()
            modSimGlobal.gSim.InitSpchAsstKey()
            modSimGlobal.gSim.InitXPDRKey()
        End If
    End Sub

#Region "Say-It Joystick Button"

    ''' <summary>
    ''' Only the flag is stored here; nothing is registered or released.
    ''' </summary>
    Private Sub chkSayItJoystickBtnEnabled_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkSayItJoystickBtnEnabled.CheckedChanged
        modSimGlobal.gSayItJoystickBtnEnabled = chkSayItJoystickBtnEnabled.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.SayItJoystickBtnEnabled, modSimGlobal.gSayItJoystickBtnEnabled, True)
    End Sub

#End Region

#Region "Toggle on/off Joystick Button binding (XPDR)"

    Private Sub btnXPDRModeButtonSet_Click(sender As Object, e As EventArgs) Handles btnXPDRModeButtonSet.Click
        ' myFrmBtn is disposed at the end of every Set click, so in practice this check builds a
        ' fresh dialog each time.
        If myFrmBtn Is Nothing OrElse myFrmBtn.IsDisposed = True Then
            myFrmBtn = New frmJoystickButtonSet
        End If
        ' TargetName tells the shared dialog which binding it is editing.
        myFrmBtn.TargetName = ControlStr.XPDRFunction
        myFrmBtn.TopMost = True
        Dim tResults As DialogResult = myFrmBtn.ShowDialog
        ' ShowXPDRControls reads only the globals, so after OK the labels show whatever values the
        ' dialog left in them.
        If tResults = DialogResult.OK Then
            ShowXPDRControls()
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here; the
        ' IsDisposed test above then forces a new instance next time.
        myFrmBtn.Dispose()
    End Sub

    ''' <summary>
    ''' Every global is cleared together with its stored value, so a reload gives the same empty
    ''' binding, with -1 marking "no joystick" and "no button".
    ''' </summary>
    Private Sub btnXPDRModeButtonClr_Click(sender As Object, e As EventArgs) Handles btnXPDRModeButtonClr.Click
        gXPDRBtnNum = -1
        gAppDataMgr.SetValue(ControlStr.XPDRJoystickBtnNumber, CStr(-1), True)
        gXPDRJoyNum = -1
        gAppDataMgr.SetValue(ControlStr.XPDRJoystickNumber, CStr(-1), True)
        gXPDRJoyName = ""
        gAppDataMgr.SetValue(ControlStr.XPDRJoystickName, "", True)
        ' Unchecking raises chkXPDRModeButtonEnabled_CheckedChanged only if the box was checked,
        ' so the two lines after it also write the flag for the case where no event fires.
        chkXPDRModeButtonEnabled.Checked = False
        gAppDataMgr.SetBooleanValue(ControlStr.XPDRJoystickBtnEnabled, False, True)
        gXPDRJoystickBtnEnabled = False
        lblXPDRJoystickDeviceName.Text = ControlStr.StrNone
        lblXPDRButtonNumber.Text = ControlStr.StrNone
    End Sub

    Private Sub chkXPDRModeButtonEnabled_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkXPDRModeButtonEnabled.CheckedChanged
        modSimGlobal.gXPDRJoystickBtnEnabled = chkXPDRModeButtonEnabled.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.XPDRJoystickBtnEnabled, modSimGlobal.gXPDRJoystickBtnEnabled, True)
    End Sub

#End Region

#Region "Toggle on/off Hot Key (XPDR)"

    ''' <summary>
    ''' Unlike myFrmBtn, myFrmHK is never disposed here, so one instance is reused for every hot key
    ''' target.
    ''' </summary>
    Private Sub btnXPDRModeKeySet_Click(sender As Object, e As EventArgs) Handles btnXPDRModeKeySet.Click
        If myFrmHK Is Nothing Then
            myFrmHK = New frmHotKeySet
        End If
        myFrmHK.TargetName = ControlStr.XPDRHotKeyFunction
        myFrmHK.TopMost = True
        ' The current XPDR registration is released while the dialog is open, and it is restored
        ' by the InitXPDRKey call at the end.
        If modSimGlobal.gSim IsNot Nothing Then
            modSimGlobal.gSim.mXPDRKey.ClearHotKeyRegistrations()
        End If
        Dim tResults As DialogResult = myFrmHK.ShowDialog()
        If tResults = DialogResult.OK Then
            ' Val turns the stored text into a number: "65" gives 65 and enables the key, while ""
            ' or "0" gives 0 and disables it.
            If Val(gAppDataMgr.GetValue(ControlStr.XPDRHotKeyValue, "")) <> 0 Then
                modSimGlobal.gXPDRHotKeyEnabled = True
            Else
                modSimGlobal.gXPDRHotKeyEnabled = False
            End If
            ' This sets chkXPDRModeKeyEnabled from the new flag; if the box changes, its
            ' CheckedChanged handler saves the flag and calls InitXPDRKey or DeactivateXPDRKey.
            ShowXPDRControls()
        End If
        ' This runs after both OK and Cancel, so a cancelled dialog puts back the previous key as
        ' long as the hot key is still enabled.
        If modSimGlobal.gXPDRHotKeyEnabled AndAlso modSimGlobal.gSim IsNot Nothing Then
            modSimGlobal.gSim.InitXPDRKey()
        End If
    End Sub

    ''' <summary>
    ''' The value is stored as "0" rather than left empty; either way Val returns 0, so a later Set
    ''' reads it as unassigned.
    ''' </summary>
    Private Sub btnXPDRModeKeyClr_Click(sender As Object, e As EventArgs) Handles btnXPDRModeKeyClr.Click
        gXPDRKeyCode = Keys.None
        gXPDRKeyMod = Keys.None
        gAppDataMgr.SetValue(ControlStr.XPDRHotKeyName, "", True)
        gAppDataMgr.SetValue(ControlStr.XPDRHotKeyValue, CStr(0), True)
        gAppDataMgr.SetValue(ControlStr.XPDRHotKeyModifier, CStr(0), True)
        gAppDataMgr.SetBooleanValue(ControlStr.XPDRHotKeyEnabled, False, True)
        ' If the box was checked, unchecking it raises chkXPDRModeKeyEnabled_CheckedChanged, which
        ' calls DeactivateXPDRKey on gSim.
        chkXPDRModeKeyEnabled.Checked = False
        gXPDRHotKeyEnabled = False
        LblXPDRHotKey.Text = ControlStr.StrNone
    End Sub

    Private Sub chkXPDRModeKeyEnabled_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkXPDRModeKeyEnabled.CheckedChanged
        modSimGlobal.gXPDRHotKeyEnabled = chkXPDRModeKeyEnabled.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.XPDRHotKeyEnabled, modSimGlobal.gXPDRHotKeyEnabled, True)
        ' Turning the key on registers it on gSim, and turning it off removes it; with no gSim
        ' only the saved flag changes.
        If modSimGlobal.gXPDRHotKeyEnabled Then
            If modSimGlobal.gSim IsNot Nothing Then
                modSimGlobal.gSim.InitXPDRKey()
            End If
        Else
            If modSimGlobal.gSim IsNot Nothing Then
                modSimGlobal.gSim.DeactivateXPDRKey()
            End If
        End If
    End Sub

#End Region

#Region "Show/Hide XPDR"

    ''' <summary>
    ''' Setting Checked raises each box's CheckedChanged handler when the value differs, so
    ''' refreshing the view can also save flags and register or release the XPDR key.
    ''' </summary>
    Private Sub ShowXPDRControls()
        chkXPDRModeKeyEnabled.Checked = modSimGlobal.gXPDRHotKeyEnabled
        chkXPDRModeButtonEnabled.Checked = modSimGlobal.gXPDRJoystickBtnEnabled
        If modSimGlobal.gXPDRJoystickBtnEnabled Then
            lblXPDRJoystickDeviceName.Text = modSimGlobal.gXPDRJoyName
            ' The button number is shown as plain digits; for example, button 3 appears as "3".
            lblXPDRButtonNumber.Text = CStr(modSimGlobal.gXPDRBtnNum)
        Else
            lblXPDRButtonNumber.Text = ControlStr.StrNotSet
        End If
        If modSimGlobal.gXPDRHotKeyEnabled Then
            ' Only a single modifier is matched. A combination such as Ctrl+Shift falls to Case
            ' Else and shows the key code alone.
            ' frmHotKeySet stores Ctrl, Alt and Shift as RButton, LButton and MButton (2, 1, 4).
            Select Case modSimGlobal.gXPDRKeyMod
                ' For example, gXPDRKeyMod = Keys.RButton with gXPDRKeyCode = Keys.F5 shows
                ' StrCtrlPlus followed by "F5".
                Case Keys.RButton
                    LblXPDRHotKey.Text = ControlStr.StrCtrlPlus + modSimGlobal.gXPDRKeyCode.ToString
                Case Keys.LButton
                    LblXPDRHotKey.Text = ControlStr.StrAltPlus + modSimGlobal.gXPDRKeyCode.ToString
                Case Keys.MButton
                    LblXPDRHotKey.Text = ControlStr.StrShftPlus + modSimGlobal.gXPDRKeyCode.ToString
                Case Else
                    LblXPDRHotKey.Text = modSimGlobal.gXPDRKeyCode.ToString
            End Select
        Else
            LblXPDRHotKey.Text = ControlStr.StrNotSet
        End If
    End Sub

#End Region

#End Region

#End Region

#Region "Chatter Tab"

#Region "Chatter Options"

    Private Sub chkRandomizeChatterOrder_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkRandomizeChatterOrder.CheckedChanged
        modGlobalSpeech.gRandomizeChatterOrder = chkRandomizeChatterOrder.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.RandomizeChatterOrder, modGlobalSpeech.gRandomizeChatterOrder, True)
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user chooses an item, not when code sets the
    ''' selection, so filling the combo box does not save anything.
    ''' </summary>
    Private Sub cbChatterRegion_SelectionChangeCommitted(sender As Object, e As EventArgs) _
        Handles cbChatterRegion.SelectionChangeCommitted
        modGlobalSpeech.gDefaultChatterRegion = CStr(cbChatterRegion.SelectedItem)
        gAppDataMgr.SetValue(ControlStr.DefaultChatterRegion, modGlobalSpeech.gDefaultChatterRegion, True)
    End Sub

    Private Sub chkPlayChatter_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkPlayChatter.CheckedChanged
        ' PlayChatter gets the new state as an argument before gPlayChatter is updated, so any
        ' code inside it that reads the global still sees the old value.
        modGlobalSpeech.PlayChatter(chkPlayChatter.Checked)
        modGlobalSpeech.gPlayChatter = chkPlayChatter.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.PlayChatter, modGlobalSpeech.gPlayChatter, True)
        ' The main form's chatter button shows the state: green when on, black when off.
        If gPlayChatter = True Then
            frmMain.btnPlayChatter.BackColor = Color.Green
        Else
            frmMain.btnPlayChatter.BackColor = Color.Black
        End If
    End Sub

#End Region

#Region "Chatter Volume"

    Private Sub numChatterVolume_ValueChanged(sender As Object, e As EventArgs) _
        Handles numChatterVolume.ValueChanged
        ' The flag suppresses exactly one ValueChanged and then resets itself, so a value set
        ' elsewhere with the flag raised is neither saved nor applied.
        If gNumVolChangeFromValidStateFlg = True Then
            gNumVolChangeFromValidStateFlg = False
            Exit Sub
        End If
        ' Convert.ToInt32 on a Decimal rounds to the nearest even number, so 6.5 becomes 6 and 7.5
        ' becomes 8.
        modGlobalSpeech.gChatterVolume = Convert.ToInt32(numChatterVolume.Value)
        gAppDataMgr.SetValue(ControlStr.ChatterVolume, CStr(modGlobalSpeech.gChatterVolume), True)
        ' This runs after the global is set, so the refresh uses the new volume.
        modGlobalSpeech.RefreshChatterVolume()
    End Sub

#End Region

#Region "Chatter Pauses"

    ''' <summary>
    ''' The pause values are saved on both LostFocus and Validated; both events write the same
    ''' value, so the second write repeats the first.
    ''' </summary>
    Private Sub numMaxChatterPause_LostFocus(sender As Object, e As EventArgs) Handles numMaxChatterPause.LostFocus
        modGlobalSpeech.gMaxChatterPause = Convert.ToInt32(numMaxChatterPause.Value)
        gAppDataMgr.SetValue(ControlStr.MaxChatterPause, CStr(modGlobalSpeech.gMaxChatterPause), True)
    End Sub

    Private Sub numMaxChatterPause_Validated(sender As Object, e As EventArgs) Handles numMaxChatterPause.Validated
        modGlobalSpeech.gMaxChatterPause = Convert.ToInt32(numMaxChatterPause.Value)
        gAppDataMgr.SetValue(ControlStr.MaxChatterPause, CStr(modGlobalSpeech.gMaxChatterPause), True)
    End Sub

    Private Sub numMinChatterPause_LostFocus(sender As Object, e As EventArgs) Handles numMinChatterPause.LostFocus
        modGlobalSpeech.gMinChatterPause = Convert.ToInt32(numMinChatterPause.Value)
        gAppDataMgr.SetValue(ControlStr.MinChatterPause, CStr(modGlobalSpeech.gMinChatterPause), True)
    End Sub

    Private Sub numMinChatterPause_Validated(sender As Object, e As EventArgs) Handles numMinChatterPause.Validated
        modGlobalSpeech.gMinChatterPause = Convert.ToInt32(numMinChatterPause.Value)
        gAppDataMgr.SetValue(ControlStr.MinChatterPause, CStr(modGlobalSpeech.gMinChatterPause), True)
    End Sub

#End Region

#End Region

#Region "Misc Tab"

#Region "Minimize To Mini Panel"

#Region "Joystick Button"

    ''' <summary>
    ''' This follows the XPDR joystick Set flow, but the dialog is not set TopMost.
    ''' </summary>
    Private Sub btnSetMinJoystick_Click(sender As Object, e As EventArgs) Handles btnSetMinJoystick.Click
        If myFrmBtn Is Nothing OrElse myFrmBtn.IsDisposed = True Then
            myFrmBtn = New frmJoystickButtonSet
        End If
        myFrmBtn.TargetName = ControlStr.MinimizeSwitch
        Dim tResults As DialogResult = myFrmBtn.ShowDialog
        If tResults = DialogResult.OK Then
            ShowMiniControls()
        End If
        myFrmBtn.Dispose()
    End Sub

#End Region

#Region "Hot Key"

    Private Sub btnSetMinKey_Click(sender As Object, e As EventArgs) Handles btnSetMinKey.Click
        If myFrmHK Is Nothing Then
            myFrmHK = New frmHotKeySet
        End If
        myFrmHK.TargetName = ControlStr.MinimizeHotKeySwitch
        myFrmHK.TopMost = True
        ' gMiniKey is cleared with no null check, so it must exist before this button is used.
        gMiniKey.ClearHotKeyRegistrations()
        Dim tResults As DialogResult = myFrmHK.ShowDialog()
        If tResults = DialogResult.OK Then
            ' As with XPDR, a stored value of "" or "0" gives 0 through Val and marks the key
            ' unassigned. Here the flag is also saved directly.
            If Val(gAppDataMgr.GetValue(ControlStr.MinimizeKeyValue, "")) <> 0 Then
                gMiniHotKeyEnabled = True
            Else
                gMiniHotKeyEnabled = False
            End If
            gAppDataMgr.SetBooleanValue(ControlStr.MinimizeHotKeyEnabled, gMiniHotKeyEnabled, True)
            ShowMiniControls()
            ' This registers the new mini panel key after the dialog has saved it.
            gInitMiniKey()
        ElseIf gMiniHotKeyEnabled Then
            gInitMiniKey()      ' register the old key again
        End If
    End Sub

#End Region

#Region "Show/Hide Mini Panel"

    ''' <summary>
    ''' This mirrors ShowXPDRControls, but the modifier is compared with P2A2021.ModifierKeys values
    ''' rather than Keys mouse-button values, so the mini and XPDR modifier globals use different
    ''' encodings.
    ''' </summary>
    Private Sub ShowMiniControls()
        chkMiniJoystickBtnEnabled.Checked = gMiniJoystickBtnEnabled
        chkMiniHotKeyEnabled.Checked = gMiniHotKeyEnabled
        If gMiniJoystickBtnEnabled Then
            lblMinJoyName.Text = gMiniJoyName
            lblMinJoyBtnNum.Text = CStr(gMiniBtnNum)
        Else
            lblMinJoyName.Text = ControlStr.StrNone
            lblMinJoyBtnNum.Text = ControlStr.StrNotSet
        End If

        ' Only a single modifier matches a named case; any other value shows the key code alone.
        Select Case gMiniKeyMod
            Case P2A2021.ModifierKeys.Control
                txtMiniHotKeyCode.Text = ControlStr.StrCtrlPlus + gMiniKeyCode.ToString
            Case P2A2021.ModifierKeys.Alt
                txtMiniHotKeyCode.Text = ControlStr.StrAltPlus + gMiniKeyCode.ToString
            Case P2A2021.ModifierKeys.Shift
                txtMiniHotKeyCode.Text = ControlStr.StrShftPlus + gMiniKeyCode.ToString
            Case Else
                txtMiniHotKeyCode.Text = gMiniKeyCode.ToString
        End Select
    End Sub

#End Region

    Private Sub chkMinimizeToTaskBar_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkMinimizeToTaskBar.CheckedChanged
        gMinimizeToTaskBar = chkMinimizeToTaskBar.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.MinimizeToTaskBar, gMinimizeToTaskBar, True)
    End Sub

    Private Sub chkMiniBtnToTaskbar_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkMiniBtnToTaskbar.CheckedChanged
        gMinimizeBtnToTaskBar = chkMiniBtnToTaskbar.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.MinimizeBtnToTaskBar, gMinimizeBtnToTaskBar, True)
    End Sub

    ''' <summary>
    ''' The stored value is cleared to "" instead of "0"; Val("") is 0, so the Set handler still
    ''' treats the key as unassigned.
    ''' </summary>
    Private Sub btnClearMiniHotKey_Click(sender As Object, e As EventArgs) Handles btnClearMiniHotKey.Click
        gAppDataMgr.SetValue(ControlStr.MinimizeKeyName, "", True)
        gAppDataMgr.SetValue(ControlStr.MinimizeKeyValue, "", True)
        gAppDataMgr.SetValue(ControlStr.MinimizeKeyModifier, "", True)
        ' Unchecking runs chkMiniHotKeyEnabled_CheckedChanged, which only saves the flag, so
        ' releasing the key is left to gInitMiniKey below.
        chkMiniHotKeyEnabled.Checked = False
        gMiniKeyCode = Keys.None
        gMiniKeyMod = 0
        txtMiniHotKeyCode.Text = ""
        gInitMiniKey()
        ' Subscribers receive Keys.None and modifier 0, so they learn that the key was cleared.
        RaiseEvent MiniKeyCodeChanged(gMiniKeyCode, gMiniKeyMod)
    End Sub

#End Region

#Region "Say-It Joystick Button"

    ''' <summary>
    ''' The labels are updated here the same way as in ShowMiniControls, so both paths show the same
    ''' text.
    ''' </summary>
    Private Sub chkMiniJoystickBtnEnabled_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkMiniJoystickBtnEnabled.CheckedChanged
        modSimGlobal.gMiniJoystickBtnEnabled = chkMiniJoystickBtnEnabled.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.MiniJoystickBtnEnabled, modSimGlobal.gMiniJoystickBtnEnabled, True)
        If modSimGlobal.gMiniJoystickBtnEnabled Then
            lblMinJoyName.Text = gMiniJoyName
            lblMinJoyBtnNum.Text = CStr(gMiniBtnNum)
        Else
            lblMinJoyName.Text = ControlStr.StrNone
            lblMinJoyBtnNum.Text = ControlStr.StrNotSet
        End If
    End Sub

#End Region

#Region "MiniPanel hotkey change"

    ''' <summary>
    ''' Only the flag is saved; registering or releasing the key happens through gInitMiniKey in the
    ''' Set and Clear handlers.
    ''' </summary>
    Private Sub chkMiniHotKeyEnabled_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chkMiniHotKeyEnabled.CheckedChanged
        gMiniHotKeyEnabled = chkMiniHotKeyEnabled.Checked
        gAppDataMgr.SetBooleanValue(ControlStr.MinimizeHotKeyEnabled, gMiniHotKeyEnabled, True)
    End Sub

#End Region

#Region "Assigned Voices"

#Region "Combo Boxes"

    ''' <summary>
    ''' gAssignedVoiceNames holds the voices in use by these roles. The previous voice for this role
    ''' must be read before SetValue overwrites it; it is then removed and the new one added. For
    ''' example, Ground changing from "A" to "B" removes "A", stores "B" and adds "B".
    ''' </summary>
    Private Sub cbClearanceDeliveryVoices_SelectionChangeCommitted(sender As Object, e As EventArgs) _
        Handles cbClearanceDeliveryVoices.SelectionChangeCommitted
        Dim s As String = gAppDataMgr.GetValue(ControlStr.ClearanceDeliveryVoice, "")
        ' The Count test skips Remove on an empty list, and the discarded Boolean only reports
        ' whether the old name was found.
        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(s) Then
                Dim b As Boolean = gAssignedVoiceNames.Remove(s)
            End If
        End If
        gAppDataMgr.SetValue(ControlStr.ClearanceDeliveryVoice, CStr(cbClearanceDeliveryVoices.SelectedItem), True)
        ' The Contains test stops a voice from being listed twice when it is already held by
        ' another role or is chosen again.
        If Not gAssignedVoiceNames.Contains(CStr(cbClearanceDeliveryVoices.SelectedItem)) Then gAssignedVoiceNames.Add(
            CStr(cbClearanceDeliveryVoices.SelectedItem))
    End Sub

    ''' <summary>
    ''' This follows the same replace steps as the clearance delivery handler, applied to the FSS
    ''' voice.
    ''' </summary>
    Private Sub cbFSSVoices_SelectionChangeCommitted(sender As Object, e As EventArgs) _
        Handles cbFSSVoices.SelectionChangeCommitted
        Dim s As String = gAppDataMgr.GetValue(ControlStr.FSSVoice, "")
        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(s) Then gAssignedVoiceNames.Remove(s)
        End If
        gAppDataMgr.SetValue(ControlStr.FSSVoice, CStr(cbFSSVoices.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbFSSVoices.SelectedItem)) Then gAssignedVoiceNames.Add(CStr(cbFSSVoices.SelectedItem))
    End Sub

    ''' <summary>
    ''' This follows the same replace steps, applied to the Unicom voice.
    ''' </summary>
    Private Sub cbUnicomVoices_SelectionChangeCommitted(sender As Object, e As EventArgs) _
        Handles cbUnicomVoices.SelectionChangeCommitted
        Dim s As String = gAppDataMgr.GetValue(ControlStr.UnicomVoice, "")
        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(s) Then
                Dim b As Boolean = gAssignedVoiceNames.Remove(s)
            End If
        End If
        gAppDataMgr.SetValue(ControlStr.UnicomVoice, CStr(cbUnicomVoices.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbUnicomVoices.SelectedItem)) Then gAssignedVoiceNames.Add(
            CStr(cbUnicomVoices.SelectedItem))
    End Sub

    ''' <summary>
    ''' This follows the same replace steps, applied to the ground voice.
    ''' </summary>
    Private Sub cbGroundVoice_SelectionChangeCommitted(sender As Object, e As EventArgs) _
        Handles cbGroundVoice.SelectionChangeCommitted
        Dim s As String = gAppDataMgr.GetValue(ControlStr.GroundVoice, "")
        If gAssignedVoiceNames.Count > 0 Then
            If Not String.IsNullOrEmpty(s) Then
                gAssignedVoiceNames.Remove(s)
            End If
        End If
        gAppDataMgr.SetValue(ControlStr.GroundVoice, CStr(cbGroundVoice.SelectedItem), True)
        If Not gAssignedVoiceNames.Contains(CStr(cbGroundVoice.SelectedItem)) Then gAssignedVoiceNames.Add(
            CStr(cbGroundVoice.SelectedItem))
    End Sub

#End Region

#End Region

#End Region

End Class
