' Speaks controller phrases and runs a repeating ATIS broadcast for one airport. SayPhrase records
' the phrase, plays it and may flag a controller handoff. ATISStartSpeaking stores the airport,
' builds the text with GetATIS and starts ATISSpeak, which plays it with OnATISSpeakComplete as
' the stop handler. That handler rebuilds the text and plays it again until ATISStopSpeak is set.
' GetATIS keeps the letter index, cached METAR and read time in module fields, and moves to the
' next letter only when a METAR with a new observation time arrives.
Imports System.Text
Imports NAudio.Wave

Partial Public Module modGlobalSpeech
    ''' <summary>
    ''' Zero means no letter has been chosen yet. GetATIS then picks a start from 1 to 25 and
    ''' afterwards cycles it through 1 to 26.
    ''' </summary>
    Private ATISLetterIndex As Integer	' private index of the ATIS id letter
    Private ATISAirport As Airport
    ''' <summary>
    ''' Time of the last weather fetch, measured in minutes against gWXRefreshTime to decide whether
    ''' the cached METAR can be reused.
    ''' </summary>
    Private LastWeatherReadTime As DateTime
    ''' <summary>
    ''' The leading space makes Split return an empty element 0, so the letters line up with indexes
    ''' 1 to 26.
    ''' </summary>
    Private ATISLetters As Object = Split(" A B C D E F G H I J K L M N O P Q R S T U V W X Y Z", " ")	' index 1 to 26 is the letter A to Z
    ''' <summary>
    ''' Cached METAR, matched to the airport by ICAO and to fresh data by ObservationTime.
    ''' </summary>
    Private ATISWeather As METAR

    Public Sub SayPhrase(CallSign As String, Phrase As String, SugRes As String, PlayBkgnd As Boolean)
        ' non threaded version to make ATC speak
        Try

            ' Keeps only the latest phrase for each callsign, adding the key on first use and
            ' overwriting it after that.
            If gLastTransmissions.ContainsKey(CallSign) = False Then
                gLastTransmissions.Add(CallSign, Phrase)
            Else
                gLastTransmissions(CallSign) = Phrase
            End If

            gLastSayItPhrase = SugRes
            If SugRes.StartsWith("<range type") Then
                ' Skips a phrase only when it equals the newest entry, so a repeat that is not
                ' back-to-back is stored again.
                If gRecentSayItPhrases.Count <= 0 OrElse gRecentSayItPhrases.Last.Phrase <> SugRes Then
                    Dim ldvSpeech As New GrammarData
                    ldvSpeech.Phrase = SugRes
                    ldvSpeech.PhraseName = "aircraftcontrolphrase"
                    gRecentSayItPhrases.Add(ldvSpeech)
                End If
                ' At most one entry is added per call, so removing the oldest once keeps the list
                ' at ten or fewer.
                If gRecentSayItPhrases.Count > 10 Then
                    gRecentSayItPhrases.RemoveAt(0)
                End If
            End If
            Trace.WriteLine("Say Phrase to Frequency " & Phrase & " " & Now.ToString)

            InterruptAudio()
            PlayATCPhrase(Phrase, True, PlayBkgnd, SugRes)
            ' A handoff is flagged only when three things hold: the assigned frequency differs
            ' from the active COM frequency, the controller is one of the listed types, and the
            ' phrase contains one of the handoff wordings.
            If gATC.AssignedFreq <> gRadioStack.ActiveComFrequency Then
                If gATC.AssignedATCController IsNot Nothing AndAlso
                   New ATCControllerType() {ATCControllerType.App_Dep, ATCControllerType.Approach, ATCControllerType.Center, ATCControllerType.Departure, ATCControllerType.RadarControl, ATCControllerType.RadarDirector, ATCControllerType.Twr_Dep, ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Apr, ATCControllerType.Twr_FSS, ATCControllerType.Twr_Uni}.Contains(gATC.AssignedATCController.Type.Value) AndAlso
                   StringContainsOneOf(Phrase, New String() {"flight service on", "next controller is ", "next controller will be", "change to my frequency", "change to the next controller", "change to the controller who has", "switch to the controller who has", "go back to the controller who has", "come back to the controller who has", "will handle your next transmission"}.ToList) Then

                    ' Phrases containing "call him handling" are excluded. Otherwise the change is
                    ' timed ten seconds later, so a phrase at 12:00:00 sets 12:00:10.
                    If Not Phrase.Contains("call him handling") Then
                        gControllerChanging = True
                        gAssignFreqTime = Now.AddSeconds(10)
                    End If
                End If
            End If
            Trace.WriteLine("Assign Freq for " & Phrase & Now.ToLongTimeString)
            If SugRes.Trim = "<range type" Then
                SugRes = ""
            Else
                Trace.WriteLine("Sug Res Phrase " & SugRes & Now.ToLongTimeString)
            End If
        Catch ex As Exception
            ' Any exception is logged and swallowed, so callers never see a failure from speaking.
            Trace.WriteLine("Trap: Restarted again at " & Now.TimeOfDay.ToString & ": " & ex.ToString)
        End Try
    End Sub

    Public Sub ATISStartSpeaking(Apt As Airport)
        ' The airport is stored before the Nothing check. A broadcast still playing would then
        ' rebuild its text from Nothing and speak the no-ATIS message.
        ATISAirport = Apt
        If Apt Is Nothing Then
            Exit Sub
        End If
        ATISPhrase = GetATIS(Apt, True)
        ' The stop flag is cleared before playing so the completion handler keeps the loop going.
        ATISStopSpeak = False
        ATISSpeak()
    End Sub

    Public Sub ATISSpeak()
        ' An empty phrase ends the repeat loop, because nothing is played and no stop event
        ' follows.
        If String.IsNullOrEmpty(ATISPhrase) Then
            Exit Sub
        End If
        ' Passing this handler makes the end of playback trigger the next repetition.
        Dim MyHandler As New EventHandler(Of NAudio.Wave.StoppedEventArgs)(AddressOf OnATISSpeakComplete)
        PlayATCPhrase(ATISPhrase, False, True, "", MyHandler)
    End Sub

    Public Sub OnATISSpeakComplete(sender As Object, e As StoppedEventArgs)
        ' The stop of a player already replaced (a retune to another ATIS started a new broadcast
        ' before it arrived) is not the end of the broadcast now playing.
        If sender IsNot mSpeechWaveOut Then Exit Sub
        TTS_Speaking = False
        ' The text is rebuilt on every pass, so new weather or a new letter shows up in the next
        ' repetition.
        ATISPhrase = GetATIS(ATISAirport, False)
        If ATISStopSpeak = False Then
            ' A one-second pause on the handler's thread separates the repetitions.
            Threading.Thread.Sleep(1000)
            ATISSpeak()
        Else
            ' On a stop request the phrase is cleared and the flag reset, so a later
            ' ATISStartSpeaking starts cleanly.
            ATISPhrase = ""
            ATISStopSpeak = False
        End If
    End Sub

    Public Function GetATIS(Apt As Airport, Optional ForceNewMETARRead As Boolean = False) As String

        Trace.WriteLine("Start ATIS at " & Now.ToLongTimeString)

        If ATISLetterIndex = 0 Then	' initialise the ATIS atoms
            Dim rAno As Random = New Random
            ' Random.Next excludes its upper bound, so the first letter is A to Y and never Z.
            ATISLetterIndex = rAno.Next(1, 26)
            ATISInfoName = GeneratePhonetic(ATISLetters(ATISLetterIndex))
        End If

        If Apt IsNot Nothing Then
            Dim ATISText As StringBuilder

            ' The cache is reused only for the same airport, a set read time, and an age within
            ' gWXRefreshTime minutes. With a ten-minute limit, weather read five minutes ago is
            ' reused and the letter stays the same.
            If ATISWeather IsNot Nothing AndAlso
                ATISWeather.ICAO = Apt.ICAO_Code AndAlso
                LastWeatherReadTime <> Nothing AndAlso
                (Now.Subtract(LastWeatherReadTime)).TotalMinutes <= gWXRefreshTime Then
                ' if we already have the weather, don't repeat it
            Else
                Dim WXMessage As METAR

                WXMessage = XPWeather.GetWeather(Apt.ICAO_Code, True)
                ' The read time is updated even when the observation turns out unchanged, so the
                ' refresh window starts again.
                LastWeatherReadTime = Now	'GameTime

                ' The same observation time means nothing new has been reported, so the current
                ' letter and cached METAR are kept.
                If ATISWeather IsNot Nothing AndAlso
                    ATISWeather.ICAO = Apt.ICAO_Code AndAlso
                    WXMessage.ObservationTime.Equals(ATISWeather.ObservationTime) Then
                    ' if we already have the latest weather
                    GoTo gotatis
                End If

                ATISLetterIndex = ATISLetterIndex + 1
                ' The letter wraps from Z (26) back to A (1).
                If ATISLetterIndex > 26 Then ATISLetterIndex = 1
                ATISInfoName = GeneratePhonetic(ATISLetters(ATISLetterIndex))

                ATISWeather = WXMessage
                LastWeatherReadTime = Now	' GameTime
            End If

gotatis:
            ATISText = New StringBuilder
            ' When there is no METAR or its text is "XXXX", only the special-edition header is
            ' given, and the runways are still appended below.
            If ATISWeather Is Nothing OrElse ATISWeather.FullString = "XXXX" Then
                ATISText.Append("Special Edition ATIS for " & Apt.SpokenName & ".")
            Else
                ' The observation time is converted to UTC before its time of day is spoken as
                ' zulu.
                ATISText.Append(Apt.SpokenName & " at " & ATISInfoName & " in zulu time " & GenerateTimePhonetic(ATISWeather.ObservationTime.ToUniversalTime.TimeOfDay.ToString, True))
                Dim AptMagVar = Apt.MagVar

                If Apt.ICAO_Code <> ATISWeather.ICAO Then
                    ' there is METAR information from another airport
                    Dim AtWeatherAirport = FlightData.GetAirport(ATISWeather.ICAO, False, True)
                    If AtWeatherAirport IsNot Nothing Then
                        ATISText.Append(", reporting from the weather station at " & AtWeatherAirport.SpokenName & " just ")
                        Dim WXMagVar = AtWeatherAirport.MagVar
                    End If
                End If
                ' A VRB wind under 6 knots becomes "light and variable" with no speed, and a VRB
                ' wind of 8 knots is spoken with its speed. A wind of 0 knots from a fixed
                ' direction is calm. Any other wind gives its direction and speed.
                If ATISWeather.WindDirStr = "VRB" Then
                    If ATISWeather.WindSpeedKts < 6 Then
                        ATISText.Append(" Wind light and variable")

                        GoTo windsent
                    End If
                ElseIf ATISWeather.WindSpeedKts = 0 Then
                    ATISText.Append(" Wind calm")
                    GoTo windsent
                End If
                If ATISWeather.WindDirStr = "VRB" Then
                    ATISText.Append(" Wind light and variable at " & GenerateSmallNumberPhonetic(ATISWeather.WindSpeedKts) & " knots")
                Else
                    ATISText.Append(" Wind " & GenerateWindDirectionPhonetic(ATISWeather.WindDirection) & " at " & GenerateSmallNumberPhonetic(ATISWeather.WindSpeedKts) & " knots")

                End If
windsent:

                ' A gust adds its own clause, and otherwise the wind sentence is closed with a
                ' period.
                If ATISWeather.WindGustKts > 0 Then
                    ATISText.Append(", gusting to " & GenerateNumberPhonetic(ATISWeather.WindGustKts) & " knots")
                Else
                    ATISText.Append(".")
                End If

                If ATISWeather.VisibilitySM IsNot Nothing Then
                    ' AndAlso binds tighter than OrElse, so a numeric value above 10 or the text
                    ' "cavok" gives the greater-than-10 wording, for example "15".
                    If IsNumeric(ATISWeather.VisibilitySM) AndAlso CDbl(ATISWeather.VisibilitySM) > 10 OrElse ATISWeather.VisibilitySM.ToLower = "cavok" Then
                        ATISText.Append(" Visibility greater than 10 statute miles.")
                    ElseIf IsNumeric(ATISWeather.VisibilitySM) Then
                        ' For one mile or more the whole miles are spoken after "greater than", so
                        ' "3.5" becomes 3. Below one mile, 0.6 becomes one half, 0.3 one quarter
                        ' and 0.1 reduced visibility.
                        If ATISWeather.VisibilitySM >= 1 Then
                            ATISText.Append(" Visibility greater than ")
                            Dim iVis As Decimal
                            If Decimal.TryParse(ATISWeather.VisibilitySM, iVis) Then
                                If iVis > 0 Then
                                    ATISText.Append(Math.Truncate(iVis) & " statute miles.")
                                End If
                            End If
                        ElseIf ATISWeather.VisibilitySM = 0.75 OrElse ATISWeather.VisibilitySM = "3/4" Then
                            ATISText.Append(" Visibility three-quarters ")
                        ElseIf ATISWeather.VisibilitySM = 0.5 OrElse ATISWeather.VisibilitySM = "1/2" Then
                            ATISText.Append(" Visibility one half ")
                        ElseIf ATISWeather.VisibilitySM = 0.25 OrElse ATISWeather.VisibilitySM = "1/4" Then
                            ATISText.Append(" Visibility one quarter ")
                        ElseIf ATISWeather.VisibilitySM >= 0.5 Then
                            ATISText.Append(" Visibility one half ")
                        ElseIf ATISWeather.VisibilitySM >= 0.25 Then
                            ATISText.Append(" Visibility one quarter ")
                        Else
                            ATISText.Append(" Reduced visibility ")
                        End If

                    End If
                End If


                ' Runway Visibility
                ' Weather
                If String.IsNullOrEmpty(ATISWeather.Precipitation) OrElse ATISWeather.Precipitation = "-" Then
                    ' With no precipitation (or only "-") and no obscuration, the sentence is
                    ' closed and the text skips ahead to the clouds.
                    If String.IsNullOrEmpty(ATISWeather.Obscuration) Then
                        ATISText.Append(".")
                        GoTo nowxatall
                    End If
                End If
                ' Obscuration comes first with "with". Precipitation is then joined by "and" if
                ' there is obscuration, or by "with" if not.
                If Not String.IsNullOrEmpty(ATISWeather.Obscuration) Then
                    ATISText.Append(" with " & ATISWeather.Obscuration)
                End If

                If Not String.IsNullOrEmpty(ATISWeather.Precipitation) Then
                    If String.IsNullOrEmpty(ATISWeather.Obscuration) Then
                        ATISText.Append(" with " & ATISWeather.Precipitation & ".")
                    Else
                        ATISText.Append(" and " & ATISWeather.Precipitation & ".")
                    End If
                Else
                    ATISText.Append(".")
                End If
nowxatall:
                ' No decks, or one deck based at 0 or at 12000 feet or above, gives the general
                ' sky-condition wording. For example, a single deck at 15000 feet is summarised,
                ' while decks at 3000 and 8000 feet are each read out.
                If ATISWeather.CloudDecks.Count = 0 OrElse (ATISWeather.CloudDecks.Count = 1 AndAlso (ATISWeather.CloudDecks(0).BaseInFeet = 0 OrElse ATISWeather.CloudDecks(0).BaseInFeet >= 12000)) Then
                    If ATISWeather.SkyCondition <> SkyCondition.CAVOK Then
                        ATISText.Append(" Visibility ")
                        Select Case ATISWeather.SkyCondition
                            Case SkyCondition.BKN
                                ATISText.Append(" broken clouds.")
                            Case SkyCondition.CLR
                                ATISText.Append(" clear.")
                            Case SkyCondition.FEW
                                ATISText.Append(" few clouds.")
                            Case SkyCondition.MCLR
                                ATISText.Append(" with a maximum of scattered visibility at various levels.")
                            Case SkyCondition.OVC
                                ATISText.Append(" with overcast conditions.")
                            Case SkyCondition.SCT
                                ATISText.Append(" scattered clouds.")
                        End Select
                    Else
                        ATISText.Append(" Sky condition is Clear and Unlimited in all directions, no significant weather, and no clouds or temperature below minus twenty. (CAVOK)")
                    End If
                Else
                    ' there are clouds below 12,000 feet, we need to mention them
                    For Each cloud In ATISWeather.CloudDecks
                        ' Decks based at 50000 feet or above are left out of the list.
                        If cloud.BaseInFeet < 50000 Then
                            ATISText.Append(" " & GenerateNumberPhonetic(cloud.BaseInFeet) & " " & SpokenSkyCondition(cloud.CloudCoverage) & ".")
                        End If
                    Next
                End If

                ATISText.Append(" Temperature " & MetarNumber(ATISWeather.Temperature) & " degrees Celsius, dew point " & MetarNumber(ATISWeather.DewPoint) & ".")

                Dim Altimeter As Single
                Dim QNH As Single

                Altimeter = ATISWeather.Altimeter	' 'inHG, USA, Canada, Australia etc
                QNH = ATISWeather.QNH
                ' An altimeter of 0 means the METAR had none, so a station with an altimeter is
                ' looked up near the airport using the limit of 100. Its airport's spoken
                ' altimeter and name are used, and if that airport is not found no altimeter is
                ' given.
                If Altimeter = 0 Then
                    ' no METAR altimeter reading, so find a nearby airport for a QNH
                    Dim AirportWX As METAR
                    Dim altQ As Single
                    Dim altA As Single
                    AirportWX = FlightData.GetNearestWeatherWithAltimeter(Apt.Position, 100)
                    altQ = AirportWX.Altimeter
                    altA = AirportWX.QNH
                    Dim af As Airport = FlightData.GetAirport(AirportWX.ICAO, False, True)
                    If af IsNot Nothing Then ATISText.Append("." & af.SpokenAltimeter & " at " & af.SpokenName & ".")
                Else
                    ' The spoken value comes from the airport's SpokenAltimeter, not from the
                    ' Altimeter variable read above.
                    ATISText.Append(" altimeter " & Apt.SpokenAltimeter & ".")
                End If
            End If
            ' Active runways are set only when both the arrival and departure lists are empty, so
            ' runways already assigned are kept.
            If Apt.ArrivalRunways.Count = 0 AndAlso Apt.DepartureRunways.Count = 0 Then Apt.SetActiveRunways(False)
            ATISText.Append(GetSpokenActiveRunways(Apt))

            GetATIS = ATISText.ToString
        Else
            ' The letter may already have been initialised above, but with no airport the weather
            ' cache and letter are left untouched.
            GetATIS = "no ATIS is available at this airport"
        End If

    End Function
End Module
