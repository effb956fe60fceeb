' Turns taxi routes and the current call sign into the word forms used for spoken radio phrases,
' and builds the spoken wind report. It also manages a looping radio background sound on the
' chosen speech output device. Routes are compared by first splitting both into word lists with
' SpokenTaxiRouteToWordList. The call sign functions all read the shared gCallSign, and
' GenerateValidCallSigns collects their results into gValidCallSigns. For the background sound,
' LoadBackgroundAudio must run before PlayRadioBackground has any effect, and
' SetSpeechOutputDevice runs it again so the sound follows a device change.
Imports System.Runtime.CompilerServices
Imports NAudio.Wave
Imports System.Text
Imports System.IO

Partial Public Module modGlobalSpeech


    ''' <summary>
    ''' Given the string commonly used to represent a taxi route (e.g. A-B-T-W-1) make a list 
    ''' of spoken words where letters are separated from digits and hyphens are removed (e.g. A, B, T, W, One).
    ''' </summary>
    ''' <param name="Rte">Rhe route string</param>
    ''' <returns>A list of spoken words.</returns>
    ''' <remarks>Digits are retuned as full words.</remarks>
    Public Function SpokenTaxiRouteToWordList(Rte As String) As List(Of String)
        If Rte IsNot Nothing Then
            ' Upper-cases the route, turns "->" into a hyphen, and drops slashes, "STAY ON",
            ' double spaces and commas before splitting on hyphens and spaces with empty entries
            ' removed. For example, "A-B-T-W-1" becomes A, B, T, W, 1.
            Dim lst As List(Of String) = Rte.ToUpper().Replace("->", "-").Replace("/", "").Replace("STAY ON", "").Replace(" to ", "").Replace("and", "").Replace("  ", "").Replace(",", "").Split(New String() {"-", " "}, StringSplitOptions.RemoveEmptyEntries).ToList()
            Dim tempList As New List(Of String)
            Dim part As String
            For Each part In lst
                ' Only numeric parts are converted, so "12" becomes GenerateNumberPhonetic(12),
                ' while a mixed part such as "A1" is kept as it is.
                If IsNumeric(part) Then
                    part = GenerateNumberPhonetic(CSng(part))
                End If
                tempList.Add(part)
            Next
            Return tempList
        Else
            Return New List(Of String)
        End If
    End Function

    ''' <summary>
    ''' Treats two routes as equal when their word lists have the same length and match word for
    ''' word, ignoring case. AND and ALSO in the same position count as a match, so "A and B"
    ''' against "A also B" returns True, while lists of three and four words return False at once.
    ''' </summary>
    Public Function CompareSpokenWordLists(Rt1 As String, Rt2 As String) As Boolean
        Dim WordList1 As List(Of String) = SpokenTaxiRouteToWordList(Rt1)
        Dim wordList2 As List(Of String) = SpokenTaxiRouteToWordList(Rt2)
        If WordList1.Count <> wordList2.Count Then
            Return False
        Else
            For i As Integer = 0 To WordList1.Count - 1
                If WordList1(i).ToUpper <> wordList2(i).ToUpper Then
                    If WordList1(i).ToUpper = "AND" Then
                        If wordList2(i).ToUpper = "ALSO" Then
                            Continue For
                        End If
                    End If

                    If WordList1(i).ToUpper = "ALSO" Then
                        If wordList2(i).ToUpper = "AND" Then
                            Continue For
                        End If
                    End If
                    Return False
                End If
            Next
        End If
        Return True

    End Function


    ''' <summary>
    ''' Shared by the play, pause and load routines; it stays Nothing until a valid background file
    ''' has been loaded.
    ''' </summary>
    Private _bakgroudPlayer As WaveOutEvent
    ''' <summary>
    ''' The looping stream the player is initialised on. LoadBackgroundAudio replaces it together
    ''' with the player.
    ''' </summary>
    Private _bakgroudReader As nAudioLoopStream


    Public Sub PlayRadioBackground()
        If _bakgroudPlayer IsNot Nothing Then _bakgroudPlayer.Play()
    End Sub


    Public Sub PauseRadioBackground()
        If _bakgroudPlayer IsNot Nothing Then
            ' Pauses only while playing, so calling this when stopped or already paused does
            ' nothing.
            If _bakgroudPlayer.PlaybackState = PlaybackState.Playing Then _bakgroudPlayer.Pause()
        End If
    End Sub

    Public Sub LoadBackgroundAudio()
        Try
            ' The old player is stopped and disposed before its reader, because the player was
            ' initialised on that reader. Any error during this teardown is swallowed so the
            ' reload can go on.
            PauseRadioBackground()
            If _bakgroudPlayer IsNot Nothing Then
                _bakgroudPlayer.Stop()
                _bakgroudPlayer.Dispose()
                _bakgroudPlayer = Nothing
            End If
            If _bakgroudReader IsNot Nothing Then
                _bakgroudReader.Stop()
                _bakgroudReader.Dispose()
                _bakgroudReader = Nothing
            End If
        Catch ex As Exception

        End Try


        Dim strradioFileName As String = gAppDataMgr.GetValue("RadioBackgroundToneLocalFile", "")

        If Not String.IsNullOrEmpty(strradioFileName) Then
            ' Only an existing path ending in lower-case ".wav" is loaded; otherwise both fields
            ' stay Nothing and playback calls do nothing.
            If strradioFileName.EndsWith(".wav") Then
                If File.Exists(strradioFileName) Then
                    ' The stored volume is read as a percentage, so a setting of "75" gives 0.75.
                    Dim vol As Single = Val(gAppDataMgr.GetValue("RadioBackgroundToneLocalFileVolume", "")) / 100
                    _bakgroudReader = CreateWaveInputStream(strradioFileName, vol)
                    _bakgroudReader.EnableLooping = True
                    _bakgroudPlayer = New WaveOutEvent
                    ' The saved index is shifted down by one and clamped at -1. A saved index of 3
                    ' selects device 2, while 0 or the -2 default selects -1.
                    If gSpeechOutputDeviceIndex < NAudio.Wave.DirectSoundOut.Devices.Count Then
                        _bakgroudPlayer.DeviceNumber = Math.Max(gSpeechOutputDeviceIndex - 1, -1)
                    End If
                    ' Playback is not started here; PlayRadioBackground must be called afterwards.
                    _bakgroudPlayer.Init(_bakgroudReader)
                End If
            End If
        End If


    End Sub


    Public Function SetSpeechOutputDevice(DeviceName As String) As Boolean
        ' GetSpeechOutputDeviceNumber returns -2 for an empty or unknown name, so only a name
        ' found in the device list passes this check.
        Dim devIndex = GetSpeechOutputDeviceNumber(DeviceName)
        If devIndex > -1 Then
            gSpeechOutputDeviceName = DeviceName

            ' Both the name and the index are saved, so the device can be found again on a later
            ' run.
            gAppDataMgr.SetValue(NameOf(gSpeechOutputDeviceName), gSpeechOutputDeviceName, True)

            gSpeechOutputDeviceIndex = devIndex
            gAppDataMgr.SetValue(NameOf(gSpeechOutputDeviceIndex), gSpeechOutputDeviceIndex, True)
            ' clear this so it's available later for a device that's alraeady been used
            mTonePlayerOutputStream = Nothing
            ' Reloading rebuilds the background player so that it uses the newly chosen device
            ' index.
            LoadBackgroundAudio()
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property SpeechOutputDeviceNames As List(Of String)
        Get
            ' Lists descriptions in enumeration order, which is the same order as the indexes
            ' GetSpeechOutputDeviceNumber returns.
            Return (From da In DirectSoundOut.Devices Select da.Description).ToList
        End Get
    End Property

    Public Function GetSpeechOutputDeviceNumber(DeviceName As String) As Integer

        If String.IsNullOrEmpty(DeviceName) Then Return -2 ' Default

        For i As Integer = 0 To DirectSoundOut.Devices.Count - 1
            ' If two devices share a description, the first one wins.
            If DirectSoundOut.Devices(i).Description = DeviceName Then Return i
        Next
        ' indicate the record was not found.
        Return -2 ' Default
    End Function

    Public ReadOnly Property SpokenZuluTime As String
        Get
            If gSim Is Nothing Then
                Return ""
            Else
                Dim ZuluTime As String = gSim.ZuluTime
                ' Times shorter than five characters are treated as unavailable and give an empty
                ' string.
                If String.IsNullOrEmpty(ZuluTime) OrElse ZuluTime.Length < 5 Then
                    Return ""
                Else
                    Return GenerateTimePhonetic(ZuluTime, True)
                End If
            End If
        End Get
    End Property

    Public Sub GenerateValidCallSigns()
        gValidCallSigns.Clear()
        ' The five forms are always added. For an airline, the full and standard forms both come
        ' from getAirlineCallSign, so the list can hold duplicates.
        gValidCallSigns.AddRange({getPhoneticFullCallSign, getPhoneticCallSign, getPhoneticShortTailCallSign, getPhoneticShortCallSign, getPhoneticTailCallSign})
        Select Case gCallSign.Type
            Case CallSignType.Airline
                ' Airlines also get their US-style variants, making eight entries in total.
                gValidCallSigns.AddRange({getPhoneticFullCallSign(True), getPhoneticCallSign(True), getPhoneticShortCallSign(True)})
        End Select
    End Sub

    Public Function getPhoneticShortTailCallSign() As String
        Select Case gCallSign.Type
            Case CallSignType.Military
                Return getPhoneticFullCallSign(False)
            Case Else
                ' The text "Aircraft Not Found!" is returned in place of a call sign, so it can
                ' end up in gValidCallSigns.
                If String.IsNullOrEmpty(gCallSign.FlightTailNumber) Then Return "Aircraft Not Found!"
                Dim flightNumber As String = gCallSign.FlightTailNumber
                ' A leading "N" is removed, so "N123AB" is spoken from "123AB", with " Heavy"
                ' added when the aircraft is heavy.
                If flightNumber.StartsWith("N") Then
                    flightNumber = flightNumber.Remove(0, 1)
                End If
                Return $"{GeneratePhonetic(flightNumber).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
        End Select
    End Function

    Public Function getPhoneticTailCallSign() As String
        Select Case gCallSign.Type
            Case CallSignType.Military
                Return getPhoneticFullCallSign(False)
            Case Else
                If String.IsNullOrEmpty(gCallSign.FlightTailNumber) Then Return "Aircraft Not Found!"
                ' Unlike the short tail form, the full tail number is spoken, including any
                ' leading "N".
                Return $"{GeneratePhonetic(gCallSign.FlightTailNumber).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
        End Select
    End Function

    Public Function getPhoneticFullCallSign(Optional getUSCallSign As Boolean = False) As String
        If gCallSign IsNot Nothing Then
            Select Case gCallSign.Type
                Case CallSignType.Airline
                    Return $"{getAirlineCallSign(getUSCallSign)}"
                Case CallSignType.Military
                    ' Military signs give the not-found text when this field is empty; otherwise
                    ' the result is the call sign plus the flight phonetic.
                    If String.IsNullOrEmpty(gCallSign.ht) Then
                        Return "Aircraft Not Found!"
                    Else
                        Return $"{gCallSign.Call_Sign}-{GenerateAirlineFlightPhonetic(gCallSign.FlightTailNumber, getUSCallSign).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
                    End If
                Case Else
                    Dim flightNumber As String = gCallSign.FlightTailNumber
                    ' Same "N" removal as the short tail form, with Call_Sign and a hyphen placed
                    ' in front.
                    If flightNumber.StartsWith("N") Then
                        flightNumber = flightNumber.Remove(0, 1)
                    End If
                    Return $"{gCallSign.Call_Sign}-{GeneratePhonetic(flightNumber).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
            End Select
        Else
            Return ""
        End If
    End Function

    Public Function getAirlineCallSign(Optional getUSCallSign As Boolean = False) As String
        If gCallSign IsNot Nothing Then
            If gCallSign.Type = CallSignType.Airline Then
                ' Builds Call_Sign, a hyphen, the flight phonetic and an optional " Heavy". Any
                ' other type gives an empty string.
                Return $"{gCallSign.Call_Sign}-{GenerateAirlineFlightPhonetic(gCallSign.FlightTailNumber, getUSCallSign).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function


    Public Function getPhoneticCallSign(Optional getUSCallSign As Boolean = False) As String
        If gCallSign IsNot Nothing Then
            Select Case gCallSign.Type
                Case CallSignType.Airline
                    Return $"{getAirlineCallSign(getUSCallSign)}"
                Case CallSignType.Military
                    Return $"{gCallSign.Call_Sign}-{GenerateAirlineFlightPhonetic(gCallSign.FlightTailNumber, getUSCallSign).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
                Case Else
                    Dim flightNumber As String = gCallSign.FlightTailNumber
                    ' Longer tail numbers keep only their last three characters, so "N12345" is
                    ' spoken from "345"; shorter ones are spoken in full.
                    If flightNumber.Length > 2 Then
                        Return $"{gCallSign.Call_Sign}-{GeneratePhonetic(flightNumber.Substring(flightNumber.Length - 3, 3)).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
                    Else
                        Return $"{gCallSign.Call_Sign}-{GeneratePhonetic(flightNumber).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
                    End If
            End Select
        Else
            Return ""
        End If
    End Function

    ''' <summary>Get the standard short call sign apporprite for the class of a/c.</summary>
    Public Function getPhoneticShortCallSign(Optional getUSCallSign As Boolean = False) As String
        If gCallSign IsNot Nothing Then
            Dim flightNumber As String = gCallSign.FlightTailNumber
            Select Case gCallSign.Type
                Case CallSignType.Airline
                    ' Airline and military forms drop the Call_Sign prefix and keep only the
                    ' flight phonetic.
                    Return $"{GenerateAirlineFlightPhonetic(flightNumber, getUSCallSign).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
                Case CallSignType.Military
                    Return $"{GenerateAirlineFlightPhonetic(flightNumber, getUSCallSign).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
                Case Else
                    ' Uses the same last-three-character rule, but without the prefix. A tail of
                    ' two characters or fewer is returned without the " Heavy" suffix.
                    If flightNumber.Length > 2 Then
                        Return $"{GeneratePhonetic(flightNumber.Substring(flightNumber.Length - 3, 3)).Trim}{IIf(gCallSign.IsHeavy, " Heavy", "")}"
                    Else
                        Return GeneratePhonetic(flightNumber)
                    End If
            End Select
        Else
            Return ""
        End If
    End Function


    Public ReadOnly Property SpokenWinds(Apt As Airport) As String
        Get
            ' Subtracts the airport's MagVar from the wind direction before it is passed on as
            ' text. For example, 270 with a MagVar of 10 is spoken as 260.
            Return GetSpokenWinds(Apt.CurrentWindDirection - Apt.MagVar, Apt.CurrentWindSpeed, Apt.CurrentWindGusts)
        End Get
    End Property

    Public Function GetSpokenWinds(WindDirStr As String, WindSpeedKts As Integer, WindGustKts As Integer) As String
        Dim Winds As String

        ' A missing direction or "CALM" gives an empty string, not a calm phrase.
        If WindDirStr Is Nothing OrElse WindDirStr = "CALM" Then
            Return ""
        Else
            ' Have the option to pronounce "Winds" as "Direction"
            Dim WindsLabel As String = "Winds"
            If gPronounceWhinds Then
                WindsLabel = "Direction"
            End If

            Dim si As New StringBuilder

            ' Cases are checked in order: a speed below 1 is calm, a variable wind below 5 knots
            ' is light and variable, and a variable wind of 5 knots or more is spoken with its
            ' speed. Anything else must be a numeric direction.
            If WindSpeedKts < 1 Then
                si.Append(WindsLabel & " Calm")
            Else
                If WindSpeedKts < 5 AndAlso WindDirStr = "Variable" Then
                    si.Append(WindsLabel & " Light and Variable")
                Else
                    If WindSpeedKts >= 5 AndAlso WindDirStr = "Variable" Then
                        ' The gust clause is added only when the gust speed is above zero. For
                        ' example, Variable at 8 gusting 15 reads as Variable At eight Knots,
                        ' Gusting fifteen Knots, using the phonetic number forms.
                        si.Append($"{WindsLabel} Variable At {GenerateSmallNumberPhonetic(WindSpeedKts)} Knots{IIf(WindGustKts > 0, ", Gusting " & GenerateSmallNumberPhonetic(WindGustKts) & " Knots", "")}")
                    Else
                        Dim wd As Integer
                        ' A direction that is neither "Variable" nor a whole number adds nothing,
                        ' so the result is an empty string.
                        If Integer.TryParse(WindDirStr, wd) Then
                            si.Append($"{WindsLabel} {GenerateWindDirectionPhonetic(wd)} At {GenerateSmallNumberPhonetic(WindSpeedKts)} Knots{IIf(WindGustKts > 0, ", Gusting " & GenerateSmallNumberPhonetic(WindGustKts) & " Knots", "")}")
                        End If
                    End If
                End If
            End If

            Winds = si.ToString
        End If

        Return Winds
    End Function

End Module
