Imports System.Data.Entity.Validation
Imports System.Management
Imports fsuipc
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports Equin.ApplicationFramework
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports NAudio.Wave

Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    ''' <summary>The flight planner the FPL button opens (Nothing until it is first opened).</summary>
    Private ReadOnly Property uc_fltpln As ucFltPln
        Get
            Return objFlightPlanning
        End Get
    End Property

    Private frmConfig As frmConfig

    Private frmSpchAsstHist As frmSpeechAssistant

#Region "Speech Assistant Data"

    'Defines the current phrase types shown in
    'the Phrases combobox.
    Private mControllerType As ATCControllerType

    'Flag set when the user selects a phrase
    'Allows the associated phrase to be
    'sent to the DCS.
    Private mPhraseSelected As Boolean

    'Tooltips for the phrase listbox
    Private ttPhrases As ToolTip

#End Region

    Private frmGrammarHelper1 As frmGrammarHelper

    ''' <summary>
    ''' Current altitude and airspeed display modes
    ''' </summary>
    Private mAltitudeDisp As AltitudeDisplay
    ''' <summary>
    ''' gSpeedDisp is the cycle position, while gAirspeedDisp holds the mode that was last applied
    ''' and saved.
    ''' </summary>
    Private gSpeedDisp As SpeedDisplay

    ''' <summary>
    ''' This is the Ctrl+Tab position, from 0 to 4, and it is kept between key presses.
    ''' </summary>
    Private KeyPressCount As Integer

#Region "mUI Form Event Handlers"
    Private Sub lbPhrases_MouseMove(sender As Object,
                                    e As MouseEventArgs) _
                                Handles lbPhrases.MouseMove
        'Get the index under the cursor
        Dim index As Integer =
                lbPhrases.IndexFromPoint(e.Location)

        'Exit if we are not over an index
        If index = -1 Then Exit Sub

        'Exit if the item selected is greater than the item count
        If index >= lbPhrases.Items.Count Then Exit Sub

        'Show a new tooltip only if the phrase changed
        If ttPhrases.GetToolTip(lbPhrases) <>
                CType(lbPhrases.Items(index), GrammarData).Phrase Then
            ttPhrases.SetToolTip(lbPhrases,
                    lbPhrases.Items(index).Phrase)
        End If
    End Sub

    ''' <summary>
    ''' Transmits the selected ATC phrase from the suggested phrase
    ''' list box
    ''' </summary>
    ''' <param name="sender">Listbox selected index changed</param>
    ''' <param name="e"></param>
    Private Sub OnPhraseLbSelectedIndexChanged(sender As Object,
                                               e As EventArgs) _
                                               Handles lbPhrases.SelectedIndexChanged
        ' SelectedIndexChanged also fires when the list is refilled or rebound, so only a
        ' selection that set mPhraseSelected is spoken. The flag is cleared first so one selection
        ' is sent only once.
        If mPhraseSelected Then

            mPhraseSelected = False

            'Get the phrase selected in the listbox
            If Me.bsPhrases.Current IsNot Nothing Then
                Dim strOriginal As String =
                        ClearControllerInputOutputText(GeneratePhrase(bsPhrases.Current.Phrase))

                Dim str As String = ""
                ' Contains is a case-sensitive substring test, so "my" inside a longer word also
                ' selects the "2) " prefix. For example, "say my altitude" becomes "2) say my
                ' altitude".
                If strOriginal.Contains("my") Then
                    str = "2) " & strOriginal
                Else
                    str = "1) " & strOriginal
                End If

                gATCFlt.AppendCallSignToPhrase(str)
                ' ", over" is added only to the spoken text; gLastSuggestedPhrase keeps the phrase
                ' without it.
                SayIt(str & ", over", Drawing.Color.Gold)

                'Save the suggested phrase
                gLastSuggestedPhrase = str
            End If
        End If
    End Sub

    Private Sub OnF12KeyPressed(sender As Object,
                                e As EventArgs)
        If gMiniHotKeyEnabled Then

            Dim activeWindowName As String = modSimGlobal.GetActiveWindowName

            If gMinimizeToTaskBar Then
                ' A hidden window is restored to Normal and a visible one is minimized.
                If Visible Then
                    Me.UIAction(Of frmP2AMain)(Me, Sub(ctl As Control)
                                                       CType(ctl, Form).WindowState = FormWindowState.Minimized
                                                   End Sub)
                Else
                    Me.UIAction(Of frmP2AMain)(Me, Sub(ctl As Control)
                                                       CType(ctl, Form).WindowState = FormWindowState.Normal
                                                   End Sub)
                End If
            Else
                BringMainWindowToFinal()
            End If
        End If

    End Sub

    Private Sub OnJBD1MiniPressed(sender As Object,
                                  e As EventArgs)
        ' This is the joystick counterpart of the F12 handler, gated by its own pair of flags.
        If gMiniJoystickBtnEnabled Then

            If gMinimizeBtnToTaskBar Then
                If Visible Then
                    Me.UIAction(Of frmP2AMain)(Me, Sub(ctl As Control)
                                                       CType(ctl, Form).WindowState = FormWindowState.Minimized
                                                   End Sub)
                Else
                    Me.UIAction(Of frmP2AMain)(Me, Sub(ctl As Control)
                                                       CType(ctl, Form).WindowState = FormWindowState.Normal
                                                   End Sub)
                End If
            Else
                BringMainWindowToFinal()
            End If
        End If

    End Sub

    Private Sub OnJBD3PltPressed(sender As Object,
                                 e As EventArgs)
        ' The joystick button and the hotkey share this handler, so either flag enables it.
        If gXPDRJoystickBtnEnabled OrElse gXPDRHotKeyEnabled Then
            'Fire the handler for the click event on the XPDR to cause
            'the XPDR window to be visible
            btnXPDR_Click(Nothing, New EventArgs)
        End If

    End Sub

    Private Sub OnJBD5PltKeyPressed(sender As Object,
                                   e As EventArgs)
        If gSpchAsstHotKeyEnabled Then
            btnSayItShowPlus_Click(Nothing, New EventArgs)
        End If
    End Sub

    ''' <summary>
    ''' This method is Shared, so it works only on globals and never on this form's controls.
    ''' </summary>
    Public Shared Sub OnSpeechOutputKeyPressed(sender As Object,
                                               e As EventArgs)

        Trace.WriteLine("Speech Output Key Pressed")

        If gSpeechOutputHotKeyEnabled Then
            Dim deviceNames As List(Of String) = SpeechOutputDeviceNames

            'Adjust the speech detection flag
            If gSpeechOutputDeviceIndex < deviceNames.Count - 1 Then
                gSpeechOutputDeviceIndex += 1
            Else
                gSpeechOutputDeviceIndex = 0
            End If

            Dim status As Boolean =
                SetSpeechOutputDevice(deviceNames(gSpeechOutputDeviceIndex))
            Trace.WriteLine("Speech Output Key handling complete")
        End If

    End Sub


    Private Sub OnJBD7CopilotPressed(sender As Object,
                                     e As EventArgs)
        If gSayItJoystickBtnEnabled OrElse gSayItHotKeyEnabled Then
            'Fire the handler for the say it button
            btnSayIt_Click(Nothing, New EventArgs)
        End If
    End Sub

    Private Sub OnPlayChatterKeyPressed(sender As Object,
                                    e As EventArgs)
        gPlayChatter = Not gPlayChatter

        'Update the configuration form if it exists
        If frmConfig IsNot Nothing Then
            frmConfig.chkPlayChatter.Checked = gPlayChatter
        Else
            'Enable the playing of ATC chatter
            PlayChatter(gPlayChatter)
        End If

        If gPlayChatter Then
            btnPlayChatter.BackColor = Color.Green
        Else
            btnPlayChatter.BackColor = Color.Black
        End If
    End Sub


    Private Sub btnSpchAsstCmtUnRead_Click(sender As Object,
                                           e As EventArgs)
        btnSayIt.ForeColor = Color.White
    End Sub

    Private Sub btnSayItHelp_Click(sender As Object, e As EventArgs) Handles btnSayItHelp.Click
        ' A form closed after Show is disposed, and reusing it would throw
        ' ObjectDisposedException, so a fresh helper is created.
        If frmGrammarHelper1 Is Nothing OrElse
                frmGrammarHelper1.IsDisposed Then
            frmGrammarHelper1 = New frmGrammarHelper
            frmGrammarHelper1.TopMost = True
        End If

        If frmGrammarHelper1.Visible Then
            frmGrammarHelper1.Hide()
        Else
            frmGrammarHelper1.Show(Me)
        End If
    End Sub

    Private Sub btnSayItShowPlus_Click(sender As Object,
                                   e As EventArgs) Handles btnSayItShowPlus.Click

        'Display the speech panel
        If btnSayItShowPlus.ForeColor = Color.White AndAlso
                gATCListener IsNot Nothing Then
            btnSayItShowPlus.ForeColor = Color.Lime
            If frmSpchAsstHist Is Nothing OrElse
            frmSpchAsstHist.IsDisposed Then
                frmSpchAsstHist = New frmSpeechAssistant
                ' The saved layout is restored into the new window and saved from it on closing.
                frmSpeechAssist = frmSpchAsstHist
                LoadPhraseWindow()
            End If

            If gLaunchSpeechAssistantAsChildWindow Then
                'Launch the speech assistant as a new child window
                'of the main window
                Me.UIFormAction(Of frmSpeechAssistant)(frmSpchAsstHist, Sub(frm As Form)
                                                                            frm.Show(Me)
                                                                        End Sub)

                Me.UIFormAction(Of frmSpeechAssistant)(frmSpchAsstHist, Sub(frm As Form)
                                                                            frm.BringToFront()
                                                                        End Sub)
            Else
                Me.UIFormAction(Of frmSpeechAssistant)(frmSpchAsstHist, Sub(frm As Form)
                                                                            frm.Show()
                                                                            If frm.WindowState = FormWindowState.Minimized Then
                                                                                frm.WindowState = FormWindowState.Normal
                                                                            End If
                                                                        End Sub)

                Me.UIFormAction(Of frmSpeechAssistant)(frmSpchAsstHist, Sub(frm As Form)
                                                                            frm.BringToFront()
                                                                        End Sub)
            End If
            CreatePhraseTypeData()

            'Make sure the dock panel is not visible when the speech
            'window is docked to the main window
            If gbSpeechAssistant.Visible Then
                btnSayItShow.ForeColor = Color.White
                gbSpeechAssistant.Visible = False
                ' The splitter is collapsed to 0 so the docked panel takes no space while the
                ' separate speech window is in use.
                splitSpeechAssistant.SplitterDistance = 0
                btnSayItShow.ForeColor = Color.White
            End If

        Else
            btnSayItShowPlus.ForeColor = Color.White
            If frmSpchAsstHist IsNot Nothing Then
                ' Logs are cleared only when a speech assistant window exists to hide.
                ClearAppLogs()

                Me.UIFormAction(Of frmSpeechAssistant)(frmSpchAsstHist, Sub(frm As Form)
                                                                            frm.Hide()
                                                                        End Sub)
            End If
        End If
    End Sub

#Region "Display Altitude and Speed Handlers"

    ''' <summary>
    ''' Changes how the Altitude data is displayed. Cycles through indicated MSL,
    ''' actual MSL and AGL each time the altitude display button is pressed.
    ''' </summary>
    Private Sub OnAltitudeDisplayClicked(sender As Object,
                                         e As EventArgs) Handles dispAltitude.Click
        If gAcft Is Nothing Then Return

        ' Each click moves to the next mode, and anything past 2 wraps back to IndicatedMSL, so a
        ' mode with a value above 2 would never be reached. Adding a mode means raising this
        ' limit.
        mAltitudeDisp += 1
        If mAltitudeDisp > 2 Then
            mAltitudeDisp = AltitudeDisplay.IndicatedMSL
        End If

        Select Case mAltitudeDisp
            Case AltitudeDisplay.IndicatedMSL
                ' Clear comes before Add because Windows Forms throws if BotText is bound
                ' twice on the same control.
                dispAltitude.DataBindings.Clear()
                dispAltitude.DataBindings.Add("BotText", bsAcft, "FormattedIndicatedAltitudeMSL", False, DataSourceUpdateMode.OnPropertyChanged)
                dispAltitude.TopText = "MSL"
                dispAltitude.ToolTipHint = "I MSL"

                'Save the altitude display
                gAltitudeDisp = AltitudeDisplay.IndicatedMSL

            Case AltitudeDisplay.ActualMSL
                dispAltitude.DataBindings.Clear()
                dispAltitude.DataBindings.Add("BotText", bsAcft, "FormattedActualAltitudeMSL", False, DataSourceUpdateMode.OnPropertyChanged)
                dispAltitude.TopText = "MSL"
                dispAltitude.ToolTipHint = "A MSL"

                'Save the altitude display
                gAltitudeDisp = AltitudeDisplay.ActualMSL

            Case AltitudeDisplay.AGL
                dispAltitude.DataBindings.Clear()
                Dim bndGnd As Binding = dispAltitude.DataBindings.Add("BotText", bsAcft, "FormattedAGLAltitude", False, DataSourceUpdateMode.OnPropertyChanged)
                dispAltitude.TopText = "AGL"
                dispAltitude.ToolTipHint = "AGL"

                'Save the altitude display
                gAltitudeDisp = AltitudeDisplay.AGL
        End Select

        ' The mode is saved as its integer value in text form, not as its name.
        gAppDataMgr.SetValue(gVarNameAltitudeDisplay, CStr(CInt(gAltitudeDisp)), True)
    End Sub

    ''' <summary>
    ''' Changes how the airspeed is displayed. Cycles through indicated,
    ''' true and ground speed each time the airspeed display button is pressed.
    ''' </summary>
    Private Sub OnAirspeedDisplayClicked(sender As Object,
                                         e As EventArgs) Handles dispAirspeed.Click
        If gAcft Is Nothing Then Return

        ' This uses the same wrap-at-2 cycle as the altitude display. The mode shown is copied
        ' into gAirspeedDisp, and that copy is what gets persisted.
        gSpeedDisp += 1
        If gSpeedDisp > 2 Then
            gSpeedDisp = SpeedDisplay.IAS
        End If

        Select Case gSpeedDisp
            Case SpeedDisplay.IAS
                dispAirspeed.DataBindings.Clear()
                dispAirspeed.DataBindings.Add("BotText", bsAcft, "IASKts", False, DataSourceUpdateMode.OnPropertyChanged)
                dispAirspeed.TopText = modTextData.Airspeed
                dispAirspeed.ToolTipHint = "IAS"

                'Save the groundspeed display
                gAirspeedDisp = SpeedDisplay.IAS

            Case SpeedDisplay.TAS
                dispAirspeed.DataBindings.Clear()
                dispAirspeed.DataBindings.Add("BotText", bsAcft, "TASKts", False, DataSourceUpdateMode.OnPropertyChanged)
                dispAirspeed.TopText = "TAS"
                dispAirspeed.ToolTipHint = "TRUE"

                'Save the groundspeed display
                gAirspeedDisp = SpeedDisplay.TAS

            Case SpeedDisplay.GS
                dispAirspeed.DataBindings.Clear()
                Dim ds As Binding
                ds = dispAirspeed.DataBindings.Add("BotText", bsAcft, "GSKts", False, DataSourceUpdateMode.OnPropertyChanged)
                dispAirspeed.TopText = "GS"
                dispAirspeed.ToolTipHint = "GROUND"

                'Save the groundspeed display
                gAirspeedDisp = SpeedDisplay.GS
        End Select

        gAppDataMgr.SetValue(gVarNameGroundSpeedDisplay, CStr(CInt(gAirspeedDisp)), True)
    End Sub

#End Region

    Private Sub QuickChangeRunwaySelected(sender As Object,
                                          e As EventArgs) Handles btnDBMnt.Click
        Dim rwy As String = "NONE"

        If gGPSFlightPlan Is Nothing OrElse uc_fltpln Is Nothing Then Return

        'Get the departure airport from the flight plan
        Dim fltPln As FltPlan = CType(uc_fltpln.bsFltPln.Current, FltPlan)

        If fltPln Is Nothing Then Return

        With fltPln.DepartureAirport
            'Change the departure runway
            .ChangeDepartureRunway(rwy, fltPln, True)

            '4c) Set the ATC flight plan equal to the GPS flight plan
            gATCFlightPlan = fltPln.Clone(True)

            ' BuildFPRoute runs on the clone while CloningFlightPlan is True. The flag is reset
            ' before the first leg is marked passed.
            gATCFlightPlan.CloningFlightPlan = True

            '4c) Build the navigational route
            Trace.WriteLine("Quick change rwy")
            gATCFlightPlan.BuildFPRoute(True)

            '5) Reset the CloningFlightPlan
            '6) Set the next waypoint to the first non-departed waypoint
            gATCFlightPlan.CloningFlightPlan = False
            ' The first route entry is marked passed so it is not chosen as the next waypoint. An
            ' empty route is skipped.
            If gATCFlightPlan.Route.Count > 0 Then gATCFlightPlan.Route(0).Passed = True

            .SetUpForDeparture(fltPln, True, False)

            'Reset the next waypoint and initialize it
            If gATCFlt IsNot Nothing Then
                ' The nearest active waypoint is recomputed only when airborne. gAcft is read here
                ' without a null check.
                If Not gAcft.OnGround Then
                    gATCFlt.SetNearestActiveWaypoint()
                    Trace.WriteLine("New WP: " & gATCFlt.NextWaypoint.Identifier & " " & Now.ToString)
                End If
            End If

            'Fire the Flight plan filed event
            gOnGPSFlightPlanFiled(fltPln)
            ' The filed event is raised before the changed event, and both are raised before the
            ' GPS waypoint is reset.
            gOnGPSFlightPlanChanged(fltPln)

            gGPS.SetNearestActiveWaypoint()

            'Change the ATC Status to reflect the flight plan filed
            gATCFlightPlan.Status = FlightPlanStatus.Filed
        End With
    End Sub

    ''' <summary>
    ''' Toggles the playing of ATC chatter
    ''' </summary>
    ''' <param name="sender">Play chatter button</param>
    ''' <param name="e">Unused</param>
    Private Sub OnPlayChatterClicked(sender As Object,
                                     e As EventArgs) Handles btnPlayChatter.Click
        OnPlayChatterKeyPressed(sender, e)
    End Sub

    ''' <summary>
    ''' Ctrl+Tab cycles the focus through the main controls
    ''' </summary>
    Private Sub frmP2AMain_KeyUp(sender As Object,
                                 e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Tab Then
            If e.Control Then
                ' The counter is incremented before use, so starting from 0 the first Ctrl+Tab
                ' selects btnFPL. After that it goes btnMini, btnSearch, dispClimbRate, and then
                ' back to btnFltTimer at 0.
                KeyPressCount += 1
                If KeyPressCount > 4 Then
                    KeyPressCount = 0
                End If

                Select Case KeyPressCount
                    Case 0
                        btnFltTimer.Select()
                    Case 1
                        btnFPL.Select()
                    Case 2
                        btnMini.Select()
                    Case 3
                        ucMap1.btnSearch.Select()
                    Case 4
                        If uc_fltpln IsNot Nothing Then uc_fltpln.dispClimbRate.Select()
                End Select
            Else
                Dim focusedControl As Control = FindFocusedControl(Me.ActiveControl)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the innermost active control
    ''' </summary>
    Private Function FindFocusedControl(ctl As Control) As Control
        ' This walks down through nested ContainerControls such as user controls and split
        ' containers until it reaches a control that is not a container. A Nothing argument
        ' returns Nothing.
        Dim container As ContainerControl = TryCast(ctl, ContainerControl)
        Do While container IsNot Nothing
            ctl = container.ActiveControl
            container = TryCast(ctl, ContainerControl)
        Loop
        Return ctl
    End Function

    Private Sub txtCallSign_DoubleClick(sender As Object,
                                        e As EventArgs) Handles txtCallSign.DoubleClick
        ' The call-sign dialog opens only when both the sim and the aircraft objects exist.
        If gSim IsNot Nothing AndAlso gAcft IsNot Nothing Then
            Using frm As New frmCallSign With {.StartPosition = FormStartPosition.CenterParent}
                frm.ShowDialog()
            End Using
        End If
    End Sub
#End Region
End Class
