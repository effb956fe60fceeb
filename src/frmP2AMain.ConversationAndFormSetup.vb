' Partial main form code that updates the conversation box and labels from any thread, refreshes
' data bindings on a timed count, and saves and restores window and splitter layout through
' gAppDataMgr. Each UI helper checks InvokeRequired and, when called off the UI thread, calls
' itself again through Invoke and returns. AddConversationText can also append each line to a text
' file, and the form-closing handler uses it for a final message after shutdown. The sizes and
' positions that LoadFormSettings and LoadPhraseWindow read are written by the closing handler and
' by SaveSpeechAssistantData, so the setting keys must match on both sides.
Partial Public Class frmP2AMain
    Inherits Form

    ''' <summary>
    ''' Counts RefreshBindingSources calls so that CheckIcaoUpdated runs only once every 120 calls.
    ''' </summary>
    Private miCtr As Integer
    ''' <summary>
    ''' Position that CheckIcaoUpdated measures the aircraft against. While it is Nothing, every
    ''' check refreshes the frequency display.
    ''' </summary>
    Private mLastIcaoError As GeoPoint
    ''' <summary>
    ''' Receives one text entry for each GPS state change reported to OnNewGPSState.
    ''' </summary>
    Private mConvGPSList As List(Of String)
    Private frmSpeechAssist As frmSpeechAssistant
    ''' <summary>
    ''' Holds a Double from Val, even though it is typed as Object.
    ''' </summary>
    Private mLastFormPosChangedBottom As Object
    Private mLastFormPosChangedLeft As Object
    Private mCenterScreenPos As Point
    ''' <summary>
    ''' Bottom splitter distance restored at load. LoadFormSettings raises it to at least 620.
    ''' </summary>
    Private miBottomSplitterSavedDist As Integer
    Private miMainSplitterDist As Integer
    Private miLeftRightSplitterSavedDist As Integer

    Private Sub SetComboSelectedItem(cbo As ComboBox, item As Object)
        ' When called from a worker thread, the same method is run again on the control's thread
        ' and this call ends there. The helpers below work the same way.
        If cbo.InvokeRequired Then
            cbo.Invoke(New SetComboSelectedItemCallback(AddressOf SetComboSelectedItem), New Object() {cbo, item})
            Exit Sub
        End If
        cbo.SelectedItem = item
    End Sub

    Private Sub SetLabelText(lbl As Label, sText As String)
        If lbl.InvokeRequired Then
            lbl.Invoke(New SetLabelTextCallback(AddressOf SetLabelText), New Object() {lbl, sText})
            Exit Sub
        End If
        lbl.Text = sText
    End Sub

    Private Sub AddConversationText(sText As String, clr As Color)
        If txtConversation.InvokeRequired Then
            txtConversation.Invoke(New AddConversationTextCallback(AddressOf AddConversationText), New Object() {sText, clr})
            Exit Sub
        End If

        ' Putting the caret at the end with an empty selection makes the color apply only to the
        ' inserted text and not to earlier lines.
        txtConversation.Select(txtConversation.Text.Length, 0)
        txtConversation.SelectionColor = clr
        txtConversation.SelectedText = sText
        txtConversation.ScrollToCaret()

        ' The file copy is written only when logging is enabled, the path is not empty and its
        ' directory already exists. Otherwise it is skipped without any message.
        If gConversationTextFileEnabled Then
            If Not String.IsNullOrEmpty(gConversationTextFilePath) Then
                Dim sPath = gConversationTextFilePath
                If IO.Directory.Exists(IO.Path.GetDirectoryName(sPath)) Then
                    Dim sb As New System.Text.StringBuilder()
                    ' Checks clr against the listed named colors. A color that is not listed adds
                    ' nothing before the text.
                    Select Case clr
                        Case Color.Aqua
                            sb.Append("")
                        Case Color.Azure
                            sb.Append("")
                        Case Color.Lime
                            sb.Append("")
                        Case Color.Gold
                            sb.Append("")
                        Case Color.Red
                            sb.Append("")
                    End Select
                    If Not sText.StartsWith("") Then
                        sText = "" & sText
                    End If
                    sb.Append(sText)
                    Try
                        ' A missing file is created, and an existing one is appended to. A write
                        ' error is caught and only traced, so the on-screen text is never
                        ' affected.
                        If Not IO.File.Exists(sPath) Then
                            Using sw As IO.StreamWriter = IO.File.CreateText(sPath)
                                sw.Write(sb.ToString())
                                sw.Dispose()
                            End Using
                        Else
                            Using sw As IO.StreamWriter = IO.File.AppendText(sPath)
                                sw.Write(sb.ToString())
                                sw.Dispose()
                            End Using
                        End If
                    Catch ex As Exception
                        Trace.WriteLine("" & Now.ToString() & "" & ex.ToString())
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub ClearConversationText()
        If txtConversation.InvokeRequired Then
            txtConversation.Invoke(New ClearConversationTextCallback(AddressOf ClearConversationText))
            Exit Sub
        End If
        txtConversation.Text = ""
    End Sub

    Private Sub RefreshBindingSources()
        Try
            ' ResetBindings(False) tells bound controls to re-read their values without re-reading
            ' the schema. Any exception in this method is swallowed.
            UIBindingSourceAction(bsAcft, Sub(s) s.ResetBindings(False))
            UIBindingSourceAction(bsGPS, Sub(s) s.ResetBindings(False))
            UIBindingSourceAction(bsATCFlt, Sub(s) s.ResetBindings(False))
            UIBindingSourceAction(bsRadioStack, Sub(s) s.ResetBindings(False))
            miCtr += 1
            ' The counter runs from 1 to 120. The 120th call resets it to 0 and runs the check, so
            ' with a 1 s caller the check runs about every two minutes.
            If miCtr > 119 Then
                miCtr = 0
                CheckIcaoUpdated()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CheckIcaoUpdated()
        If gAcft IsNot Nothing Then
            If gAcft.OnGround = False Then
                If ucMap1 IsNot Nothing Then
                    If ucMap1.Visible = True Then
                        With gAcft
                            ' Refreshes only while airborne, with the map visible, and more than
                            ' 10 NM from the stored position. For example, 12 NM away refreshes
                            ' and 8 NM does not.
                            If mLastIcaoError Is Nothing OrElse .Position.DistanceNM(mLastIcaoError) > 10 Then
                                ucMap1.RefreshFreqDisplay()
                            End If
                        End With
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub OnMapRequestThirdPartyFlightData(reqSlot As CallSign)
        ' Turns list-change events back on for the aircraft binding source so bound controls
        ' follow its changes again.
        UIBindingSourceAction(bsAcft, Sub(s) s.RaiseListChangedEvents = True)
    End Sub

    Private Sub OnNewGPSState(newState As GPSState, prevState As GPSState)
        Dim v1 = Color.Tan
        ' For a value not defined in the enum, GetName returns Nothing, which the & operator
        ' treats as empty text.
        Dim sNew = System.Enum.GetName(GetType(GPSState), newState)
        Dim sPrev = System.Enum.GetName(GetType(GPSState), prevState)
        ' Entries read previous state first, then the new one.
        mConvGPSList.Add(sPrev & " to " & sNew)
    End Sub

    Private Sub frmP2AMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If gEliminateProgramClosingWarning = False Then
                ' Any answer other than Yes cancels the close and skips all saving below.
                ' gEliminateProgramClosingWarning skips the prompt completely.
                If MsgBoxResult.Yes <> MsgBox(My.Resources.ClosingWarning, MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground Or CType(&H40000, MsgBoxStyle), "Close Program") Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            ' The conversation is saved before the simulator shuts down and before owned windows
            ' close.
            SaveConversationToTextFile()

            If gSim IsNot Nothing Then gSim.ShutDown()

            'Close any open client windows (not proof against modality. That's on them. I don't feel like treating this as a special situation.
            For Each frm In Me.OwnedForms
                ' Closes each window this form owns before their layout is saved below.
                frm.Close()
            Next

            SavePhraseWindowData()
            SaveSpeechAssistantData()
            frmP2AMain_Closing()

            ' This closing message goes through AddConversationText, so it also reaches the
            ' conversation text file when file logging is on.
            Call AddConversationText(My.Resources.FlightDataUpdateEndMsg, Color.Aqua)

            ' LoadFormSettings reads this key back as the bottom splitter distance.
            gAppDataMgr.SetValue(My.Resources.ParmData_ParentFormBottom, CStr(splitBottom.SplitterDistance), True)

            'Clear all objects before closing so GC picks them up.
            ucMap1 = Nothing

            mSpeechOutputKey.Dispose() 'Doesn't appear to do completely release the SAPI variable.
            gMiniKey.Dispose()
        Catch ex As Exception
            'Pilot2ATC continued to run 'in the background' because some process apparently continued to run.
            'This exception was probably thrown by something trying to shut down a control after close was called.
            ex.ToString()
        End Try
    End Sub

#Region "Form Setup"
    Private Sub LoadFormSettings()
        Dim sMonitors = Screen.AllScreens
        gAppDataMgr.GetValue(My.Resources.ParmData_FirstMonName, "")
        Dim l = Val(gAppDataMgr.GetValue(My.Resources.ParmData_ParentFormLeft, ""))
        ' Val returns 0 for a missing or non-numeric value, so without a saved value no size,
        ' position or splitter is restored. In the code, the Left key holds the width and the Top
        ' key holds the height.
        If l > 0 Then
            Dim p As Size
            p.Width = l
            p.Height = Val(gAppDataMgr.GetValue(My.Resources.ParmData_ParentFormTop, ""))
            ' A saved size that is too small is replaced. A width of 400 becomes 1000, and a
            ' height of 200 becomes 760.
            If p.Width < 500 Then p.Width = 1000
            If p.Height < 300 Then p.Height = 760
            Me.Size = p

            'Restore AFTER Size. Positions are relative to TOP LEFT corner of monitor.
            Dim pt As New Point
            pt.X = Val(gAppDataMgr.GetValue(My.Resources.ParmData_ParentFormX, ""))
            pt.Y = Val(gAppDataMgr.GetValue(My.Resources.ParmData_ParentFormY, ""))

            ' The main splitter is kept at no less than half the form width. With a width of 1000
            ' and a saved value of 300, it is set to 500.
            miMainSplitterDist = Math.Max(Me.Size.Width / 2, Val(gAppDataMgr.GetValue(My.Resources.ParmData_MainSplitter, "")))
            splitMain.SplitterDistance = miMainSplitterDist
            'Get main form position.
            mCenterScreenPos = New Point
            mCenterScreenPos.X = Val(gAppDataMgr.GetValue(My.Resources.ParmData_MainX, ""))
            mCenterScreenPos.Y = Val(gAppDataMgr.GetValue(My.Resources.ParmData_MainY, ""))
            mLastFormPosChangedBottom = Val(gAppDataMgr.GetValue(My.Resources.ParmData_ShrinkerBottom, ""))
            mLastFormPosChangedLeft = Val(gAppDataMgr.GetValue(My.Resources.ParmData_ShrinkerLeft, ""))
            miBottomSplitterSavedDist = Val(gAppDataMgr.GetValue(My.Resources.ParmData_ParentFormBottom, ""))
            miLeftRightSplitterSavedDist = Val(gAppDataMgr.GetValue(My.Resources.ParmData_MainX_LeftRightSplitterDist, ""))
            ' A saved bottom distance of 450 is raised to 620. The left/right value then defaults
            ' to that 620 when it has no saved value.
            If miBottomSplitterSavedDist = 0 OrElse miBottomSplitterSavedDist < 620 Then miBottomSplitterSavedDist = 620
            If miLeftRightSplitterSavedDist = 0 Then miLeftRightSplitterSavedDist = miBottomSplitterSavedDist
            splitBottom.SplitterDistance = Math.Max(0, miBottomSplitterSavedDist)

            Dim w = gAppDataMgr.GetValue(My.Resources.ParmData_ConvWidth, "")
            ' The default "" is never Nothing. Val("") is 0, so without a saved width the splitter
            ' is set to 0.
            If w IsNot Nothing Then
                If Val(w) < splitSpeechAssistant.Width Then splitSpeechAssistant.SplitterDistance = CInt(Math.Max(0, Val(w)))
            End If

            'Btm Splitter defaults to visible, and renders a little compressed, so I need to properly restore it before changing the form width.
            splitMain.Visible = True
            panelRight.Visible = True
            btnMini.Image = My.Resources.DownArrow16TransLtBlue
            ' Forces the form to 100,100 on every monitor setup, whatever position was saved.
            If gStartOnMainScreen = True Then 'for dev.
                pt.X = 100 : pt.Y = 100
                mCenterScreenPos.X = 100 : mCenterScreenPos.Y = 100
            End If

            ' The location is set after the size and splitters so the restored layout is not
            ' disturbed.
            Me.Location = pt
        End If


    End Sub


    'The saved positions are all relative to the current monitor position (in case one is removed and the whole desktop reorganized by Windows)
    Private Sub SaveSpeechAssistantData()
        If frmSpeechAssist IsNot Nothing Then
            With frmSpeechAssist
                ' Unless negative positions are allowed, each coordinate is clamped to 0. For
                ' example, X = -1920 is saved as 0.
                If gAllowNegativeScreenLocations Then
                    gAppDataMgr.SetValue(My.Resources.ParmData_ConvFormX, CStr(.Location.X), True)
                    gAppDataMgr.SetValue(My.Resources.ParmData_ConvFormY, CStr(.Location.Y), True)
                Else
                    gAppDataMgr.SetValue(My.Resources.ParmData_ConvFormX, CStr(Math.Max(0, .Location.X)), True)
                    gAppDataMgr.SetValue(My.Resources.ParmData_ConvFormY, CStr(Math.Max(0, .Location.Y)), True)
                End If

                gAppDataMgr.SetValue(My.Resources.ParmData_ConvFormWidth, CStr(.Size.Width), True)
                gAppDataMgr.SetValue(My.Resources.ParmData_ConvFormHeight, CStr(.Size.Height), True)

                gAppDataMgr.SetValue(My.Resources.P2AMain_SplitMain_Splitter_Value, CType(.splitMain.SplitterDistance, String), True)
                gAppDataMgr.SetValue(My.Resources.P2AMain_splitPhrases_Splitter_Value, CType(.splitPhrases.SplitterDistance, String), True)
                gAppDataMgr.SetValue(My.Resources.P2AMain_splitPhraseBuilder_Splitter_Value, CStr(.splitPhraseBuilder.SplitterDistance), True)

                'Track Screen by its device name.
                Dim scrn = Screen.FromControl(frmSpeechAssist)
                ' The device name of the screen holding the window is stored with its position.
                gAppDataMgr.SetValue(My.Resources.ParmData_ConvFormScreenName, scrn.DeviceName, True)

                ' The values above are only set in memory until this call writes the settings.
                gAppDataMgr.SaveAppSettings()

            End With
        End If
    End Sub

#End Region

#Region "Post-Display Setup"

    Private Sub LoadPhraseWindow()

        Dim sLeft = gAppDataMgr.GetValue(My.Resources.ParmData_ConvFormX, "100")
        Dim [sTop] = gAppDataMgr.GetValue(My.Resources.ParmData_ConvFormY, "100")

        ' The defaults are the window's current size, so missing width and height keep it.
        Dim sWidth = gAppDataMgr.GetValue(My.Resources.ParmData_ConvFormWidth, CStr(frmSpeechAssist.Width))
        Dim sHeight = gAppDataMgr.GetValue(My.Resources.ParmData_ConvFormHeight, CStr(frmSpeechAssist.Height))
        ' CType throws on a non-numeric saved value. A missing value keeps the window's own size.
        Dim szSaved = New Size(CType(sWidth, Integer), CType(sHeight, Integer))

        Dim scrx = Screen.AllScreens
        Dim sScreenName As String = gAppDataMgr.GetValue(My.Resources.ParmData_ConvFormScreenName, "")

        If gStartOnMainScreen = True Then 'for dev.
            ' Integer 100 is stored as the text "100" in these string variables.
            sLeft = 100 : [sTop] = 100
        End If

        ' The saved strings are turned into integers when the Point is built, so a non-numeric
        ' saved value throws here.
        Dim ptSaved = New Point(sLeft, [sTop])

        ' The size is applied before the location, each through UIFormAction on the phrase window.
        UIFormAction(Of frmSpeechAssistant)(frmSpeechAssist, Sub(f) f.Size = szSaved)
        UIFormAction(Of frmSpeechAssistant)(frmSpeechAssist, Sub(f) f.Location = ptSaved)

        Dim sRestoredSplitterDist = gAppDataMgr.GetValue(My.Resources.P2AMain_SplitMain_Splitter_Value, CStr(frmSpeechAssist.splitMain.SplitterDistance))
        ' A missing splitter setting keeps the window's own distance.
        UIFormAction(Of frmSpeechAssistant)(frmSpeechAssist, Sub(f) CType(f, frmSpeechAssistant).splitMain.SplitterDistance = CInt(sRestoredSplitterDist))

        'Left pane on the phrase window.
        Dim sSplitter2Dist = gAppDataMgr.GetValue(My.Resources.P2AMain_splitPhrases_Splitter_Value, CStr(frmSpeechAssist.splitPhrases.SplitterDistance))
        ' As with splitMain, the current distance is the default, and CInt converts the saved
        ' text.
        UIFormAction(Of frmSpeechAssistant)(frmSpeechAssist, Sub(f) CType(f, frmSpeechAssistant).splitPhrases.SplitterDistance = CInt(sSplitter2Dist))
        Dim sSplitter3Dist = gAppDataMgr.GetValue(My.Resources.P2AMain_splitPhraseBuilder_Splitter_Value, CStr(frmSpeechAssist.splitPhraseBuilder.SplitterDistance))
        ' Restores the value that SaveSpeechAssistantData wrote for splitPhraseBuilder.
        UIFormAction(Of frmSpeechAssistant)(frmSpeechAssist, Sub(f) CType(f, frmSpeechAssistant).splitPhraseBuilder.SplitterDistance = CInt(sSplitter3Dist))

    End Sub

#End Region


End Class
