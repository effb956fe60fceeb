' A numeric keypad dialog that tunes the standby frequency of the active COM channel (1 or 2) in
' the shared global radio stack. It can also search for ATC controllers, either near the
' aircraft's position or by airport ident, and assign one as the standby controller. Digits from
' the buttons or the keyboard build up the text in lblFreqEntry. OK or Enter turns that text into
' a number and writes it to the active channel. The form is hidden rather than closed, so one
' instance is reused. Each time it becomes visible it rebinds to the radio stack and refreshes
' that binding on the simulator's half-second timer until it is hidden again.
Imports System.ComponentModel
Imports System.Threading

Public Class frmComFreq

    ''' <summary>
    ''' The context is created on the thread that constructs the form, so Send calls made from any
    ''' thread, such as timer events, run on the UI thread and block until they finish.
    ''' </summary>
    Public Property SynchContext As New WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Starts False, so the first mute click mutes.
    ''' </summary>
    Private isMuted As Boolean

    Public Sub New()
        InitializeComponent()
        TopMost = True
    End Sub

    ''' <summary>
    ''' Runs Action on the UI thread through SynchContext and passes it the given BindingSource.
    ''' Every data-source change and binding reset in this form goes through this method.
    ''' </summary>
    Public Sub UIBindingSourceAction(Of T As BindingSource)(control As T, Action As Action(Of BindingSource))
        SynchContext.Send(New SendOrPostCallback(
            Sub()
                Action(control)
            End Sub), Nothing)
    End Sub
    Public Sub UIAction(Of T As Control)(control As T, Action As Action(Of Control))
        SynchContext.Send(New SendOrPostCallback(
            Sub()
                Action(control)
            End Sub), Nothing)
    End Sub

    ''' <summary>
    ''' Calls itself again through Invoke when called off the UI thread, so the Else branch does the
    ''' actual assignment on the right thread.
    ''' </summary>
    Private Sub UpdateTextBox(ByVal TxtBox As TextBox, ByVal txt As String)
        If TxtBox.InvokeRequired Then
            TxtBox.Invoke(New upTextBoxText(AddressOf UpdateTextBox), New Object() {TxtBox, txt})
        Else
            TxtBox.Text = txt
        End If
    End Sub

    Private Sub UpdateLabel(ByVal Lbl As Label, ByVal txt As String)
        If Lbl.InvokeRequired Then
            Lbl.Invoke(New upText(AddressOf UpdateLabel), New Object() {Lbl, txt})
        Else
            Lbl.Text = txt
        End If
    End Sub

    Private Delegate Sub upText(ByVal Lbl As Label, ByVal txt As String)
    Private Delegate Sub upTextBoxText(ByVal TxtBox As TextBox, ByVal txt As String)

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnBackspace.Click
        RemoveDigit()
    End Sub

    ''' <summary>
    ''' The entry has the form "ddd.ddd". At length 5, as in "123.4", cutting back to "123" drops
    ''' the digit together with the dot that AddDigit inserted. Any other length, such as "123.45",
    ''' loses only its last character and becomes "123.4". An empty entry is left as it is.
    ''' </summary>
    Private Sub RemoveDigit()
        If lblFreqEntry.Text.Length > 0 Then
            If lblFreqEntry.Text.Length = 5 Then 'Special Case:  Remove '.' and Left 2 Digits
                lblFreqEntry.Text = lblFreqEntry.Text.Substring(0, 3)
            Else 'Remove Right most Digit
                lblFreqEntry.Text = lblFreqEntry.Text.Substring(0, lblFreqEntry.Text.Length - 1)
            End If
        End If
    End Sub

    Private Sub btn_Click(sender As Object, e As EventArgs) Handles btn7.Click, btn6.Click, btn5.Click, btn4.Click, btn3.Click, btn2.Click, btn1.Click, btn0.Click, btn9.Click, btn8.Click
        ' Val reads each digit button's caption through late binding, so each caption must start
        ' with its digit.
        Dim x As Double = Val(sender.Text) 'Fetch Digit
        AddDigit(CInt(x))
    End Sub

    ''' <summary>
    ''' Builds at most three whole digits, then a dot, then three decimals. For example, pressing 1,
    ''' 2, 3, 4, 5, 6 gives "123.456", which is seven characters, and any further digits are
    ''' ignored. A leading zero is rejected, so the entry never starts with 0.
    ''' </summary>
    Private Sub AddDigit(ByVal digit As Integer)
        If lblFreqEntry.Text.Length = 0 And digit = 0 Then Exit Sub 'Don't start with 0
        If lblFreqEntry.Text.Length > 6 Then Exit Sub 'We have 7 possibilities
        If lblFreqEntry.Text.Length = 3 Then 'Add a '.' before adding a 4th digit 
            lblFreqEntry.Text &= "." & digit
        Else
            lblFreqEntry.Text &= digit
        End If
    End Sub

    ''' <summary>
    ''' Turns both indicators gray and then lights only channel c. A value other than 1 or 2, or a
    ''' missing sim or radio stack, leaves both gray.
    ''' </summary>
    Private Sub ResetAllCOMButtons(ByVal c As Integer)

        btnCom1.Image = My.Resources.ImageResources.Indicator_Gray
        btnCom2.Image = My.Resources.ImageResources.Indicator_Gray

        If gSim IsNot Nothing Then
            If gRadioStack IsNot Nothing Then
                Select Case c
                    Case 1
                        btnCom1.Image = My.Resources.ImageResources.Indicator_Green
                    Case 2
                        btnCom2.Image = My.Resources.ImageResources.Indicator_Green
                End Select
                btnCom1.Refresh()
                btnCom2.Refresh()
            End If
        End If

    End Sub

    Private Sub btnCOM1_Click(sender As Object, e As EventArgs) Handles btnCom1.Click
        If gSim Is Nothing Then Exit Sub
        If gRadioStack Is Nothing Then Exit Sub

        ' The label is updated before the channel is switched. btnSetFrequency_Click later reads
        ' the channel back from the last character of this label.
        UpdateRadioStackDisplay(1)
        gRadioStack.ActiveComChannel = 1
        ResetAllCOMButtons(1)
    End Sub

    Private Sub btnCOM2_Click(sender As Object, e As EventArgs) Handles btnCom2.Click
        If gSim Is Nothing Then Exit Sub
        If gRadioStack Is Nothing Then Exit Sub

        UpdateRadioStackDisplay(2)
        gRadioStack.ActiveComChannel = 2
        ResetAllCOMButtons(2)
    End Sub

    Public Property Result As DialogResult

    ''' <summary>
    ''' Records Cancel and saves the window position, then hides the form instead of closing it, so
    ''' the same instance can be shown again.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Result = Windows.Forms.DialogResult.Cancel

        gAppDataMgr.SetValue("ComFreqFormLocX", CStr(Me.Location.X), True)
        gAppDataMgr.SetValue("ComFreqFormLocY", CStr(Me.Location.Y), True)

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Unlike Enter, OK keeps the form open and clears the entry, ready for another frequency.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SetFreqFromEntry()
        lblFreqEntry.Text = ""
    End Sub

    Private Sub frmComFreq_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        gAppDataMgr.SetValue("ComFreqFormLocX", CStr(Me.Location.X), True)
        gAppDataMgr.SetValue("ComFreqFormLocY", CStr(Me.Location.Y), True)
    End Sub

    Private Sub frmComFreq_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter inside the ident box is left to txtICAO_KeyDown, which runs a search instead
            ' of tuning.
            If txtICAO.Focused Then Exit Sub
            SetFreqFromEntry()
            Me.Hide()
        ElseIf e.KeyCode = Keys.Back Then
            RemoveDigit()
        End If
    End Sub

    ''' <summary>
    ''' Result is set to OK even when nothing is written. The entry is applied only with three or
    ''' more characters. Val reads the leading number, so "123.45" gives 123.45. "12" is ignored
    ''' because it is too short. Any active channel other than 1 writes COM2.
    ''' </summary>
    Private Sub SetFreqFromEntry()
        Result = DialogResult.OK

        If gSim IsNot Nothing Then
            If gRadioStack IsNot Nothing Then
                If lblFreqEntry.Text.Length > 2 Then
                    If gRadioStack.ActiveComChannel = "1" Then
                        gRadioStack.Com1StandbyFreq = CSng(Val(lblFreqEntry.Text))
                    Else
                        gRadioStack.Com2StandbyFreq = CSng(Val(lblFreqEntry.Text))
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' KeyPreview, set in Load, lets the form see digit keys before the focused control. Any
    ''' character that parses as an integer goes to AddDigit.
    ''' </summary>
    Private Sub frmComFreq_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Dim digit As Integer
        If Integer.TryParse(e.KeyChar.ToString(), digit) Then
            AddDigit(digit)
        End If
    End Sub

    Private Sub frmComFreq_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The form starts collapsed at 400 pixels with the search panel hidden. btnFind_Click
        ' toggles between this size and 560.
        Me.KeyPreview = True
        PanelBot.Visible = False
        Me.Height = 400


        ' The bar runs from 0 to 100, so a gVolume of 0.75 shows as 75.
        pbVolume.Value = CInt(gVolume * 100)

        If gSim IsNot Nothing Then
            If gRadioStack IsNot Nothing Then
                UIBindingSourceAction(bsRadioStack, Sub(bs As BindingSource)
                                                        bs.DataSource = gRadioStack
                                                    End Sub)
                ResetAllCOMButtons(gRadioStack.ActiveComChannel)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-reads the bound radio stack values without rebuilding the schema. It is called on the
    ''' half-second timer and goes through SynchContext, so it is safe to call from the timer's
    ''' thread.
    ''' </summary>
    Private Sub RefreshBindings()
        UIBindingSourceAction(bsRadioStack, Sub(bs As BindingSource)
                                                bs.ResetBindings(False)
                                            End Sub)
    End Sub

    ''' <summary>
    ''' Only the "ActiveCom" property name is handled. Every other change is ignored, and the label
    ''' is written in a shorter "COM" format than the one UpdateRadioStackDisplay uses.
    ''' </summary>
    Private Sub PropertyChangedCallback(sender As Object, e As PropertyChangedEventArgs)
        If gSim Is Nothing Then Exit Sub
        If gRadioStack Is Nothing Then Exit Sub

        Select Case e.PropertyName
            Case "ActiveCom"
                lblComChnl.Text = "COM" & gRadioStack.ActiveComChannel
        End Select

    End Sub

    Private Sub FreqOnShow(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub

    Private Sub frmComFreq_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            If gSim IsNot Nothing Then
                ' Removing the handler before adding it keeps repeated shows from subscribing
                ' RefreshBindings more than once.
                RemoveHandler gSim.HalfSecondTimerFired, AddressOf RefreshBindings
                AddHandler gSim.HalfSecondTimerFired, AddressOf RefreshBindings
                If gRadioStack IsNot Nothing Then
                    UIBindingSourceAction(bsRadioStack, Sub(bs As BindingSource)
                                                            bs.DataSource = gRadioStack
                                                        End Sub)
                    ResetAllCOMButtons(gRadioStack.ActiveComChannel)
                    UpdateRadioStackDisplay(gRadioStack.ActiveComChannel)
                    ' The entry is cleared here because Enter hides the form without clearing it.
                    lblFreqEntry.Text = ""

                End If

            End If
        ElseIf gSim IsNot Nothing Then
            ' Once the form is hidden, the radio stack bindings stop refreshing.
            RemoveHandler gSim.HalfSecondTimerFired, AddressOf RefreshBindings
        End If
    End Sub

    Private Sub btnSwap_Click(sender As Object, e As EventArgs) Handles btnSwap.Click
        If gSim Is Nothing Then Exit Sub
        ' Swapping requires a live simulator connection, not just a sim object.
        If gSim.IsConnected = False Then Exit Sub

        If gRadioStack IsNot Nothing Then

            If gRadioStack.ActiveComChannel = "1" Then
                gRadioStack.SwapCom1()
            Else 'Active using Com2
                gRadioStack.SwapCom2()
            End If

        End If

    End Sub

    Private Sub lblComChnl_Click(sender As Object, e As EventArgs) Handles lblComChnl.Click
    End Sub

    Private Sub UpdateRadioStackDisplay(ByVal ch As Integer)
        lblComChnl.Text = "RadioStack COM" & ch
    End Sub

    Private Sub btnSearchNearest_Click(sender As Object, e As EventArgs) Handles btnSearchNearest.Click
        btnSearchNearest.ForeColor = Color.Lime
        btnSearchICAO.ForeColor = Color.Aqua
        Search()
    End Sub

    Private Sub btnFindByICAO_Click(sender As Object, e As EventArgs) Handles btnSearchICAO.Click
        btnSearchNearest.ForeColor = Color.Aqua
        btnSearchICAO.ForeColor = Color.Lime

        If txtICAO.Text.Length > 0 Then Search()
    End Sub

    Private Sub BindByICAO()
        ' Idents of two or fewer characters are ignored. Controllers are sorted alphabetically by
        ' their type's enum name, so Approach comes before Tower.
        If txtICAO.Text.Length <= 2 Then Exit Sub
        Dim ap As Airport = FlightData.GetAirport(txtICAO.Text, True, True)
        If ap IsNot Nothing Then
            bsControllers.DataSource = ap.Controllers.OrderBy(Function(c) System.Enum.GetName(GetType(ATCControllerType), c.Type)).ToList
        End If

    End Sub

    ''' <summary>
    ''' Searches only when the aircraft has a non-empty position. Otherwise the controller list
    ''' keeps its previous contents.
    ''' </summary>
    Private Sub BindByLocation()
        If gAcft IsNot Nothing Then
            If gAcft.Position IsNot Nothing Then
                If gAcft.Position.IsEmpty = False Then
                    BindByLocation(gAcft.Position)
                End If
            End If
        End If
    End Sub
    Private Sub BindByLocation(ByVal pos As GeoPoint)
        Dim ctlrType As ATCControllerType
        ' "Approach" and "APP" both map to Approach. If the selected item matches no case,
        ' ctlrType keeps the enum's default value.
        Select Case cbFreqType.SelectedItem
            Case "ATIS"
                ctlrType = ATCControllerType.ATIS
            Case "CLD"
                ctlrType = ATCControllerType.ClearanceDelivery
            Case "GND"
                ctlrType = ATCControllerType.Ground
            Case "TWR"
                ctlrType = ATCControllerType.Tower
            Case "Approach"
                ctlrType = ATCControllerType.Approach
            Case "Center"
                ctlrType = ATCControllerType.Center
            Case "APP"
                ctlrType = ATCControllerType.Approach
            Case "FSS"
                ctlrType = ATCControllerType.FSS
            Case "FIS"
                ctlrType = ATCControllerType.Info_FIS
            Case "INFO"
                ctlrType = ATCControllerType.Info_Twr
            Case "MULTICOM"
                ctlrType = ATCControllerType.MULTICOM
            Case "RADAR_CONTROL"
                ctlrType = ATCControllerType.RadarControl
            Case "RADAR_DIR"
                ctlrType = ATCControllerType.RadarDirector
            Case "UNICOM"
                ctlrType = ATCControllerType.UNICOM
            Case "CTAF"
                ctlrType = ATCControllerType.CTAF
        End Select

        ' The range in numRange is rounded to a whole number by Convert.ToInt32 before the lookup.
        bsControllers.DataSource = gRadioStack.GetControllersOfType(ctlrType, pos, Convert.ToInt32(numRange.Value))

    End Sub

    Private Sub btnPrevComFreq_MouseClick(sender As Object, e As MouseEventArgs) Handles btnPrevComFreq.MouseClick
        ' The position is clamped so it stays inside the list. ResetBindings then redraws the
        ' controls bound to the current controller.
        If bsControllers.Position > 0 Then
            bsControllers.Position -= 1
            bsControllers.ResetBindings(False)
        End If
    End Sub

    Private Sub btnNextComFreq_MouseClick(sender As Object, e As MouseEventArgs) Handles btnNextComFreq.MouseClick
        If bsControllers.Position < bsControllers.Count - 1 Then
            bsControllers.Position += 1
            bsControllers.ResetBindings(False)
        End If
    End Sub

    Private Sub cbFreqType_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbFreqType.SelectionChangeCommitted
        Search()
    End Sub

    Private Sub numRange_ValueChanged(sender As Object, e As EventArgs) Handles numRange.ValueChanged
        Search()
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnGoSearch.Click
        Search()
    End Sub

    ''' <summary>
    ''' The search mode is stored only as the Lime fore color of one of the two mode buttons. When
    ''' neither button is lit, the search falls back to location.
    ''' </summary>
    Private Sub Search()
        If btnSearchNearest.ForeColor = Color.Lime Then
            BindByLocation()
        ElseIf btnSearchICAO.ForeColor = Color.Lime Then
            BindByICAO()
        Else
            BindByLocation()
        End If

    End Sub

    Private Sub txtICAO_KeyDown(sender As Object, e As KeyEventArgs) Handles txtICAO.KeyDown
        If e.KeyCode = Keys.Enter Then
            Search()
        End If
    End Sub

    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        ' A White button means the panel is collapsed. Expanding it also resets the search mode to
        ' nearest.
        If btnFind.ForeColor = Color.White Then
            PanelBot.Visible = True
            Me.Height = 560
            btnSearchNearest.ForeColor = Color.Lime
            btnSearchICAO.ForeColor = Color.Aqua
            btnFind.ForeColor = Color.Lime
        Else
            PanelBot.Visible = False
            Me.Height = 400
            btnFind.ForeColor = Color.White
        End If
    End Sub

    Private Sub btnSetFrequency_Click(sender As Object, e As EventArgs) Handles btnSetFreq.Click
        Result = DialogResult.OK 'For Tuning comm frequency based on nearest controllers
        ' The selected controller's frequency is only copied into the entry. It is applied to the
        ' radio when the user presses OK or Enter.
        lblFreqEntry.Text = dispSearchFreq.BotText
        If bsControllers.Current IsNot Nothing Then
            ' The target channel comes from the last character of lblComChnl.Text, which is the
            ' channel digit in both label formats.
            If CStr(lblComChnl.Text.Last()) = "1" Then
                gRadioStack.Com1StandbyCtlr = CType(bsControllers.Current, ATCController)
            Else
                gRadioStack.Com2StandbyCtlr = CType(bsControllers.Current, ATCController)
            End If
            gATCListener.SelectedStbyController = CType(bsControllers.Current, ATCController)
        End If
    End Sub

    Private Sub btnMute_Click(sender As Object, e As EventArgs) Handles btnMute.Click
        isMuted = Not isMuted
        If isMuted Then
            gOnAudioMuted()
            btnMute.ForeColor = Color.Red
        Else
            gOnAudioUnmuted()
            btnMute.ForeColor = Color.White
        End If

    End Sub

    Private Sub btnVolumeDn_Click(sender As Object, e As EventArgs) Handles btnVolumeDn.Click
        If gATCListener IsNot Nothing Then
            If gATCListener.ATCController IsNot Nothing Then
                ' Volume only changes while a controller is selected; the event's handler steps it
                ' (VolumeDown) and the bar is redrawn after, so it shows the new gVolume.
                gOnAudioVolumeDown()
                SetATCVolume()
                ' The volume bar is redrawn from gVolume after the change, on the same 0 to 100
                ' scale used in Load.
                pbVolume.Value = CInt(gVolume * 100)
            End If
        End If

    End Sub

    Private Sub btnVolumeUp_Click(sender As Object, e As EventArgs) Handles btnVolumeUp.Click
        If gATCListener IsNot Nothing Then
            If gATCListener.ATCController IsNot Nothing Then
                ' As with volume down, nothing changes unless a controller is selected on the
                ' listener.
                gOnAudioVolumeUp()
                SetATCVolume()
                pbVolume.Value = CInt(gVolume * 100)
            End If
        End If
    End Sub
End Class
