' Turns airport and weather data into spoken ATC text: active runways, sky condition and altimeter
' setting. It also strips the flight's call sign from a phrase, resets queued speech state, and
' pauses or resumes ATC audio while the pilot talks. ATIS playback can be stopped, and the NAudio
' playback objects are released here. Module-level flags and counters are shared across these
' routines: cInterruptCount, cPilotSpeaking, the two ATIS-playing flags and the wave objects. The
' UI audio handlers at the end only forward to the mute and volume routines.
Option Strict Off
Option Explicit On

Imports System.Speech.Synthesis
Imports System.Text
Imports NAudio.Wave

Partial Public Module modGlobalSpeech

    ''' <summary>
    ''' Reset together with gAudioInterruptCount in gClearSpeech; nothing else here reads or changes
    ''' it.
    ''' </summary>
    Private cInterruptCount As Integer

#Region "ATIS Stuff"

    ''' <summary>
    ''' Every runway branch appends "&lt;spoken name&gt; and "; the last " and " is dropped on the
    ''' way out. A null airport, or one with no arrival or departure runways, gives "UNKNOWN".
    ''' </summary>
    Public Function GetSpokenActiveRunways(Apt As Airport) As String
        '-- get  active runways for the airport

        Dim sb As New StringBuilder

        If Apt Is Nothing Then
            sb.Append("UNKNOWN")
            GoTo getout
        End If

        ' And (not AndAlso) evaluates both counts, so both runway collections must be non-null
        ' here.
        If Apt.ArrivalRunways.Count <= 0 And Apt.DepartureRunways.Count <= 0 Then
            sb.Append("UNKNOWN")
            GoTo getout
        Else
            Dim ArrivalRwySpokenNames As New List(Of String)
            Dim DepartureRwySpokenNames As New List(Of String)

            ' Both lists must be non-empty to reach the set comparison below; if only one is
            ' filled, execution falls through to the single-list branch further down.
            If Apt.ArrivalRunways.Count > 0 Then
                If Apt.DepartureRunways.Count > 0 Then
                    For Each ArrRwy In Apt.ArrivalRunways
                        ArrivalRwySpokenNames.Add(SpokenRunwayFromRunwayName(ArrRwy.Name))
                    Next

                    For Each DepRwy In Apt.DepartureRunways
                        DepartureRwySpokenNames.Add(SpokenRunwayFromRunwayName(DepRwy.Name))
                    Next

                    If ArrivalRwySpokenNames.Count = DepartureRwySpokenNames.Count Then 'matching Arr and Dep runways
                        ' Equal counts and no arrival name missing from the departures counts as
                        ' one shared set. For example, arrivals {two seven left, two seven right}
                        ' and departures with the same names give "Arrivals and Departures on two
                        ' seven left and two seven right".
                        If ArrivalRwySpokenNames.Except(DepartureRwySpokenNames).Count = 0 Then
                            'they are the same set

                            sb.Append("Arrivals and Departures on ")
                            For Each Rwy In ArrivalRwySpokenNames
                                sb.Append(Rwy & " and ")
                            Next
                            GoTo getout 'exit Function
                        End If
                    End If

                    'not identical sets.

                    Dim ArrRwyHeading = Apt.ArrivalRunways.First.Heading
                    Dim DepRwyHeading = Apt.DepartureRunways.First.Heading

                    ' Only the first runway of each list is compared, so list order decides which
                    ' headings are used. Heading is read through .Value, so it must have a value.
                    Dim diff = ArrRwyHeading - DepRwyHeading
                    ' A difference of 350 or more covers headings either side of north, e.g. 355 -
                    ' 5 = 350. With arrivals A and departures B the text becomes "Arrivals and
                    ' Departures on A and Departures also on B" once the final " and " is trimmed.
                    If Math.Abs(diff.Value) <= 10 OrElse Math.Abs(diff.Value) >= 350 Then
                        sb.Append("Arrivals and Departures on ")

                        For Each Rwy In ArrivalRwySpokenNames
                            sb.Append(Rwy & " and ")
                        Next
                        sb.Append("Departures also on ")

                        For Each Rwy In DepartureRwySpokenNames
                            sb.Append(Rwy & " and ")
                        Next
                        GoTo getout
                    End If

                    'if at nearest airport, show runways in use for dep, if not then show arrival runways

                    If (gAcft IsNot Nothing AndAlso gAcft.OnGround AndAlso gAcft.NearestAirport.ICAO_Code = Apt.ICAO_Code) _
                        OrElse (gGPSFlightPlan IsNot Nothing AndAlso Apt.ICAO_Code = gGPSFlightPlan.DepartureAirportICAOCode) Then
                        sb.Append("Arrivals and Departures on ")
                        For Each Rwy In DepartureRwySpokenNames
                            sb.Append(Rwy & " and ")
                        Next
                        GoTo getout
                    Else
                        sb.Append("Arrivals and Departures on ")
                        For Each Rwy In ArrivalRwySpokenNames
                            sb.Append(Rwy & " and ")
                        Next
                        GoTo getout
                    End If
                End If
            End If

            ' Reached only when exactly one of the two runway lists has entries, because every
            ' path where both are filled jumps to getout.
            If Apt.DepartureRunways.Count > 0 Then
                sb.Append("Arrivals and Departures on ")
                For Each Rwy In Apt.DepartureRunways
                    sb.Append(SpokenRunwayFromRunwayName(Rwy.Name) & " and ")
                Next
            ElseIf Apt.ArrivalRunways.Count > 0 Then
                sb.Append("Arrivals and Departures on ")
                For Each Rwy In Apt.ArrivalRunways
                    sb.Append(SpokenRunwayFromRunwayName(Rwy.Name) & " and ")
                Next
            Else
                sb.Append("UNKNOWN")
                GoTo getout
            End If
        End If

getout:
        ' Every runway is appended with a trailing " and ", so this trims the last one. "UNKNOWN"
        ' is left unchanged.
        If sb.ToString.EndsWith(" and ") Then sb.Length -= " and ".Length
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Sky condition values not listed below give an empty string, so callers get nothing spoken
    ''' for them.
    ''' </summary>
    Public Function SpokenSkyCondition(Condition As SkyCondition) As String
        Select Case Condition
            Case SkyCondition.BKN
                Return "BROKEN"
            Case SkyCondition.CLR
                Return "CLEAR BELOW TEN THOUSAND"
            Case SkyCondition.FEW
                Return "FEW"
            Case SkyCondition.MCLR
                Return "MOSTLY CLEAR BELOW TEN THOUSAND"
            Case SkyCondition.OVC
                Return "OVERCAST"
            Case SkyCondition.SCT
                Return "SCATTERED"
            Case Else
                Return ""
        End Select

    End Function

    Private Function GetSpokenAltimeter(ByVal AltimeterSettingMb As Integer) As String

        ' A zero setting is spoken as the word "Zero" instead of going through
        ' GenerateMediumNumberPhonetic.
        If AltimeterSettingMb = 0 Then Return "Zero"

        Return GenerateMediumNumberPhonetic(AltimeterSettingMb)

    End Function

    ''' <summary>
    ''' Tries each call sign form of gATCFlt in a fixed order, full forms before shorter ones. It
    ''' removes only the first occurrence of the first form found and returns the changed text
    ''' through ByRef. If a shorter form sits inside the full one, trying the full one first avoids
    ''' leaving part of it behind.
    ''' </summary>
    Private Sub RemoveCallSignsFromPhraseForPomAirborneFirst(ByRef phrase As String)

        Dim index As Integer = phrase.IndexOf(gATCFlt.SpokenFullCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.SpokenFullCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.SpokenCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.SpokenCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.SpokenTailCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.SpokenTailCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.SpokenShortCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.SpokenShortCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.SpokenAirlineCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.SpokenAirlineCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.USSpokenFullCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.USSpokenFullCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.USSpokenCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.USSpokenCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.USSpokenAirlineCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.USSpokenAirlineCallSign.Length)
            Exit Sub
        End If

        index = phrase.IndexOf(gATCFlt.USSpokenShortCallSign)
        If index > -1 Then
            phrase = phrase.Remove(index, gATCFlt.USSpokenShortCallSign.Length)
            Exit Sub
        End If

    End Sub

#End Region

#Region "Clearing ATC Communications"

    ''' <summary>
    ''' Resets both interrupt counters, pending controller readbacks, queued speech exchanges and
    ''' the last suggested phrase.
    ''' </summary>
    Public Sub gClearSpeech()
        gAudioInterruptCount = 0

        cInterruptCount = 0
        gATCListener.ATCController.ClearReadbacks()
        gSpeechExchangeQueue.Clear()

        gLastSuggestedPhrase = ""
    End Sub

#End Region

#Region "Audio interruptions"


#End Region

#Region "Pausing and Unpausing ATC voices"
    'monitoring for pilot speaking. If pilot speaks, mic is live, gets detected as voice activation, so then we say the pilot is speaking.
    Private cPilotSpeaking As Boolean

    ''' <summary>
    ''' Paired with OnPilotSpeaking: once the pilot stops, the interrupted ATC audio resumes and the
    ''' radio background is paused.
    ''' </summary>
    Public Sub OnPilotEndSpeaking()

        cPilotSpeaking = False
        Trace.WriteLine("End speaking:" & Now.ToString)
        UnInterruptAudio()
        PauseRadioBackground()
    End Sub

    ''' <summary>
    ''' Sets the flag and interrupts any ATC audio so it does not talk over the pilot's
    ''' transmission.
    ''' </summary>
    Public Sub OnPilotSpeaking()

        cPilotSpeaking = True
        Trace.WriteLine("Begin speaking: " & Now.ToString)
        InterruptAudio()
    End Sub

#End Region

#Region "ATIS"

    ''' <summary>
    ''' Stops at most one ATIS source, checking the AP ATIS first. It then sets ATISStopSpeak, stops
    ''' the current phrase and clears ATISPhrase, so ATIS speech in progress ends as well.
    ''' </summary>
    Public Sub KillChatter()
        'kill all playing audio
        If cAPAtisPlaying Then
            StopAPAtis()
        ElseIf cATISPlaying Then
            StopATIS()
        End If

        ATISStopSpeak = True
        StopSpeakingPhrase()
        ATISPhrase = ""
    End Sub

#End Region

#Region "new way for going into background on the phone"

    Private cWaveOut As WaveStream
    Private cVolumeStream As nAudioLoopStream
    Private cWaveOutDevice As WaveOutEvent
    Private cAPAtisPlaying As Boolean
    Private cATISPlaying As Boolean

    ''' <summary>
    ''' Disposes the output device before the streams it plays from. Each object is checked first
    ''' because any of them may not have been created yet.
    ''' </summary>
    Public Sub Dispose()
        If cWaveOutDevice IsNot Nothing Then
            cWaveOutDevice.Dispose()
        End If

        If cWaveOut IsNot Nothing Then
            cWaveOut.Dispose()
        End If

        If cVolumeStream IsNot Nothing Then
            cVolumeStream.Dispose()
        End If
    End Sub

#End Region

#Region "ATC and Audio control from the UI"

    ''' <summary>
    ''' The UI handlers only forward to the mute and volume routines and keep no state of their own.
    ''' </summary>
    Public Sub OnAudioMuted()
        MuteAudio()
    End Sub
    Public Sub OnAudioUnmuted()
        UnmuteAudio()
    End Sub
    Public Sub OnAudioVolumeDown()
        VolumeDown()
    End Sub
    Public Sub OnAudioVolumeUp()
        VolumeUp()
    End Sub

#End Region

End Module
