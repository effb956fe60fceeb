' Constants and helpers that the controllers' code calls (see ATCFlt, Controller.PilotCallDispatch for the core).
Partial Public Module modGlobalSpeech

    Public Const BaseID As String = "Chatter_"

    Public Const ClearedAcross As String = "ClearedAcross"

    Public Const CruiseLevel As String = "FLIGHT LEVEL"

    ''' <summary>Culture of the speech recognizer the pilot grammar needs, lowercase.</summary>
    Public Const Currentculture As String = "en-us"

    Public Const Feet As String = "FEET"

    ''' <summary>Flight rules under the name some callers use; same numbers as FlightPlanType.</summary>
    Public Enum FlightType
        IFR = FlightPlanType.IFR
        VFR = FlightPlanType.VFR
    End Enum

    Public Class Gen_Enum
        ''' <summary>COM radio numbers as simRadioStack.ActiveComChannel holds them.</summary>
        Public Enum Radio_Channel
            COM1 = 1
            COM2 = 2
        End Enum
    End Class

    Public Class GlobalSpeech
        Public Const ATIS As String = "atis"
        Public Const ICAO As String = "airport"
        Public Const SQUAWK As String = "squawk"
        Public Const SQUAWK_CODE As String = "squawk"
    End Class

    Public Const HoursSingleLetter As String = "Z"

    ' Words of a spoken altitude.
    Public Const Hundred As String = "HUNDRED"

    Public Enum ImperialMetric
        Imperial = InternationalUnitValue.US
        Metric = InternationalUnitValue.Metric
    End Enum

    ''' <summary>A METAR temperature as spoken: -5 gives "minus five", 15 gives "one five".</summary>
    Public Function MetarNumber(Value As Object) As String
        Dim v As Integer = CInt(Value)
        Return If(v < 0, "minus ", "") & GenerateSmallNumberPhonetic(Math.Abs(v)).Trim
    End Function

    ''' <summary>
    ''' Tidies a transmission before it is merged behind the call sign (ProcessNextInSpeechQueue):
    ''' single spaces, no leading or trailing blanks, and without the call sign it starts with,
    ''' which the merged call already has.
    ''' </summary>
    Public Sub NormalizeSpeech(ByRef Speech As String)
        If Speech Is Nothing Then Speech = "" : Return
        Speech = String.Join(" ", Speech.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
        Dim cs As String = gATCListener?.ATCController?.ATC?.PreferredSpokenUserCallSign
        If Not String.IsNullOrEmpty(cs) AndAlso Speech.StartsWith(cs) Then Speech = Speech.Substring(cs.Length)
    End Sub

    ''' <summary>Setting keys and folder of the speech-recognition tone options.</summary>
    Public Class SpeechRecogOptionsForm
        Public Const gPlaySpeechToneKey As String = "PlaySpeechTone"
        Public Const gSpeechRecognizedToneFileKey As String = "SpeechRecognizedToneFile"
        Public Const gSpeechRecognizedToneVolumeKey As String = "SpeechRecognizedToneVolume"
        Public Const gToneFileDir As String = "Windows\Media\"
    End Class

    ''' <summary>Subject keys of the pilot grammar (Data/PilotGrammar.grxml) under their long names.</summary>
    Public Class SpeechSubjects
        Public Const Altitude As String = PhraseSubject.Altitude
        Public Const FlightLevel As String = PhraseSubject.FlightLevel
        Public Const STARName As String = "star_name"
        Public Const ATCControllerType As String = "controller_type"
        Public Const ATCClimbToCruiseClearanceGiven As String = "climb_to_cruise"
    End Class

    ''' <summary>Setting keys and folder of the radio-swap tone options.</summary>
    Public Class SpeechSynthesisForm
        Public Const gPlayComRadioSwapToneKey As String = "PlayComRadioSwapTone"
        Public Const gRadioSwapToneFileKey As String = "RadioSwapToneFile"
        Public Const gToneFileDir As String = "Windows\Media\"
    End Class

    ''' <summary>A spoken number with a decimal point: "two niner point niner two" gives 29.92.</summary>
    Public Function SpokenNumberToDecimal(Spoken As Object) As Decimal
        Dim s As String = If(Spoken Is Nothing, "", Spoken.ToString.ToUpper.Replace("DECIMAL", "POINT"))
        Dim parts() As String = s.Split(New String() {"POINT"}, StringSplitOptions.None)
        Dim whole As Integer = SpokenNumberToInteger(parts(0))
        If parts.Length < 2 Then Return whole
        Dim fracWords As String = parts(1).Trim
        Dim frac As Integer = SpokenNumberToInteger(fracWords)
        Dim digits As Integer = fracWords.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Length
        If digits = 0 Then Return whole
        Return whole + CDec(frac / Math.Pow(10, digits))
    End Function

    ''' <summary>
    ''' A spoken number as an integer: digit words are read one by one ("one two zero" gives 120),
    ''' tens and teens add up ("twenty-five" gives 25), numerals pass through. "" or no number gives 0.
    ''' </summary>
    Public Function SpokenNumberToInteger(Spoken As String) As Integer
        If String.IsNullOrEmpty(Spoken) Then Return 0
        Dim digitWords As String() = {"ZERO", "ONE", "TWO", "THREE", "FOUR", "FIVE", "SIX", "SEVEN", "EIGHT", "NINE"}
        Dim teens As String() = {"TEN", "ELEVEN", "TWELVE", "THIRTEEN", "FOURTEEN", "FIFTEEN", "SIXTEEN", "SEVENTEEN", "EIGHTEEN", "NINETEEN"}
        Dim tens As String() = {"", "", "TWENTY", "THIRTY", "FORTY", "FIFTY", "SIXTY", "SEVENTY", "EIGHTY", "NINETY"}
        Dim sb As New Text.StringBuilder
        Dim pendingTens As Integer = -1
        For Each w As String In Spoken.ToUpper.Replace("-", " ").Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            If w = "NINER" Then w = "NINE"
            If w = "TREE" Then w = "THREE"
            If w = "FIFE" Then w = "FIVE"
            Dim d As Integer = Array.IndexOf(digitWords, w)
            If pendingTens >= 0 AndAlso d > 0 Then
                sb.Append((pendingTens + d).ToString) : pendingTens = -1 : Continue For
            ElseIf pendingTens >= 0 Then
                sb.Append(pendingTens.ToString) : pendingTens = -1
            End If
            If d >= 0 Then
                sb.Append(d.ToString)
            ElseIf Array.IndexOf(teens, w) >= 0 Then
                sb.Append((10 + Array.IndexOf(teens, w)).ToString)
            ElseIf Array.IndexOf(tens, w) >= 2 Then
                pendingTens = Array.IndexOf(tens, w) * 10
            ElseIf w = "HUNDRED" Then
                sb.Append("00")
            ElseIf w = "THOUSAND" Then
                sb.Append("000")
            ElseIf IsNumeric(w) Then
                sb.Append(w)
            End If
        Next
        If pendingTens >= 0 Then sb.Append(pendingTens.ToString)
        Dim r As Integer
        If Integer.TryParse(sb.ToString, r) Then Return r
        Return 0
    End Function

    ''' <summary>A runway name as spoken: "27L" gives "two seven left", "09" gives "zero niner".</summary>
    Public Function SpokenRunwayFromRunwayName(RunwayName As Object) As String
        Dim name As String = If(RunwayName Is Nothing, "", RunwayName.ToString.ToUpper.Trim)
        If name = "" Then Return ""
        Dim sb As New Text.StringBuilder
        For Each ch As Char In name
            If Char.IsDigit(ch) Then
                sb.Append(GeneratePhonetic(ch.ToString).Trim.ToLower & " ")
            ElseIf ch = "L"c Then
                sb.Append("left ")
            ElseIf ch = "R"c Then
                sb.Append("right ")
            ElseIf ch = "C"c Then
                sb.Append("center ")
            End If
        Next
        Return sb.ToString.Trim
    End Function

    ''' <summary>
    ''' A spoken runway ("two seven left", "runway one four right") as a runway name ("27L", "14R").
    ''' Names are always two digits as the airport data holds them ("nine" gives 09), with or without
    ''' Padded.
    ''' </summary>
    Public Function SpokenRunwayToRunwayName(Spoken As String, Optional Padded As Boolean = True) As String
        If String.IsNullOrEmpty(Spoken) Then Return ""
        Dim words As New List(Of String)(Spoken.ToUpper.Replace("RUNWAY", " ").Replace("-", " ").Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries))
        Dim side As String = ""
        Dim digits As New Text.StringBuilder
        For Each w As String In words
            Select Case w
                Case "LEFT", "L" : side = "L"
                Case "RIGHT", "R" : side = "R"
                Case "CENTER", "CENTRE", "C" : side = "C"
                Case Else
                    Dim n As Integer = SpokenNumberToInteger(w)
                    If n > 0 OrElse w = "ZERO" OrElse w = "0" Then digits.Append(n.ToString)
            End Select
        Next
        Dim num As Integer
        If Not Integer.TryParse(digits.ToString, num) OrElse num < 1 OrElse num > 36 Then Return ""
        Return num.ToString("00") & side
    End Function

    ''' <summary>Stops the recorded airport ATIS being played.</summary>
    Public Sub StopAPAtis()
        cAPAtisPlaying = False
        StopPlayChatter()
    End Sub

    ''' <summary>Stops the ATIS broadcast being read.</summary>
    Public Sub StopATIS()
        ATISStopSpeak = True
        cATISPlaying = False
        StopSpeakingPhrase()
    End Sub

    ' Setting keys of the chatter messages are BaseID & number & TelID.
    Public Const TelID As String = "_Tel"

    Public Const Thousand As String = "THOUSAND"

    Public Enum VFR_IFR
        IFR = FlightPlanType.IFR
        VFR = FlightPlanType.VFR
    End Enum

    Public Const _ATCATISAVRate As String = "_ATCATISAVRate"

    Public Const _ATCATISAVVoice As String = "_ATCATISAVVoice"

    Public Const _ATCAppAVRate As String = "_ATCAppAVRate"

    Public Const _ATCAppAVVoice As String = "_ATCAppAVVoice"

    Public Const _ATCClnAVRate As String = "_ATCClnAVRate"

    Public Const _ATCClnAVVoice As String = "_ATCClnAVVoice"

    Public Const _ATCCt1AVRate As String = "_ATCCt1AVRate"

    Public Const _ATCCt1AVVoice As String = "_ATCCt1AVVoice"

    Public Const _ATCCt2AVRate As String = "_ATCCt2AVRate"

    Public Const _ATCCt2AVVoice As String = "_ATCCt2AVVoice"

    Public Const _ATCCt3AVRate As String = "_ATCCt3AVRate"

    Public Const _ATCCt3AVVoice As String = "_ATCCt3AVVoice"

    Public Const _ATCCt4AVRate As String = "_ATCCt4AVRate"

    Public Const _ATCCt4AVVoice As String = "_ATCCt4AVVoice"

    Public Const _ATCDepAVRate As String = "_ATCDepAVRate"

    Public Const _ATCDepAVVoice As String = "_ATCDepAVVoice"

    Public Const _ATCDestATISAVVoice As String = "_ATCDestATISAVVoice"

    Public Const _ATCDestGndAVRate As String = "_ATCDestGndAVRate"

    Public Const _ATCDestGndAVVoice As String = "_ATCDestGndAVVoice"

    Public Const _ATCDestTwrAVRate As String = "_ATCDestTwrAVRate"

    Public Const _ATCDestTwrAVVoice As String = "_ATCDestTwrAVVoice"

    Public Const _ATCFSSAVRate As String = "_ATCFSSAVRate"

    Public Const _ATCFSSAVVoice As String = "_ATCFSSAVVoice"

    Public Const _ATCGndAVRate As String = "_ATCGndAVRate"

    Public Const _ATCGndAVVoice As String = "_ATCGndAVVoice"

    Public Const _ATCTwrAVRate As String = "_ATCTwrAVRate"

    Public Const _ATCTwrAVVoice As String = "_ATCTwrAVVoice"

    Public Const _ATCUnicomAVRate As String = "_ATCUnicomAVRate"

    Public Const _ATCUnicomAVVoice As String = "_ATCUnicomAVVoice"

    Public Const _PhraseBalloon_Command As String = "_PhraseBalloon_Command"

    Public Const gAPP_Notation As String = "approach"

    ''' <summary>Name of the loaded pilot grammar; ATCListener looks it up by the literal "ATCComms".</summary>
    Public Const gATCCommsGramName As String = "ATCComms"

    Public Const gATIS_Phrase As String = "information"

    Public gAllSquelchRadioSwapToneFileName As String = ""

    Public Const gAppFreq_Phrase As String = "approach frequency"

    Public Const gApproachTransitionRule As String = "ApproachTransition"

    ' Words of a frequency handoff, as the controllers say them.
    Public Const gArrFreq_Phrase As String = "arrival frequency"

    Public Const gArrivalFrequencyRule As String = "ArrivalName"

    Public Const gArrivalTransitionRule As String = "ArrivalTransition"

    Public Const gCLR_Phrase As String = "clearance"

    Public Const gCPTSquawkThisCodePhrase As String = "squawking"

    Public Const gCPTXfrControlSquawkPhrase As String = "squawk"

    Public Const gCTR_Phrase As String = "center"

    Public Const gDEL_Phrase As String = "delivery"

    Public Const gDepFreq_Phrase As String = "departure"

    Public Const gDepartureNameRule As String = "DepartureName"

    Public Const gDepartureTransitionRule As String = "DepartureTransition"

    Public Const gFSS_Phrase As String = "radio"

    Public Const gGND_Phrase As String = "ground"

    Public Const gNewGrammarPhrase As String = "Speech recognition updated for the new route."

    Public Const gNoApproachTransitionResponse As String = "no approach transition"

    Public Const gNoSIDResponse As String = "no departure procedure"

    Public Const gNoSIDTransitionResponse As String = "no departure transition"

    Public Const gNoSTARResponse As String = "no arrival procedure"

    Public Const gNoSTARTransitionResponse As String = "no arrival transition"

    ' Markers in suggested phrases that are not spoken.
    Public Const gP2AComStation As String = "<station>"

    Public Const gP2AStationID As String = "<stationid>"

    Public Const gRMP_Phrase As String = "ramp"

    Public Const gSquawkThisCode As String = "squawk"

    Public Const gTWR_Phrase As String = "tower"

    Public Const gTchDn_Phrase As String = "after landing"

    Public Const gTurnThisHeadingPhrase As String = "turn heading"

    Public Const gUnicom_Phrase As String = "unicom"

    ' Rule ids of the pilot grammar that ATCListener replaces at run time.
    Public Const gUserNamesRule As String = "UserNames"

    ''' <summary>
    ''' Sets the destination airport up for the arrival (runway, approach) without blocking the
    ''' caller; True when the set-up succeeded.
    ''' </summary>
    Public Function SetUpArrivalAirportAsync(Apt As Airport, Plan As FltPlan, Force As Boolean, Quiet As Boolean, Reason As String, QuietSetup As Boolean, Msg As String) As Task(Of Boolean)
        Return Task.Run(Function()
                            If Apt Is Nothing OrElse Plan Is Nothing Then Return False
                            Try
                                Return Apt.SetUpForArrival(Plan, Force, Quiet, "", True, Nothing)
                            Catch ex As Exception
                                Trace.WriteLine("SetUpArrivalAirportAsync: " & ex.Message)
                                Return False
                            End Try
                        End Function)
    End Function

    ''' <summary>The value cut (not rounded) to the given number of decimals: 29.928 with 2 gives 29.92.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function TruncateDecimal(Value As Decimal, Places As Integer) As Decimal
        Dim f As Decimal = CDec(Math.Pow(10, Places))
        Return Math.Truncate(Value * f) / f
    End Function

End Module
