' The airport information window (LaunchInfoWindow), the COM swap, the docked speech assistant,
' Clear and Recent.
Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    Private infoForm As frmAptInfo

    Private Sub infoForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        btnInfo.ForeColor = Color.White
    End Sub

    Private Sub btnInfo_Click()

        If (infoForm Is Nothing) OrElse (infoForm.IsDisposed = True) Then
            ' The new form is shown, positioned and hidden again, so the Visible test below treats
            ' a fresh form as closed and opens it with the chosen airport.
            infoForm = New frmAptInfo
            infoForm.Show()
            infoForm.Location = PointToScreen(New Point(panelRight.Left - infoForm.Width, panelRight.Top + 10))
            infoForm.Hide()
            AddHandler infoForm.Closed, AddressOf infoForm_Closed
        End If

        ' A second click while the form is visible hides it, which makes the button a toggle.
        If infoForm.Visible Then
            btnInfo.ForeColor = Color.White
            infoForm.Hide()
            Exit Sub
        End If

        'Go through gInfoObject and determine what the current "active" airport should be
        'If the selection is an airport or a runway, use that as the info system airport

        Dim lAppt As Airport = Nothing
        If TypeOf gInfoObject Is Airport Then
            lAppt = gInfoObject
        ElseIf TypeOf gInfoObject Is FPWpt Then
            Dim fpWpt As FPWpt = CType(gInfoObject, FPWpt)
            If New FPWaypointType() {FPWaypointType.Airport, FPWaypointType.Runway}.Contains(fpWpt.Type) Then
                lAppt = FlightData.GetAirport(fpWpt.Identifier, True, True)
            End If
        End If

        If lAppt Is Nothing Then
            If gAcft IsNot Nothing Then
                If gAcft.OnGround Then
                    lAppt = gAcft.NearestLandAirport
                End If
            End If
        End If

        If lAppt Is Nothing AndAlso gGPSFlightPlan IsNot Nothing Then

            'Airborne uses the destination, otherwise the departure airport of the flight plan
            If gAcft IsNot Nothing AndAlso gAcft.OnGround = False Then
                If gGPSFlightPlan.DestinationAirport IsNot Nothing Then
                    lAppt = gGPSFlightPlan.DestinationAirport
                Else
                    lAppt = gGPSFlightPlan.DepartureAirport
                End If
            Else
                lAppt = gGPSFlightPlan.DepartureAirport
            End If

        End If


        If lAppt Is Nothing Then
            If gAcft IsNot Nothing Then lAppt = gAcft.NearestLandAirport
        End If

        btnInfo.ForeColor = Color.Lime

        infoForm.Airport = lAppt

        infoForm.TopMost = True
        If Not infoForm.Visible Then infoForm.Show(Me)

    End Sub

    Private Sub Swap_COM_Volume(sender As Object, e As EventArgs) Handles freqDispComActive.Click

        'Swaps the active and standby COM frequencies when the active frequency is clicked.

        If gSim Is Nothing OrElse gRadioStack Is Nothing Then Return

        ' Channel 0 is treated as unset and defaults to COM1. Any value other than 1 swaps COM2.
        If gRadioStack.ActiveComChannel = 0 Then
            gRadioStack.ActiveComChannel = 1
        End If

        If gRadioStack.ActiveComChannel = 1 Then
            gRadioStack.SwapCom1()
        Else
            gRadioStack.SwapCom2()
        End If

        If gPlayComRadioSwapTone Then PlaySystemSound(gRadioSwapToneFileName, 1D)

    End Sub

    Private Sub ShowHideSpeechAssistant(sender As Object, e As EventArgs) Handles btnSayItShow.Click

        'Shows or hides the speech assistant panel when button clicked.


        If btnSayItShow.ForeColor = Color.White Then

            If gATCListener IsNot Nothing Then
                If frmSpchAsstHist Is Nothing OrElse Not frmSpchAsstHist.Visible Then

                    btnSayItShow.ForeColor = Color.Lime
                    btnSayIt.Visible = True

                    gbSpeechAssistant.Visible = True
                    ' The panel is split evenly, and the splitter is never placed below 5.
                    splitSpeechAssistant.SplitterDistance = CInt(Math.Max(5, splitSpeechAssistant.Width / 2))

                    SetupGrammarLists()

                    Exit Sub

                End If

            End If

        End If

        btnSayItShow.ForeColor = Color.White
        gbSpeechAssistant.Visible = False
        splitSpeechAssistant.SplitterDistance = 0

    End Sub
    Private Sub btnClearSpeechText_Click(sender As Object, e As EventArgs) Handles btnClearSpeechText.Click

        ' Recent communications are saved before the conversation and the speech text are cleared.
        SaveRecentCommumications()
        ClearConversationText()

        If gATCListener IsNot Nothing Then
            If gATCListener.ATCController IsNot Nothing Then
                gATCListener.ClearSpeech()
            End If

        End If

    End Sub

    Private Sub createDataSource(sender As Object, e As EventArgs) Handles btnRecentPhrases.Click

        bsPhrases.DataSource = gRecentSayItPhrases
        Me.UIBindingSourceAction(bsPhrases, Sub(bs As BindingSource) bs.DataSource = gRecentSayItPhrases)


    End Sub

End Class
