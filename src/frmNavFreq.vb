''' <summary>
''' A topmost dialog for entering a navigation radio standby frequency, and for searching nearby
''' VOR, NDB or ILS aids to pick one from. Digits from the on-screen buttons or the keyboard build a
''' frequency string in lblNewFreq, and SetNewFreq writes its value to the standby frequency of the
''' active channel on the shared gRadioStack. While the form is visible it subscribes to
''' gSim.HalfSecondTimerFired so that bsRadioStack re-reads gRadioStack on every tick. In the search
''' panel a Lime ForeColor marks the selected origin and aid type, and FillNavAids loads bsNavAids
''' from the range queries on gRadioStack. The form is hidden rather than closed, and Result records
''' how it was left.
''' </summary>
Public Class frmNavFreq
    Public Sub New()
        ' The context is created on the constructing thread, so this form must be constructed on
        ' the UI thread for Send to marshal work there.
        SynchContext = New WindowsFormsSynchronizationContext()
        InitializeComponent()
        Me.TopMost = True
    End Sub

    Public Property SynchContext As WindowsFormsSynchronizationContext

    ''' <summary>
    ''' Send runs the action synchronously on the context's thread and blocks the caller until it
    ''' finishes, so a handler raised on another thread still touches the BindingSource on the UI
    ''' thread.
    ''' </summary>
    Public Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, ByVal Action As Action(Of BindingSource))
        Dim TQ As T = control
        Dim cmd As Action(Of BindingSource) = Action
        SynchContext.Send(Sub() cmd.Invoke(TQ), Nothing)
    End Sub

    ''' <summary>
    ''' Same synchronous marshalling as UIBindingSourceAction, for controls.
    ''' </summary>
    Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As Action(Of Control))
        Dim TQ As T = control
        Dim cmd As Action(Of Control) = Action
        SynchContext.Send(Sub() cmd.Invoke(TQ), Nothing)
    End Sub

    Private Delegate Sub SetTextCallbackFreq(ByVal TxtBox As TextBox, ByVal txt As String)
    Private Delegate Sub SetTextCallbackLabel(ByVal Lbl As Label, ByVal txt As String)

    ''' <summary>
    ''' When called off the UI thread, the method re-invokes itself through Invoke, which waits
    ''' until the UI thread has set Text.
    ''' </summary>
    Private Sub SetFreqDisplay(ByVal TxtBox As TextBox, ByVal txt As String)
        If TxtBox.InvokeRequired Then
            Dim d As New SetTextCallbackFreq(AddressOf SetFreqDisplay)
            TxtBox.Invoke(d, New Object() {TxtBox, txt})
        Else
            TxtBox.Text = txt
        End If
    End Sub

    Private Sub SetLBLDisplay(ByVal Lbl As Label, ByVal txt As String)
        If Lbl.InvokeRequired Then
            Dim d As New SetTextCallbackLabel(AddressOf SetLBLDisplay)
            Dim invokeResult As Object = Lbl.Invoke(d, New Object() {Lbl, txt})
        Else
            Lbl.Text = txt
        End If
    End Sub

    Private Sub btnDEL_Click(sender As Object, e As EventArgs) Handles btnBackspace.Click
        DELFreqCharacter()
    End Sub

    ''' <summary>
    ''' At five characters the text is a three-digit value plus one decimal, as in "113.5", so both
    ''' the digit and the point go and "113" is left; AddFreq then adds a fresh "." with the next
    ''' digit. Otherwise one character is removed, as in "113.50" to "113.5", and empty text is left
    ''' alone.
    ''' </summary>
    Private Sub DELFreqCharacter()
        If lblNewFreq.Text.Length > 0 Then
            If lblNewFreq.Text.Length = 5 Then
                lblNewFreq.Text = lblNewFreq.Text.Substring(0, 3)
            Else
                lblNewFreq.Text = lblNewFreq.Text.Substring(0, lblNewFreq.Text.Length - 1)
            End If
        End If
    End Sub

    Private Sub Numbers_Click(sender As Object, e As EventArgs) Handles btn0.Click, btn1.Click, btn2.Click, btn3.Click, btn4.Click, btn9.Click, btn8.Click, btn7.Click, btn6.Click, btn5.Click
        ' Val reads the late-bound button Text, as in "7" giving 7, and the Double is narrowed to
        ' the Integer parameter of AddFreq.
        Dim Test As Double = Val(sender.Text)
        AddFreq(Test)
    End Sub

    ''' <summary>
    ''' A leading zero is ignored. A point is inserted after three digits, and appends stop once the
    ''' text passes six characters. Typing 1,1,3,5,0,5 gives "113.505" (seven characters), and any
    ''' further digit is dropped.
    ''' </summary>
    Private Sub AddFreq(key As Integer)
        If lblNewFreq.Text.Length = 0 AndAlso key = 0 Then Return
        If lblNewFreq.Text.Length > 6 Then Exit Sub
        If lblNewFreq.Text.Length = 3 Then
            lblNewFreq.Text &= "." & key
        Else
            lblNewFreq.Text &= key
        End If
    End Sub

    ''' <summary>
    ''' Both indicators are set to gray first, so at most one shows green; with no gRadioStack, or
    ''' with a channel other than 1 or 2, both stay gray.
    ''' </summary>
    Private Sub ShowRadioChanged(nav As Integer)
        btnNav1.Image = My.Resources.Indicator_Gray
        btnNav2.Image = My.Resources.Indicator_Gray
        If gRadioStack Is Nothing Then Exit Sub
        Select Case nav
            Case (1)
                btnNav1.Image = My.Resources.Indicator_Green
            Case (2)
                btnNav2.Image = My.Resources.Indicator_Green
        End Select
        btnNav1.Refresh()
        btnNav2.Refresh()
    End Sub

    ''' <summary>
    ''' Nothing changes unless gRadioStack exists; then the label, the stack's active channel and
    ''' the indicators are updated together.
    ''' </summary>
    Private Sub btnNav1_Click(sender As Object, e As EventArgs) Handles btnNav1.Click
        If gRadioStack Is Nothing Then Exit Sub
        ShowNavChannel(1)
        gRadioStack.ActiveNavChannel = 1
        ShowRadioChanged(1)
    End Sub

    Private Sub btnNav2_Click(sender As Object, e As EventArgs) Handles btnNav2.Click
        If gRadioStack Is Nothing Then Exit Sub
        ShowNavChannel(2)
        gRadioStack.ActiveNavChannel = 2
        ShowRadioChanged(2)
    End Sub

    ''' <summary>
    ''' Set to Cancel by Back and to OK by SetNewFreq and btnSetFreq; because the form only hides,
    ''' the value stays readable on the instance.
    ''' </summary>
    Public Property Result As DialogResult

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Result = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Unlike Enter, OK keeps the form open and clears the entry so another frequency can be typed.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SetNewFreq()
        lblNewFreq.Text = ""
    End Sub

    ''' <summary>
    ''' KeyPreview, set in Load, lets the form see keys first. Enter inside txtICAO is left to
    ''' txtICAO_KeyDown, which runs a search instead of applying the frequency.
    ''' </summary>
    Private Sub frmUserSetCOMFreq_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Return Then
            If txtICAO.Focused Then Exit Sub
            SetNewFreq()
            Me.Hide()
        ElseIf e.KeyCode = Keys.Back Then
            DELFreqCharacter()
        End If
    End Sub

    ''' <summary>
    ''' Result becomes OK even when no stack exists or the entry is too short. At least three
    ''' characters are required, so "113" sets 113 and "113.5" sets 113.5 through Val. Any channel
    ''' other than 1 writes Nav2.
    ''' </summary>
    Private Sub SetNewFreq()
        Result = DialogResult.OK
        If gRadioStack Is Nothing Then Exit Sub
        If lblNewFreq.Text.Length > 2 Then
            If gRadioStack.ActiveNavChannel = 1 Then
                gRadioStack.Nav1StandbyFreq = Val(lblNewFreq.Text)
            Else
                gRadioStack.Nav2StandbyFreq = Val(lblNewFreq.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only single digit characters parse, so letters and punctuation typed into the form are
    ''' ignored here.
    ''' </summary>
    Private Sub frmUserSetCOMFreq_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Dim key As String = e.KeyChar.ToString
        Dim nKey As Integer
        If Integer.TryParse(key, nKey) Then AddFreq(nKey)
    End Sub

    ''' <summary>
    ''' The form starts collapsed at height 400 with the search panel hidden; btnFind toggles it.
    ''' </summary>
    Private Sub frmUserSetCOMFreq_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        KeyPreview = True
        PanelBot.Visible = False
        Me.Height = 400
        If gRadioStack IsNot Nothing Then
            bsRadioStack.DataSource = gRadioStack
            ShowRadioChanged(gRadioStack.ActiveNavChannel)
        End If
    End Sub

    ''' <summary>
    ''' Timer handler: ResetBindings(False) makes the bound controls re-read the current gRadioStack
    ''' values, marshalled to the UI thread.
    ''' </summary>
    Private Sub RefreshDatafields()
        UIBindingSourceAction(bsRadioStack, Sub(x) x.ResetBindings(False))
    End Sub

    Private Sub frmUserSetCOMFreq_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If gSim IsNot Nothing Then
            ' Removing before adding keeps a single subscription when both Shown and
            ' VisibleChanged run; RemoveHandler on a delegate that is not attached does nothing.
            RemoveHandler gSim.HalfSecondTimerFired, AddressOf RefreshDatafields
            AddHandler gSim.HalfSecondTimerFired, AddressOf RefreshDatafields
        End If
    End Sub

    Private Sub frmUserSetCOMFreq_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Hiding unsubscribes, so a hidden form is not refreshed on every tick.
        If gSim IsNot Nothing AndAlso Not Me.Visible Then RemoveHandler gSim.HalfSecondTimerFired, AddressOf RefreshDatafields
        If Not Me.Visible Then Exit Sub
        If gSim Is Nothing Then Exit Sub
        RemoveHandler gSim.HalfSecondTimerFired, AddressOf RefreshDatafields
        AddHandler gSim.HalfSecondTimerFired, AddressOf RefreshDatafields
        ' Each time the form is shown it rebinds to gRadioStack, shows the active channel and
        ' clears any unfinished entry.
        If gRadioStack Is Nothing Then Exit Sub
        bsRadioStack.DataSource = gRadioStack
        ShowRadioChanged(gRadioStack.ActiveNavChannel)
        ShowNavChannel(gRadioStack.ActiveNavChannel)
        lblNewFreq.Text = ""
    End Sub

    Private Sub frmNavFreq_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If gSim IsNot Nothing Then RemoveHandler gSim.HalfSecondTimerFired, AddressOf RefreshDatafields
    End Sub

    ''' <summary>
    ''' A swap is only sent while the sim reports a connection; the active channel picks Nav1 or
    ''' Nav2.
    ''' </summary>
    Private Sub btnSwap_Click(sender As Object, e As EventArgs) Handles btnSwap.Click
        If gSim Is Nothing OrElse Not gSim.IsConnected OrElse gRadioStack Is Nothing Then Exit Sub
        If gRadioStack.ActiveNavChannel = 1 Then
            gRadioStack.SwapNav1()
        Else
            gRadioStack.SwapNav2()
        End If
    End Sub

    Private Sub lblNavChnl_Click(sender As Object, e As EventArgs) Handles lblNavChnl.Click
    End Sub

    Private Sub ShowNavChannel(nav As Integer)
        lblNavChnl.Text = "Navigation Channel " & nav
    End Sub

    ''' <summary>
    ''' Lime marks the selected search origin and Aqua the unselected one; the two origin buttons
    ''' are never White.
    ''' </summary>
    Private Sub btnSearchNearest_Click(sender As Object, e As EventArgs) Handles btnSearchNearest.Click
        btnSearchNearest.ForeColor = Color.Lime
        btnSearchICAO.ForeColor = Color.Aqua
        SearchFromNearest()
    End Sub
    Private Sub btnSearchICAO_Click(sender As Object, e As EventArgs) Handles btnSearchICAO.Click
        btnSearchNearest.ForeColor = Color.Aqua
        btnSearchICAO.ForeColor = Color.Lime
        SearchFromICAO()
    End Sub

    ''' <summary>
    ''' At least three characters are needed before an airport lookup. The aid type comes from
    ''' whichever type button is Lime, and VOR is the default when none is.
    ''' </summary>
    Private Sub SearchFromICAO()
        If txtICAO.Text.Length <= 2 Then Exit Sub
        Dim apts = FlightData.GetAirport(txtICAO.Text, True, True)
        If apts Is Nothing Then Exit Sub

        Select Case True
            Case (btnVORs.ForeColor = Color.Lime)
                FillNavAids("VOR", apts.Position)
            Case (btnNDBs.ForeColor = Color.Lime)
                FillNavAids("NDB", apts.Position)
            Case (btnILS.ForeColor = Color.Lime)
                FillNavAids("ILS", apts.Position)
            Case Else
                FillNavAids("VOR", apts.Position)
        End Select
    End Sub

    Private Sub SearchFromNearest()
        If gAcft Is Nothing Then Exit Sub
        If gAcft.Position Is Nothing Then Exit Sub
        If gAcft.Position.IsEmpty Then Exit Sub
        SearchFromNearest(gAcft.Position)
    End Sub

    ''' <summary>
    ''' Needs both gSim and gAcft, always searches around the aircraft's current position, and picks
    ''' the aid type in the same way as SearchFromICAO.
    ''' </summary>
    Private Sub SearchFromNearest(Location As GeoPoint)
        If gSim Is Nothing OrElse gAcft Is Nothing Then Exit Sub
        Location = gAcft.Position

        Select Case True
            Case (btnVORs.ForeColor = Color.Lime)
                FillNavAids("VOR", Location)
            Case (btnNDBs.ForeColor = Color.Lime)
                FillNavAids("NDB", Location)
            Case (btnILS.ForeColor = Color.Lime)
                FillNavAids("ILS", Location)
            Case Else
                FillNavAids("VOR", Location)
        End Select
    End Sub

    Private Sub btnPrevNavFreq_MouseClick(sender As Object, e As MouseEventArgs) Handles btnPrevNavFreq.MouseClick
        ' With an empty list Position is -1, so both Prev and Next exit at once; otherwise
        ' Position stays between 0 and Count-1.
        If bsNavAids.Position <= 0 Then Exit Sub
        bsNavAids.Position -= 1
        bsNavAids.ResetBindings(False)
    End Sub

    Private Sub btnNextFreq_MouseClick(sender As Object, e As MouseEventArgs) Handles btnNextNavFreq.MouseClick
        If bsNavAids.Position >= bsNavAids.Count - 1 Then Exit Sub
        bsNavAids.Position += 1
        bsNavAids.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' The site comes from the ICAO airport when that origin is Lime, otherwise from the aircraft.
    ''' FillNavAids marks the chosen type Lime, so the search run afterwards reloads the same type.
    ''' An item other than VOR, NDB or ILS leaves every type button White, so that search falls back
    ''' to VOR.
    ''' </summary>
    Private Sub cbFreqType_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbFreqType.SelectionChangeCommitted
        Dim siteAPT As GeoPoint = Nothing
        If btnSearchICAO.ForeColor = Color.Lime Then
            Dim apts = FlightData.GetAirport(txtICAO.Text, True, True)
            If apts IsNot Nothing Then siteAPT = apts.Position
        Else
            If gAcft Is Nothing Then Exit Sub
            If gAcft.Position Is Nothing Then Exit Sub
            If gAcft.Position.IsEmpty Then Exit Sub
            siteAPT = gAcft.Position
        End If
        If siteAPT IsNot Nothing Then
            FillNavAids(CStr(cbFreqType.SelectedItem), siteAPT)
            SearchByCurrentLocationOrAPT()
        End If
    End Sub

    Private Sub numRange_ValueChanged(sender As Object, e As EventArgs) Handles numRange.ValueChanged
        SearchByCurrentLocationOrAPT()
    End Sub

    Private Sub btnGoSearch_Click(sender As Object, e As EventArgs) Handles btnGoSearch.Click
        SearchByCurrentLocationOrAPT()
    End Sub

    ''' <summary>
    ''' Any origin state other than Nearest being Lime, including neither being selected, takes the
    ''' ICAO path.
    ''' </summary>
    Private Sub SearchByCurrentLocationOrAPT()
        If btnSearchNearest.ForeColor = Color.Lime Then
            SearchFromNearest()
        Else
            SearchFromICAO()
        End If
    End Sub

    Private Sub txtICAO_KeyDown(sender As Object, e As KeyEventArgs) Handles txtICAO.KeyDown
        If e.KeyCode = Keys.Return Then
            SearchByCurrentLocationOrAPT()
        End If
    End Sub

    ''' <summary>
    ''' btnFind's colour tracks the panel: White means collapsed at 400, and Lime means expanded at
    ''' 580.
    ''' </summary>
    Private Sub btnFind_Click(sender As Object, e As EventArgs) Handles btnFind.Click
        If btnFind.ForeColor = Color.White Then
            PanelBot.Visible = True
            Me.Height = 580
            btnFind.ForeColor = Color.Lime
        Else
            PanelBot.Visible = False
            Me.Height = 400
            btnFind.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Result is set to OK first. With NDB selected the handler returns without touching the entry
    ''' or the radio. Otherwise the top text of the current search display is copied into the entry
    ''' and applied.
    ''' </summary>
    Private Sub btnSetFreq_Click(sender As Object, e As EventArgs) Handles btnSetFreq.Click
        Result = DialogResult.OK
        If btnNDBs.ForeColor = Color.Lime Then Return
        lblNewFreq.Text = dispSearchFreq.TopText
        SetNewFreq()
    End Sub

    ''' <summary>
    ''' An early exit leaves the buttons and the list unchanged. Otherwise all type buttons are
    ''' cleared and only the matching one turns Lime, which keeps the type selection in step with
    ''' the loaded list. An unknown NavType clears every button but keeps the old DataSource.
    ''' numRange.Value is the search range, and the list always restarts at its first item.
    ''' </summary>
    Private Sub FillNavAids(NavType As String, ByVal Location As GeoPoint)
        If gRadioStack Is Nothing Then Exit Sub
        If Location Is Nothing Then Exit Sub
        If Location.IsEmpty Then Exit Sub

        btnILS.ForeColor = Color.White
        btnNDBs.ForeColor = Color.White
        btnVORs.ForeColor = Color.White
        Select Case NavType
            Case "VOR"
                bsNavAids.DataSource = gRadioStack.GetVORFreqsWithinRange(Location, numRange.Value)
                btnVORs.ForeColor = Color.Lime
            Case "NDB"
                bsNavAids.DataSource = gRadioStack.GetNDBFreqsWithinRange(Location, numRange.Value)
                btnNDBs.ForeColor = Color.Lime
            Case "ILS"
                bsNavAids.DataSource = gRadioStack.GetILSFreqsWithinRange(Location, numRange.Value)
                btnILS.ForeColor = Color.Lime
        End Select
        bsNavAids.ResetBindings(False)
        bsNavAids.Position = 0
    End Sub
    ''' <summary>
    ''' A second click only turns the button White and leaves the list as it is. Setting
    ''' SelectedItem in code does not raise SelectionChangeCommitted, so no second search runs. With
    ''' no origin selected, Nearest is chosen; a missing aircraft passes Nothing, and FillNavAids
    ''' then exits.
    ''' </summary>
    Private Sub btnVORs_Click(sender As Object, e As EventArgs) Handles btnVORs.Click
        If btnVORs.ForeColor = Color.White Then
            ClearFreqSearchButtons()
            btnVORs.ForeColor = Color.Lime
            cbFreqType.SelectedItem = "VOR"
            If btnSearchNearest.ForeColor = Color.Lime Then
                FillNavAids("VOR", If(gAcft Is Nothing, Nothing, gAcft.Position))
            ElseIf btnSearchICAO.ForeColor = Color.Lime Then
                Dim apts = FlightData.GetAirport(txtICAO.Text, True, True)
                If apts IsNot Nothing Then FillNavAids("VOR", apts.Position)
            Else
                btnSearchNearest.ForeColor = Color.Lime
                FillNavAids("VOR", If(gAcft Is Nothing, Nothing, gAcft.Position))
            End If
        Else
            btnVORs.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' White means unselected for the three type buttons.
    ''' </summary>
    Private Sub ClearFreqSearchButtons()
        btnVORs.ForeColor = Color.White
        btnNDBs.ForeColor = Color.White
        btnILS.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Same toggle and origin handling as btnVORs_Click, for NDBs.
    ''' </summary>
    Private Sub btnNDBs_Click(sender As Object, e As EventArgs) Handles btnNDBs.Click
        If btnNDBs.ForeColor = Color.White Then
            ClearFreqSearchButtons()
            btnNDBs.ForeColor = Color.Lime
            cbFreqType.SelectedItem = "NDB"
            If btnSearchNearest.ForeColor = Color.Lime Then
                FillNavAids("NDB", If(gAcft Is Nothing, Nothing, gAcft.Position))
            ElseIf btnSearchICAO.ForeColor = Color.Lime Then
                Dim apts = FlightData.GetAirport(txtICAO.Text, True, True)
                If apts IsNot Nothing Then FillNavAids("NDB", apts.Position)
            Else
                btnSearchNearest.ForeColor = Color.Lime
                FillNavAids("NDB", If(gAcft Is Nothing, Nothing, gAcft.Position))
            End If
        Else
            btnNDBs.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Same toggle and origin handling as btnVORs_Click, for ILS.
    ''' </summary>
    Private Sub btnILS_Click(sender As Object, e As EventArgs) Handles btnILS.Click
        If btnILS.ForeColor = Color.White Then
            ClearFreqSearchButtons()
            btnILS.ForeColor = Color.Lime
            cbFreqType.SelectedItem = "ILS"
            If btnSearchNearest.ForeColor = Color.Lime Then
                FillNavAids("ILS", If(gAcft Is Nothing, Nothing, gAcft.Position))
            ElseIf btnSearchICAO.ForeColor = Color.Lime Then
                Dim apts = FlightData.GetAirport(txtICAO.Text, True, True)
                If apts IsNot Nothing Then FillNavAids("ILS", apts.Position)
            Else
                btnSearchNearest.ForeColor = Color.Lime
                FillNavAids("ILS", If(gAcft Is Nothing, Nothing, gAcft.Position))
            End If
        Else
            btnILS.ForeColor = Color.White
        End If
    End Sub
End Class
