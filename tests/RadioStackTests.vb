Imports P2A2021

Public Class RadioStackTests

    ' A mouse click on one of the program's button controls (user controls, no PerformClick):
    ' Click, then MouseUp, as Windows Forms raises them.
    Private Shared Sub Press(c As Control)
        Raise(c, "OnClick", EventArgs.Empty)
        Raise(c, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ' Opens the number pad through a display's click and types the keys on it ("-" is the +/- key).
    Private Shared Sub EnterOnPad(display As Control, keys As String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               For Each k In keys
                                   Press(If(k = "-"c, CType(dlgNumericPad.btnPlusMinus, Control), dlgNumericPad.Controls("btnNum" & k)))
                               Next
                               Press(dlgNumericPad.btnEnter)
                           End Sub
        t.Start()
        Press(display)
    End Sub

    ' The altimeter setting typed on the number pad in inches: 2992 sets 29.92; a single digit or
    ' nothing does not read as a setting and leaves it as it was.
    <Fact>
    Public Sub AltimeterTypedOnThePadIsSetOrRefused()
        RunWithin(60,
            Sub()
                Dim units = gUnitsOfMeasure
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Using main As New frmP2AMain
                        main.Show()
                        Application.DoEvents()
                        gUnitsOfMeasure = InternationalUnitValue.US
                        EnterOnPad(main.btnAltimeter, "2992")
                        Assert.Equal(29.92F, gAcft.AltimeterSetting, 2)
                        EnterOnPad(main.btnAltimeter, "3")
                        Assert.Equal(29.92F, gAcft.AltimeterSetting, 2)
                        EnterOnPad(main.btnAltimeter, "")
                        Assert.Equal(29.92F, gAcft.AltimeterSetting, 2)
                    End Using
                Finally
                    gUnitsOfMeasure = units
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' The autopilot window: heading 270 and V/S +700 typed on the number pad reach the simulator
    ' as typed, V/S -700 with the pad's +/- key; an altitude bump up, then one down, each step from
    ' the altitude shown; heading down held (its click repeats) steps 1, then down to the next five.
    <Fact>
    Public Sub AutopilotValuesTypedOnThePadReachTheSimulator()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Using frm As New frmAutoPilot
                        frm.Show()
                        EnterOnPad(frm.dispHeading, "270")
                        Assert.Equal(270, FSUIPC.SimulatedSim.APHeading, 0)
                        EnterOnPad(frm.dispVS, "700")
                        Assert.Equal(700, FSUIPC.SimulatedSim.APVerticalSpeedFPM)
                        EnterOnPad(frm.dispVS, "-700")
                        Assert.Equal(-700, FSUIPC.SimulatedSim.APVerticalSpeedFPM)

                        gRadioStack.AutopilotAltitude = 6000
                        frm.bsRadioStack.ResetBindings(False)
                        Press(frm.btnAltitudeValueUp)
                        Press(frm.btnAltitudeValueDn)
                        Assert.Equal(5950, FSUIPC.SimulatedSim.APAltitudeFeet, 0) ' 6050, then down to the hundred less 50

                        frm.bsRadioStack.ResetBindings(False)
                        Raise(frm.btnHeadingValueDn, "OnClick", EventArgs.Empty) ' held: the button repeats its click
                        Press(frm.btnHeadingValueDn)
                        Assert.Equal(265, FSUIPC.SimulatedSim.APHeading, 0) ' 269, then 265
                    End Using
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub

    ' The autopilot window opened before the simulator is connected: its engage buttons, clicked
    ' while there is no radio stack yet, do nothing (as its displays do).
    <Fact>
    Public Sub AutopilotEngageButtonsBeforeConnectDoNothing()
        RunWithin(30,
            Sub()
                Dim kept = gRadioStack
                gRadioStack = Nothing
                Try
                    Using frm As New frmAutoPilot
                        frm.Show()
                        For Each b In {frm.btnAutopilotEngaged, frm.btnHeadingEngaged, frm.btnIASEngaged, frm.btnVSEngaged, frm.btnAltitudeEngaged, frm.btnApproachEngaged, frm.btnNavEngaged, frm.btnLevel, frm.btnFltDir, frm.btnVNAV}
                            Press(b)
                        Next
                    End Using
                Finally
                    gRadioStack = kept
                End Try
            End Sub)
    End Sub

    ' The NAV window: the nearest VOR chosen from its list is tuned on the selected channel's
    ' standby at the VOR's frequency, and the window's displays follow that channel.
    <Fact>
    Public Sub VorChosenFromTheNavListIsTuned()
        RunWithin(30,
            Sub()
                Try
                    StartSessionAtSanFrancisco(withPlan:=False)
                    Using frm As New frmNavFreq
                        frm.Show()
                        Press(frm.btnNav2)
                        Press(frm.btnFind)
                        frm.btnVORs.PerformClick()
                        Dim vor = CType(frm.bsNavAids.Current, VOR)
                        Assert.Equal("SFO", vor.Identifier)
                        frm.btnSetFreq.PerformClick()
                        Assert.Equal(115.8, FSUIPC.SimulatedSim.Nav2StandbyMHz, 2)
                        frm.bsRadioStack.ResetBindings(False)
                        Assert.Equal(gRadioStack.StbyNavFreq, frm.freqDisplaySTBY.TopText)
                        Assert.Equal(gRadioStack.ActiveNavFreq, frm.freqDisplayActive.TopText)
                    End Using
                Finally
                    EndSession()
                End Try
            End Sub)
    End Sub
End Class
