''' <summary>
''' Lets the user pick the hot key for the feature named by TargetName, then saves and re-arms it.
''' Whenever the form becomes visible, the current assignment is shown in txtKeyCode as the key
''' name, prefixed Left, Right or Middle for Alt, Control or Shift. A key press replaces that text
''' and records the key and modifier bits in m_keycodeVal and m_modVal. On Set, an empty box clears
''' the target's saved settings, and a box with no key pressed since showing changes nothing.
''' Otherwise the target's globals, saved settings and live key are updated. TargetName must be set
''' before showing, since the visible handler reads it.
''' </summary>
Public Class frmHotKeySet

    'These are hot key objectives and key code names

    Private m_tgtName As String
    ''' <summary>
    ''' Key name of the last non-modifier press. btnSet_Click overwrites it with the trimmed box
    ''' text before use, so the box text, prefix included, is what gets saved.
    ''' </summary>
    Private m_keycode As String
    ''' <summary>
    ''' Keys value of the last captured key, e.g. 116 for F5. A value of 0 means no key has been
    ''' captured since the form became visible, which btnSet_Click takes as keeping the existing
    ''' key.
    ''' </summary>
    Private m_keycodeVal As Integer
    ''' <summary>
    ''' Raw modifier bits from the press: Shift 0x10000, Control 0x20000, Alt 0x40000, or their sum
    ''' when several are held. Each target converts them to its own stored form on Set.
    ''' </summary>
    Private m_modVal As Integer

    ''' <summary>
    ''' Selects which feature the dialog edits. The code recognises ptt, CoPilotRespondToRadio,
    ''' xpdr, SayIt, SpchAsst, PlayChatter, MiniKey and SpeechOutput; any other value shows NONE and
    ''' saves nothing.
    ''' </summary>
    Public Property TargetName As String
        Get
            Return m_tgtName
        End Get
        Set(value As String)
            m_tgtName = value
        End Set
    End Property
    ''' <summary>
    ''' Renders the target's current key from its globals, turning the stored modifier back into the
    ''' prefix the key handler shows for a fresh press. A user therefore sees the same text on
    ''' opening as after pressing those keys again; for example, gSayItKeyMod = Keys.RButton gives
    ''' the prefix Right.
    ''' </summary>
    Private Sub SetFormValues()
        Select Case TargetName

            Case "ptt"
                ' Left, Right and Middle label a modifier stored as LButton, RButton or MButton;
                ' PTT stores the raw Alt, Control or Shift bits instead.
                Select Case gPTTKeyMod
                    Case Keys.Alt
                        txtKeyCode.Text = "Left " & gPTTKeyCode.ToString
                    Case Keys.Control
                        txtKeyCode.Text = "Right " & gPTTKeyCode.ToString
                    Case Keys.Shift
                        txtKeyCode.Text = "Middle " & gPTTKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gPTTKeyCode.ToString
                End Select

            ' These five targets store Alt, Control and Shift as LButton, RButton and MButton,
            ' which is the mapping btnSet_Click applies. The checks here therefore test those
            ' button values.
            Case "CoPilotRespondToRadio"
                Select Case gCopilotRespondToRadioKeyMod
                    Case Keys.LButton
                        txtKeyCode.Text = "Left " & gCopilotRespondToRadioKeyCode.ToString
                    Case Keys.RButton
                        txtKeyCode.Text = "Right " & gCopilotRespondToRadioKeyCode.ToString
                    Case Keys.MButton
                        txtKeyCode.Text = "Middle " & gCopilotRespondToRadioKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gCopilotRespondToRadioKeyCode.ToString
                End Select
            Case "xpdr"
                Select Case gXpdrKeyMod
                    Case Keys.LButton
                        txtKeyCode.Text = "Left " & gXPDRKeyCode.ToString
                    Case Keys.RButton
                        txtKeyCode.Text = "Right " & gXPDRKeyCode.ToString
                    Case Keys.MButton
                        txtKeyCode.Text = "Middle " & gXPDRKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gXPDRKeyCode.ToString
                End Select

            Case "SayIt"
                Select Case gSayItKeyMod
                    Case Keys.LButton
                        txtKeyCode.Text = "Left " & gSayItKeyCode.ToString
                    Case Keys.RButton
                        txtKeyCode.Text = "Right " & gSayItKeyCode.ToString
                    Case Keys.MButton
                        txtKeyCode.Text = "Middle " & gSayItKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gSayItKeyCode.ToString
                End Select
            Case "SpchAsst"
                Select Case gSpchAsstKeyMod
                    Case Keys.LButton
                        txtKeyCode.Text = "Left " & gSpchAsstKeyCode.ToString
                    Case Keys.RButton
                        txtKeyCode.Text = "Right " & gSpchAsstKeyCode.ToString
                    Case Keys.MButton
                        txtKeyCode.Text = "Middle " & gSpchAsstKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gSpchAsstKeyCode.ToString
                End Select
            Case "PlayChatter"
                Select Case gPlayChatterKeyMod
                    Case Keys.LButton
                        txtKeyCode.Text = "Left " & gPlayChatterKeyCode.ToString
                    Case Keys.RButton
                        txtKeyCode.Text = "Right " & gPlayChatterKeyCode.ToString
                    Case Keys.MButton
                        txtKeyCode.Text = "Middle " & gPlayChatterKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gPlayChatterKeyCode.ToString
                End Select


            ' MiniKey and SpeechOutput store P2A2021.ModifierKeys members instead, again matching
            ' the conversion in btnSet_Click.
            Case "MiniKey"
                Select Case gMiniKeyMod
                    Case P2A2021.ModifierKeys.Alt
                        txtKeyCode.Text = "Left " & gMiniKeyCode.ToString
                    Case P2A2021.ModifierKeys.Control
                        txtKeyCode.Text = "Right " & gMiniKeyCode.ToString
                    Case P2A2021.ModifierKeys.Shift
                        txtKeyCode.Text = "Middle " & gMiniKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gMiniKeyCode.ToString
                End Select

            Case "SpeechOutput"
                Select Case gSpeechOutputKeyMod
                    Case P2A2021.ModifierKeys.Alt
                        txtKeyCode.Text = "Left " & gSpeechOutputKeyCode.ToString
                    Case P2A2021.ModifierKeys.Control
                        txtKeyCode.Text = "Right " & gSpeechOutputKeyCode.ToString
                    Case P2A2021.ModifierKeys.Shift
                        txtKeyCode.Text = "Middle " & gSpeechOutputKeyCode.ToString
                    Case Else
                        txtKeyCode.Text = gSpeechOutputKeyCode.ToString
                End Select

            ' An unknown target shows NONE. That text is not empty, so Set never clears anything
            ' for it, and btnSet_Click has no branch that would save a captured key.
            Case Else
                txtKeyCode.Text = "NONE"

        End Select
    End Sub
    ''' <summary>
    ''' Empties the box and zeroes the captured values. Pressing Set afterwards takes the empty-text
    ''' branch and clears the target's saved settings, while Cancel leaves them untouched. Focus
    ''' returns to the box so a new key can be pressed at once, replacing the empty text.
    ''' </summary>
    Private Sub btnClearPTTHotKey_Click(sender As Object, e As EventArgs) Handles btnClearPTTHotKey.Click
        ' Clear the key code
        txtKeyCode.Text = "NONE"
        txtKeyCode.Focus()
        txtKeyCode.SelectAll()
        m_keycodeVal = 0
        m_modVal = 0
        ' The box ends empty, not NONE; the empty string is what btnSet_Click tests for.
        txtKeyCode.Text = ""


    End Sub

    ''' <summary>
    ''' Closes with Cancel without writing anything. Any key captured so far lives only in the
    ''' fields and is dropped.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blanks the code, value and modifier settings of the target. Every target except ptt and
    ''' PlayChatter also has its feature flag switched off.
    ''' </summary>
    Private Sub ClearKeyValue()
        ' There is no Case Else, so an unrecognised target writes nothing. The setting names
        ' blanked in each branch are the same ones btnSet_Click writes for that target, NameOf
        ' names included.
        Select Case TargetName
            Case "ptt"
                gAppDataMgr.SetValue("PTTKeyCode", "", True)
                gAppDataMgr.SetValue(NameOf(gPTTKeyCode), "", True)
                gAppDataMgr.SetValue(NameOf(gPTTKeyMod), "", True)
                ' Only the saved settings and the box change in this method; the globals and any
                ' key armed through the Init calls are not reset here.
                txtKeyCode.Text = ""
            Case "CoPilotRespondToRadio"
                gAppDataMgr.SetValue("CopilotRespondToRadioKeyCode", "", True)
                gAppDataMgr.SetValue("CopilotRespondToRadioKeyVal", "", True)
                gAppDataMgr.SetValue("CopilotRespondToRadioKeyMod", "", True)
                gAppDataMgr.SetBooleanValue("CopilotRespondToRadio", False, True)
                txtKeyCode.Text = ""

            Case "xpdr"
                gAppDataMgr.SetValue("XPDRKeyCode", "", True)
                gAppDataMgr.SetValue(NameOf(gXPDRKeyCode), "", True)
                gAppDataMgr.SetValue(NameOf(gXPDRKeyMod), "", True)
                gAppDataMgr.SetBooleanValue("SqwkFromXpndr", False, True)
                txtKeyCode.Text = ""
            Case "SayIt"
                gAppDataMgr.SetValue("SayItKeyCode", "", True)
                gAppDataMgr.SetValue(NameOf(gSayItKeyCode), "", True)
                gAppDataMgr.SetValue(NameOf(gSayItKeyMod), "", True)
                gAppDataMgr.SetBooleanValue("TalkGPTQuery", False, True)
                txtKeyCode.Text = ""
            Case "SpchAsst"
                gAppDataMgr.SetValue("SpchAsstKeyCode", "", True)
                gAppDataMgr.SetValue(NameOf(gSpchAsstKeyCode), "", True)
                gAppDataMgr.SetValue(NameOf(gSpchAsstKeyMod), "", True)
                gAppDataMgr.SetBooleanValue("SpchAsst", False, True)
                txtKeyCode.Text = ""
            Case "SpeechOutput"
                gAppDataMgr.SetValue("SpeechOutputKeyCode", "", True)
                gAppDataMgr.SetValue(NameOf(gSpeechOutputKeyCode), "", True)
                gAppDataMgr.SetValue(NameOf(gSpeechOutputKeyMod), "", True)
                gAppDataMgr.SetBooleanValue("SpeechOutputEnabled", False, True)
                txtKeyCode.Text = ""

            Case "PlayChatter"
                gAppDataMgr.SetValue("PlayChatterKeyCode", "", True)
                gAppDataMgr.SetValue(NameOf(gPlayChatterKeyCode), "", True)
                gAppDataMgr.SetValue(NameOf(gPlayChatterKeyMod), "", True)
                txtKeyCode.Text = ""

            Case "MiniKey"
                gAppDataMgr.SetValue("MiniKeyCode", "", True)
                gAppDataMgr.SetValue("MiniKeyValue", "", True)
                gAppDataMgr.SetValue("MiniKeyModifier", "", True)
                gAppDataMgr.SetBooleanValue("MiniBcn", False, True)
                txtKeyCode.Text = ""

        End Select

    End Sub
    ''' <summary>
    ''' Works on the trimmed box text in three ways. Empty text clears the target. Text with
    ''' m_keycodeVal still 0 keeps the old key. Anything else converts m_modVal into the target's
    ''' stored form, writes the globals, saves the settings and re-arms the key. DialogResult is OK
    ''' on every path, including the no-change one.
    ''' </summary>
    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click

        DialogResult = Windows.Forms.DialogResult.OK

        ' The saved KeyCode setting is the box text including any prefix, e.g. "Right F5", while
        ' the number (e.g. 116) and the modifier are saved under the names of their globals
        ' (gSayItKeyCode, gSayItKeyMod, ...), the keys the start-up (frmP2AMain) reads them back
        ' with; the copilot and mini keys keep their own keys, which their set-up code reads.
        m_keycode = txtKeyCode.Text.Trim
        If String.IsNullOrEmpty(m_keycode) Then
            ClearKeyValue()
        ElseIf m_keycodeVal = 0 Then
            ' No key was captured in this dialog, so the existing key stays as it is.
        Else

            ' Each branch assigns its globals first, then saves, then calls its Init routine with
            ' the new values. ptt, SayIt, PlayChatter, SpchAsst and xpdr re-arm through gSim only
            ' when it exists; SpeechOutput, CoPilotRespondToRadio and MiniKey call their routines
            ' without that check.
            Select Case TargetName
                Case "ptt"
                    gPTTKeyCode = m_keycodeVal
                    ' PTT keeps the raw modifier bits. Ctrl+Alt+F5 therefore saves 0x60000 here,
                    ' whereas the other targets would reduce that combination to no modifier.
                    gPTTKeyMod = m_modVal
                    gAppDataMgr.SetValue("PTTKeyCode", m_keycode, True)
                    gAppDataMgr.SetValue(NameOf(gPTTKeyCode), gPTTKeyCode, True)
                    gAppDataMgr.SetValue(NameOf(gPTTKeyMod), gPTTKeyMod, True)
                    If Not gSim Is Nothing Then
                        gSim.InitPTTKey(gPTTKeyCode, gPTTKeyMod)
                    End If

                Case "SayIt"
                    gSayItKeyCode = m_keycodeVal
                    ' Only a single modifier survives: Control becomes RButton (2), Shift becomes
                    ' MButton (4) and Alt becomes LButton (1). Any combination, such as Ctrl+Shift
                    ' (0x30000), falls to Keys.None, and the key is saved without a modifier.
                    Select Case m_modVal
                        Case Keys.Control
                            gSayItKeyMod = Keys.RButton
                        Case Keys.Shift
                            gSayItKeyMod = Keys.MButton
                        Case Keys.Alt
                            gSayItKeyMod = Keys.LButton
                        Case Else
                            gSayItKeyMod = Keys.None
                    End Select
                    gAppDataMgr.SetValue("SayItKeyCode", m_keycode, True)
                    gAppDataMgr.SetValue(NameOf(gSayItKeyCode), m_keycodeVal, True)
                    gAppDataMgr.SetValue(NameOf(gSayItKeyMod), gSayItKeyMod, True)

                    If Not gSim Is Nothing Then
                        gSim.InitSayItKey(gSayItKeyCode, gSayItKeyMod)
                    End If

                Case "PlayChatter"
                    gPlayChatterKeyCode = m_keycodeVal
                    Select Case m_modVal
                        Case Keys.Control
                            gPlayChatterKeyMod = Keys.RButton
                        Case Keys.Shift
                            gPlayChatterKeyMod = Keys.MButton
                        Case Keys.Alt
                            gPlayChatterKeyMod = Keys.LButton
                        Case Else
                            gPlayChatterKeyMod = Keys.None
                    End Select
                    gAppDataMgr.SetValue("PlayChatterKeyCode", m_keycode, True)
                    gAppDataMgr.SetValue(NameOf(gPlayChatterKeyCode), m_keycodeVal, True)
                    gAppDataMgr.SetValue(NameOf(gPlayChatterKeyMod), gPlayChatterKeyMod, True)

                    If Not gSim Is Nothing Then
                        ' Unlike the other gSim calls, this one is passed no values;
                        ' gPlayChatterKeyCode and gPlayChatterKeyMod have been assigned just
                        ' above.
                        gSim.InitPlayChatterKey()
                    End If

                Case "SpchAsst"
                    gSpchAsstKeyCode = m_keycodeVal
                    Select Case m_modVal
                        Case Keys.Control
                            gSpchAsstKeyMod = Keys.RButton
                        Case Keys.Shift
                            gSpchAsstKeyMod = Keys.MButton
                        Case Keys.Alt
                            gSpchAsstKeyMod = Keys.LButton
                        Case Else
                            gSpchAsstKeyMod = Keys.None
                    End Select
                    gAppDataMgr.SetValue("SpchAsstKeyCode", m_keycode, True)
                    gAppDataMgr.SetValue(NameOf(gSpchAsstKeyCode), m_keycodeVal, True)
                    gAppDataMgr.SetValue(NameOf(gSpchAsstKeyMod), gSpchAsstKeyMod, True)

                    If Not gSim Is Nothing Then
                        gSim.InitSpchAsstKey(gSpchAsstKeyCode, gSpchAsstKeyMod)
                    End If

                Case "SpeechOutput"

                    gSpeechOutputKeyCode = m_keycodeVal
                    ' Converts to P2A2021.ModifierKeys members rather than mouse-button codes,
                    ' with 0 for no modifier or several. SetFormValues reads the result back with
                    ' the same members.
                    Select Case m_modVal
                        Case Keys.Control
                            gSpeechOutputKeyMod = P2A2021.ModifierKeys.Control
                        Case Keys.Shift
                            gSpeechOutputKeyMod = P2A2021.ModifierKeys.Shift
                        Case Keys.Alt
                            gSpeechOutputKeyMod = P2A2021.ModifierKeys.Alt
                        Case Else
                            gSpeechOutputKeyMod = 0
                    End Select
                    gAppDataMgr.SetValue("SpeechOutputKeyCode", m_keycode, True)
                    gAppDataMgr.SetValue(NameOf(gSpeechOutputKeyCode), gSpeechOutputKeyCode, True)
                    gAppDataMgr.SetValue(NameOf(gSpeechOutputKeyMod), gSpeechOutputKeyMod, True)
                    modP2AEventGlobal.InitSpeechOutputKey(gSpeechOutputKeyCode, gSpeechOutputKeyMod)

                Case "xpdr"
                    gXPDRKeyCode = m_keycodeVal
                    Select Case m_modVal
                        Case Keys.Control
                            gXPDRKeyMod = Keys.RButton
                        Case Keys.Shift
                            gXPDRKeyMod = Keys.MButton
                        Case Keys.Alt
                            gXPDRKeyMod = Keys.LButton
                        Case Else
                            gXPDRKeyMod = Keys.None
                    End Select
                    gAppDataMgr.SetValue("XPDRKeyCode", m_keycode, True)
                    gAppDataMgr.SetValue(NameOf(gXPDRKeyCode), m_keycodeVal, True)
                    gAppDataMgr.SetValue(NameOf(gXPDRKeyMod), gXPDRKeyMod, True)
                    If Not gSim Is Nothing Then
                        gSim.InitXPDRKey(gXPDRKeyCode, gXPDRKeyMod)
                    End If

                Case "CoPilotRespondToRadio"
                    gCopilotRespondToRadioKeyCode = m_keycodeVal

                    Select Case m_modVal
                        Case Keys.Control
                            gCopilotRespondToRadioKeyMod = Keys.RButton
                        Case Keys.Shift
                            gCopilotRespondToRadioKeyMod = Keys.MButton
                        Case Keys.Alt
                            gCopilotRespondToRadioKeyMod = Keys.LButton
                        Case Else
                            gCopilotRespondToRadioKeyMod = Keys.None
                    End Select
                    gAppDataMgr.SetValue("CopilotRespondToRadioKeyCode", m_keycode, True)
                    ' The number goes under a literal name here rather than the global's name.
                    ' ClearKeyValue blanks these same three names.
                    gAppDataMgr.SetValue("CopilotRespondToRadioKeyVal", m_keycodeVal, True)
                    gAppDataMgr.SetValue("CopilotRespondToRadioKeyMod", gCopilotRespondToRadioKeyMod, True)
                    modP2AEventGlobal.InitCopilotRespondToRadioKey(gCopilotRespondToRadioKeyCode, gCopilotRespondToRadioKeyMod)

                Case "MiniKey"
                    gMiniKeyCode = m_keycodeVal
                    Select Case m_modVal
                        Case Keys.Control
                            gMiniKeyMod = P2A2021.ModifierKeys.Control
                        Case Keys.Shift
                            gMiniKeyMod = P2A2021.ModifierKeys.Shift
                        Case Keys.Alt
                            gMiniKeyMod = P2A2021.ModifierKeys.Alt
                        Case Else
                            gMiniKeyMod = 0
                    End Select
                    gAppDataMgr.SetValue("MiniKeyCode", m_keycode, True)
                    gAppDataMgr.SetValue("MiniKeyValue", m_keycodeVal, True)
                    gAppDataMgr.SetValue("MiniKeyModifier", gMiniKeyMod, True)
                    ' gInitMiniKey takes no arguments; gMiniKeyCode and gMiniKeyMod are set before
                    ' it runs.
                    gInitMiniKey()

            End Select
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' A modifier key pressed on its own wipes the capture, so a combination is recorded only from
    ''' its final non-modifier key. For example, Ctrl down clears; then F5 down with Ctrl held
    ''' records 116 with 0x20000 and shows "Right F5".
    ''' </summary>
    Private Sub txtKeyCode_keyDown(sender As Object, e As KeyEventArgs) Handles txtKeyCode.KeyDown, Me.KeyDown

        Select Case e.KeyCode
            Case Keys.ShiftKey, Keys.ControlKey, Keys.Menu, Keys.LShiftKey, Keys.RShiftKey, Keys.LControlKey, Keys.RControlKey, Keys.LMenu, Keys.RMenu, Keys.Alt

                ' This empties the box. Pressing a modifier alone and then Set therefore clears
                ' the target, just as the Clear button does.
                m_keycode = ""
                m_keycodeVal = 0
                m_modVal = 0
                txtKeyCode.Text = ""
            Case Else
                ' The modifier bits of KeyData (KeyValue carries them too under mono, so KeyData
                ' less KeyValue would lose them). Ctrl+F5 gives 0x20000, which is Keys.Control.
                ' Ctrl+Alt gives 0x60000, which matches no case below, so the box shows the bare
                ' key name but m_modVal keeps both bits.
                m_modVal = e.Modifiers
                ' KeyCode carries no modifier bits, so a given key yields the same value whatever
                ' is held; the modifiers travel only in m_modVal.
                m_keycodeVal = e.KeyCode
                m_keycode = e.KeyCode.ToString
                Select Case m_modVal
                    Case Keys.Control
                        txtKeyCode.Text = "Right " & m_keycode
                    Case Keys.Alt
                        txtKeyCode.Text = "Left " & m_keycode
                    Case Keys.Shift
                        txtKeyCode.Text = "Middle " & m_keycode
                    Case Else
                        txtKeyCode.Text = m_keycode
                End Select
        End Select


    End Sub

    ''' <summary>
    ''' Shown is raised only the first time the form is displayed. The focus sends key presses to
    ''' the box's KeyDown handler from the start.
    ''' </summary>
    Private Sub frmHotKeySet_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        txtKeyCode.Focus()
        txtKeyCode.SelectAll()
    End Sub

    ''' <summary>
    ''' VisibleChanged runs on every showing, not just the first, so a reused dialog re-reads the
    ''' globals for the current TargetName each time. It also fires on hiding, when nothing is done.
    ''' </summary>
    Private Sub frmHotKeySet_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            m_keycodeVal = 0    ' a key captured at an earlier showing is not saved for this target
            SetFormValues()
        End If
    End Sub
End Class
