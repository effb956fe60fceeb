' Handlers on the configuration form that keep per-role speech volumes, the ATIS speech rate and
' the per-role voice choices in step between the form's controls, global variables and the
' persisted settings held by gAppDataMgr. Each numeric handler copies its control's value into a
' global, then saves it as text under a key from Demangler.Secret_Map; every volume handler then
' calls gOnControllerVolumeChanged. Each test button reads a role's saved voice name and speaks a
' sample phrase with that role's rate and volume scaled by gVolume. Each clear button removes a
' role's voice from gAssignedVoiceNames, deselects its combo box and saves an empty voice name.
Option Strict On
Option Explicit On
Imports System.ServiceProcess
Imports GMap.NET
Imports System.Net.NetworkInformation
Imports System.Speech.Synthesis
Imports System.Management
Imports System.Media
Imports SharpDX.DirectInput
Imports SharpDX
Imports SharpDX.Multimedia
Imports System.Xml.Serialization
Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validated fires only after the control loses focus and passes validation, so a typed value
    ''' is not stored while the cursor is still in the box. Unlike the volume handlers below, this
    ''' one does not call gOnControllerVolumeChanged; only the global and the saved setting change.
    ''' </summary>
    Private Sub numSpeedATIS_Validated(sender As Object, e As EventArgs) Handles numSpeedATIS.Validated
        ' CInt converts the Decimal by rounding to the nearest whole number, with halves going to
        ' the even neighbour, so 2.5 becomes 2 and 3.5 becomes 4.
        gSpeechRateATIS = CInt(numSpeedATIS.Value)

        ' The setting is saved as text, so a value of 150 is written as "150".
        gAppDataMgr.SetValue(Demangler.Secret_Map(109242), CStr(numSpeedATIS.Value), True)
    End Sub

    ''' <summary>
    ''' Each volume handler below follows this same order: set the global, save the setting, then
    ''' notify. Because the global is set first, anything gOnControllerVolumeChanged reads from it
    ''' already holds the new level.
    ''' </summary>
    Private Sub numPilotVol_Validated(sender As Object, e As EventArgs) Handles numPilotVol.Validated
        gPilotVolume = CInt(numPilotVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109271), CStr(numPilotVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    ''' <summary>
    ''' The same three steps for the clearance delivery volume, saved under its own key.
    ''' </summary>
    Private Sub numClrDelVol_Validated(sender As Object, e As EventArgs) Handles numClrDelVol.Validated
        gClrDelVolume = CInt(numClrDelVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109294), CStr(numClrDelVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numFSSVol_Validated(sender As Object, e As EventArgs) Handles numFSSVol.Validated
        gFSSVolume = CInt(numFSSVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109319), CStr(numFSSVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numUnicomVol_Validated(sender As Object, e As EventArgs) Handles numUnicomVol.Validated
        gUnicomVolume = CInt(numUnicomVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109338), CStr(numUnicomVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numGndVol_Validated(sender As Object, e As EventArgs) Handles numGndVol.Validated
        gGndVolume = CInt(numGndVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109363), CStr(numGndVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numTwrVol_Validated(sender As Object, e As EventArgs) Handles numTwrVol.Validated
        gTwrVolume = CInt(numTwrVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109382), CStr(numTwrVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numDepVol_Validated(sender As Object, e As EventArgs) Handles numDepVol.Validated
        gDepVolume = CInt(numDepVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109401), CStr(numDepVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    ''' <summary>
    ''' Each of the four ATC centre volume controls has its own global and its own settings key, so
    ''' each centre keeps a separate level.
    ''' </summary>
    Private Sub numATCVol1_Validated(sender As Object, e As EventArgs) Handles numATCVol1.Validated
        gATC1Volume = CInt(numATCVol1.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109420), CStr(numATCVol1.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numATCVol2_Validated(sender As Object, e As EventArgs) Handles numATCVol2.Validated
        gATC2Volume = CInt(numATCVol2.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109441), CStr(numATCVol2.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numATCVol3_Validated(sender As Object, e As EventArgs) Handles numATCVol3.Validated
        gATC3Volume = CInt(numATCVol3.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109462), CStr(numATCVol3.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numATCVol4_Validated(sender As Object, e As EventArgs) Handles numATCVol4.Validated
        gATC4Volume = CInt(numATCVol4.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109483), CStr(numATCVol4.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numATISVol_Validated(sender As Object, e As EventArgs) Handles numATISVol.Validated
        gATISVolume = CInt(numATISVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109504), CStr(numATISVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numAppVol_Validated(sender As Object, e As EventArgs) Handles numAppVol.Validated
        gAppVolume = CInt(numAppVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109525), CStr(numAppVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    ''' <summary>
    ''' The destination ground and tower volumes are stored apart from the departure-side ground and
    ''' tower volumes above.
    ''' </summary>
    Private Sub numDestGndVol_Validated(sender As Object, e As EventArgs) Handles numDestGndVol.Validated
        gDestGndVolume = CInt(numDestGndVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109544), CStr(numDestGndVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    Private Sub numDestTwrVol_Validated(sender As Object, e As EventArgs) Handles numDestTwrVol.Validated
        gDestTwrVolume = CInt(numDestTwrVol.Value)
        gAppDataMgr.SetValue(Demangler.Secret_Map(109571), CStr(numDestTwrVol.Value), True)
        Call gOnControllerVolumeChanged()
    End Sub

    'Speak a phrase so the user can test what it sounds like 
    Private Sub btnTstClrDel_Click(sender As Object, e As EventArgs) Handles btnTstClrDel.Click
        ' This is the only test handler wrapped in Try. Here a failure writes a fixed line and the
        ' exception text to Trace and does not propagate, while the other test handlers let
        ' exceptions from SpeakPhrase reach their caller.
        Try
            Dim voice As String
            ' An empty default means that when no voice has been saved for the role, the test does
            ' nothing.
            voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108135), "")
            If Not String.IsNullOrEmpty(voice) Then
                ' Select Case 1 always matches Case 1, so exactly one SpeakPhrase call runs.
                Select Case 1

                    Case 1
                        ' The spoken text is a shared prefix, the voice name and a role-specific
                        ' suffix, so the sample names the voice it uses. The volume is the role
                        ' volume times the master gVolume; if gVolume is fractional, a role volume
                        ' of 80 with a gVolume of 0.5 gives 40, and CInt rounds a result of 22.5
                        ' to 22.
                        SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(109615), gSpeechRateClrDel, CInt(gClrDelVolume * gVolume), voice, True, Nothing)
                        Exit Select

                End Select

            End If
        Catch ex As Exception
            Trace.WriteLine(Demangler.Secret_Map(109716))
            Trace.WriteLine(ex.ToString)
        End Try


    End Sub

    Private Sub btnTstApproach_Click(sender As Object, e As EventArgs) Handles btnTstApproach.Click
        Dim voice As String
        ' The approach voice is read from its own key; no clear button in these handlers writes
        ' that key.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108497), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(109757), gSpeechRateApproach, CInt(gAppVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTestPilot_Click(sender As Object, e As EventArgs) Handles btnTestPilot.Click
        Dim voice As String
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108608), "")
        If Not String.IsNullOrEmpty(voice) Then
            ' The pilot test passes False as the fifth argument, whereas every other test passes
            ' True.
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(109860), gSpeechRatePilot, CInt(gPilotVolume * gVolume), voice, False, Nothing)
        End If
    End Sub


    Private Sub btnTestATIS_Click(sender As Object, e As EventArgs) Handles btnTestATIS.Click
        Dim voice As String
        ' This key is the one that btnClearVoiceATIS_Click empties, so after a clear this test
        ' stays silent until a voice is saved again.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108637), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(109941), gSpeechRateATIS, CInt(gATISVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstATCCtr1_Click(sender As Object, e As EventArgs) Handles btnTstATCCtr1.Click
        Dim voice As String
        ' The same key is emptied by btnClearVoiceATCCtr1_Click. Centres 2 to 4 below pair with
        ' their own clear buttons in the same way.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108341), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110026), gSpeechRateATCCtr1, CInt(gATC1Volume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstATCCtr2_Click(sender As Object, e As EventArgs) Handles btnTstATCCtr2.Click
        Dim voice As String
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108380), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110145), gSpeechRateATCCtr2, CInt(gATC2Volume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstATCCtr3_Click(sender As Object, e As EventArgs) Handles btnTstATCCtr3.Click
        Dim voice As String
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108419), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110266), gSpeechRateATCCtr3, CInt(gATC3Volume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstATCCtr4_Click(sender As Object, e As EventArgs) Handles btnTstATCCtr4.Click
        Dim voice As String
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108458), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110385), gSpeechRateATCCtr4, CInt(gATC4Volume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstDeparture_Click(sender As Object, e As EventArgs) Handles btnTstDeparture.Click
        Dim voice As String
        ' The departure voice key is the one that btnClearVoiceDeparture_Click empties.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108304), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110504), gSpeechRateDeparture, CInt(gDepVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstFSS_Click(sender As Object, e As EventArgs) Handles btnTstFSS.Click
        Dim voice As String
        ' The FSS voice is read from a key that no clear button in these handlers touches.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108188), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110609), gSpeechRateFSS, CInt(gFSSVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstGround_Click(sender As Object, e As EventArgs) Handles btnTstGround.Click
        Dim voice As String
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108244), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110692), gSpeechRateGround, CInt(gGndVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTestDestTower_Click(sender As Object, e As EventArgs) Handles btnTestDestTower.Click
        Dim voice As String
        ' The destination tower and destination ground tests read keys separate from the
        ' departure-side tower and ground voices.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108571), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110791), gSpeechRateDestTower, CInt(gDestTwrVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTestDestGround_Click(sender As Object, e As EventArgs) Handles btnTestDestGround.Click
        Dim voice As String
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108532), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(110912), gSpeechRateDestGround, CInt(gDestGndVolume * gVolume), voice, True, Nothing)
        End If
    End Sub



    Private Sub btnTstTower_Click(sender As Object, e As EventArgs) Handles btnTstTower.Click
        Dim voice As String
        ' This tower voice key is the one that btnClearVoiceDepTwr_Click empties.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108275), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(111035), gSpeechRateTower, CInt(gTwrVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    Private Sub btnTstUnicom_Click(sender As Object, e As EventArgs) Handles btnTstUnicom.Click
        Dim voice As String
        ' The Unicom test reads its own voice key and scales the Unicom volume by gVolume like the
        ' other tests.
        voice = gAppDataMgr.GetValue(Demangler.Secret_Map(108213), "")
        If Not String.IsNullOrEmpty(voice) Then
            SpeakPhrase(Demangler.Secret_Map(109598) & voice & Demangler.Secret_Map(111132), gSpeechRateUnicom, CInt(gUnicomVolume * gVolume), voice, True, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' For ATIS the name removed from gAssignedVoiceNames comes from the global gATISVoiceName, not
    ''' from the saved setting. The clear buttons for the ATC centres, departure and tower instead
    ''' read the saved setting.
    ''' </summary>
    Private Sub btnClearVoiceATIS_Click(sender As Object, e As EventArgs) Handles btnClearVoiceATIS.Click
        ' The Count check skips the removal when no voices are assigned at all.
        If gAssignedVoiceNames.Count > 0 Then

            gAssignedVoiceNames.Remove(gATISVoiceName)

        End If

        ' The global, the combo box and the saved setting are all cleared, so all three agree that
        ' the ATIS voice is unassigned.
        gATISVoiceName = ""
        ' Setting SelectedIndex to -1 leaves the combo box with no selection, and raises
        ' SelectedIndexChanged if an item was selected.
        cbATISVoice.SelectedIndex = -1
        ' Saving an empty string makes btnTestATIS_Click's IsNullOrEmpty check fail, so the test
        ' no longer speaks.
        gAppDataMgr.SetValue(Demangler.Secret_Map(108637), "", True)

    End Sub

    ''' <summary>
    ''' The pilot clear works like the ATIS clear but also calls gPilotVoiceChanged at the end.
    ''' </summary>
    Private Sub btnClearVoicePilot_Click(sender As Object, e As EventArgs) Handles btnClearVoicePilot.Click
        If gAssignedVoiceNames.Count > 0 Then

            If gAssignedVoiceNames.Remove(gPilotVoiceName) Then


            End If
        End If

        gPilotVoiceName = ""
        cbPilotVoice.SelectedIndex = -1
        gAppDataMgr.SetValue(Demangler.Secret_Map(108608), "", True)
        ' This call comes after the global and the setting are emptied, so it sees no pilot voice.
        gPilotVoiceChanged()

    End Sub


    ''' <summary>
    ''' The name to remove is read from the saved setting before that setting is overwritten.
    ''' Reversing these steps would make Remove look for an empty string and leave the old name in
    ''' gAssignedVoiceNames.
    ''' </summary>
    Private Sub btnClearVoiceATCCtr1_Click(sender As Object, e As EventArgs) Handles btnClearVoiceATCCtr1.Click
        If gAssignedVoiceNames.Count > 0 Then

            If gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(Demangler.Secret_Map(108341), "")) Then


            End If

        End If
        ' Unlike the ATIS and pilot clears, no global voice-name variable is reset here; only the
        ' combo box and the saved setting change.
        cbATCCenter1Voice.SelectedIndex = -1

        gAppDataMgr.SetValue(Demangler.Secret_Map(108341), "", True)

    End Sub

    ''' <summary>
    ''' The centre 2 clear uses the same read-then-overwrite order with its own key and combo box.
    ''' </summary>
    Private Sub btnClearVoiceATCCtr2_Click(sender As Object, e As EventArgs) Handles btnClearVoiceATCCtr2.Click
        If gAssignedVoiceNames.Count > 0 Then

            If gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(Demangler.Secret_Map(108380), "")) Then


            End If

        End If
        cbATCCenter2Voice.SelectedIndex = -1

        gAppDataMgr.SetValue(Demangler.Secret_Map(108380), "", True)

    End Sub

    Private Sub btnClearVoiceATCCtr3_Click(sender As Object, e As EventArgs) Handles btnClearVoiceATCCtr3.Click
        If gAssignedVoiceNames.Count > 0 Then

            If gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(Demangler.Secret_Map(108419), "")) Then


            End If

        End If
        cbATCCenter3Voice.SelectedIndex = -1

        gAppDataMgr.SetValue(Demangler.Secret_Map(108419), "", True)

    End Sub

    Private Sub btnClearVoiceATCCtr4_Click(sender As Object, e As EventArgs) Handles btnClearVoiceATCCtr4.Click
        If gAssignedVoiceNames.Count > 0 Then

            If gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(Demangler.Secret_Map(108458), "")) Then


            End If

        End If
        cbATCCenter4Voice.SelectedIndex = -1

        gAppDataMgr.SetValue(Demangler.Secret_Map(108458), "", True)

    End Sub

    ''' <summary>
    ''' The departure clear frees the name saved under the departure key, the same key
    ''' btnTstDeparture_Click reads.
    ''' </summary>
    Private Sub btnClearVoiceDeparture_Click(sender As Object, e As EventArgs) Handles btnClearVoiceDeparture.Click
        If gAssignedVoiceNames.Count > 0 Then

            If gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(Demangler.Secret_Map(108304), "")) Then


            End If

        End If
        cbDepartureVoice.SelectedIndex = -1

        gAppDataMgr.SetValue(Demangler.Secret_Map(108304), "", True)

    End Sub

    ''' <summary>
    ''' Despite its name, this handler clears the tower key and cbTowerVoice, the pair used by
    ''' btnTstTower_Click.
    ''' </summary>
    Private Sub btnClearVoiceDepTwr_Click(sender As Object, e As EventArgs) Handles btnClearVoiceDepTwr.Click
        If gAssignedVoiceNames.Count > 0 Then

            ' The name is taken from the saved tower setting before it is emptied two lines later.
            gAssignedVoiceNames.Remove(gAppDataMgr.GetValue(Demangler.Secret_Map(108275), ""))

        End If
        cbTowerVoice.SelectedIndex = -1

        gAppDataMgr.SetValue(Demangler.Secret_Map(108275), "", True)

    End Sub

End Class
