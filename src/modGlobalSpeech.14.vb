' Missing pieces of the controllers' code, written from their callers (see ATCFlt, Controller.52 for the core).
Partial Public Module modGlobalSpeech

    Public Const BaseID As String = " base id "

    Public Const ClearedAcross As String = "ClearedAcross"

    Public Const CruiseLevel As String = "CruiseLevel"

    Public Const Currentculture As String = "Currentculture"

    Public Const Feet As String = "Feet"

    Public Class FlightType
        Public Const IFR As String = "IFR"
    End Class

    Public Class Gen_Enum
        Public Const Radio_Channel As String = "Radio_Channel"
    End Class

    Public Const HoursSingleLetter As String = "HoursSingleLetter"

    Public Const Hundred As String = "Hundred"

    Public Class ImperialMetric
        Public Const Imperial As String = "Imperial"
    End Class

    Public Function MetarNumber(p1 As Object) As String
        Return " metar number"
    End Function

    Public Sub NormalizeSpeech(p1 As Object)
    End Sub

    Public Class SpeechRecogOptionsForm
        Public Const gPlaySpeechToneKey As String = "gPlaySpeechToneKey"
        Public Const gSpeechRecognizedToneFileKey As String = "gSpeechRecognizedToneFileKey"
        Public Const gSpeechRecognizedToneVolumeKey As String = "gSpeechRecognizedToneVolumeKey"
        Public Const gToneFileDir As String = "gToneFileDir"
    End Class

    Public Class SpeechSynthesisForm
        Public Const gPlayComRadioSwapToneKey As String = "gPlayComRadioSwapToneKey"
        Public Const gRadioSwapToneFileKey As String = "gRadioSwapToneFileKey"
        Public Const gToneFileDir As String = "gToneFileDir"
    End Class

    Public Function SpokenNumberToDecimal(p1 As Object) As Decimal
        Return " spoken number to decimal"
    End Function

    Public Function SpokenNumberToInteger(p1 As String) As Integer
        Return " spoken number to integer"
    End Function

    Public Function SpokenRunwayFromRunwayName(p1 As Object) As String
        Return " spoken runway from runway name"
    End Function

    Public Sub StopAPAtis()
    End Sub

    Public Sub StopATIS()
    End Sub

    Public Const TelID As String = " tel id "

    Public Const Thousand As String = "Thousand"

    Public Class VFR_IFR
        Public Const IFR As String = "IFR"
    End Class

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

    Public Sub ca7f22c9239ea4b514b59443700170819()
    End Sub

    Public Function cc0e4b1adf55c61698b4fcb23d79944cb() As String
        Return " cc0e4b1adf55c61698b4fcb23d79944cb"
    End Function

    Public Function cc2d290355732db1c50a5b841f5a425bb() As String
        Return " cc2d290355732db1c50a5b841f5a425bb"
    End Function

    ' TODO addressof ccb570bf587200f0efe0cd0f922ab6a2d

    Public Const gAPP_Notation As String = "gAPP_Notation"

    Public Const gATCCommsGramName As String = "gATCCommsGramName"

    Public Const gATIS_Phrase As String = "gATIS_Phrase"

    Public Const gAllSquelchRadioSwapToneFileName As String = "gAllSquelchRadioSwapToneFileName"

    Public Const gAppFreq_Phrase As String = "gAppFreq_Phrase"

    Public Const gApproachTransitionRule As String = "gApproachTransitionRule"

    Public Const gArrFreq_Phrase As String = "gArrFreq_Phrase"

    Public Const gArrivalFrequencyRule As String = "gArrivalFrequencyRule"

    Public Const gArrivalTransitionRule As String = "gArrivalTransitionRule"

    Public Const gCLR_Phrase As String = "gCLR_Phrase"

    Public Const gCPTSquawkThisCodePhrase As String = "gCPTSquawkThisCodePhrase"

    Public Const gCPTXfrControlSquawkPhrase As String = "gCPTXfrControlSquawkPhrase"

    Public Const gCTR_Phrase As String = "gCTR_Phrase"

    Public Const gDEL_Phrase As String = "gDEL_Phrase"

    Public Const gDepFreq_Phrase As String = "gDepFreq_Phrase"

    Public Const gDepartureNameRule As String = "gDepartureNameRule"

    Public Const gDepartureTransitionRule As String = "gDepartureTransitionRule"

    Public Const gFSS_Phrase As String = "gFSS_Phrase"

    Public Const gGND_Phrase As String = "gGND_Phrase"

    Public Const gNewGrammarPhrase As String = "gNewGrammarPhrase"

    Public Const gNoApproachTransitionResponse As String = "gNoApproachTransitionResponse"

    Public Const gNoSIDResponse As String = "gNoSIDResponse"

    Public Const gNoSIDTransitionResponse As String = "gNoSIDTransitionResponse"

    Public Const gNoSTARResponse As String = "gNoSTARResponse"

    Public Const gNoSTARTransitionResponse As String = "gNoSTARTransitionResponse"

    Public Const gP2AComStation As String = "gP2AComStation"

    Public Const gP2AStationID As String = "gP2AStationID"

    Public Const gRMP_Phrase As String = "gRMP_Phrase"

    Public Const gSquawkThisCode As String = "gSquawkThisCode"

    Public Const gTWR_Phrase As String = "gTWR_Phrase"

    Public Const gTchDn_Phrase As String = "gTchDn_Phrase"

    Public Const gTurnThisHeadingPhrase As String = "gTurnThisHeadingPhrase"

    Public Const gUnicom_Phrase As String = "gUnicom_Phrase"

    Public Const gUserNamesRule As String = "gUserNamesRule"

End Module
