' Converts spoken phrases into values: small numbers become a Single, altimeter settings become a
' Decimal scaled by the unit system, and gate designations become strings of digits and letters.
' Each function splits its input on single spaces and changes the case of each word before
' matching, so case does not matter. Number and gate conversion build text in a StringBuilder and
' join a tens word to the next digit by position, not by arithmetic. Altimeter and gate conversion
' pass word-to-number work to SpokenNumberToDecimal and SpokenNumberToInteger, and gate letter
' words to SpokenPhoneticAlphaToLetterString.
Imports System.Text

Partial Public Module modGlobalSpeech

    ''' <summary>
    ''' Builds a digit string word by word and then parses it, so digits are joined rather than
    ''' added: "one two three" gives 123, and "twenty five" gives "2" then "5", which is 25. Words
    ''' outside the table, including any decimal-point word, are skipped, so the result has no
    ''' fractional part.
    ''' </summary>
    Public Function SpokenSmallNumberToSingle(ByVal Input As String) As Single

        ' Null or empty input gives 0. Whitespace-only input passes this check, but it yields an
        ' empty digit string, which Val also turns into 0.
        If String.IsNullOrEmpty(Input) Then Return 0.0

        ' Set after a tens word has written only its tens digit, which means a units digit is
        ' still owed; a digit word fills that place and clears the flag.
        Dim WasTeen As Boolean = False

        ' Split on single spaces, so doubled spaces produce empty words; these match no case and
        ' are skipped.
        Dim Words As String() = Input.Trim.Split(" ")

        Dim SB As New StringBuilder

        For Each Word In Words

            Select Case Word.ToUpper
                Case "ZERO", "0"
                    SB.Append("0")
                    WasTeen = False
                Case "ONE", "1"
                    SB.Append("1")
                    WasTeen = False
                Case "TWO", "2"
                    SB.Append("2")
                    WasTeen = False
                Case "THREE", "3"
                    SB.Append("3")
                    WasTeen = False
                Case "FOUR", "4"
                    SB.Append("4")
                    WasTeen = False
                Case "FIVE", "5"
                    SB.Append("5")
                    WasTeen = False
                Case "SIX", "6"
                    SB.Append("6")
                    WasTeen = False
                Case "SEVEN", "7"
                    SB.Append("7")
                    WasTeen = False
                Case "EIGHT", "8"
                    SB.Append("8")
                    WasTeen = False
                Case "NINE", "NINER", "9"
                    SB.Append("9")
                    WasTeen = False
                Case "TEN"
                    ' A ten or teen word right after a tens word cannot fill the units place, so
                    ' the owed zero is written first: "twenty ten" gives "2", "0", "10", which is
                    ' 2010.
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("10")
                Case "ELEVEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("11")
                Case "TWELVE"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("12")
                Case "THIRTEEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("13")
                Case "FOURTEEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("14")
                Case "FIFTEEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("15")
                Case "SIXTEEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("16")
                Case "SEVENTEEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("17")
                Case "EIGHTEEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("18")
                Case "NINETEEN"
                    If WasTeen Then
                        WasTeen = False
                        SB.Append("0")
                    End If
                    SB.Append("19")
                ' Tens words write only the tens digit and leave the units place open for the next
                ' word.
                Case "TWENTY"
                    SB.Append("2")
                    WasTeen = True
                Case "THIRTY"
                    SB.Append("3")
                    WasTeen = True
                Case "FORTY"
                    SB.Append("4")
                    WasTeen = True
                Case "FIFTY"
                    SB.Append("5")
                    WasTeen = True
                Case "SIXTY"
                    SB.Append("6")
                    WasTeen = True
                Case "SEVENTY"
                    SB.Append("7")
                    WasTeen = True
                Case "EIGHTY"
                    SB.Append("8")
                    WasTeen = True
                Case "NINETY"
                    SB.Append("9")
                    WasTeen = True
            End Select
        Next
        ' A tens word with no following digit word still needs its units digit.
        If WasTeen Then SB.Append("0")
        ' Val reads the leading numeric part and returns a Double, which is narrowed to Single;
        ' any conversion failure returns 0.
        Try
            Return CSng(Val(SB.ToString.Trim))
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Under imperial units, moves the decimal point left until at most two whole digits remain:
    ''' 2992 becomes 299.2, then 29.92. Under other units the converted value is returned unchanged.
    ''' </summary>
    Public Function SpokenAltimeterToDecimal(ByVal Input As String) As Decimal

        Dim NumAlt As Decimal = SpokenNumberToDecimal(Input)
        If gUnitsOfMeasure = ImperialMetric.Imperial Then
            Do Until NumAlt <= 99
                NumAlt = NumAlt / 10
            Loop
            ' Values already at or below 99 skip the loop and are not shifted before they pass
            ' through TruncateDecimal(2).
            Return NumAlt.TruncateDecimal(2)
        End If
        Return NumAlt

    End Function
    ''' <summary>
    ''' Number words become digits merged by position, words of two or more characters go through
    ''' phonetic-letter conversion, and single characters are kept as typed.
    ''' </summary>
    Public Function SpokenGateToGateName(ByVal Input As String) As String

        ' Whitespace-only input returns Nothing rather than an empty string.
        If String.IsNullOrEmpty(Input.Trim) Then Return Nothing

        ' Only these words count as numbers, and they are matched against the lowercased word.
        ' Digits typed as text, such as "7", are not in the list and take the letter path.
        Dim GateComponents As List(Of String) = New String() _
            {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine",
            "niner", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen",
            "eighteen", "nineteen", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty",
            "ninety", "hundred", "thousand"}.ToList

        Dim Words As List(Of String) = Input.Trim.Split(" ").ToList
        Dim GateStr As StringBuilder = New StringBuilder
        ' Tracks whether the previous word was "zero", so a zero that was actually spoken is kept
        ' instead of being overwritten by the next number.
        Dim ZeroSpoken As Boolean = False
        For Each Word In Words
            If GateComponents.Contains(Word.ToLower) Then
                Dim NumOut As Integer = SpokenNumberToInteger(Word)
                ' Captured before ZeroSpoken is updated for the current word, so the overwrite
                ' checks below see the previous word.
                Dim AfterZero As Boolean = ZeroSpoken
                ZeroSpoken = (Word.ToLower = "zero")
                ' A trailing zero not spoken as zero gets the next single digit, so 20 then 1 gives "21" rather than
                ' "201". A spoken zero after a trailing zero replaces it with another zero, so 10
                ' then 0 stays "10".
                If NumOut < 10 Then ' 1-9 overwrite a trailing zero
                    If GateStr.Length > 0 Then ' there is something here
                        If GateStr.ToString.Last = "0" AndAlso Not AfterZero Then ' it is a zero - overwrite
                            GateStr.Remove(GateStr.Length - 1, 1) ' remove the last 0
                            GateStr.Append(NumOut) ' replace with number
                            Continue For
                        End If
                    End If
                End If
                ' A two-digit value fills two trailing zeros left by an earlier word, so a string
                ' ending "200" followed by 35 becomes "235".
                If NumOut < 100 Then ' 10-99
                    If GateStr.Length > 1 Then ' there is something here
                        If GateStr.ToString.Substring(GateStr.Length - 2, 2) = "00" AndAlso Not AfterZero Then ' it is a zeros - overwrite
                            GateStr.Remove(GateStr.Length - 2, 2) ' remove the last two
                            GateStr.Append(NumOut) ' replace with number
                            Continue For
                        End If
                    End If
                End If
                ' Appends the full value when there is no trailing zero to fill or when the
                ' previous word was zero.
                GateStr.Append(NumOut)
            Else
                ' Any non-number word breaks a run of zeros.
                ZeroSpoken = False
                ' Multi-character words, including multi-digit text such as "12", go through
                ' phonetic-letter conversion. Single characters, and empty words from doubled
                ' spaces, are appended as they are.
                If Word.Length > 1 Then
                    GateStr.Append(SpokenPhoneticAlphaToLetterString(Word))
                Else
                    GateStr.Append(Word)
                End If
            End If
        Next

        Return GateStr.ToString

    End Function

End Module
