' Turns spoken-word strings into values: single phonetic or number words become characters, and
' phrases for frequency, time, altitude and heading become numbers. The numeric converters clean
' or split the words, pass them to SpokenSmallNumberToSingle or SpokenNumberToInteger, and then
' scale or adjust the result. The members share no state and can be called in any order.
' Frequency, time and altitude return zero on a null or empty input.
Partial Public Module modGlobalSpeech

    ''' <summary>
    ''' Upper-cases one spoken token and maps it to one character: phonetic words and the few listed
    ''' misspellings give letters, number words or digits give digits, and POINT, DECIMAL or DOT
    ''' give a period. An unlisted token leaves ret unassigned, so the function returns Nothing.
    ''' </summary>
    Public Function PhoneticToAlpha(input As String) As String
        Dim ret As String
        Select Case input.ToUpper
            Case "ALFA"
                ret = "A"
            Case "BRAVO", "BRAVA"
                ret = "B"
            Case "CHARLIE"
                ret = "C"
            Case "DELTA"
                ret = "D"
            Case "ECHO"
                ret = "E"
            Case "FOXTROT"
                ret = "F"
            Case "GOLF", "GULF"
                ret = "G"
            Case "HOTEL"
                ret = "H"
            Case "INDIA"
                ret = "I"
            Case "JULIET"
                ret = "J"
            Case "KILO"
                ret = "K"
            Case "LIMA"
                ret = "L"
            Case "MIKE", "MIC"
                ret = "M"
            Case "NOVEMBER", "NOVEM"
                ret = "N"
            Case "OSCAR"
                ret = "O"
            Case "PAPA"
                ret = "P"
            Case "QUEBEC"
                ret = "Q"
            Case "ROMEO"
                ret = "R"
            Case "SIERRA", "SIERA"
                ret = "S"
            Case "TANGO"
                ret = "T"
            Case "UNIFORM"
                ret = "U"
            Case "VICTOR"
                ret = "V"
            Case "WHISKEY"
                ret = "W"
            Case "XRAY"
                ret = "X"
            Case "X-RAY"
                ret = "X"
            Case "X RAY"
                ret = "X"
            Case "YANKEE"
                ret = "Y"
            Case "ZULU", "ZOOLOO"
                ret = "Z"
            Case "ONE", "1"
                ret = "1"
            Case "TWO", "2"
                ret = "2"
            Case "THREE", "3"
                ret = "3"
            Case "FOUR", "4"
                ret = "4"
            Case "FIVE", "5"
                ret = "5"
            Case "SIX", "6"
                ret = "6"
            Case "SEVEN", "7"
                ret = "7"
            Case "EIGHT", "8"
                ret = "8"
            Case "NINE", "NINER", "9"
                ret = "9"
            Case "ZERO", "0"
                ret = "0"
            Case "POINT", "DECIMAL", "DOT"
                ret = "."
        End Select

        Return ret

    End Function

    ''' <summary>
    ''' When ThreeDecimalPlaces is set, a result whose text is six characters long and ends in 2 or
    ''' 7 gets a 5 appended, so 121.72 becomes 121.725. Other lengths and endings pass through
    ''' unchanged.
    ''' </summary>
    Public Function SpokenFreqToSingle(input As String, ThreeDecimalPlaces As Boolean) As Single
        If String.IsNullOrEmpty(input) Then Return 0

        Dim Freq As Single
        Dim tempSingle As Single

        tempSingle = SpokenSmallNumberToSingle(input)

        If tempSingle.ToString.Length = 6 Then
            If ThreeDecimalPlaces = True Then
                If tempSingle.ToString.Last = "2" OrElse tempSingle.ToString.Last = "7" Then
                    ' Val parses the extended text as a Double, which is then narrowed to Single.
                    Freq = Val(tempSingle.ToString & "5")
                Else
                    Freq = tempSingle
                End If
            Else
                Freq = tempSingle
            End If
        Else
            Freq = tempSingle
        End If

        Return Freq
    End Function
    ''' <summary>
    ''' Reads hours, then minutes. TWENTY followed by ONE to FOUR is joined into one hour word;
    ''' otherwise the first word alone is the hour. For "TWENTY THREE FOUR FIVE", the hours come
    ''' from "TWENTY-THREE" and the minutes from "FOUR-FIVE-".
    ''' </summary>
    Public Function SpokenTimeToTimeSpan(input As String) As TimeSpan
        If String.IsNullOrEmpty(input) Then Return New TimeSpan(0)

        Dim Hrs As Integer
        Dim Mins As Integer
        Dim loopstartindex As Integer

        Dim words As String() = input.ToUpper.Replace("ZULU", "").Replace(HoursSingleLetter, "").Split(" "c)
        If words(0).ToUpper = "TWENTY" AndAlso {"ONE", "TWO", "THREE", "FOUR"}.Contains(words(1).ToUpper) Then
            Hrs = SpokenNumberToInteger(words(0) & "-" & words(1))
            loopstartindex = 2
        Else
            Hrs = SpokenNumberToInteger(words(0))
            loopstartindex = 1
        End If

        Dim Remainder As String = ""
        Dim o As Integer = 0
        ' At most two words after the hours feed the minutes, each followed by a hyphen. Extra
        ' words are ignored, and if no words remain, Remainder stays empty.
        For i As Integer = loopstartindex To words.Count - 1
            Remainder &= words(i) & "-"
            o += 1
            If o = 2 Then Exit For
        Next

        Mins = SpokenNumberToInteger(Remainder)

        Return New TimeSpan(Hrs, Mins, 0)
    End Function
    Public Function SpokenAltitudeToInteger(input As String) As Integer
        If String.IsNullOrEmpty(input) Then Return 0
        ' A numeric input is returned through an implicit conversion to Integer, without any
        ' scaling.
        If IsNumeric(input) Then Return input

        Dim tempString As String = input
        ' Strips the scale and unit words so that only the digit words reach
        ' SpokenNumberToInteger.
        tempString = tempString.ToUpper.Replace(Hundred, "").Replace(CruiseLevel, "").Replace(Feet, "").Replace(Thousand, "")

        ' The scale check reads the original input, because tempString has these words removed.
        ' Thousands alone ("one two thousand") scale by 1000; with hundreds ("one two thousand
        ' five hundred" gives the digits 125) either word scales by 100.
        If input.ToUpper.Contains(Thousand) AndAlso Not input.ToUpper.Contains(Hundred) Then
            Return SpokenNumberToInteger(tempString) * 1000
        ElseIf input.ToUpper.Contains(Hundred) OrElse input.ToUpper.Contains(Thousand) Then
            Return SpokenNumberToInteger(tempString) * 100
        Else
            Return SpokenNumberToInteger(tempString)
        End If

    End Function
    ''' <summary>
    ''' The Single from SpokenSmallNumberToSingle is implicitly converted to Integer, which rounds
    ''' to the nearest whole number with ties going to even.
    ''' </summary>
    Public Function SpokenHeadingToInteger(HdgString As String) As Integer
        Return SpokenSmallNumberToSingle(HdgString)

    End Function

End Module
