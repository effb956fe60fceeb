' Builds the spoken English phrases used for speech output: weather readbacks, turn instructions,
' controller and runway names, and conversions between single letters and aviation phonetic words.
' The weather readback reads a METAR and joins its parts using the module's phonetic number
' helpers. When the local altimeter is zero, it takes the altimeter from the nearest station
' instead. The runway phrases depend on whether the global flight plan is IFR or VFR. The runway
' traffic queries filter the global ground traffic list and sort it by runway distance.
Partial Public Module modGlobalSpeech
    Public Function getWeatherReadback(Apt As Airport) As String

        getWeatherReadback = ""

        Dim MyWX As METAR = XPWeather.GetWeather(Apt.ICAO_Code, False)

        ' A missing METAR, or one whose full string is the literal "UNAVAILABLE", yields a
        ' one-phrase answer, and nothing else is read.
        If MyWX Is Nothing OrElse MyWX.FullString = "UNAVAILABLE" Then
            getWeatherReadback = "no current weather available for " & GeneratePhonetic(Apt.ICAO_Code)
            Exit Function
        End If

        Dim sb As New Text.StringBuilder
        sb.Append("weather report for ")
        sb.Append(GeneratePhonetic(Apt.ICAO_Code))
        sb.Append(", ")
        If MyWX.SkyCondition = SkyCondition.CAVOK Then
            sb.Append("clear of cloud, ")
        Else
            sb.Append(SpokenSkyCondition(MyWX.SkyCondition))
        End If
        ' VisibilitySM is tested as text, so a numeric string above 10 is capped at "greater than
        ' 10 miles" and a value such as "3" is spoken through GenerateSmallNumberPhonetic.
        ' Non-numeric text is appended exactly as reported.
        If IsNumeric(MyWX.VisibilitySM) Then
            If MyWX.VisibilitySM > 10 Then
                sb.Append("visibility greater than 10 miles, ")
            Else
                sb.Append("visibility " + GenerateSmallNumberPhonetic(MyWX.VisibilitySM) + " miles, ")
            End If
        Else
            If Not String.IsNullOrEmpty(MyWX.VisibilitySM) Then
                sb.Append("visibility " + MyWX.VisibilitySM)
            Else
                sb.Append("visibility reported as unknown, ")
            End If
        End If
        sb.Append(GetSpokenWinds(MyWX.WindDirStr, MyWX.WindSpeedKts, MyWX.WindGustKts))
        ' Each cloud deck adds its base height in feet, spoken as a number, followed by its
        ' coverage. The decks are read in list order.
        If MyWX.CloudDecks.Count > 0 Then
            sb.Append("  with Clouds ")
            For Each C In MyWX.CloudDecks
                sb.Append(", " + GenerateNumberPhonetic(C.BaseInFeet.ToString) + ", " + SpokenSkyCondition(C.CloudCoverage))
            Next
        End If
        Dim PRAlt As Single = MyWX.Altimeter
        Dim PRQNH As Single = MyWX.QNH
        ' An altimeter of zero is treated as not reported. The nearest report that has an
        ' altimeter, searched with a limit of 100, supplies it instead. If that station's airport
        ' cannot be found, no altimeter is spoken at all.
        If PRAlt = 0 Then
            'No local Altimeter setting in Weather Report - get from nearest...
            Dim nearestwithAlt As METAR = FlightData.GetNearestWeatherWithAltimeter(Apt.Position, 100)
            If nearestwithAlt IsNot Nothing Then
                PRAlt = nearestwithAlt.Altimeter
                PRQNH = nearestwithAlt.QNH
                Dim af As Airport = FlightData.GetAirport(nearestwithAlt.ICAO, False, True)
                If af IsNot Nothing Then sb.Append(", Altimeter from nearest station at " & af.SpokenAltimeter & " at " & af.SpokenName & ", ")
            End If
        Else
            ' The spoken value here comes from the airport's SpokenAltimeter, not directly from
            ' the METAR field.
            sb.Append(", Altimeter " + Apt.SpokenAltimeter + ", ")
        End If
        ' Temperature and dew point always come from the local METAR, even when the altimeter came
        ' from another station.
        sb.Append(", Temp / Dewpoint " + GenerateSmallNumberPhonetic(MyWX.Temperature) + " degrees / " + GenerateSmallNumberPhonetic(MyWX.DewPoint) + " degrees, ")
        getWeatherReadback = sb.ToString()

    End Function

    Public Function SpokenTurnToFix(ByVal MagHeading As Single, ByVal MagBearing As Single, Optional ByVal ForceTurnDirection As TurnDirection = TurnDirection.ShortestTurn) As String
        Trace.WriteLine("SpokenTurnToFix()   Hdg=" & MagHeading & "  Brg=" & MagBearing)
        ' An empty direction string falls back to the "Turn To Heading" phrase. That early return
        ' also skips any forced turn direction.
        Dim Turn As String = Geo.TurnToBearingDirectionString(MagHeading, MagBearing)
        If String.IsNullOrEmpty(Turn) Then Return "Turn To Heading " & GenerateHeadingPhonetic(MagBearing)
        ' A forced direction replaces the shortest-turn result. Every value other than TurnLeft
        ' and ShortestTurn is spoken as "right".
        If Not ForceTurnDirection = TurnDirection.ShortestTurn Then
            If ForceTurnDirection = TurnDirection.TurnLeft Then
                Turn = "left"
            Else
                Turn = "right"
            End If
        End If
        Return "turn " + Turn + " towards " + GenerateHeadingPhonetic(MagBearing)
    End Function

    Public Function SpokenDistance(Dist As Single) As String
        ' Rounds to a whole number before speaking, so 12.6 becomes 13. Math.Round sends midpoints
        ' to the even number, so 12.5 becomes 12.
        Return GenerateSmallNumberPhonetic(Math.Round(Dist, 0))
    End Function

    'Get List of All AI Acft on or very near to input runway
    Public Function GetOnRunwayTraffic(Rwy As Runway) As List(Of simAIAcft)
        ' A Nothing runway gives an empty list rather than an error.
        If Rwy Is Nothing Then Return New List(Of simAIAcft)

        ' Keeps the ground aircraft whose OnRunway test passes for this runway, ordered by
        ' ascending RunwayDistance.
        Return (From a In gTrafficGround
                Where a.OnRunway(Rwy)
                Select a).ToList.OrderBy(Function(a) a.RunwayDistance).ToList

    End Function

    Public Function GetNearRunwayTraffic(Rwy As Runway) As List(Of simAIAcft)
        If Rwy Is Nothing Then Return New List(Of simAIAcft)

        ' Same as the on-runway query, but uses the looser NearRunway test.
        Return (From a In gTrafficGround
                Where a.NearRunway(Rwy)
                Select a).ToList.OrderBy(Function(a) a.RunwayDistance).ToList

    End Function

    Public Function SpokenATCControllerType(ByVal Type As ATCControllerType) As String

        SpokenATCControllerType = ""

        ' None gives an empty string.
        If Type = ATCControllerType.None Then Exit Function

        Dim ATCName As String = String.Empty
        ' Several combined facility types share one spoken name; for example, Twr_Apr is spoken as
        ' "Approach". Any type not listed falls back to its enum member name.
        Select Case Type
            Case ATCControllerType.App_Dep, ATCControllerType.Twr_Apr
                ATCName = "Approach"
            Case ATCControllerType.Clr_Gnd
                ATCName = "Ground"
            Case ATCControllerType.Twr_Dep
                ATCName = "Departure"
            Case ATCControllerType.ClearanceDelivery, ATCControllerType.Clr_PreTaxi, ATCControllerType.Remote_ClrDel
                ATCName = "Clearance Delivery"
            Case ATCControllerType.AirportRadarControl
                ATCName = "Radar"
            Case ATCControllerType.RadarControl
                ATCName = "Radar"
            Case ATCControllerType.RadarDirector
                ATCName = "Director"
            Case ATCControllerType.FSS
                ATCName = "FSS"
            Case ATCControllerType.Gnd_Twr, ATCControllerType.Twr_Uni, ATCControllerType.Clr_Twr, ATCControllerType.Info_Twr, ATCControllerType.Twr_FSS, ATCControllerType.Clr_Gnd_Twr
                ATCName = "Tower"
            Case Else
                ATCName = System.Enum.GetName(GetType(ATCControllerType), Type)
        End Select

        Return ATCName

    End Function
    Public Function SpokenCurrentAirportName(Apt As Airport) As String
        'Use Current ATC Airports Control (only during Active ATC control)
        If Apt IsNot Nothing Then Return Apt.SpokenName
        ' With no airport, a Flight Service Station is named instead.
        Return "Flight Service Station"
    End Function

#Region "Runway Phonetics"
    Public Function SpokenDepartureRunway(Apt As Airport) As String
        Dim Rwy As Runway
        ' The IFR runway is used only when a global flight plan exists and is IFR. Otherwise,
        ' including when there is no flight plan, the VFR runway is used.
        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = VFR_IFR.IFR Then
            Rwy = Apt.IFRDepartureRunway
        Else
            Rwy = Apt.VFRDepartureRunway
        End If
        If Rwy IsNot Nothing Then Return Rwy.SpokenName
        Return "Unavailable"
    End Function

    Public Function SpokenArrivalRunway(Apt As Airport) As String
        Dim Rwy As Runway
        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = VFR_IFR.IFR Then
            Rwy = Apt.IFRArrivalRunway
        Else
            Rwy = Apt.VFRArrivalRunway
        End If
        If Rwy IsNot Nothing Then Return Rwy.SpokenName
        Return "Unavailable"
    End Function
#End Region

    Public Function SpokenPhoneticAlphaToLetterString(input As String) As String
        'Input a string containing aviation Phonetic words for letters "Delta Tango Zulu"  and Convert to "Letter String" for speech synth
        If String.IsNullOrEmpty(input) Then Return ""
        Dim sb As New Text.StringBuilder
        ' Splits on single spaces only, so doubled spaces produce empty words that are still
        ' passed to PhoneticToAlpha. The converted pieces are joined with no separator added here.
        Dim words As List(Of String) = input.Split(" "c).ToList
        For Each w In words
            sb.Append(PhoneticToAlpha(w))
        Next
        Return Trim(sb.ToString)
    End Function

    Public Function SpokenICAOCodeToLetters(input As String) As String
        'Input "Kennedy Dulles" or "Delta November Tango" -> returns "K D"  or "D N T"   or mixed "D November T"
        'Checking each word is still phonetic or single letter ?

        If String.IsNullOrEmpty(input) Then Return ""
        Dim sb As New Text.StringBuilder
        Dim words As List(Of String) = input.Split(" "c).ToList
        For Each w In words
            ' The length test uses the trimmed word, so an empty word from doubled spaces has
            ' length 0 and goes through PhoneticToAlpha.
            If w.Trim.Length = 1 Then
                sb.Append(w.Trim)
            Else
                sb.Append(PhoneticToAlpha(w))
            End If
        Next
        Return Trim(sb.ToString)

    End Function

    Public Function AlphaNumToPhonetic(input As String) As String
        'Converts Each Alpha or Numeric to its phonetic equivalent
        Static Phonetics As List(Of String) = New List(Of String) From {"Alfa", "Bravo", "Charlie", "Delta", "Echo", "Foxtrot", "Golf",
            "Hotel", "India", "Juliette", "Kilo", "Lima", "Mike", "November", "Oscar", "Papa", "Quebec", "Romeo", "Sierra",
            "Tango", "Uniform", "Victor", "Whiskey", "X-Ray", "Yankee", "Zulu",
            "ONE", "1", "TWO", "2", "THREE", "3", "FOUR", "4", "FIVE", "5",
            "SIX", "6", "SEVEN", "7", "EIGHT", "8", "NINER", "9", "ZERO", "0"}

        ' Numerics and Phonetics are parallel lists: a character's index in Numerics selects the
        ' word at the same index in Phonetics. Both Static lists are built once and reused on
        ' later calls.
        Static Numerics As List(Of String) = New List(Of String) From {"a", "b", "c", "d", "e", "f", "g",
            "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s",
            "t", "u", "v", "w", "x", "y", "z",
            "1", "1", "2", "2", "3", "3", "4", "4", "5", "5",
            "6", "6", "7", "7", "8", "8", "9", "9", "0", "0"}

        Dim sb As New Text.StringBuilder

        For i = 0 To input.Length - 1
            Dim c As Char = input.ElementAt(i)
            ' Lowercasing makes matching case-insensitive, so "A" and "a" both become "Alfa".
            Dim letter As String = c.ToString.ToLower

            ' Each digit appears twice in Numerics, but IndexOf returns the first match, so only
            ' the spelled-out word is used. For example, "9" is found at index 42, which gives
            ' "NINER". Characters not in the list, such as spaces, are skipped.
            Dim pi = Numerics.IndexOf(letter)
            If pi > -1 Then
                sb.Append(Phonetics(pi) & ", ") 'Pause
            End If

        Next
        ' Trim removes only the final space, so the result ends with a comma; for example, "A1"
        ' gives "Alfa, ONE,".
        Return sb.ToString.Trim
    End Function


End Module
