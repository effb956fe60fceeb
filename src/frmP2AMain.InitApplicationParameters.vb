' Reads saved settings from gAppDataMgr into global variables, and refreshes the map hint and the
' GPS panel from the current flight and simulator state. Numeric settings are stored as text and
' converted with Val, which returns 0 for empty or non-numeric text. Where a zero would be
' unusable, the code either keeps the earlier global or puts in a default.
' InitApplicationParameters also writes each substituted volume back through SetValue, so later
' runs read the stored value.
Imports P2A2021.modGlobalSpeech
Imports P2A2021.modP2ADataGlobal

Partial Public Class frmP2AMain
    Inherits Form

    ''' <summary>
    ''' The nested checks guard each dereference in turn. The red hint appears only when an ATC
    ''' flight exists, it has a next waypoint, gDisplayNextATCWpt is set, and Via is non-empty
    ''' without "DCT". For example, Via "V23" with name "ABC" shows "ABC &gt;&gt; " followed by
    ''' Chr(223), while Via "DCT" or an empty Via shows nothing.
    ''' </summary>
    Private Sub SetMapCenterWaypointName(ByVal cWpt As FPWpt)
        If (gATCFlt IsNot Nothing) Then
            If (gATCFlt.NextWaypoint IsNot Nothing) Then
                If (gDisplayNextATCWpt) Then
                    If Not String.IsNullOrEmpty(gATCFlt.NextWaypoint.Via) Then
                        ' Contains is an ordinal, case-sensitive substring test, so "DCT" anywhere
                        ' in Via suppresses the hint, but "dct" does not.
                        If Not gATCFlt.NextWaypoint.Via.Contains("DCT") Then
                            sbHint((gATCFlt.NextWaypoint.Name & " >> ") + Chr(223), Color.Red)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The GPS update is skipped unless the GPS object exists and the simulator object exists and
    ''' reports a connection, so the calls below run only with live data.
    ''' </summary>
    Private Sub UpdateGPSPanels(ByVal cFlt As FltPlan)
        'Populate the GPS screen
        If (gGPS Is Nothing) Then Exit Sub
        If (gSim Is Nothing) Then Exit Sub
        If (gSim.IsConnected = False) Then Exit Sub

        ' The nearest active waypoint is set before the binding source refresh, so the refresh
        ' sees the updated waypoint.
        gGPS.SetNearestActiveWaypoint()

        UIBindingSourceAction(bsGPS, AddressOf UpdateBindingSource)
    End Sub
    ''' <summary>
    ''' Flags come from GetBooleanValue with explicit defaults. Each traffic threshold is read with
    ''' an empty default, so a missing entry parses to 0. The global is changed only when the parsed
    ''' value is positive; otherwise it keeps whatever value it already had.
    ''' </summary>
    Private Sub LoadOptionValues()
        gAirborneTrafficAlertsEnabled = gAppDataMgr.GetBooleanValue(cphAircraftAlerts, True)

        ' This value has a default of "10" but no positivity check, so a stored "0", a negative
        ' number or text that is not a number is assigned unchanged as Val returns it.
        AITrafficFinalSeparationSeconds = Val(gAppDataMgr.GetValue(cphAITrafficFinalSeparationSeconds, "10"))

        gXPIPAddress = gAppDataMgr.GetValue(cphXPIPAddress, "192.168.1.1")
        gUseXP115Traffic = gAppDataMgr.GetBooleanValue(cphUseXP115Traffic, False)
        gXP115RootDir = gAppDataMgr.GetValue(cphXP115RootDir, "")
        Dim dVal As Double = Val(gAppDataMgr.GetValue(cphTrafficNoJoyAlertIntervalSeconds, ""))
        If dVal > 0.0 Then
            ' CInt rounds half to even: a stored "12.7" gives 13 seconds and "12.5" gives 12.
            gTrafficNoJoyAlertIntervalSeconds = CInt(dVal)
        End If

        dVal = Val(gAppDataMgr.GetValue(cphTrafficSightedAlertIntervalSeconds, ""))
        If dVal > 0.0 Then
            gTrafficSightedAlertIntervalSeconds = CInt(dVal)
        End If

        dVal = Val(gAppDataMgr.GetValue(cphTrafficNoJoyAlertDistIntervalNM, ""))
        If dVal > 0.0 Then
            ' CSng keeps the fraction, so a stored "2.5" gives a distance interval of 2.5 nautical
            ' miles.
            gTrafficNoJoyAlertDistanceInterval = CSng(dVal)
        End If

        dVal = Val(gAppDataMgr.GetValue(cphTrafficAlertProximity, ""))
        If dVal > 0.0 Then
            gTrafficAlertProximity = CSng(dVal)
        End If

        dVal = Val(gAppDataMgr.GetValue(cphTrafficVertSeparatinFt, ""))
        If dVal > 0.0 Then
            gTrafficVertSeparationFt = CInt(dVal)
        End If
    End Sub
    Private Sub LoadATCVoices()
        gATCVoices.Load(ATISVoiceName)
    End Sub
    ''' <summary>
    ''' Fifteen volume settings follow one pattern: read, parse with Val, and when the result is 0
    ''' replace it with 75 and persist 75. A missing, empty or non-numeric entry therefore becomes
    ''' 75, and so does a deliberately saved 0 at the next start. Negative or above-range values are
    ''' kept as read.
    ''' </summary>
    Private Sub InitApplicationParameters() 'initialize
        'Audio Settings
        gATISVolume = CInt(Val(gAppDataMgr.GetValue(cphATISVolume, "")))
        ' For example, a stored "40" stays 40, while an empty entry parses to 0 and is rewritten
        ' as 75.
        If (gATISVolume = 0) Then
            gATISVolume = 75
            gAppDataMgr.SetValue(cphATISVolume, 75, True)
        End If

        'App Audio
        gAppVolume = CInt(Val(gAppDataMgr.GetValue(cphAppVolume, "")))
        If (gAppVolume = 0) Then
            gAppVolume = 75
            gAppDataMgr.SetValue(cphAppVolume, 75, True)
        End If

        'Pilot Audio
        gPilotVolume = CInt(Val(gAppDataMgr.GetValue(cphPilotVolume, "")))
        If (gPilotVolume = 0) Then
            gPilotVolume = 75
            gAppDataMgr.SetValue(cphPilotVolume, 75, True)
        End If

        'Clearance Delivery Audio
        gClrDelVolume = CInt(Val(gAppDataMgr.GetValue(cphClrDelVolume, "")))
        If (gClrDelVolume = 0) Then
            gClrDelVolume = 75
            gAppDataMgr.SetValue(cphClrDelVolume, 75, True)
        End If

        'FSS Volume
        gFSSVolume = CInt(Val(gAppDataMgr.GetValue(cphFSSVolume, "")))
        If (gFSSVolume = 0) Then
            gFSSVolume = 75
            gAppDataMgr.SetValue(cphFSSVolume, 75, True)
        End If

        'Unicom Volume
        gUnicomVolume = CInt(Val(gAppDataMgr.GetValue(cphUnicomVolume, "")))
        If (gUnicomVolume = 0) Then
            gUnicomVolume = 75
            gAppDataMgr.SetValue(cphUnicomVolume, 75, True)
        End If

        'Ground Audio
        gGndVolume = CInt(Val(gAppDataMgr.GetValue(cphGndVolume, "")))
        If (gGndVolume = 0) Then
            gGndVolume = 75
            gAppDataMgr.SetValue(cphGndVolume, 75, True)
        End If

        'Tower Audio
        gTwrVolume = CInt(Val(gAppDataMgr.GetValue(cphTwrVolume, "")))
        If (gTwrVolume = 0) Then
            gTwrVolume = 75
            gAppDataMgr.SetValue(cphTwrVolume, 75, True)
        End If

        'Departure Audio
        gDepVolume = CInt(Val(gAppDataMgr.GetValue(cphDepVolume, "")))
        If (gDepVolume = 0) Then
            gDepVolume = 75
            gAppDataMgr.SetValue(cphDepVolume, 75, True)
        End If

        'Approach Audio
        gATC1Volume = CInt(Val(gAppDataMgr.GetValue(cphATC1Volume, "")))
        If (gATC1Volume = 0) Then
            gATC1Volume = 75
            gAppDataMgr.SetValue(cphATC1Volume, 75, True)
        End If

        'Center Audio
        gATC2Volume = CInt(Val(gAppDataMgr.GetValue(cphATC2Volume, "")))
        If (gATC2Volume = 0) Then
            gATC2Volume = 75
            gAppDataMgr.SetValue(cphATC2Volume, 75, True)
        End If

        'Approach2 Audio
        gATC3Volume = CInt(Val(gAppDataMgr.GetValue(cphATC3Volume, "")))
        If (gATC3Volume = 0) Then
            gATC3Volume = 75
            gAppDataMgr.SetValue(cphATC3Volume, 75, True)
        End If

        'FarCenter Volume
        gATC4Volume = CInt(Val(gAppDataMgr.GetValue(cphATC4Volume, "")))
        If (gATC4Volume = 0) Then
            gATC4Volume = 75
            gAppDataMgr.SetValue(cphATC4Volume, 75, True)
        End If

        'Destination ground volume
        gDestGndVolume = CInt(Val(gAppDataMgr.GetValue(cphDestGndVolume, "")))
        If (gDestGndVolume = 0) Then
            gDestGndVolume = 75
            gAppDataMgr.SetValue(cphDestGndVolume, 75, True)
        End If

        'Destination Tower Volume
        gDestTwrVolume = CInt(Val(gAppDataMgr.GetValue(cphDestTwrVolume, "")))
        If (gDestTwrVolume = 0) Then
            gDestTwrVolume = 75
            gAppDataMgr.SetValue(cphDestTwrVolume, 75, True)
        End If

        'Approach Speed Rate
        gSpeechRateApproach = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateApproach, "")))

        'Clearance Delivery Speed Rate
        gSpeechRateClrDel = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateClrDel, "")))

        'Pilot Speed Rate
        gSpeechRatePilot = CInt(Val(gAppDataMgr.GetValue(cphSpeechRatePilot, "")))

        'FSS Speed Rate
        gSpeechRateFSS = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateFSS, "")))
        'UNICOM Speed Rate
        gSpeechRateUnicom = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateUnicom, "")))

        'Ground Speed Rate
        gSpeechRateGround = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateGround, "")))

        'Tower Speed Rate
        gSpeechRateTower = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateTower, "")))

        'Departure Speed Rate
        gSpeechRateDeparture = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateDeparture, "")))

        'Approach Speed Rate
        gSpeechRateATCCtr1 = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateATCCtr1, "")))

        'Center Speed Rate
        gSpeechRateATCCtr2 = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateATCCtr2, "")))

        'Approach2 Speed Rate
        gSpeechRateATCCtr3 = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateATCCtr3, "")))

        'FarCenter Speed Rate
        gSpeechRateATCCtr4 = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateATCCtr4, "")))

        'Destination Ground Speed Rate
        gSpeechRateDestGround = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateDestGround, "")))


        'Destination Tower Speed Rate
        gSpeechRateDestTower = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateDestTower, "")))

        ' Like the speech rates above it, the ATIS rate gets no fallback, so a missing entry
        ' leaves 0 and a negative number stays negative.
        gSpeechRateATIS = CInt(Val(gAppDataMgr.GetValue(cphSpeechRateATIS, "")))

        'Default Character Voices
        gPilotVoiceName = gAppDataMgr.GetValue(cphPilotVoiceName, "")
        ' Voice names are kept as plain strings without the checks applied to the numeric
        ' settings.
        gATISVoiceName = gAppDataMgr.GetValue(cphATISVoiceName, "")

    End Sub

End Class
