' Keeps an autopilot panel's indicator buttons and numeric displays in step with the shared
' gRadioStack object, and writes the pilot's input back to it. Once the stack exists, form load or
' OnSimConnected binds bsRadioStack to it, calls SynchButtons and subscribes OnPropertyChanged.
' Each change notification then recolors one button green or gray, copies the value into a private
' flag and refreshes the bindings. Engage buttons flip their private flag and write it to the
' stack, and display clicks open the shared numeric pad modally and store the converted entry.
' Updates that may come from another thread reach controls through SynchContext or Control.Invoke.
Partial Public Class frmAutoPilot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read only by dispVS_Click, where it flips the sign of the entered vertical speed.
    ''' </summary>
    Private isAircraftDescending As Boolean
    ''' <summary>
    ''' Local copies of the stack's engage states, set by OnPropertyChanged and flipped by the
    ''' matching button click; a click writes the negation of this copy, so the copy must match the
    ''' stack for the click to toggle the mode.
    ''' </summary>
    Private AutopilotEngaged As Boolean
    Private HeadingHoldEngaged As Boolean
    Private IASEngaged As Boolean
    Private VNAVEngaged As Boolean
    Private VSEngaged As Boolean
    Private AltitudeEngaged As Boolean
    Private APEngaged As Boolean
    Private NavEngaged As Boolean
    Private LevelEngaged As Boolean
    ''' <summary>
    ''' Typed Object but assigned only the Boolean values True or False, in OnPropertyChanged; no
    ''' click handler here writes it back to the stack.
    ''' </summary>
    Private FlightDirector As Object

    ''' <summary>
    ''' Passes the action to SynchContext.Send with the binding source as its argument and Nothing
    ''' as state, so the action runs through that context rather than on the calling thread.
    ''' </summary>
    Public Sub UIBindingSourceAction(Of T As BindingSource)(ByVal control As T, ByVal Action As Action(Of BindingSource))

        SynchContext.Send(Sub() Action.Invoke(control), Nothing)

    End Sub

    ''' <summary>
    ''' Same pattern as UIBindingSourceAction, constrained to controls so the action receives the
    ''' control typed as Control.
    ''' </summary>
    Public Sub UIAction(Of T As Control)(ByVal control As T, ByVal Action As Action(Of Control))

        SynchContext.Send(Sub() Action.Invoke(control), Nothing)

    End Sub

#Region "cross thread set properties"
    ' cross threading property.
    Private Delegate Sub TextBoxTextSetter(ByVal TB As TextBox, ByVal [text] As String)
    ''' <summary>
    ''' Despite its name this sets a TextBox; off the UI thread it re-enters itself through the
    ''' blocking Invoke, and that second call takes the Else branch.
    ''' </summary>
    Private Sub AssignValueToComboBox(ByVal TB As TextBox, ByVal TextValue As String)
        If TB.InvokeRequired Then
            TB.Invoke(New TextBoxTextSetter(AddressOf AssignValueToComboBox), New Object() {TB, TextValue})
        Else
            TB.Text = TextValue
        End If
    End Sub
#End Region

#Region "Cross thread setter properties"
    Private Delegate Sub LabelTextSetter(ByVal TB As Label, ByVal [text] As String)
    ''' <summary>
    ''' Same self-reinvoking pattern as the TextBox setter, for labels.
    ''' </summary>
    Private Sub AssignValueToLabel(ByVal TB As Label, ByVal TextValue As String)

        If TB.InvokeRequired Then
            TB.Invoke(New LabelTextSetter(AddressOf AssignValueToLabel), New Object() {TB, TextValue})
        Else
            TB.Text = TextValue
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Binds the display before SynchButtons so the buttons and the bound values start from the
    ''' same stack.
    ''' </summary>
    Public Sub OnSimConnected()
        Me.bsRadioStack.DataSource = modSimGlobal.gRadioStack
        SynchButtons()

        ' Removing first keeps exactly one subscription when this runs more than once or after
        ' frmAutoPilot_Load has already subscribed; removing a handler that is not attached does
        ' nothing.
        RemoveHandler modSimGlobal.gRadioStack.PropertyChanged, AddressOf OnPropertyChanged
        AddHandler modSimGlobal.gRadioStack.PropertyChanged, AddressOf OnPropertyChanged
    End Sub

    'CROSS THREADING
    Private Delegate Sub ImageSetter(ByVal cb As BtnRoundCorner, ByVal ic As Image)
    ''' <summary>
    ''' Called from OnPropertyChanged, which may run on the thread that raised the event; Invoke
    ''' marshals to the UI thread and waits.
    ''' </summary>
    Private Sub AssignValueToImage(cb As BtnRoundCorner, ic As Image)
        Dim TextValue = ic
        If cb.InvokeRequired Then
            cb.Invoke(New ImageSetter(AddressOf AssignValueToImage), New Object() {cb, TextValue})
        Else
            cb.Image = TextValue
            ' Refresh repaints the button at once instead of waiting for the next paint message.
            cb.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' NameOf yields only the member name, for example "AutopilotIASEngaged", which is what
    ''' PropertyName carries; names not listed skip the Select but still reach the binding reset.
    ''' </summary>
    Private Sub OnPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        Dim p = e.PropertyName

        Select Case p

            Case NameOf(modSimGlobal.gRadioStack.AutopilotIASEngaged)
                If modSimGlobal.gRadioStack.AutopilotIASEngaged Then
                    AssignValueToImage(Me.btnIASEngaged, My.Resources.Indicator_Green)
                    IASEngaged = True
                Else
                    AssignValueToImage(Me.btnIASEngaged, My.Resources.Indicator_Gray)
                    IASEngaged = False
                End If

            ' The armed autothrottle state drives the VNAV button and VNAVEngaged.
            Case NameOf(modSimGlobal.gRadioStack.AutoThrottleArmed)
                If modSimGlobal.gRadioStack.AutoThrottleArmed Then
                    AssignValueToImage(Me.btnVNAV, My.Resources.Indicator_Green)
                    VNAVEngaged = True
                Else
                    AssignValueToImage(Me.btnVNAV, My.Resources.Indicator_Gray)
                    VNAVEngaged = False
                End If

            Case NameOf(modSimGlobal.gRadioStack.AutoPilotWingLevelerEngaged)
                If modSimGlobal.gRadioStack.AutoPilotWingLevelerEngaged Then
                    LevelEngaged = True
                    AssignValueToImage(Me.btnLevel, My.Resources.Indicator_Green)
                Else
                    LevelEngaged = False
                    AssignValueToImage(Me.btnLevel, My.Resources.Indicator_Gray)
                End If
            Case NameOf(modSimGlobal.gRadioStack.AutoPilotFltDirectorEngaged)
                If modSimGlobal.gRadioStack.AutoPilotFltDirectorEngaged Then
                    FlightDirector = True
                    AssignValueToImage(Me.btnFltDir, My.Resources.Indicator_Green)
                Else
                    FlightDirector = False
                    AssignValueToImage(Me.btnFltDir, My.Resources.Indicator_Gray)
                End If
            Case NameOf(modSimGlobal.gRadioStack.AutopilotHeadingEngaged)
                If modSimGlobal.gRadioStack.AutopilotHeadingEngaged Then
                    HeadingHoldEngaged = True
                    AssignValueToImage(Me.btnHeadingEngaged, My.Resources.Indicator_Green)
                Else
                    HeadingHoldEngaged = False
                    AssignValueToImage(Me.btnHeadingEngaged, My.Resources.Indicator_Gray)
                End If
            Case NameOf(modSimGlobal.gRadioStack.AutopilotAltitudeEngaged)
                If modSimGlobal.gRadioStack.AutopilotAltitudeEngaged Then
                    AltitudeEngaged = True
                    AssignValueToImage(Me.btnAltitudeEngaged, My.Resources.Indicator_Green)
                Else
                    AltitudeEngaged = False
                    AssignValueToImage(Me.btnAltitudeEngaged, My.Resources.Indicator_Gray)
                End If
            Case NameOf(modSimGlobal.gRadioStack.AutopilotVSEngaged)
                If modSimGlobal.gRadioStack.AutopilotVSEngaged Then
                    VSEngaged = True
                    AssignValueToImage(Me.btnVSEngaged, My.Resources.Indicator_Green)
                Else
                    VSEngaged = False
                    AssignValueToImage(Me.btnVSEngaged, My.Resources.Indicator_Gray)
                End If
            Case NameOf(modSimGlobal.gRadioStack.AutopilotEngaged)
                If modSimGlobal.gRadioStack.AutopilotEngaged Then
                    AutopilotEngaged = True
                    AssignValueToImage(Me.btnAutopilotEngaged, My.Resources.Indicator_Green)
                Else
                    AutopilotEngaged = False
                    AssignValueToImage(Me.btnAutopilotEngaged, My.Resources.Indicator_Gray)
                End If
            Case NameOf(modSimGlobal.gRadioStack.AutopilotNavEngaged)
                If modSimGlobal.gRadioStack.AutopilotNavEngaged Then
                    NavEngaged = True
                    AssignValueToImage(Me.btnNavEngaged, My.Resources.Indicator_Green)
                Else
                    NavEngaged = False
                    AssignValueToImage(Me.btnNavEngaged, My.Resources.Indicator_Gray)
                End If
            Case NameOf(modSimGlobal.gRadioStack.AutopilotApproachEngaged)
                If modSimGlobal.gRadioStack.AutopilotApproachEngaged Then
                    APEngaged = True
                    AssignValueToImage(Me.btnApproachEngaged, My.Resources.Indicator_Green)
                Else
                    APEngaged = False
                    AssignValueToImage(Me.btnApproachEngaged, My.Resources.Indicator_Gray)
                End If
        End Select

        ' ResetBindings(False) makes every bound control reread its value without rebuilding
        ' metadata, so displays refresh on each notification, including ones the Select ignores.
        Me.UIBindingSourceAction(Me.bsRadioStack, Sub(c) c.ResetBindings(False))

    End Sub

    Private Sub dispVS_Click(sender As Object, e As EventArgs) Handles dispVS.Click
        If gRadioStack Is Nothing Then Return
        ' Skips the click while the shared pad is already showing, so one pad is never opened
        ' twice.
        If dlgNumericPad.Visible Then Return

        dlgNumericPad.InputType = NumericInput.Integer
        dlgNumericPad.Clear()
        dlgNumericPad.Text = "Enter Desired V/S (fpm)"
        If dlgNumericPad.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Val reads the leading number of the text and gives 0 when there is none.
            Dim value = Val(dlgNumericPad.Value)
            ' The rate is entered unsigned; for example 700 while descending is stored as -700.
            If Me.isAircraftDescending Then value *= -1
            gRadioStack.AutopilotVS = CInt(value)
        End If

    End Sub

    Private Sub dispAltitude_Click(sender As Object, e As EventArgs) Handles dispAltitude.Click
        If gRadioStack Is Nothing Then Return
        If dlgNumericPad.Visible Then Return
        dlgNumericPad.InputType = NumericInput.Integer
        dlgNumericPad.Clear()
        dlgNumericPad.Text = "Enter Desired Altitude (ft/100)"
        If dlgNumericPad.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim value = Val(dlgNumericPad.Value)
            ' Small entries are read as hundreds of feet: 85 becomes 8500 and 500 becomes 50000,
            ' while 501 or 4500 are kept as feet.
            If value <= 500 Then value = value * 100
            gRadioStack.AutopilotAltitude = CInt(value)
        End If


    End Sub

    Private Sub dispIAS_Click(sender As Object, e As EventArgs) Handles dispIAS.Click
        If gRadioStack Is Nothing Then Return
        If dlgNumericPad.Visible Then Return
        dlgNumericPad.InputType = NumericInput.Integer
        dlgNumericPad.Clear()
        dlgNumericPad.Text = "Enter Desired Airspeed (ias)"
        If dlgNumericPad.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim value = Val(dlgNumericPad.Value)
            ' CSng keeps any fractional part of the entry, unlike the CInt used for heading and
            ' altitude.
            gRadioStack.AutopilotIAS = CSng(value)
        End If
    End Sub


    Private Sub dispCourse_Click(sender As Object, e As EventArgs) Handles dispCourse.Click
        If gRadioStack Is Nothing Then Return
        If dlgNumericPad.Visible Then Return
        dlgNumericPad.InputType = NumericInput.Integer
        dlgNumericPad.Clear()
        dlgNumericPad.Text = "Enter Desired Course"
        If dlgNumericPad.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim value = Val(dlgNumericPad.Value)
            gRadioStack.AutopilotCourse = CSng(value)
        End If
    End Sub

    Private Sub dispHeading_Click(sender As Object, e As EventArgs) Handles dispHeading.Click
        If gRadioStack Is Nothing Then Return
        If dlgNumericPad.Visible Then Return
        dlgNumericPad.InputType = NumericInput.Integer
        dlgNumericPad.Clear()
        dlgNumericPad.Text = "Enter Desired Heading (Gyro)"
        If dlgNumericPad.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim value = Val(dlgNumericPad.Value)
            ' CInt rounds halves to the nearest even number, so 90.5 becomes 90 and 91.5 becomes
            ' 92.
            gRadioStack.AutopilotHeading = CInt(value)
        End If
    End Sub


    Private Sub btnAutopilotEngaged_Click(sender As Object, e As EventArgs) Handles btnAutopilotEngaged.Click
        If gRadioStack Is Nothing Then Return

        ' Toggles the local copy and sends it; OnPropertyChanged later recolors the button when
        ' the stack reports the change.
        Me.AutopilotEngaged = Not Me.AutopilotEngaged
        gRadioStack.AutopilotEngaged = Me.AutopilotEngaged

    End Sub

    Private Sub btnHeadingEngaged_Click(sender As Object, e As EventArgs) Handles btnHeadingEngaged.Click
        If gRadioStack Is Nothing Then Return

        Me.HeadingHoldEngaged = Not Me.HeadingHoldEngaged
        gRadioStack.AutopilotHeadingEngaged = Me.HeadingHoldEngaged
    End Sub


    Private Sub btnIASEngaged_Click(sender As Object, e As EventArgs) Handles btnIASEngaged.Click
        If gRadioStack Is Nothing Then Return
        Me.IASEngaged = Not Me.IASEngaged
        ' Runs on every click, engaging or disengaging, and only ever sets the autothrottle to
        ' armed.
        If gRadioStack.AutothrottleAirspeedHoldAvailable Then
            gRadioStack.AutoThrottleArmed = True
        End If

        ' Written after the arming step, so the autothrottle is armed before IAS hold changes.
        gRadioStack.AutopilotIASEngaged = Me.IASEngaged
    End Sub

    Private Sub btnVSEngaged_Click(sender As Object, e As EventArgs) Handles btnVSEngaged.Click
        If gRadioStack Is Nothing Then Return
        Me.VSEngaged = Not Me.VSEngaged
        gRadioStack.AutopilotVSEngaged = Me.VSEngaged
    End Sub

    Private Sub btnAltitudeEngaged_Click(sender As Object, e As EventArgs) Handles btnAltitudeEngaged.Click
        If gRadioStack Is Nothing Then Return
        Me.AltitudeEngaged = Not Me.AltitudeEngaged
        gRadioStack.AutopilotAltitudeEngaged = Me.AltitudeEngaged
    End Sub

    Private Sub btnApproachEngaged_Click(sender As Object, e As EventArgs) Handles btnApproachEngaged.Click
        If gRadioStack Is Nothing Then Return
        Me.APEngaged = Not Me.APEngaged
        gRadioStack.AutopilotApproachEngaged = Me.APEngaged
    End Sub


    Private Sub btnNavEngaged_Click(sender As Object, e As EventArgs) Handles btnNavEngaged.Click
        If gRadioStack Is Nothing Then Return
        Me.NavEngaged = Not Me.NavEngaged
        gRadioStack.AutopilotNavEngaged = Me.NavEngaged
    End Sub


    Private Sub frmAutoPilot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Same binding order as OnSimConnected, but subscribing without a prior RemoveHandler.
        If gRadioStack Is Nothing = False Then
            Me.bsRadioStack.DataSource = gRadioStack

            SynchButtons()

            AddHandler gRadioStack.PropertyChanged, AddressOf OnPropertyChanged
        End If

        ' Starts pinned above other windows, and the lime btnOnTop text shows that state.
        Me.TopMost = True
        Me.btnOnTop.ForeColor = Color.Lime
    End Sub
End Class
