' Decides when simulated ATC should call out nearby airborne traffic to the user and what it says.
' HandleTCASAlerts runs first-time and repeat call-outs, ProcessTrafficRequest files traffic by
' the pilot's spoken reply, and GetNoJoyCallSign builds the phrase. gPilotNoJoy carries the most
' recently announced aircraft from HandleTCASAlerts to the other two. The two lists and two
' dictionaries keep each aircraft's state between calls, so HandleTCASAlerts is meant to be called
' repeatedly. CheckSimBriefForUpdatedFlightPlan separately re-runs arrival setup for the
' destination when the wind or the approach and STAR plans call for it.
Option Strict Off

Imports System.Data.SqlClient
Imports System.Net.Http
Imports FSUIPC

Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports System.Speech.Synthesis
Imports System.Speech.Recognition
Imports P2A2021.modSpeech
Imports System.Threading.Tasks

Partial Public Class Controller

    ''' <summary>
    ''' Aircraft the pilot has reported as in sight. ProcessTrafficRequest moves entries between
    ''' this list and gPilotNoJoyList, matching them by Name.
    ''' </summary>
    Private gPilotList As List(Of simAIAcft)
    Private gPilotNoJoyList As List(Of simAIAcft)

    ''' <summary>
    ''' Aircraft most recently announced or answered about. GetNoJoyCallSign reads it, and
    ''' ProcessTrafficRequest applies the pilot's reply to it.
    ''' </summary>
    Private gPilotNoJoy As simAIAcft
    ''' <summary>
    ''' Re-entry guard for the first-report pass in HandleTCASAlerts. While it is True, that pass is
    ''' skipped and only the repeat loops run.
    ''' </summary>
    Private PilotNoJoyFlag As Boolean
    ''' <summary>
    ''' Distance at each aircraft's last report, keyed by ATCIdentifier rather than Name. A repeat
    ''' call-out needs the aircraft to have closed in from this value.
    ''' </summary>
    Private gPilotNoJoySightedLastDistance As Dictionary(Of String, Single)
    Private gPilotNoJoyLastTransmitTime As Dictionary(Of String, Date)

    Public Sub HandleTCASAlerts()

        Dim gTraffic As List(Of simAIAcft)
        Dim gTrafficDistanceOrdered As List(Of simAIAcft)
        Dim pilotmsg As String

        Dim PilotCallSignPreference As String

        ' No traffic call-outs below 1200 ft AGL. When gAcft is Nothing this check is skipped and
        ' the later guards decide.
        If gAcft IsNot Nothing AndAlso gAcft.AGLAltitude < 1200 Then
            Exit Sub
        End If

        If gAirborneTrafficAlertsEnabled = False Then
            Exit Sub
        End If
        If gKillTrafficAlerts = True Then
            Exit Sub
        End If
        If ATC Is Nothing Then
            Exit Sub
        End If
        If gTrafficAirborne Is Nothing Then
            Exit Sub
        End If
        If gATCFlt.State.State = FlightState.LandingPattern Then
            Exit Sub
        End If

        If gATCFlightPlan Is Nothing Then
            Exit Sub
        End If

        ' VFR flights get traffic call-outs only while flight following is active. IFR flights
        ' pass this guard.
        If gATCFlightPlan.Type = FlightPlanType.VFR AndAlso gATCFlt.VFRFlightFollowingActivated = False Then
            Exit Sub
        End If

        PilotCallSignPreference = ATC.PreferredSpokenUserCallSign
        pilotmsg = ""

        ' Get traffic by types
        gTraffic = (From pilot As simAIAcft In gTrafficAirborne
                    Where (pilot.GndSpeed * 1.687778) > 15
                    Select pilot Distinct).ToList

        ' Get a No Joy list of aircraft that we have not reported
        If gTraffic.Count > 0 AndAlso gTraffic(0) IsNot Nothing Then
            ' Nearest-first list of moving traffic not yet in either list. Only this pass can make
            ' a first report.
            gTrafficDistanceOrdered = (From pilot As simAIAcft In gTraffic
                                       Order By pilot.Distance
                                       Where gPilotList.FindIndex(Function(p) p.Name = pilot.Name) = -1 AndAlso
                                             gPilotNoJoyList.FindIndex(Function(p) p.Name = pilot.Name) = -1
                                       Select pilot).ToList

            If PilotNoJoyFlag = False AndAlso gTrafficDistanceOrdered IsNot Nothing Then
                If gTrafficDistanceOrdered.Count > 0 Then
                    If gTrafficDistanceOrdered(0) IsNot Nothing Then
                        Try
                            PilotNoJoyFlag = True
                            For Each pilot As simAIAcft In gTrafficDistanceOrdered
                                If pilot.TrafficAlert Then
                                    ' On first sighting the current distance is only stored. The
                                    ' Less Than test below then fails, so an aircraft is first
                                    ' reported on a later call, once its distance has dropped
                                    ' below the stored value.
                                    If Not gPilotNoJoySightedLastDistance.ContainsKey(pilot.ATCIdentifier) Then
                                        gPilotNoJoySightedLastDistance.Add(pilot.ATCIdentifier, pilot.Distance)
                                    End If
                                    If gPilotNoJoySightedLastDistance.ContainsKey(pilot.ATCIdentifier) Then
                                        If pilot.Distance < gPilotNoJoySightedLastDistance.Item(pilot.ATCIdentifier) Then
                                            ' Aircraft at 8 to 12 o'clock are not announced here.
                                            ' The same bearing filter is used in all three report
                                            ' paths.
                                            If Not ({"12", "11", "10", "9", "8"}.Contains(pilot.ClockBearing.Trim)) Then
                                                Trace.WriteLine("NO JOY List Update - Report No Joy: " & pilot.Name & " at " & Now.ToLongTimeString)
                                                gPilotNoJoy = pilot
                                                gPilotNoJoySightedLastDistance.Item(pilot.ATCIdentifier) = pilot.Distance
                                                If gPilotNoJoyLastTransmitTime.ContainsKey(pilot.ATCIdentifier) Then
                                                    gPilotNoJoyLastTransmitTime.Item(pilot.ATCIdentifier) = Now
                                                Else
                                                    gPilotNoJoyLastTransmitTime.Add(pilot.ATCIdentifier, Now)
                                                End If

                                                ' From here the aircraft is treated as not yet
                                                ' sighted. It comes off this list when the pilot
                                                ' reports it in sight or when its TrafficAlert
                                                ' clears.
                                                gPilotNoJoyList.Add(pilot)

                                                ' Appends the traffic phrase for gPilotNoJoy to the
                                                ' call-sign text. The speech only goes out when
                                                ' CallSignIsValid returns False for that combined
                                                ' text.
                                                GetNoJoyCallSign(PilotCallSignPreference)
                                                If gATCFlt.CallSignIsValid(PilotCallSignPreference) = False Then
                                                    Dim AnnouceNoJoyTask As Task = Speak(gATCFlt.CallSign, PilotCallSignPreference, pilotmsg)
                                                End If
                                                PilotNoJoyFlag = False
                                                ' Only one call-out per call. The Finally block
                                                ' still clears PilotNoJoyFlag on this exit.
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        Catch ex As Exception
                            Trace.WriteLine("New Traffic List Update Exception")
                            Trace.WriteLine(ex.ToString)
                        Finally
                            PilotNoJoyFlag = False
                        End Try
                    End If
                End If
            End If
        End If

        ' WE ARE HERE BECAUSE WE HAVE A NO JOY CONDITION OR NO PILOTS FOUND THAT WE HAVEN'T SEEN
        For i As Integer = gPilotNoJoyList.Count - 1 To 0 Step -1
            Try
                Dim pilot As simAIAcft = gPilotNoJoyList.Item(i)
                ' Stays 0 when the aircraft has no transmit time, so the interval test below
                ' fails. TotalSeconds is narrowed to Integer by VB's rounding conversion.
                Dim seconds As Integer = 0
                If gPilotNoJoyLastTransmitTime.ContainsKey(pilot.ATCIdentifier) Then
                    seconds = Now.Subtract(gPilotNoJoyLastTransmitTime.Item(pilot.ATCIdentifier)).TotalSeconds
                End If
                If pilot.TrafficAlert Then
                    If seconds > gTrafficNoJoyAlertIntervalSeconds Then
                        ' Repeat call-out needs both the time gap and real closure. Example:
                        ' stored 5.0 nm, now 3.5 nm, distance interval 1.0, so 1.5 > 1.0 and it is
                        ' reported. An aircraft moving away never qualifies.
                        If gPilotNoJoySightedLastDistance.ContainsKey(pilot.ATCIdentifier) AndAlso _
                                (gPilotNoJoySightedLastDistance.Item(pilot.ATCIdentifier) - pilot.Distance) > gTrafficNoJoyAlertDistanceInterval Then
                            If Not ({"12", "11", "10", "9", "8"}.Contains(pilot.ClockBearing.Trim)) Then
                                Trace.WriteLine("NO JOY List Remaining: Report No Joy: " & pilot.Name & " at " & Now.ToLongTimeString)
                                gPilotNoJoy = pilot
                                gPilotNoJoySightedLastDistance.Item(pilot.ATCIdentifier) = pilot.Distance
                                If gPilotNoJoyLastTransmitTime.ContainsKey(pilot.ATCIdentifier) Then
                                    gPilotNoJoyLastTransmitTime.Item(pilot.ATCIdentifier) = Now
                                Else
                                    gPilotNoJoyLastTransmitTime.Add(pilot.ATCIdentifier, Now)
                                End If
                                GetNoJoyCallSign(PilotCallSignPreference)
                                If gATCFlt.CallSignIsValid(PilotCallSignPreference) = False Then
                                    Speak(gATCFlt.CallSign, PilotCallSignPreference, pilotmsg)
                                End If
                                Exit Sub
                            End If
                        End If
                    End If
                Else
                    ' Once TrafficAlert clears, the aircraft is dropped. Its dictionary entries
                    ' stay, so if it returns it is measured against its old distance.
                    Dim removed As Boolean = gPilotNoJoyList.Remove(pilot)
                End If
            Catch ex As Exception
                Trace.WriteLine("NO JOY List Update Exception ")
                Trace.WriteLine(ex.ToString)
            End Try
        Next

        ' NOW WE HAVE HANDLED NO JOY ALERTS, HANDLE NORMAL REPORTS (NOT NO JOY)

        ' Second, look for and process any normal pilot reports
        For i As Integer = gPilotList.Count - 1 To 0 Step -1
            Try
                Dim pilot As simAIAcft = gPilotList.Item(i)
                Dim seconds As Integer = 0
                If gPilotNoJoyLastTransmitTime.ContainsKey(pilot.ATCIdentifier) Then
                    seconds = Now.Subtract(gPilotNoJoyLastTransmitTime.Item(pilot.ATCIdentifier)).TotalSeconds
                End If
                If pilot.TrafficAlert Then
                    If gPilotNoJoySightedLastDistance.ContainsKey(pilot.ATCIdentifier) AndAlso seconds >= gTrafficSightedAlertIntervalSeconds AndAlso pilot.Distance < gPilotNoJoySightedLastDistance.Item(pilot.ATCIdentifier) Then
                        If Not ({"12", "11", "10", "9", "8"}.Contains(pilot.ClockBearing.Trim)) Then
                            Trace.WriteLine("Sighted List Is In Front - Report: " & pilot.Name & " at " & Now.ToLongTimeString)
                            gPilotNoJoy = pilot
                            gPilotNoJoySightedLastDistance.Item(pilot.ATCIdentifier) = pilot.Distance

                            If gPilotNoJoyLastTransmitTime.ContainsKey(pilot.ATCIdentifier) Then
                                gPilotNoJoyLastTransmitTime.Item(pilot.ATCIdentifier) = Now
                            Else
                                gPilotNoJoyLastTransmitTime.Add(pilot.ATCIdentifier, Now)
                            End If

                            GetNoJoyCallSign(PilotCallSignPreference)
                            If gATCFlt.CallSignIsValid(PilotCallSignPreference) = False Then
                                Dim AnnouceNoJoyTask As Task = Speak(gATCFlt.CallSign, PilotCallSignPreference, pilotmsg)
                            End If
                            ' Ends after one call-out, matching the single-announcement rule of
                            ' the earlier passes.
                            Exit For
                        End If
                    End If
                Else
                    Dim removed As Boolean = gPilotList.Remove(pilot)
                End If
            Catch ex As Exception
                Trace.WriteLine("Pilot information Update Remaining Exception ")
                Trace.WriteLine(ex.ToString)
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Applies the pilot's spoken reply, taken from the "callsign" subject, to gPilotNoJoy. It does
    ''' nothing when there is no reply value or no announced aircraft.
    ''' </summary>
    Private Sub ProcessTrafficRequest(ByRef pilotcallsign As String, SpeechInteraction As SpeechInteraction)
        Trace.WriteLine("ProcessTrafficRequest Started...  " & Now.ToLongTimeString)
        Dim patt As String
        Dim p As simAIAcft
        Dim subject = SpeechInteraction.GetSubject("callsign")
        If subject IsNot Nothing AndAlso String.IsNullOrEmpty(subject.Value) = False Then
            If gPilotNoJoy IsNot Nothing Then
                patt = subject.Value
                Select Case patt
                    Case "Pilot_Traffic_Sighted"
                        ' Traffic sighted: moves the aircraft from the no-joy list to gPilotList
                        ' and restarts its transmit timer. This way the sighted-list repeat in
                        ' HandleTCASAlerts waits a full interval.
                        p = gPilotNoJoyList.Find(Function(pilot As simAIAcft) pilot.Name = gPilotNoJoy.Name)
                        If p IsNot Nothing Then
                            Dim removed As Boolean = gPilotNoJoyList.Remove(p)
                            If gPilotNoJoyLastTransmitTime.ContainsKey(p.ATCIdentifier) Then
                                gPilotNoJoyLastTransmitTime.Item(p.ATCIdentifier) = Now
                            Else
                                gPilotNoJoyLastTransmitTime.Add(p.ATCIdentifier, Now)
                            End If
                            p.NoJoy = False
                            gPilotList.Add(p)
                            gPilotNoJoy = p
                        End If
                    Case "Pilot_Traffic_No_Joy", "Pilot_Traffic_Looking"
                        ' No joy or looking: moves the aircraft back to the no-joy list so it can
                        ' be announced again. Its transmit time is left unchanged.
                        p = gPilotList.Find(Function(pilot As simAIAcft) pilot.Name = gPilotNoJoy.Name)
                        If p IsNot Nothing Then
                            gPilotList.Remove(p)
                            p.NoJoy = True
                            gPilotNoJoyList.Add(p)
                            gPilotNoJoy = p
                        End If
                    Case "Pilot_Traffic_No_Factor"
                End Select

            End If


        End If
    End Sub

    ''' <summary>
    ''' Appends a status phrase, clock bearing, whole miles and altitude for gPilotNoJoy to the
    ''' ByRef call-sign text. Which status phrase is used depends on the aircraft's NoJoy flag.
    ''' </summary>
    Private Sub GetNoJoyCallSign(ByRef pilotcallsign As String)
        Trace.WriteLine("Determine No Joy information Started...  " & Now.ToLongTimeString)

        If gPilotNoJoy IsNot Nothing Then

            If gPilotNoJoy.NoJoy Then
                pilotcallsign += "Traffic Is In Sight "
            Else
                pilotcallsign += "Traffic Is Not In Figures. "
            End If

            ' Rounds altitude to the nearest 100 ft. For 12,349 ft: truncation gives 12,300 and
            ' remainder 49 adds nothing. For 12,350 ft: remainder 50 adds 100, giving 12,400.
            Dim Altitude As Double = Math.Truncate(gPilotNoJoy.Altitude / 100) * 100
            If gPilotNoJoy.Altitude Mod 100 > 49 Then
                Altitude += 100
            End If

            ' Math.Round with 0 digits rounds midpoints to the even number, so 2.5 miles is spoken
            ' as 2.
            pilotcallsign += gPilotNoJoy.ClockBearing + " at " + GenerateNumberPhonetic(CSng(Math.Round(gPilotNoJoy.Distance, 0))) + " miles, " + GenerateAltitudePhonetic(CInt(Altitude), TransitionFlightLevelAltitude)
        End If

    End Sub

    ''' <summary>
    ''' Async Sub, so callers resume at the first Await and cannot observe its completion or
    ''' exceptions. Arrival setup re-runs when destination wind reaches gAcftMaxCrosswind or the
    ''' approach or STAR plan is missing.
    ''' </summary>
    Private Async Sub CheckSimBriefForUpdatedFlightPlan(quietSetup As Boolean, forceSetup As Boolean, setupReason As String)

        If gATCFlightPlan IsNot Nothing Then
            If gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso (gATCFlightPlan.DestinationAirport.CurrentWindSpeed >= gAcftMaxCrosswind OrElse (gATCFlightPlan.ActiveApproachPlan Is Nothing OrElse gATCFlightPlan.ActiveSTARPlan Is Nothing)) Then
                Dim DestinationAirport As Airport = gATCFlightPlan.DestinationAirport
                ' IFRArrivalSetupComplete is False while setup is awaited. It stays False if
                ' SetUpArrivalAirportAsync or AddUserNames throws.
                gATC.IFRArrivalSetupComplete = False
                Dim result As Boolean = Await modGlobalSpeech.SetUpArrivalAirportAsync(DestinationAirport, gATCFlightPlan, forceSetup, False, setupReason, quietSetup, "")
                ' Registers names from the flight plan route with the ATC listener once arrival
                ' setup has finished.
                gATCListener.AddUserNames(gATCFlightPlan.Route, 30.0F)
                gATC.IFRArrivalSetupComplete = True
            End If
        End If

    End Sub

End Class
