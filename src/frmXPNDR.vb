' Transponder keypad window that builds a squawk code in lblDisplay and sends it to the shared
' gRadioStack. Digits come from the 0–7 buttons or the keyboard, and all of them pass through
' UpdateNumberDisplay. The label's text is the only store for the entry in progress. OK, the Enter
' key or the VFR button writes the code to the radio stack. The mode buttons write either
' TransponderModeX (when gSim.SimVersion is "MSFS20") or TransponderMode, and then light the
' matching indicator. Back and Enter hide the form instead of closing it, and Result records which
' path was taken.
Imports System.Threading
Public Class frmXPNDR

#Region "Members"
    ''' <summary>
    ''' Created when the form is constructed, so the context belongs to the thread that builds the
    ''' form. Send blocks the caller until the delegate has run on that context.
    ''' </summary>
    Public Property SynchContext As WindowsFormsSynchronizationContext = New WindowsFormsSynchronizationContext
#End Region

#Region "UIBindingSourceAction Methods From Example"
    ' These Methods are to allow Thread Safe calls of UI Elements (BindingSource)
    ' Calls are synchronous, but UI Updates are concurrent
    ' Using SendOrPostCallback, you have the option of running BeginInvoke or Invoke 
    'Usage:
    'UIBindingSourceAction(Of BindingSource)(bsr, Sub(ctrl) ctrl.MoveNext())
    '   For Each TBox in Me.Controls
    'UIAction(Of TextBox)(TBox, Sub(TBX) TBX.Text = bsp.Current)

    Public Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, ByVal Action As Action(Of BindingSource))
        ' The lambda captures control, so Action runs with the caller's BindingSource on the
        ' context thread while the caller waits.
        SynchContext.Send(New SendOrPostCallback(Sub() Action(control)), Nothing)
    End Sub


#End Region

#Region "UIAction Methods From Example"
    ' These Methods are to allow Thread Safe calls of UI Elements (Other than BindingSource)
    ' Calls are synchronous, but UI Updates are concurrent
    ' Using SendOrPostCallback, you have the option of running BeginInvoke or Invoke 
    'Usage:
    '   For Each TBox in Me.Controls
    'UIAction(Of TextBox)(TBox, Sub(TBX) TBX.Text = bsp.Current)

    Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As Action(Of Control))
        SynchContext.Send(New SendOrPostCallback(Sub() Action(control)), Nothing)
    End Sub

#Region "Thread-Safe Controls Access Code"


    ' Setter for the Textbox TEXT property
    Private Sub SetText(ByVal TxtBox As TextBox, ByVal txt As String)
        ' When called from another thread, the method re-enters itself through Invoke on the
        ' owning thread. That second call sees InvokeRequired as False and sets the text; the Exit
        ' Sub stops the first call from also writing the text on the wrong thread.
        If TxtBox.InvokeRequired Then
            TxtBox.Invoke(New setTextDelegate(AddressOf SetText), TxtBox, txt)
            Exit Sub
        End If
        TxtBox.Text = txt
    End Sub
    Private Delegate Sub setTextDelegate(ByVal TxtBox As TextBox, ByVal txt As String)

    ' Setter for the Label TEXT property
    Private Sub SetLabelText(ByVal Lbl As Label, ByVal txt As String)
        If Lbl.InvokeRequired Then
            Lbl.Invoke(New setLabelTextDelegate(AddressOf SetLabelText), Lbl, txt)
            Exit Sub
        End If
        Lbl.Text = txt
    End Sub
    Private Delegate Sub setLabelTextDelegate(ByVal Lbl As Label, ByVal txt As String)

    ' Getter for the Label TEXT property
    Private Function GetLabelText(ByVal Lbl As Label) As String
        If Lbl.InvokeRequired Then
            ' Invoke returns Object, so the text produced by the marshalled call is converted back
            ' with CStr.
            Return CStr(Lbl.Invoke(New getLabelTextDelegate(AddressOf GetLabelText), Lbl))
        Else
            Return Lbl.Text
        End If
    End Function
    Private Delegate Function getLabelTextDelegate(ByVal Lbl As Label) As String

#End Region
#End Region

#Region "Properties"
    Public Property TopRightLocation As Point
        Get
            ' Treats the form's top-right corner as 460 pixels right of Location. For example,
            ' Location (100, 50) gives (560, 50), and the setter reverses this.
            Dim abc As New Point((Me.Location.X + 460), Me.Location.Y)
            Return abc
        End Get
        Set(value As Point)
            Me.Location = New Point(value.X - 460, value.Y)
        End Set
    End Property
#End Region

    Private Sub btnVFR_Click(sender As Object, e As EventArgs) Handles btnVFR.Click
        If gRadioStack IsNot Nothing Then
            ' A zero code falls back to 1200 before it is displayed and written. The VFR code
            ' bypasses the four-digit check used by OK and Enter.
            If gVFRSquawkCode = 0 Then gVFRSquawkCode = 1200
            SetLabelText(lblDisplay, gVFRSquawkCode)
            gRadioStack.TransponderCode = gVFRSquawkCode
        End If
    End Sub

    Private Sub btnBackspace_Click(sender As Object, e As EventArgs) Handles btnBackspace.Click
        Dim tmp As String = GetLabelText(lblDisplay)
        ' An empty display stays empty. Otherwise only the last character is dropped, for example
        ' "1234" becomes "123".
        If tmp.Length > 0 Then SetLabelText(lblDisplay, tmp.Substring(0, tmp.Length - 1))
    End Sub

    Private Sub NumberKeypadButtons_Click(sender As Object, e As EventArgs) Handles btn3.Click, btn2.Click, btn1.Click, btn0.Click, btn7.Click, btn6.Click, btn5.Click, btn4.Click
        ' Only buttons 0–7 are wired here, so Val of the caption is always a single octal digit.
        Dim number As Double = Val(sender.text)
        UpdateNumberDisplay(CInt(number))
    End Sub

    Private Sub UpdateNumberDisplay(Val As Integer)
        If gRadioStack Is Nothing Then Exit Sub
        Dim shift As Boolean = True ' Always shifted
        ' The entry length is read back from the label, because the label is the only record of
        ' digits typed so far.
        Dim numericEntry As Integer = GetLabelText(lblDisplay).Length


        ' Because shift is always True, the Xor is False only when the display is empty and the
        ' digit is 0. So a leading zero is ignored, and any other digit goes on.
        If shift Xor (numericEntry = 0 AndAlso Val = 0) Then
            ' Digits 8 and 9 are rejected because transponder digits run from 0 to 7.
            If shift = (Val > 7) Then ' Can't enter an 8 or 9
                Exit Sub
            ElseIf shift = (numericEntry = 4) Then
                SetLabelText(lblDisplay, "")
            End If
            SetLabelText(lblDisplay, GetLabelText(lblDisplay) & CStr(Val))
        End If
    End Sub

    Private Sub SetMode(mode As TransponderMode)
        ' All four indicators are set to gray first, so exactly one is green afterwards. If there
        ' is no radio stack, all of them stay gray.
        btnOFF.Image = My.Resources.Indicator_Gray
        btnSTBY.Image = My.Resources.Indicator_Gray
        btnON.Image = My.Resources.Indicator_Gray
        btnALT.Image = My.Resources.Indicator_Gray
        If gRadioStack Is Nothing Then Exit Sub

        Select Case mode
            Case TransponderMode.Off
                btnOFF.Image = My.Resources.Indicator_Green
            Case TransponderMode.Standby
                btnSTBY.Image = My.Resources.Indicator_Green
            Case TransponderMode.Active
                btnON.Image = My.Resources.Indicator_Green
            Case TransponderMode.Alt
                btnALT.Image = My.Resources.Indicator_Green
        End Select
        ' Refresh repaints the buttons immediately instead of waiting for the next paint cycle.
        btnOFF.Refresh()
        btnSTBY.Refresh()
        btnON.Refresh()
        btnALT.Refresh()

    End Sub

    ''' <summary>
    ''' Same indicator logic as the overload above, but for the TransponderModeX enum used with
    ''' MSFS20.
    ''' </summary>
    Private Sub SetMode(mode As TransponderModeX)
        btnOFF.Image = My.Resources.Indicator_Gray
        btnSTBY.Image = My.Resources.Indicator_Gray
        btnON.Image = My.Resources.Indicator_Gray
        btnALT.Image = My.Resources.Indicator_Gray
        If gRadioStack Is Nothing Then Exit Sub

        Select Case mode
            Case TransponderModeX.Off
                btnOFF.Image = My.Resources.Indicator_Green
            Case TransponderModeX.Standby
                btnSTBY.Image = My.Resources.Indicator_Green
            Case TransponderModeX.Active
                btnON.Image = My.Resources.Indicator_Green
            Case TransponderModeX.Alt
                btnALT.Image = My.Resources.Indicator_Green
        End Select
        btnOFF.Refresh()
        btnSTBY.Refresh()
        btnON.Refresh()
        btnALT.Refresh()

    End Sub

    Private Sub btnOFF_Click(sender As Object, e As EventArgs) Handles btnOFF.Click
        If gRadioStack Is Nothing Then Exit Sub

        ' The simulator version decides which property and enum are written, and the display
        ' follows the same choice.
        If gSim.SimVersion = "MSFS20" Then
            gRadioStack.TransponderModeX = TransponderModeX.Off
            SetMode(TransponderModeX.Off)
        Else
            gRadioStack.TransponderMode = TransponderMode.Off
            SetMode(TransponderMode.Off)
        End If
    End Sub

    Private Sub btnSTBY_Click(sender As Object, e As EventArgs) Handles btnSTBY.Click
        If gRadioStack Is Nothing Then Exit Sub

        If gSim.SimVersion = "MSFS20" Then
            gRadioStack.TransponderModeX = TransponderModeX.Standby
            SetMode(TransponderModeX.Standby)
        Else
            gRadioStack.TransponderMode = TransponderMode.Standby
            SetMode(TransponderMode.Standby)
        End If

    End Sub

    Private Sub btnON_Click(sender As Object, e As EventArgs) Handles btnON.Click
        If gRadioStack Is Nothing Then Exit Sub

        If gSim.SimVersion = "MSFS20" Then
            gRadioStack.TransponderModeX = TransponderModeX.Active
            SetMode(TransponderModeX.Active)
        Else
            gRadioStack.TransponderMode = TransponderMode.Active
            SetMode(TransponderMode.Active)
        End If

    End Sub

    Private Sub btnALT_Click(sender As Object, e As EventArgs) Handles btnALT.Click
        If gRadioStack Is Nothing Then Exit Sub

        If gSim.SimVersion = "MSFS20" Then
            gRadioStack.TransponderModeX = TransponderModeX.Alt
            SetMode(TransponderModeX.Alt)
        Else
            gRadioStack.TransponderMode = TransponderMode.Alt
            SetMode(TransponderMode.Alt)
        End If

    End Sub


    ' Result can be Cancel (Back) or OK
    Public Property Result As System.Windows.Forms.DialogResult
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        ' Hides rather than closes the form, so the same instance and its entered code can be
        ' shown again.
        Me.Result = DialogResult.Cancel 'Exit and remember the choice
        Me.Hide()
    End Sub

    Public Property TransponderCode As String
        Get
            ' Reads and writes the label directly. Setting it does not go through
            ' UpdateNumberDisplay, so the digit rules are not applied.
            Return GetLabelText(lblDisplay)
        End Get
        Set(value As String)
            SetLabelText(lblDisplay, value)
        End Set
    End Property


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Result = DialogResult.OK 'used to disply message on frmPos
        If gRadioStack IsNot Nothing Then
            ' Only a complete four-digit entry is sent; a shorter one leaves the radio stack's
            ' code unchanged. Val("7700") gives 7700. Unlike Enter, this button does not hide the
            ' form.
            If GetLabelText(lblDisplay).Length = 4 Then
                gRadioStack.TransponderCode = CInt(Val(GetLabelText(lblDisplay)))
            End If
        End If
    End Sub

    Private Sub btnFlightID_Click(sender As Object, e As EventArgs) Handles btnFlightID.Click

        If gDlgAlphaPad.Visible = False Then
            ' Lines up the alpha pad's right edge with this form's right edge and puts it at the
            ' same top.
            gDlgAlphaPad.Location = New Point(Me.Right - gDlgAlphaPad.Width, Me.Top)

            Dim dlgResult As DialogResult = gDlgAlphaPad.ShowDialog(Me)
            ' On OK the text is upper-cased and shown on the button. It is also stored as the call
            ' sign, saved through gAppDataMgr, and then the call sign is reloaded.
            If gDlgAlphaPad.DialogResult = DialogResult.OK Then
                btnFlightID.Text = gDlgAlphaPad.Value.ToUpper
                gCallSign.FlightTailNumber = btnFlightID.Text
                gAppDataMgr.SetValue(CallSignSettingKey.FlightTailNumber, gCallSign.FlightTailNumber, True)
                gCallSign.Load()
            End If
        End If

    End Sub


    Private Sub frmXPNDR_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Does the same as OK, then hides the form.
        If e.KeyCode = Keys.Enter Then 'return is pressed
            Me.Result = DialogResult.OK 'used to disply message on frmPos
            If gRadioStack IsNot Nothing Then
                If GetLabelText(lblDisplay).Length = 4 Then
                    gRadioStack.TransponderCode = CInt(Val(GetLabelText(lblDisplay)))
                End If
            End If
            Me.Hide()
        End If
    End Sub


#Region "KeyPad Handlers"

    ''' <summary>
    ''' Attached in Load to child controls, so digit keys still work while a button or group box has
    ''' focus.
    ''' </summary>
    Private Sub OnKeyPressed(sender As Object, e As KeyPressEventArgs)
        ' Key was pressed
        Dim value As Integer
        If Integer.TryParse(e.KeyChar.ToString(), value) Then
            ' Numeric Value Pressed
            UpdateNumberDisplay(value)
        End If
    End Sub

    ''' <summary>
    ''' Wired to KeyDown events despite its name. Enter behaves like OK plus hide, and Backspace
    ''' acts as Back (Cancel and hide) rather than deleting a digit.
    ''' </summary>
    Private Sub OnKeyUp(sender As Object, e As KeyEventArgs)
        ' Key was pressed
        If e.KeyCode = Keys.Enter Then 'return is pressed
            Me.Result = DialogResult.OK 'used to disply message on frmPos
            If gRadioStack IsNot Nothing Then
                If GetLabelText(lblDisplay).Length = 4 Then
                    gRadioStack.TransponderCode = CInt(Val(GetLabelText(lblDisplay)))
                End If
            End If
            Me.Hide()


        End If
        If e.KeyCode = Keys.Back Then
            btnBack_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Form-level counterpart of OnKeyPressed for keys the form itself receives.
    ''' </summary>
    Private Sub frmXPNDR_KeyPressLevel1(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Key was pressed
        Dim value As Integer
        If Integer.TryParse(e.KeyChar.ToString(), value) Then
            ' Numeric Value Pressed
            UpdateNumberDisplay(value)
        End If
    End Sub

    Private Sub frmXPNDR_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If gSim IsNot Nothing Then
            ' Binding and the first indicator state are set only when gSim, gAcft and gRadioStack
            ' all exist. The indicator is taken from TransponderMode whatever the simulator
            ' version.
            If gAcft IsNot Nothing AndAlso gRadioStack IsNot Nothing Then
                SimAcftBindingSource.DataSource = gAcft
                bsRadioStack.DataSource = gRadioStack
                SetMode(gRadioStack.TransponderMode)
            End If
        End If
        For Each c As Control In Me.Controls
            ' This is to Handle "Other Key" press when focus is within the Dialog (was not handling some keys)
            AddHandler c.KeyPress, AddressOf OnKeyPressed
            AddHandler c.KeyDown, AddressOf OnKeyUp
            ' Handlers are added to top-level controls and their direct children (the group boxes)
            ' only; controls nested deeper get none.
            For Each sub_container As Control In c.Controls ' for the GroupBoxes
                AddHandler sub_container.KeyPress, AddressOf OnKeyPressed
                AddHandler sub_container.KeyDown, AddressOf OnKeyUp
            Next
        Next


    End Sub

#End Region

End Class
