' Keeps the autopilot panel in step with the shared gRadioStack object. SynchButtons copies each
' engaged mode into a mirror flag and a green or gray light, and the engage handlers flip those
' flags and write them back. Each target display (heading, altitude, IAS, vertical speed, course)
' is normally data-bound to bsRadioStack. A value button's Click detaches that binding and steps
' the text, and its MouseUp parses the text with Val, stores it in gRadioStack and rebinds. A
' per-display gbol...DisplayIsWholeNumber flag is True while the display is bound, so it decides
' whether a Click steps from the bound value or snaps to a grid.
Partial Public Class frmAutoPilot
    Inherits Form

    ''' <summary>
    ''' Copies each autopilot mode from gRadioStack into its mirror flag and its indicator light.
    ''' The click handlers flip those flags, so this must run before them for a toggle to
    ''' start from the simulator's real state.
    ''' </summary>
    Sub SynchButtons()

        ' Does nothing until the radio stack exists, leaving the lights and flags as they were.
        If gRadioStack Is Nothing Then Exit Sub

        ' Each block below sets the light and the mirror flag together, green with True and gray
        ' with False, so after this method runs the two agree for every mode.
        If gRadioStack.AutopilotIASEngaged Then
            btnIASEngaged.ToggleState = enumIndicatorToggleState.Indicator_Green
            IASEngaged = True
        Else
            btnIASEngaged.ToggleState = enumIndicatorToggleState.Indicator_Gray
            IASEngaged = False
        End If
        ' The VNAV light and VNAVEngaged follow AutoThrottleArmed here, while btnVNAV_Click
        ' toggles gGPS.VNAV_Engaged and picks its own colour, so the next call to this method can
        ' repaint that light.
        If gRadioStack.AutoThrottleArmed Then
            btnVNAV.ToggleState = enumIndicatorToggleState.Indicator_Green
            VNAVEngaged = True
        Else
            btnVNAV.ToggleState = enumIndicatorToggleState.Indicator_Gray
            VNAVEngaged = False
        End If
        If gRadioStack.AutoPilotWingLevelerEngaged Then
            LevelEngaged = True
            btnLevel.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            LevelEngaged = False
            btnLevel.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If
        If gRadioStack.AutoPilotFltDirectorEngaged Then
            FlightDirector = True
            btnFltDir.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            FlightDirector = False
            btnFltDir.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If
        If gRadioStack.AutopilotHeadingEngaged Then
            HeadingHoldEngaged = True
            btnHeadingEngaged.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            HeadingHoldEngaged = False
            btnHeadingEngaged.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If
        If gRadioStack.AutopilotAltitudeEngaged Then
            AltitudeEngaged = True
            btnAltitudeEngaged.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            AltitudeEngaged = False
            btnAltitudeEngaged.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If
        If gRadioStack.AutopilotVSEngaged Then
            VSEngaged = True
            btnVSEngaged.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            VSEngaged = False
            btnVSEngaged.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If
        If gRadioStack.AutopilotEngaged Then
            AutopilotEngaged = True
            btnAutopilotEngaged.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            AutopilotEngaged = False
            btnAutopilotEngaged.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If
        If gRadioStack.AutopilotNavEngaged Then
            NavEngaged = True
            btnNavEngaged.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            NavEngaged = False
            btnNavEngaged.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If
        If gRadioStack.AutopilotApproachEngaged Then
            APEngaged = True
            btnApproachEngaged.ToggleState = enumIndicatorToggleState.Indicator_Green
        Else
            APEngaged = False
            btnApproachEngaged.ToggleState = enumIndicatorToggleState.Indicator_Gray
        End If

    End Sub

#Region "Value Buttons"
    ''' <summary>
    ''' The first press after binding moves the bound value by 1 degree and keeps its decimals, so
    ''' 123.4 becomes 124.4. Val reads the leading number and stops at the degree sign.
    ''' </summary>
    Private Sub btnHeadingValueUp_Click(sender As Object, e As EventArgs) Handles btnHeadingValueUp.Click
        If gbolHeadingDisplayIsWholeNumber Then
            gbolHeadingDisplayIsWholeNumber = False
            ' Detaching first means changes in bsRadioStack can no longer overwrite the stepped
            ' text while the button is held. MouseUp puts the binding back.
            dispHeading.DataBindings.Clear()
            dispHeading.Text = (Val(dispHeading.Text) + 1).ToString & " " & Chr(176)
        Else
            ' This branch runs only while the flag is still False, that is when Click comes again
            ' before MouseUp rebinds. It snaps up to the next multiple of 5: 124.4 gives
            ' Truncate(24.88)*5+5 = 125, and 125 gives 130.
            dispHeading.Text = (Math.Truncate(Val(dispHeading.Text) / 5) * 5 + 5).ToString & " " & Chr(176)
        End If
    End Sub

    Private Sub btnHeadingValueDn_Click(sender As Object, e As EventArgs) Handles btnHeadingValueDn.Click
        If gbolHeadingDisplayIsWholeNumber Then
            gbolHeadingDisplayIsWholeNumber = False
            dispHeading.DataBindings.Clear()
            dispHeading.Text = (Val(dispHeading.Text) - 1).ToString & " " & Chr(176)
        Else
            ' Ceiling mirrors the Up rounding, so 124.4 gives 25*5-5 = 120 and 120 gives 115.
            ' Nothing wraps the value at 0 or 360, so stepping down from 0 gives -5.
            dispHeading.Text = (Math.Ceiling(Val(dispHeading.Text) / 5) * 5 - 5).ToString & " " & Chr(176)
        End If
    End Sub

    ''' <summary>
    ''' Copies the aircraft's magnetic heading into the target. The display picks it up through its
    ''' binding when it is bound.
    ''' </summary>
    Private Sub btnHeadingSetToCurrent_Click(sender As Object, e As EventArgs) Handles btnHeadingSetToCurrent.Click
        gRadioStack.AutopilotHeading = gAcft.MagHeading
    End Sub

    ''' <summary>
    ''' Commits whatever the display holds: Val parses the leading number, so "125 °" stores 125.
    ''' Rebinding replaces the text with the stored property in its default unformatted text. It
    ''' also resets the flag, so the next Click starts from the bound value again.
    ''' </summary>
    Private Sub btnHeadingValueUp_MouseUp(sender As Object, e As MouseEventArgs) Handles btnHeadingValueUp.MouseUp
        Dim dblTemp As Double = Val(dispHeading.Text)
        gRadioStack.AutopilotHeading = dblTemp

        'restore to full decimals
        dispHeading.DataBindings.Clear()
        dispHeading.DataBindings.Add("Text", bsRadioStack, "AutopilotHeading")
        gbolHeadingDisplayIsWholeNumber = True

    End Sub

    ''' <summary>
    ''' Same commit-and-rebind as the Up button, so both buttons leave the display bound with the
    ''' flag True.
    ''' </summary>
    Private Sub btnHeadingValueDn_MouseUp(sender As Object, e As MouseEventArgs) Handles btnHeadingValueDn.MouseUp
        Dim dblTemp As Double = Val(dispHeading.Text)
        gRadioStack.AutopilotHeading = dblTemp

        'restore to full decimals
        dispHeading.DataBindings.Clear()
        Dim altBind As Binding = dispHeading.DataBindings.Add("Text", bsRadioStack, "AutopilotHeading")
        gbolHeadingDisplayIsWholeNumber = True
    End Sub

    ''' <summary>
    ''' The first press rounds toward zero to the hundred, then adds 50: 4530 gives 4500+50 = 4550.
    ''' Later presses before MouseUp step by 50 from the shown text.
    ''' </summary>
    Private Sub btnAltitudeValueUp_Click(sender As Object, e As EventArgs) Handles btnAltitudeValueUp.Click
        If gbolAltitudeDisplayIsWholeNumber Then
            gbolAltitudeDisplayIsWholeNumber = False
            dispAltitude.DataBindings.Clear()
            dispAltitude.Text = (Math.Truncate(Val(dispAltitude.Text) / 100) * 100 + 50).ToString & "'"
        Else
            dispAltitude.Text = (Val(dispAltitude.Text) + 50).ToString & "'"
        End If
    End Sub

    ''' <summary>
    ''' The Down case rounds the same way and then subtracts 50, so 4530 gives 4450. A value such as
    ''' 4550 gives 4450 as well.
    ''' </summary>
    Private Sub btnAltitudeValueDn_Click(sender As Object, e As EventArgs) Handles btnAltitudeValueDn.Click
        If gbolAltitudeDisplayIsWholeNumber Then
            gbolAltitudeDisplayIsWholeNumber = False
            dispAltitude.DataBindings.Clear()
            dispAltitude.Text = (Math.Truncate(Val(dispAltitude.Text) / 100) * 100 - 50).ToString & "'"
        Else
            dispAltitude.Text = (Val(dispAltitude.Text) - 50).ToString & "'"
        End If
    End Sub

    Private Sub btnAltitudeSetToCurrent_Click(sender As Object, e As EventArgs) Handles btnAltitudeSetToCurrent.Click
        gRadioStack.AutopilotAltitude = gAcft.IndicatedAltitudeMSL
    End Sub

    Private Sub btnAltitudeValueUp_MouseUp(sender As Object, e As MouseEventArgs) Handles btnAltitudeValueUp.MouseUp
        ' Val reads "4550'" as 4550. The rebinding below then shows it with whole-foot formatting.
        gRadioStack.AutopilotAltitude = Val(dispAltitude.Text)

        'restore to full decimals
        dispAltitude.DataBindings.Clear()
        ' Formatting is enabled with "0" for null, so a missing value shows as 0 instead of blank;
        ' no group separator, which Val would stop at on the next step.
        Dim altBind As Binding = dispAltitude.DataBindings.Add("Text", bsRadioStack, "AutopilotAltitude", True, DataSourceUpdateMode.OnPropertyChanged, "0", "0")
        gbolAltitudeDisplayIsWholeNumber = True
    End Sub

    Private Sub btnAltitudeValueDn_MouseUp(sender As Object, e As MouseEventArgs) Handles btnAltitudeValueDn.MouseUp
        gRadioStack.AutopilotAltitude = Val(dispAltitude.Text)

        'restore to full decimals
        dispAltitude.DataBindings.Clear()
        Dim altBind As Binding = dispAltitude.DataBindings.Add("Text", bsRadioStack, "AutopilotAltitude", True, DataSourceUpdateMode.OnPropertyChanged, "0", "0")
        gbolAltitudeDisplayIsWholeNumber = True
    End Sub

    ''' <summary>
    ''' IAS is bound with format "0.00 Kts", so 123.456 shows as 123.46 and the first press gives
    ''' 124.46. Val stops at the letters of " Kts".
    ''' </summary>
    Private Sub btnIASValueUp_Click(sender As Object, e As EventArgs) Handles btnIASValueUp.Click
        If gbolIASDisplayIsWholeNumber Then
            gbolIASDisplayIsWholeNumber = False
            dispIAS.DataBindings.Clear()
            dispIAS.Text = (Val(dispIAS.Text) + 1).ToString & " Kts"
        Else
            ' Later presses snap up to the next multiple of 5 knots, using the same arithmetic as
            ' heading.
            dispIAS.Text = (Math.Truncate(Val(dispIAS.Text) / 5) * 5 + 5).ToString & " Kts"
        End If
    End Sub

    Private Sub btnIASValueDn_Click(sender As Object, e As EventArgs) Handles btnIASValueDn.Click
        If gbolIASDisplayIsWholeNumber Then
            gbolIASDisplayIsWholeNumber = False
            dispIAS.DataBindings.Clear()
            dispIAS.Text = (Val(dispIAS.Text) - 1).ToString & " Kts"
        Else
            ' Ceiling rounds up before subtracting, so 124.46 gives 120 and 120 gives 115.
            dispIAS.Text = (Math.Ceiling(Val(dispIAS.Text) / 5) * 5 - 5).ToString & " Kts"
        End If
    End Sub

    Private Sub btnIASSetToCurrent_Click(sender As Object, e As EventArgs) Handles btnIASSetToCurrent.Click
        gRadioStack.AutopilotIAS = gAcft.IASKts
    End Sub

    Private Sub btnIASValueUp_MouseUp(sender As Object, e As MouseEventArgs) Handles btnIASValueUp.MouseUp
        gRadioStack.AutopilotIAS = Val(dispIAS.Text)

        'restore to full decimals
        dispIAS.DataBindings.Clear()
        ' Rebinds with two decimals and the Kts suffix. The nullValue "0" is shown when the
        ' property is null.
        Dim iasBnd As Binding = dispIAS.DataBindings.Add("Text", bsRadioStack, "AutopilotIAS", True, DataSourceUpdateMode.OnPropertyChanged, "0", "0.00 Kts")
        gbolIASDisplayIsWholeNumber = True
    End Sub

    Private Sub btnIASValueDn_MouseUp(sender As Object, e As MouseEventArgs) Handles btnIASValueDn.MouseUp
        gRadioStack.AutopilotIAS = Val(dispIAS.Text)

        'restore to full decimals
        dispIAS.DataBindings.Clear()
        Dim iasBnd As Binding = dispIAS.DataBindings.Add("Text", bsRadioStack, "AutopilotIAS", True, DataSourceUpdateMode.OnPropertyChanged, "0", "0.00 Kts")
        gbolIASDisplayIsWholeNumber = True

    End Sub

    ''' <summary>
    ''' Truncate rounds toward zero, so negative rates snap upward: -250 gives -200+100 = -100.
    ''' Positive 250 gives 200+100 = 300.
    ''' </summary>
    Private Sub btnVSValueUp_Click(sender As Object, e As EventArgs) Handles btnVSValueUp.Click
        If gbolVSDisplayIsWholeNumber Then
            gbolVSDisplayIsWholeNumber = False
            dispVS.DataBindings.Clear()
            dispVS.Text = (Math.Truncate(Val(dispVS.Text) / 100) * 100 + 100).ToString & " fpm"

        Else
            ' Later presses step 100 fpm from the shown text.
            dispVS.Text = (Val(dispVS.Text) + 100).ToString & " fpm"
        End If
    End Sub

    Private Sub btnVSValueDn_Click(sender As Object, e As EventArgs) Handles btnVSValueDn.Click
        If gbolVSDisplayIsWholeNumber Then
            gbolVSDisplayIsWholeNumber = False
            dispVS.DataBindings.Clear()
            ' For -250 this gives -200-100 = -300, and for 250 it gives 100.
            dispVS.Text = (Math.Truncate(Val(dispVS.Text) / 100) * 100 - 100).ToString & " fpm"
        Else
            dispVS.Text = (Val(dispVS.Text) - 100).ToString & " fpm"
        End If
    End Sub

    Private Sub btnVSValueUp_MouseUp(sender As Object, e As MouseEventArgs) Handles btnVSValueUp.MouseUp
        ' Val reads a leading minus sign, so "-300 fpm" stores -300.
        gRadioStack.AutopilotVS = Val(dispVS.Text)

        'restore to full decimals
        dispVS.DataBindings.Clear()
        Dim vsBnd As Binding = dispVS.DataBindings.Add("Text", bsRadioStack, "AutopilotVS", True, DataSourceUpdateMode.OnPropertyChanged, "0", "0 fpm")
        gbolVSDisplayIsWholeNumber = True
    End Sub

    Private Sub btnVSSetToCurrent_Click(sender As Object, e As EventArgs) Handles btnVSSetToCurrent.Click
        ' Sets the target rate to 0 instead of reading gAcft, unlike the other set-to-current
        ' buttons.
        gRadioStack.AutopilotVS = 0
    End Sub

    Private Sub btnVSValueDn_MouseUp(sender As Object, e As MouseEventArgs) Handles btnVSValueDn.MouseUp
        gRadioStack.AutopilotVS = Val(dispVS.Text)

        'restore to full decimals
        dispVS.DataBindings.Clear()
        Dim vsBnd As Binding = dispVS.DataBindings.Add("Text", bsRadioStack, "AutopilotVS", True, DataSourceUpdateMode.OnPropertyChanged, "0", "0 fpm")
        gbolVSDisplayIsWholeNumber = True
    End Sub
    ''' <summary>
    ''' Same stepping scheme as heading: 1 degree from the bound value on the first press, then
    ''' multiples of 5, with no wrap at 0 or 360.
    ''' </summary>
    Private Sub btnCourseValueUp_Click(sender As Object, e As EventArgs) Handles btnCourseValueUp.Click
        If gbolCourseDisplayIsWholeNumber Then
            gbolCourseDisplayIsWholeNumber = False
            dispCourse.DataBindings.Clear()
            dispCourse.Text = (Val(dispCourse.Text) + 1).ToString & " " & Chr(176)
        Else
            dispCourse.Text = (Math.Truncate(Val(dispCourse.Text) / 5) * 5 + 5).ToString & " " & Chr(176)
        End If
    End Sub

    Private Sub btnCourseValueDn_Click(sender As Object, e As EventArgs) Handles btnCourseValueDn.Click
        If gbolCourseDisplayIsWholeNumber Then
            gbolCourseDisplayIsWholeNumber = False
            dispCourse.DataBindings.Clear()
            dispCourse.Text = (Val(dispCourse.Text) - 1).ToString & " " & Chr(176)
        Else
            dispCourse.Text = (Math.Ceiling(Val(dispCourse.Text) / 5) * 5 - 5).ToString & " " & Chr(176)
        End If
    End Sub

    Private Sub btnCourseSetToCurrent_Click(sender As Object, e As EventArgs) Handles btnCourseSetToCurrent.Click
        ' The course target is also taken from the aircraft's magnetic heading.
        gRadioStack.AutopilotCourse = gAcft.MagHeading
    End Sub

    ''' <summary>
    ''' Commits Val of the text and rebinds with default formatting, like the heading MouseUp
    ''' handlers.
    ''' </summary>
    Private Sub btnCourseValueUp_MouseUp(sender As Object, e As MouseEventArgs) Handles btnCourseValueUp.MouseUp
        Dim dblTemp As Double = Val(dispCourse.Text)
        gRadioStack.AutopilotCourse = dblTemp

        'restore to full decimals
        dispCourse.DataBindings.Clear()
        dispCourse.DataBindings.Add("Text", bsRadioStack, "AutopilotCourse")
        gbolCourseDisplayIsWholeNumber = True
    End Sub

    Private Sub btnCourseValueDn_MouseUp(sender As Object, e As MouseEventArgs) Handles btnCourseValueDn.MouseUp
        Dim dblTemp As Double = Val(dispCourse.Text)
        gRadioStack.AutopilotCourse = dblTemp

        'restore to full decimals
        dispCourse.DataBindings.Clear()
        dispCourse.DataBindings.Add("Text", bsRadioStack, "AutopilotCourse")
        gbolCourseDisplayIsWholeNumber = True
    End Sub
#End Region

#Region "engage buttons"

    ''' <summary>
    ''' The toggle trusts the flag mirrored by SynchButtons and OnPropertyChanged. The light changes only when
    ''' SynchButtons runs again.
    ''' </summary>
    Private Sub btnLevel_Click(sender As Object, e As EventArgs) Handles btnLevel.Click
        If gRadioStack Is Nothing Then Return
        ' Flips the mirror flag and writes the new value straight to the simulator property. If
        ' the flag is stale because SynchButtons has not run, the write can match the current
        ' state instead of toggling it.
        LevelEngaged = Not LevelEngaged
        gRadioStack.AutoPilotWingLevelerEngaged = LevelEngaged
    End Sub

    ''' <summary>
    ''' Same flip-and-write as btnLevel. The btnFltDir light is left for SynchButtons to update.
    ''' </summary>
    Private Sub btnFltDir_Click(sender As Object, e As EventArgs) Handles btnFltDir.Click
        If gRadioStack Is Nothing Then Return
        FlightDirector = Not FlightDirector
        gRadioStack.AutoPilotFltDirectorEngaged = FlightDirector


    End Sub

    Private Sub btnOnTop_Click(sender As Object, e As EventArgs) Handles btnOnTop.Click
        ' The button's text colour doubles as the on/off state, with Lime meaning top-most. Any
        ' colour other than White takes the Else branch and turns TopMost off.
        If btnOnTop.ForeColor = Color.White Then
            btnOnTop.ForeColor = Color.Lime
            Me.TopMost = True
        Else
            btnOnTop.ForeColor = Color.White
            Me.TopMost = False
        End If
    End Sub

    Private Sub btnVNAV_Click(sender As Object, e As EventArgs) Handles btnVNAV.Click
        ' gRadioStack is needed for the switch read below. The toggle changes gGPS.VNAV_Engaged,
        ' not the VNAVEngaged mirror flag that SynchButtons sets.
        If gRadioStack Is Nothing Then Return

        gGPS.VNAV_Engaged = Not (gGPS.VNAV_Engaged)

        ' When the switch is 0, an engaged VNAV shows green; any other switch value shows it red.
        ' A disengaged VNAV is gray either way.
        If gRadioStack.AutopilotNavGPSSwitch = 0 Then
            If gGPS.VNAV_Engaged = True Then
                btnVNAV.ToggleState = enumIndicatorToggleState.Indicator_Green
            Else
                btnVNAV.ToggleState = enumIndicatorToggleState.Indicator_Gray
            End If

        Else

            If gGPS.VNAV_Engaged Then btnVNAV.ToggleState = enumIndicatorToggleState.Indicator_Red Else btnVNAV.ToggleState = enumIndicatorToggleState.Indicator_Gray

        End If


    End Sub
#End Region

End Class
