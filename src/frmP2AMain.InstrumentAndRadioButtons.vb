' Handles the clicks on the main form's instrument strip: transponder, flight timer, altimeter,
' always-on-top, pause, compact/full window size, NAV/COM channel selectors, autopilot, and the
' flight-planning and TERPs windows. Most handlers read shared globals such as gSim, gAcft,
' gRadioStack and gGPS, and they exit early while those are Nothing. Pop-up windows are created on
' first use, reused until disposed, and toggled between shown and hidden. Channel clicks only set
' a property on gRadioStack; the indicator lamps change later, when gRadioStack_PropertyChanged
' reacts to that property.
#Region "Option Statements"

Option Strict Off
Option Explicit On
Option Infer Off

#End Region

#Region "Imports"

Imports System.ComponentModel
Imports UnitsOfMeasure = P2A2021.Controller.UnitsOfMeasure
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Equin.ApplicationFramework
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports P2ACustomLayout
Imports P2ACustomLayout.XmlSerializerHelpers
Imports SharpDX
Imports Unosquare.FSUIPC
Imports System.Data.OleDb
Imports P2A2021.DataModels
Imports System.Media
Imports P2A2021.My.Resources
Imports System.Web
Imports System.Management
Imports System.ServiceModel

#End Region

#Region "P2AMain Class"

Partial Public Class frmP2AMain
    Inherits Form

    ''' <summary>
    ''' Opens or closes the transponder window. A new window is shown once so it can be placed
    ''' beside panelRight, then hidden, so the visibility test below treats it as closed and the
    ''' first click opens it.
    ''' </summary>
    Private Sub btnXPDR_Code_Click(sender As Object, e As EventArgs) Handles dispXPDR.Click
        If gSim Is Nothing Then Exit Sub
        If gAcft Is Nothing OrElse gRadioStack Is Nothing Then Exit Sub
        'frmXPNDR
        If objXPDR Is Nothing OrElse objXPDR.IsDisposed Then
            objXPDR = New frmXPNDR()
            objXPDR.Show()
            objXPDR.Location = PointToScreen(New Point(panelRight.Left - objXPDR.Width, panelRight.Top + 10))
            objXPDR.Hide()
        End If
        If objXPDR.Visible Then
            objXPDR.Hide()
            Exit Sub
        Else
            objXPDR.TopMost = True
            objXPDR.Show()
        End If
    End Sub

    ''' <summary>
    ''' Steps the transponder mode on each bottom click. The value is read from the binding source's
    ''' current item but written to gRadioStack, and the bindings are then refreshed.
    ''' </summary>
    Private Sub btnXPDRMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
             Handles dispXPDRMode.BottomClick
        If gRadioStack Is Nothing Then Exit Sub
        If bsRadioStack.Current Is Nothing Then Exit Sub
        ' MSFS and FSX use different mode enumerations. Each branch adds one to the numeric enum
        ' value until it reaches its last mode (Alt or Ground), and then wraps back to Off.
        If (gSim.SimVersion = MSFSVERSION) Then
            ' These are the values mode values for 	MSFS XP code 2021 07 06
            If bsRadioStack.Current.TransponderModeX < TransponderModeX.Alt Then
                gRadioStack.TransponderModeX += 1
            Else
                'MSFS has two alt reporting anyway
                gRadioStack.TransponderModeX = TransponderModeX.Off
            End If
        Else
            'FSX
            If bsRadioStack.Current.TransponderMode < TransponderMode.Ground Then
                gRadioStack.TransponderMode += 1
            Else
                gRadioStack.TransponderMode = TransponderMode.Off
            End If
        End If
        ' False tells the bound controls to re-read only the item values, not the property schema,
        ' so they show the new mode at once.
        bsRadioStack.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' A single button toggles the GPS flight timer between running and stopped; gGPS tracks the
    ''' running state.
    ''' </summary>
    Private Sub btnFlightTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnFLT.Click
        If gGPS Is Nothing Then Exit Sub
        ' Start Stop flight timer
        If gGPS.FlightTimerRunning Then
            gGPS.StopFlightTimer()
        Else
            gGPS.StartFlightTimer()
        End If
    End Sub

    ''' <summary>
    ''' Clears the timer through gGPS, separately from the start/stop button.
    ''' </summary>
    Private Sub btnResetFlightTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnFltTimer.Click
        If gGPS Is Nothing Then Exit Sub
        gGPS.ClearFlightTimer()
    End Sub

    ''' <summary>
    ''' Prompts for a barometric setting on the numeric pad, in inches of mercury or millibars
    ''' according to gUnitsOfMeasure, and writes the result to the aircraft.
    ''' </summary>
    Private Sub btnAltimeter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnAltimeter.Click
        If gSim Is Nothing Then Exit Sub
        If gAcft Is Nothing Then Exit Sub

        ' Each unit system gets its own pad input type and caption. The pad opens offset from the
        ' form's top-left corner with an empty value.
        If gUnitsOfMeasure = UnitsOfMeasure.English Then
            '29.92
            dlgNumericPad.InputType = NumericPadInputType.Altimeter
            dlgNumericPad.Text = "Baro Setting (in. hg)"
        Else
            dlgNumericPad.InputType = NumericPadInputType.Altimeter29
            dlgNumericPad.Text = "Baro Setting (mb)"
            '1013.25
        End If
        dlgNumericPad.Location = New Point(Location.X + 300, Location.Y + 100)
        dlgNumericPad.Value = ""
        Dim rc As DialogResult = dlgNumericPad.ShowDialog(Me)
        If rc = Windows.Forms.DialogResult.OK Then
            'Try and keep two decimal places if possible
            Dim tValue As String = dlgNumericPad.Value
            If gUnitsOfMeasure = UnitsOfMeasure.English Then
                ' English input typed without a point gets one after the second character, so
                ' "2992" becomes "29.92"; a shorter entry, padded with blanks, does not parse.
                If tValue.IndexOf(".") = -1 Then
                    tValue = tValue.PadRight(2).Insert(2, ".")
                End If
            End If
            ' Single.TryParse follows the current culture's decimal separator. A metric entry such
            ' as "1013.25" is parsed as typed and then rounded to two decimals.
            Dim aF As Single
            Dim xaF As Boolean
            ' An entry that does not parse is refused: the setting stays as it was.
            xaF = Single.TryParse(tValue, aF)
            If xaF Then gAcft.AltimeterSetting = CSng(Math.Round(aF, 2))
        End If
    End Sub

    ''' <summary>
    ''' A double-click resets the altimeter to a default constant, picked by unit system, without
    ''' opening the pad.
    ''' </summary>
    Private Sub btnAltimeter_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnAltimeter.DoubleClick
        If gSim Is Nothing Then Exit Sub
        If gAcft Is Nothing Then Exit Sub

        Dim tValue As String = BARO_DEFAULT_VALUE
        If gUnitsOfMeasure = UnitsOfMeasure.English Then
            tValue = BARO_DEFAULT_VALUE_29
        End If
        Dim aF As Single
        Dim xaF As Boolean
        xaF = Single.TryParse(tValue, aF)
        gAcft.AltimeterSetting = CSng(Math.Round(aF, 2))

    End Sub

    ''' <summary>
    ''' The button's ForeColor doubles as the state flag, White for off and Lime for on. The choice
    ''' is saved under the "BROUGHT_TO_FRONT" key so it can be stored with the app data.
    ''' </summary>
    Private Sub BtnOnTop_Click(sender As Object, e As EventArgs) Handles btnOnTop.Click
        If btnOnTop.ForeColor = Color.White Then
            btnOnTop.ForeColor = Color.Lime
            Me.TopMost = True
            gAppDataMgr.SetBooleanValue("BROUGHT_TO_FRONT", True, True)
        Else
            btnOnTop.ForeColor = Color.White
            Me.TopMost = False
            gAppDataMgr.SetBooleanValue("BROUGHT_TO_FRONT", False, True)
        End If
    End Sub

    ''' <summary>
    ''' Pauses or resumes only while the sim is connected, and uses the button colour as the paused
    ''' flag. Pausing also stops any ATIS speech in progress.
    ''' </summary>
    Private Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnPause.Click
        'Pause or resume the sim
        If gSim Is Nothing Then Exit Sub
        If gSim.IsConnected Then
            If btnPause.ForeColor = Color.White Then
                btnPause.ForeColor = Color.Lime
                btnPause.Text = "Resume"
                gSim.UserPaused = True
                ATISStopSpeak = True
                StopSpeakingPhrase()
            Else
                btnPause.ForeColor = Color.White
                btnPause.Text = "Pause"
                ' On resume, a flight plan that is Activated, Filed or Delivered is re-synced to
                ' its nearest active waypoint before UserPaused is cleared. Progress made while
                ' paused is then picked up before normal tracking restarts.
                If gATCFlightPlan IsNot Nothing Then
                    If {FlightPlanStatus.Activated, FlightPlanStatus.Filed, FlightPlanStatus.Delivered}.Contains(gATCFlightPlan.Status) Then
                        gATCFlt.SetNearestActiveWaypoint()
                    End If
                End If
                gSim.UserPaused = False
                ATISStopSpeak = False
                ' The speech synthesiser is set up again on resume, and only when an ATC
                ' controller exists.
                If gATCListener.ATCController IsNot Nothing Then gATCListener.ATCController.InitSpeechSynth()
            End If
        End If
    End Sub

    Private Sub btnMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnMini.Click
        ToggleFullSize()
    End Sub

    ''' <summary>
    ''' Switches between the full window and a compact strip. splitMain's visibility is the mode
    ''' flag, and each switch saves the current geometry before applying the other mode's saved
    ''' geometry. Calls from other threads are re-posted to the UI thread with Invoke.
    ''' </summary>
    Private Sub ToggleFullSize()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf ToggleFullSize))
            Exit Sub
        End If
        If Not splitMain.Visible Then
            ' Saves the strip's own size, position and splitter before expanding, so the next
            ' collapse returns it where the user left it.
            MiniSizeHeight = Me.Height
            MiniSizeLocation = Location
            MiniSizeWidth = Me.Width
            MiniSizeBottomSplitterDistance = CInt(splitBottom.SplitterDistance)
            Height = FullSizeHeight
            Width = FullSizeWidth
            Location = FullSizeLocation
            ' The splitter is set after the window is resized so it applies to the restored
            ' height. Math.Max keeps it from going negative.
            splitBottom.SplitterDistance = CInt(Math.Max(0, BottomSplitterDistance))

            splitMain.Visible = True
            panelRight.Visible = True
            btnMini.Image = Resources.DownArrow16TransLtBlue
            Exit Sub
        Else
            Try
                FullSizeHeight = Me.Height
                FullSizeLocation = Me.Location
                FullSizeWidth = Me.Width
                ' Saves the full-size geometry so the next expand restores it.
                BottomSplitterDistance = CInt(Math.Max(0, splitBottom.SplitterDistance))
                ' Never minimised yet: the strip is the window without its map pane.
                If MiniSizeHeight = 0 Then
                    MiniSizeHeight = Me.Height - splitMain.Height
                    MiniSizeWidth = Me.Width
                    MiniSizeBottomSplitterDistance = BottomSplitterDistance
                End If
                splitMain.Visible = False
                panelRight.Visible = False

                Height = MiniSizeHeight
                Width = MiniSizeWidth
                ' An unset strip position of (0,0) is moved to the bottom of the screen, with X
                ' kept at 0. For example, a 1080-pixel-high screen and a 200-pixel strip give Y =
                ' 880.
                If MiniSizeLocation.X = 0 AndAlso MiniSizeLocation.Y = 0 Then
                    MiniSizeLocation.Y = Screen.FromControl(Me).Bounds.Height - MiniSizeHeight
                End If
                Location = MiniSizeLocation
                splitBottom.SplitterDistance = CInt(Math.Max(0, MiniSizeBottomSplitterDistance))
                btnMini.Image = Resources.UpArrow16TransLtBlue
            Catch ex As Exception
                Trace.WriteLine("Minimizing (Bottom) Left")
                Trace.WriteLine(ex.ToString)
            End Try
        End If
    End Sub

#Region "NAV/COM Radios"

    ''' <summary>
    ''' Only sets the channel on gRadioStack; the indicator lamps change when the matching
    ''' PropertyChanged notification arrives.
    ''' </summary>
    Private Sub btnCom1Channel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnCom1Channel.Click
        If gRadioStack Is Nothing Then Exit Sub
        gRadioStack.ActiveComChannel = 1
    End Sub

    Private Sub btnCom2Channel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnCom2Channel.Click
        If gRadioStack Is Nothing Then Exit Sub
        gRadioStack.ActiveComChannel = 2
    End Sub

    ''' <summary>
    ''' Resets both COM lamps to gray, then lights them by channel: 1 or 2 lights one lamp, and 3
    ''' lights both for a shared frequency. Any other value, or a missing radio stack, leaves both
    ''' gray. Both buttons are then repainted through UIAction.
    ''' </summary>
    Private Sub SetComChannelButton(ByVal channel As Integer)
        btnCom1Channel.Image = Resources.Indicator_Gray
        btnCom2Channel.Image = Resources.Indicator_Gray
        If gRadioStack Is Nothing Then Exit Sub

        Select Case channel
            Case 1
                btnCom1Channel.Image = Resources.Indicator_Green

            Case 2
                btnCom2Channel.Image = Resources.Indicator_Green
            Case 3
                btnCom1Channel.Image = Resources.Indicator_Green
                btnCom2Channel.Image = Resources.Indicator_Green
        End Select
        Me.UIAction(Of Button)(btnCom1Channel, Sub(ctl) ctl.Refresh())
        Me.UIAction(Of Button)(btnCom2Channel, Sub(ctl) ctl.Refresh())
    End Sub

    Private Sub btnNav1Channel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnNav1Channel.Click
        If gRadioStack Is Nothing Then Exit Sub
        gRadioStack.ActiveNavChannel = 1
    End Sub

    Private Sub btnNav2Channel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnNav2Channel.Click
        If gRadioStack Is Nothing Then Exit Sub
        gRadioStack.ActiveNavChannel = 2
    End Sub

    ''' <summary>
    ''' Same lamp logic as the COM pair, but it has no shared case, so only channel 1 or 2 lights a
    ''' lamp.
    ''' </summary>
    Private Sub SetNavChannelButton(ByVal channel As Integer)
        btnNav1Channel.Image = Resources.Indicator_Gray
        btnNav2Channel.Image = Resources.Indicator_Gray
        If gRadioStack Is Nothing Then Exit Sub
        Select Case channel
            Case 1
                btnNav1Channel.Image = Resources.Indicator_Green
            Case 2
                btnNav2Channel.Image = Resources.Indicator_Green
        End Select
        Me.UIAction(Of Button)(btnNav1Channel, Sub(ctl) ctl.Refresh())
        Me.UIAction(Of Button)(btnNav2Channel, Sub(ctl) ctl.Refresh())
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only once attached with AddHandler. It matches property
    ''' names from NameOf so the strings stay in step with renames.
    ''' </summary>
    Private Sub gRadioStack_PropertyChanged(ByVal sender As Object, _
                                            ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If gRadioStack Is Nothing Then Exit Sub
        Select Case e.PropertyName
            Case NameOf(gRadioStack.ActiveComChannel)
                SetComChannelButton(gRadioStack.ActiveComChannel)
            Case NameOf(gRadioStack.ActiveNavChannel)
                SetNavChannelButton(gRadioStack.ActiveNavChannel)
            ' A SharedFrequency change lights both COM lamps through channel 3, whatever
            ' ActiveComChannel holds.
            Case NameOf(gRadioStack.SharedFrequency)
                SetComChannelButton(3)            'This is receiving from FSUipcClient when connected to MSFS
        End Select
    End Sub

    ''' <summary>
    ''' Unlike the other pop-ups, this one only opens. It is created if missing or disposed, shown
    ''' as an owned window, and then placed beside panelRight; a second click while it is open does
    ''' nothing.
    ''' </summary>
    Private Sub freqDisplaySTBYNav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles freqDisplaySTBYNav.Click
        If gSim Is Nothing Then Exit Sub
        If gRadioStack Is Nothing Then Exit Sub
        If objNavFreq Is Nothing OrElse Not objNavFreq.Visible Then
            If objNavFreq Is Nothing OrElse objNavFreq.IsDisposed Then objNavFreq = New frmNavFreq
            objNavFreq.TopMost = True
            objNavFreq.Show(Me)
            objNavFreq.Location = PointToScreen(New Point(panelRight.Left - objNavFreq.Width, panelRight.Top + 10))
        End If
    End Sub

    Private Sub btnReverseNavFreq_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles freqDisplayActiveNav.Click
        If gSim Is Nothing Then Exit Sub
        If gRadioStack Is Nothing Then Exit Sub
        'Toggle the active/standby radio frequency
        gRadioStack.SwapActiveNavChannel()
    End Sub
#End Region

    ''' <summary>
    ''' The autopilot window subscribes to gSimConnected each time a new instance is created. Hiding
    ''' it always works, but it is shown only when the sim is connected and a radio stack exists.
    ''' </summary>
    Private Sub btnAutoPilot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnAutoPilot.Click
        If Me.objAutoPilot Is Nothing OrElse Me.objAutoPilot.IsDisposed Then
            Me.objAutoPilot = New frmAutoPilot
            AddHandler gSimConnected, AddressOf objAutoPilot.OnSimConnected
        End If
        If Me.objAutoPilot.Visible Then
            objAutoPilot.Hide()
        Else
            If gSim IsNot Nothing Then
                If gSim.IsConnected Then
                    If gRadioStack IsNot Nothing Then
                        objAutoPilot.Show(Me)
                        objAutoPilot.TopMost = True
                    End If
                End If
            End If
        End If
    End Sub

#Region "Flight Planning Windows"

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnInfo.Click
        LaunchInfoWindow()
    End Sub

    ''' <summary>
    ''' Makes sure a GPS flight plan object exists before the planner opens. The button acts as a
    ''' toggle for the planner in splitMain's second panel.
    ''' </summary>
    Private Sub btnFPL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnFPL.Click
        If gGPSFlightPlan Is Nothing Then
            gGPSFlightPlan = New FltPlan
        End If
        If splitMain.Panel2Collapsed = False Then
            ' Closes the planner only when that panel is expanded and actually holds the planner.
            ' Otherwise the planner is launched in the panel, and the FPL button is lit while the
            ' Info, TERPs and Config buttons return to white.
            If splitMain.Panel2.Controls.Contains(objFlightPlanning) Then
                splitMain.Panel2.Controls.Clear()
                splitMain.Panel2Collapsed = True
                btnFPL.ForeColor = Color.White
                Exit Sub
            End If
        End If
        LaunchFlightPlannerWindow()
        splitMain.Panel2Collapsed = False
        objFlightPlanning.Show()
        btnFPL.ForeColor = Color.Lime
        btnInfo.ForeColor = Color.White
        btnTERPs.ForeColor = Color.White
        btnConfig.ForeColor = Color.White
    End Sub

    Private Sub btnTERPs_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles btnTERPs.Click
        LaunchTERPsWindow()
    End Sub

    ''' <summary>
    ''' Clears the highlight when the TERPs window is closed directly rather than through its
    ''' button.
    ''' </summary>
    Private Sub OnTERPsClosed(ByVal sender As Object, ByVal e As EventArgs)
        btnTERPs.ForeColor = Color.White
    End Sub

    Private Sub LaunchTERPsWindow()

        ' The TERPs window is created once and given the form's SynchContext. It is positioned
        ' both before and after its first Show, then hidden, so the toggle below opens it on the
        ' first click. FormClosed is hooked so the button colour stays correct.
        If objTERPsWin Is Nothing OrElse objTERPsWin.IsDisposed Then
            objTERPsWin = New frmTERPs
            objTERPsWin.SynchContext = SynchContext
            objTERPsWin.Location = PointToScreen(New Point(panelRight.Left - objTERPsWin.Width, panelRight.Top + 10))
            objTERPsWin.Show()
            objTERPsWin.Location = PointToScreen(New Point(panelRight.Left - objTERPsWin.Width, panelRight.Top + 10))
            objTERPsWin.Hide()
            AddHandler objTERPsWin.FormClosed, AddressOf OnTERPsClosed

        End If

        If objTERPsWin.Visible Then
            btnTERPs.ForeColor = Color.White
            objTERPsWin.Hide()
        Else
            btnTERPs.ForeColor = Color.Lime
            objTERPsWin.TopMost = True
            ' An airport is chosen only while the window has none, so an earlier choice survives
            ' hide and show. The current info object is used when it is an Airport; otherwise the
            ' GPS flight plan's destination is used, if one exists.
            If String.IsNullOrEmpty(objTERPsWin.ICAO_Code) Then
                If gInfoObject Is Nothing OrElse Not TypeOf (gInfoObject) Is Airport Then
                    If gGPSFlightPlan IsNot Nothing Then
                        If gGPSFlightPlan.DestinationAirport IsNot Nothing Then
                            objTERPsWin.ICAO_Code = gGPSFlightPlan.DestinationAirportICAOCode
                        End If
                    End If
                Else
                    objTERPsWin.ICAO_Code = CType(gInfoObject, Airport).ICAO_Code
                End If

            End If
            objTERPsWin.Show(Me)
        End If
    End Sub


#End Region

End Class

#End Region
