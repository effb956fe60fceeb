' Lets the user choose the FSS and Unicom MP3 files and the root ATC chatter folder, and bind the
' push-to-talk and copilot-respond-to-radio actions to a hotkey or a joystick button. Each handler
' writes through gAppDataMgr.SetValue or SetBooleanValue, updates the matching module-level global
' and sets a label, so the stored settings, the globals and the form stay in step. The Set buttons
' open frmHotKeySet or frmJoystickButtonSet modally with a TargetName, and on OK they refresh the
' labels through LoadPTTValues, LoadCopilotRespondToRadio or LoadCopilotRespondToRadioHotKey. The
' Clear buttons reset the store, the globals and the labels together, and the checkbox handlers
' save the enabled flag and, when it is turned on, read the binding back from the store.
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Speech.Synthesis
Imports GMap.NET
Imports GMap.NET.WindowsForms

Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created on demand and disposed after every ShowDialog, so each Set handler creates a new one
    ''' when IsDisposed is true.
    ''' </summary>
    Private frmJoystickButtonSetter As frmJoystickButtonSet
    ''' <summary>
    ''' Created once and then reused for both the PTT and copilot hotkeys, with TargetName switched
    ''' each time; it is never disposed here, so the handlers only check for Nothing.
    ''' </summary>
    Private frmHotKeySetter As frmHotKeySet

#Region "FSS/Unicom Sounds"

    ''' <summary>
    ''' Only an OK result changes anything: the full path goes into the text box and under
    ''' kConfigMP3FileFSS, and Cancel leaves both unchanged.
    ''' </summary>
    Private Sub btnFSSAudioFile_Click(sender As Object, e As EventArgs) Handles btnFSSAudioFile.Click
        dlgOpen.Filter = "MP3 Files (*.mp3)|*.mp3"
        Dim result As DialogResult = dlgOpen.ShowDialog()
        If result = DialogResult.OK Then
            txtFSSAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(ApplicationData.kConfigMP3FileFSS, dlgOpen.FileName, True)
        End If
    End Sub

    ''' <summary>
    ''' An empty string in both the text box and the store means no FSS sound file.
    ''' </summary>
    Private Sub btnClearFSS_Click(sender As Object, e As EventArgs) Handles btnClearFSS.Click
        Me.txtFSSAudio.Text = ""
        gAppDataMgr.SetValue(ApplicationData.kConfigMP3FileFSS, "", True)
    End Sub

    ''' <summary>
    ''' Works like the FSS picker but saves under kConfigMP3FileUnicom.
    ''' </summary>
    Private Sub btnUnicomAudioFile_Click(sender As Object, e As EventArgs) Handles btnUnicomAudioFile.Click
        dlgOpen.Filter = "MP3 Files (*.mp3)|*.mp3"
        Dim result As DialogResult = dlgOpen.ShowDialog()
        If result = DialogResult.OK Then
            txtUnicomAudio.Text = dlgOpen.FileName
            gAppDataMgr.SetValue(ApplicationData.kConfigMP3FileUnicom, dlgOpen.FileName, True)
        End If
    End Sub

    Private Sub btnClearUnicom_Click(sender As Object, e As EventArgs) Handles btnClearUnicom.Click
        Me.txtUnicomAudio.Text = ""
        gAppDataMgr.SetValue(ApplicationData.kConfigMP3FileUnicom, "", True)
    End Sub

    ''' <summary>
    ''' Only an OK result saves anything, and only after a valid save is LoadChatterRegions called;
    ''' a failed check clears the stored root and leaves the region list as it was.
    ''' </summary>
    Private Sub btnRootATCChatterFolder_Click(sender As Object, e As EventArgs) Handles btnRootATCChatterFolder.Click
        Dim result As DialogResult = dlgFolders.ShowDialog()
        If result = DialogResult.OK Then
            ' Set after the dialog has already closed, so it only affects the next time the dialog
            ' opens.
            dlgFolders.ShowNewFolderButton = True
            Me.txtRootATCChatterFolder.Text = dlgFolders.SelectedPath
            Dim selectedFolder As String = txtRootATCChatterFolder.Text
            ' An empty selection falls back to gSoundDirectory followed by a backslash.
            If String.IsNullOrEmpty(selectedFolder) Then
                selectedFolder = gSoundDirectory & "\"
            End If
            ' Folder checks apply only when gChatterOption is "Custom"; any other option saves the
            ' chosen path unchecked.
            If gChatterOption = "Custom" Then
                ' A path with no trailing backslash gets one added when neither a Wav nor an Mp3
                ' subfolder exists. For example, "D:\Chatter" with neither subfolder becomes
                ' "D:\Chatter\".
                If Not selectedFolder.EndsWith("\") Then
                    If Not selectedFolder.EndsWith("\North Atlantic\") Then
                        If Not selectedFolder.EndsWith("\Eur+Asia\") Then
                            If Not selectedFolder.EndsWith("\Ocean & Pacific\") Then
                                If Not Directory.Exists(selectedFolder & "\Wav") Then
                                    If Not Directory.Exists(selectedFolder & "\Mp3") Then
                                        selectedFolder = selectedFolder & "\"
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' The folder is accepted when a Wav or an Mp3 subfolder exists. If neither exists,
                ' the stored root is cleared and the handler exits, although the text box still
                ' shows the chosen path.
                If Not Directory.Exists(selectedFolder & "\Wav") Then
                    If Not Directory.Exists(selectedFolder & "\Mp3") Then
                        Dim res As DialogResult = MessageBox.Show(Me, "Please restore the replaced or deleted ""Wav"" folder (or ""Mp3"" if selected.) inside your selected Root ATC Chatter Folder." & vbCrLf & vbCrLf &
                                                                  "Click ""OK"" to try again.", "Directory Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        gAppDataMgr.SetValue(ApplicationData.kConfigRootATCChatterFolder, "", True)
                        Exit Sub
                    End If
                End If
            End If
            gAppDataMgr.SetValue(ApplicationData.kConfigRootATCChatterFolder, selectedFolder, True)
            LoadChatterRegions()
        End If
    End Sub

    ''' <summary>
    ''' The stored root is cleared in every case. The warning appears only when neither a "North
    ''' Atlantic" nor an "Eur+Asia" folder exists under gSoundDirectory.
    ''' </summary>
    Private Sub btnClearRootFolder_Click(sender As Object, e As EventArgs) Handles btnClearRootFolder.Click
        Me.txtRootATCChatterFolder.Text = ""
        If Not Directory.Exists(gSoundDirectory & "\North Atlantic") Then
            If Not Directory.Exists(gSoundDirectory & "\Eur+Asia") Then
                Dim res As DialogResult = MessageBox.Show(Me, "OPTIONAL Radio Chatter feature is now disabled. However NOT finding a ""North Atlantic"" OR ""Eur+Asia"" Radio Chatter folder in" & vbCrLf & gSoundDirectory & " means you will not be able " &
                                                          "to use the Radio Chatter feature even when selected or re-selected again in the ""Add-Ons"" menu." & vbCrLf & vbCrLf &
                                                          "Please first restore this Folder:""\ChatterR\North Atlantic"" OR ""\ChatterR\Eur+Asia"" from your original download source. This is then required to use THIS Chatter feature, even if you select a new/custom Admin folder.", "Directory Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
        gAppDataMgr.SetValue(ApplicationData.kConfigRootATCChatterFolder, "", True)
    End Sub

#End Region

#Region "PTT"

    ''' <summary>
    ''' Brings the PTT controls in line with the globals. When the joystick button is disabled, only
    ''' the button-number label is reset and the device-name label keeps its old text; the hotkey
    ''' label is then refreshed through LoadPTTHotKey.
    ''' </summary>
    Private Sub LoadPTTValues()
        ' Changing Checked raises chkPTTJoystickBtnEnabled_CheckedChanged, which reads the device
        ' name and GUID back from the store before the labels below are set.
        Me.chkPTTJoystickBtnEnabled.Checked = gPTTJoystickBtnEnabled
        If gPTTJoystickBtnEnabled Then
            Me.lblPTTJoyName.Text = gPTTJoyName
            Me.lblPTTJoyBtnNum.Text = gPTTBtnNum
        Else
            Me.lblPTTJoyBtnNum.Text = NOT_DEFINED_CODE
        End If
        Call LoadPTTHotKey()
    End Sub

    ''' <summary>
    ''' Builds the label from the modifier compared against Keys.Shift, Control and Alt. For
    ''' example, Control with F1 shows "Ctrl+F1". A combined modifier such as Shift|Control matches
    ''' no case, so only the key is shown.
    ''' </summary>
    Private Sub LoadPTTHotKey()
        Me.chkPTTHotKeyEnabled.Checked = gPTTHotKeyEnabled
        Select Case gPTTKeyMod
            Case Keys.Shift
                Me.lblPTTKeyCode.Text = "Shift+" & gPTTKeyCode.ToString()
            Case Keys.Control
                Me.lblPTTKeyCode.Text = "Ctrl+" & gPTTKeyCode.ToString()
            Case Keys.Alt
                Me.lblPTTKeyCode.Text = "Alt+" & gPTTKeyCode.ToString()
            Case Else
                Me.lblPTTKeyCode.Text = gPTTKeyCode.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Resets the stored code to an empty string and both modifier entries to NONE_SELECTED, and
    ''' sets both globals to Keys.None; the enabled flag is left unchanged.
    ''' </summary>
    Private Sub btnClearPTTHotKey_Click(sender As Object, e As EventArgs) Handles btnClearPTTHotKey.Click
        gAppDataMgr.SetValue(ApplicationData.kConfigPTTHotKeyCode, "", True)
        gAppDataMgr.SetValue(ApplicationData.kConfigPTTHotKeyMod, NONE_SELECTED, True)
        gAppDataMgr.SetValue(ApplicationData.kConfigPTTHotKeyModStr, NONE_SELECTED, True)
        gPTTKeyCode = Keys.None
        gPTTKeyMod = Keys.None
        Me.lblPTTKeyCode.Text = NONE_SELECTED
    End Sub

    ''' <summary>
    ''' TargetName "PTT" tells the setter which binding to record, and TopMost keeps it above this
    ''' form. On OK, LoadPTTValues reads back the globals the setter has updated.
    ''' </summary>
    Private Sub btnSetPTTJoystick_Click(sender As Object, e As EventArgs) Handles btnSetPTTJoystick.Click
        If frmJoystickButtonSetter Is Nothing OrElse frmJoystickButtonSetter.IsDisposed Then
            frmJoystickButtonSetter = New frmJoystickButtonSet
        End If
        frmJoystickButtonSetter.TargetName = "PTT"
        frmJoystickButtonSetter.TopMost = True
        Dim res As DialogResult = frmJoystickButtonSetter.ShowDialog()
        If res = DialogResult.OK Then
            Call LoadPTTValues()
        End If
        ' Disposed whatever the result, which is why the next click finds IsDisposed true and
        ' creates a fresh setter.
        frmJoystickButtonSetter.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the shared hotkey setter with TargetName "ptt". On OK the whole PTT panel is reloaded,
    ''' including the joystick labels.
    ''' </summary>
    Private Sub btnSetPTTHotKey_Click(sender As Object, e As EventArgs) Handles btnSetPTTHotKey.Click
        If frmHotKeySetter Is Nothing Then
            frmHotKeySetter = New frmHotKeySet()
        End If
        frmHotKeySetter.TargetName = "ptt"
        frmHotKeySetter.TopMost = True
        Dim res As DialogResult = frmHotKeySetter.ShowDialog()
        If res = DialogResult.OK Then
            Call LoadPTTValues()
        End If
    End Sub

    ''' <summary>
    ''' -1 marks no button and no joystick, and Guid.Empty marks no device. Each value is written to
    ''' both the global and the store.
    ''' </summary>
    Private Sub btnClearPTTJoystick_Click(sender As Object, e As EventArgs) Handles btnClearPTTJoystick.Click
        gPTTBtnNum = -1
        gAppDataMgr.SetValue(ApplicationData.kPTTBtnNum, -1, True)
        gPTTJoyNum = -1
        gAppDataMgr.SetValue(ApplicationData.kPTTJoyNum, -1, True)
        gPTTJoyName = ""
        gPTTJoyGuid = Guid.Empty
        gAppDataMgr.SetValue(ApplicationData.kPTTJoyName, "", True)
        gAppDataMgr.SetValue(ApplicationData.kPTTJoyGuid, "", True)
        ' Unchecking raises chkPTTJoystickBtnEnabled_CheckedChanged when the box was checked; the
        ' lines that follow then set the same disabled state again explicitly.
        Me.chkPTTJoystickBtnEnabled.Checked = False
        gAppDataMgr.SetBooleanValue(ApplicationData.kPTTJoystickBtnEnabled, False, True)
        gPTTJoystickBtnEnabled = False
        Me.lblPTTJoyName.Text = NONE_SELECTED
        Me.lblPTTJoyBtnNum.Text = NOT_DEFINED_CODE
    End Sub
    ''' <summary>
    ''' Saves the flag first. On enable, the device name and GUID are read back from the store,
    ''' while gPTTBtnNum is shown as it is in memory.
    ''' </summary>
    Private Sub chkPTTJoystickBtnEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkPTTJoystickBtnEnabled.CheckedChanged
        gPTTJoystickBtnEnabled = chkPTTJoystickBtnEnabled.Checked
        gAppDataMgr.SetBooleanValue(ApplicationData.kPTTJoystickBtnEnabled, gPTTJoystickBtnEnabled, True)
        If gPTTJoystickBtnEnabled Then
            gPTTJoyName = gAppDataMgr.GetValue(ApplicationData.kPTTJoyName, "")
            Dim joyBtnStr As String = gAppDataMgr.GetValue(ApplicationData.kPTTJoyGuid, "")
            If String.IsNullOrEmpty(joyBtnStr) Then
                gPTTJoyGuid = Guid.Empty
            Else
                ' Guid.Parse throws FormatException for a stored string that is not empty but is
                ' not a valid GUID.
                gPTTJoyGuid = Guid.Parse(joyBtnStr)
            End If

            ' The name is cut at the first "(" only when it contains both "(" and "{". For
            ' example, "Pad (USB) {12}" becomes "Pad ", keeping the trailing space.
            If gPTTJoyName.Contains("(") Then
                If gPTTJoyName.Contains("{") Then
                    gPTTJoyName = gPTTJoyName.Substring(0, gPTTJoyName.IndexOf("("))
                End If
            End If
            Me.lblPTTJoyName.Text = gPTTJoyName
            Me.lblPTTJoyBtnNum.Text = gPTTBtnNum
        Else
            Me.lblPTTJoyName.Text = NONE_SELECTED
            Me.lblPTTJoyBtnNum.Text = NOT_DEFINED_CODE
        End If
    End Sub


    ''' <summary>
    ''' Saves the flag. On enable, the key code and the ModStr entry, not the Mod entry, are read
    ''' from the store and the label is rebuilt.
    ''' </summary>
    Private Sub chkPTTHotKeyEnabled_CheckedChanged(sender As Object, e As EventArgs) Handles chkPTTHotKeyEnabled.CheckedChanged
        gPTTHotKeyEnabled = chkPTTHotKeyEnabled.Checked
        gAppDataMgr.SetBooleanValue(ApplicationData.kPTTHotKeyEnabled, gPTTHotKeyEnabled, True)
        If gPTTHotKeyEnabled Then
            ' Val reads the leading number of the stored text, so "112" gives Keys.F1 and an empty
            ' string gives 0, which is Keys.None.
            gPTTKeyCode = CType(CInt(Val(gAppDataMgr.GetValue(ApplicationData.kConfigPTTHotKeyCode, ""))), Keys)
            gPTTKeyMod = CType(CInt(Val(gAppDataMgr.GetValue(ApplicationData.kConfigPTTHotKeyModStr, ""))), Keys)
            Call LoadPTTHotKey()
        Else
            ' Turning the box off changes only the label; gPTTKeyCode and gPTTKeyMod keep their
            ' values.
            Me.lblPTTKeyCode.Text = NOT_DEFINED_CODE
        End If
    End Sub

#End Region

#Region "CopilotRespondToRadio"
    ''' <summary>
    ''' Uses the shared hotkey setter with TargetName "CoPilotRespondToRadio". On OK, only the
    ''' hotkey label is refreshed, not the joystick labels.
    ''' </summary>
    Private Sub btnSetCopilotRespondToRadioHotKey_Click(sender As Object, e As EventArgs) Handles btnSetCopilotRespondToRadioHotKey.Click
        If frmHotKeySetter Is Nothing Then
            frmHotKeySetter = New frmHotKeySet()
        End If
        frmHotKeySetter.TargetName = "CoPilotRespondToRadio"
        frmHotKeySetter.TopMost = True
        Dim res As DialogResult = frmHotKeySetter.ShowDialog()
        If res = DialogResult.OK Then
            Call LoadCopilotRespondToRadioHotKey()
        End If
    End Sub

    ''' <summary>
    ''' Follows the PTT clear: empty code, NONE_SELECTED for both modifier entries and Keys.None
    ''' globals, with the enabled flag left unchanged.
    ''' </summary>
    Private Sub btnClearCopilotRespondToRadioHotKey_Click(sender As Object, e As EventArgs) Handles btnClearCopilotRespondToRadioHotKey.Click
        gAppDataMgr.SetValue(ApplicationData.kConfigCopilotRespondToRadioHotKeyCode, "", True)
        gAppDataMgr.SetValue(ApplicationData.kConfigCopilotRespondToRadioHotKeyMod, NONE_SELECTED, True)
        gAppDataMgr.SetValue(ApplicationData.kConfigCopilotRespondToRadioHotKeyModStr, NONE_SELECTED, True)
        gCopilotRespondToRadioKeyCode = Keys.None
        gCopilotRespondToRadioKeyMod = Keys.None
        Me.lblCopilotRespondToRadioKeyCode.Text = NONE_SELECTED
    End Sub
    ''' <summary>
    ''' Unlike the PTT hotkey checkbox, this one also calls InitCopilotRespondToRadioKey or
    ''' DeactivateCopilotRespondToRadioKey as the box changes.
    ''' </summary>
    Private Sub chkEnableCopilotRespondToRadioHotKey_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableCopilotRespondToRadioHotKey.CheckedChanged
        gEnableCopilotRespondToRadioHotKey = chkEnableCopilotRespondToRadioHotKey.Checked
        gAppDataMgr.SetBooleanValue(ApplicationData.kEnableCopilotRespondToRadioHotKey, gEnableCopilotRespondToRadioHotKey, True)
        If gEnableCopilotRespondToRadioHotKey Then
            Call InitCopilotRespondToRadioKey()
        Else
            Call DeactivateCopilotRespondToRadioKey()
            Me.lblCopilotRespondToRadioKeyCode.Text = NONE_SELECTED
        End If
    End Sub

    ''' <summary>
    ''' On OK, the global enabled flag is set before LoadCopilotRespondToRadio runs, so that routine
    ''' checks the box. If the box was unchecked, that change raises the CheckedChanged handler,
    ''' which also saves the flag.
    ''' </summary>
    Private Sub btnSetCopilotRespondToRadioBtn_Click(sender As Object, e As EventArgs) Handles btnSetCopilotRespondToRadioBtn.Click
        If frmJoystickButtonSetter Is Nothing OrElse frmJoystickButtonSetter.IsDisposed Then
            frmJoystickButtonSetter = New frmJoystickButtonSet
        End If
        frmJoystickButtonSetter.TargetName = "RespondToRadio"
        frmJoystickButtonSetter.TopMost = True
        Dim res As DialogResult = frmJoystickButtonSetter.ShowDialog()
        If res = DialogResult.OK Then
            gEnableCopilotRespondToRadioBtn = True
            Call LoadCopilotRespondToRadio()
        End If
        frmJoystickButtonSetter.Dispose()
    End Sub

    ''' <summary>
    ''' Follows the PTT joystick clear, but there is no joystick number to reset, and the
    ''' button-number label shows NONE_SELECTED rather than NOT_DEFINED_CODE.
    ''' </summary>
    Private Sub btnClearCopilotRespondToRadioBtn_Click(sender As Object, e As EventArgs) Handles btnClearCopilotRespondToRadioBtn.Click
        gCopilotRespondToRadioBtnNum = -1
        gAppDataMgr.SetValue(ApplicationData.kCopilotRespondToRadioBtnNum, -1, True)
        gCopilotRespondToRadioJoyName = ""
        gAppDataMgr.SetValue(ApplicationData.kCopilotRespondToRadioJoyName, "", True)
        gCopilotRespondToRadioJoyGuid = Guid.Empty
        gAppDataMgr.SetValue(ApplicationData.kCopilotRespondToRadioJoyGuid, "", True)
        Me.chkEnableCopilotRespondToRadioBtn.Checked = False
        gAppDataMgr.SetBooleanValue(ApplicationData.kEnableCopilotRespondToRadioBtn, False, True)
        gEnableCopilotRespondToRadioBtn = False
        Me.lblCopilotRespondToRadioBtnJoystickDevice.Text = NONE_SELECTED
        Me.lblCopilotRespondToRadioBtnNumber.Text = NONE_SELECTED
    End Sub

    ''' <summary>
    ''' On enable, the name and GUID are read from the store, the name is cut at "(" only when it
    ''' also contains "{", and gCopilotRespondToRadioBtnNum is shown from memory.
    ''' </summary>
    Private Sub chkEnableCopilotRespondToRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableCopilotRespondToRadioBtn.CheckedChanged
        gEnableCopilotRespondToRadioBtn = chkEnableCopilotRespondToRadioBtn.Checked
        gAppDataMgr.SetBooleanValue(ApplicationData.kEnableCopilotRespondToRadioBtn, gEnableCopilotRespondToRadioBtn, True)
        If gEnableCopilotRespondToRadioBtn Then
            gCopilotRespondToRadioJoyName = gAppDataMgr.GetValue(ApplicationData.kCopilotRespondToRadioJoyName, "")
            If gCopilotRespondToRadioJoyName.Contains("(") AndAlso gCopilotRespondToRadioJoyName.Contains("{") Then
                gCopilotRespondToRadioJoyName = gCopilotRespondToRadioJoyName.Substring(0, gCopilotRespondToRadioJoyName.IndexOf("("))
            End If
            Dim joyBtnStr As String = gAppDataMgr.GetValue(ApplicationData.kCopilotRespondToRadioJoyGuid, "")
            If String.IsNullOrEmpty(joyBtnStr) Then
                gCopilotRespondToRadioJoyGuid = Guid.Empty
            Else
                ' Guid.Parse throws FormatException for a stored value that is not empty but is
                ' not a valid GUID.
                gCopilotRespondToRadioJoyGuid = Guid.Parse(joyBtnStr)
            End If
            Me.lblCopilotRespondToRadioBtnJoystickDevice.Text = gCopilotRespondToRadioJoyName
            Me.lblCopilotRespondToRadioBtnNumber.Text = gCopilotRespondToRadioBtnNum
        Else
            Me.lblCopilotRespondToRadioBtnJoystickDevice.Text = NONE_SELECTED
            Me.lblCopilotRespondToRadioBtnNumber.Text = NONE_SELECTED
        End If
    End Sub

    ''' <summary>
    ''' Sets the checkbox from the global flag, so the CheckedChanged handler runs whenever the
    ''' value changes. It then reads the name and button number from the store, with
    ''' CopilotRespondToRadioBtnDefault used when no number is stored.
    ''' </summary>
    Private Sub LoadCopilotRespondToRadio()
        chkEnableCopilotRespondToRadioBtn.Checked = gEnableCopilotRespondToRadioBtn
        If gEnableCopilotRespondToRadioBtn Then
            gCopilotRespondToRadioJoyName = gAppDataMgr.GetValue(ApplicationData.kCopilotRespondToRadioJoyName, "")
            ' CShort throws when the stored value is not numeric or falls outside the Short range.
            gCopilotRespondToRadioBtnNum = CShort(gAppDataMgr.GetValue(ApplicationData.kCopilotRespondToRadioBtnNum, CopilotRespondToRadioBtnDefault))
            lblCopilotRespondToRadioBtnJoystickDevice.Text = gCopilotRespondToRadioJoyName
            lblCopilotRespondToRadioBtnNumber.Text = gCopilotRespondToRadioBtnNum
        Else
            lblCopilotRespondToRadioBtnJoystickDevice.Text = NONE_SELECTED
            lblCopilotRespondToRadioBtnNumber.Text = NONE_SELECTED
        End If
        ' The hotkey label is refreshed whether or not the joystick button is enabled.
        Call LoadCopilotRespondToRadioHotKey()
    End Sub

    Private Sub LoadCopilotRespondToRadioHotKey()
        ' Changing Checked raises chkEnableCopilotRespondToRadioHotKey_CheckedChanged, which calls
        ' the Init or Deactivate routine before the label is built.
        chkEnableCopilotRespondToRadioHotKey.Checked = gEnableCopilotRespondToRadioHotKey
        ' This modifier is compared against Keys.RButton, LButton and MButton, whose values are 2,
        ' 1 and 4 (frmHotKeySet's Ctrl, Alt and Shift), and those are shown as Ctrl, Alt and Shift.
        ' The PTT modifier is compared against Keys.Shift, Control and Alt, so the two stored
        ' modifier formats are not interchangeable.
        Select Case gCopilotRespondToRadioKeyMod
            Case Keys.RButton
                lblCopilotRespondToRadioKeyCode.Text = "Ctrl+" & gCopilotRespondToRadioKeyCode.ToString()
            Case Keys.LButton
                lblCopilotRespondToRadioKeyCode.Text = "Alt+" & gCopilotRespondToRadioKeyCode.ToString()
            Case Keys.MButton
                lblCopilotRespondToRadioKeyCode.Text = "Shift+" & gCopilotRespondToRadioKeyCode.ToString()

            ' A modifier of Keys.None, or any value other than the three above, shows the key name
            ' alone.
            Case Else
                lblCopilotRespondToRadioKeyCode.Text = gCopilotRespondToRadioKeyCode.ToString()
        End Select
    End Sub
#End Region

End Class
