' Turns an ATC speech template into sample speech by replacing each placeholder token with a fixed
' example phrase or a value taken from the form and the flight state. mutateGrammarSpeechForATGOV
' scans the template word by word and substitutes per token. It then blanks the HISTORY
' traffic-control tokens, prefixes a bookmark element and makes sure the speech display name
' appears. ReplaceToken handles short tokens that also occur inside longer tokens, so those longer
' tokens survive for their own cases. The form's controller list, gATCFlightPlan and gAcft are
' only read.
Option Strict Off
Option Explicit On

Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders
Imports System.Xml.XPath

Imports System.Speech.Synthesis
Imports System.Xml.Serialization
Imports System.ServiceModel
Imports System.Speech.Recognition
Imports System.Text.RegularExpressions

Partial Public Class frmGrammarMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the template with tokens substituted, a bookmark prefix and the display name.
    ''' Unrecognised words pass through unchanged.
    ''' </summary>
    Private Function mutateGrammarSpeechForATGOV(ByVal sAtcSpeech As String) As String
        Dim WordsATCSelectedAcftReplace() As String = sAtcSpeech.Split(" "c)
        Dim result As String
        ' Consecutive spaces in the template produce empty entries from Split, and this filter
        ' drops them. Words iterates the array split from the original text, so the replacements
        ' inside the loop never change which words are visited.
        Dim Words As IEnumerable(Of String) = WordsATCSelectedAcftReplace.Where(Function(w) w <> "")
        Dim strDisplayName As String = GetSpeechDisplayName()

        For Each Word As String In Words

            ' A case fires only when a token is its own space-separated word; "ACFT," with a
            ' trailing comma matches nothing here. Once fired, a case replaces every occurrence in
            ' the text, so a repeated token is simply a no-op the second time.
            Select Case Word

                Case Is = "__"
                    sAtcSpeech = sAtcSpeech.Replace("__", strDisplayName)
                ' ReplaceToken is needed because a plain Replace would also rewrite the ACFT
                ' inside HISTORY.TRAFFICCONTROL.ACFT1 before the blanking step below.
                Case Is = "ACFT"
                    sAtcSpeech = ReplaceToken(sAtcSpeech, "ACFT", "Cessna")
                Case Is = "DEPARTURE.CLEARANCENUMBER"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.CLEARANCENUMBER", "three")
                Case "AIRBORNE_SHORT_NBR"
                    sAtcSpeech = sAtcSpeech.Replace("AIRBORNE_SHORT_NBR", "one two three")
                Case "ATC_TYPE"
                    If Not cbControllerNames.SelectedItem Is Nothing Then
                        Dim ATCControllerTypeselected As String = SpokenATCControllerType(CType(cbControllerNames.SelectedItem, ATCControllerType))
                        ' An "Unknown" controller type is spoken as "aircraft", the same word used
                        ' when no controller is selected.
                        If ATCControllerTypeselected = "Unknown" Then
                            ATCControllerTypeselected = "aircraft"
                        End If
                        sAtcSpeech = sAtcSpeech.Replace("ATC_TYPE", ATCControllerTypeselected)
                    Else
                        sAtcSpeech = sAtcSpeech.Replace("ATC_TYPE", "aircraft")
                    End If
                Case "DEPARTURE.AIRPORT.NAME"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.AIRPORT.NAME", "Springfield")
                Case "DEPARTURE.AIRPORT.SAFENAME"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.AIRPORT.SAFENAME", "Springfield International")
                Case "DEPARTURE.RUNWAY"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.RUNWAY", "runway two seven")
                Case "DEPARTURE.SID"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.SID", "the standard departure")
                Case "DEPARTURE.FREQUENCY"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.FREQUENCY", "one two four point five")
                Case "DEPARTURE.SQUAWK"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.SQUAWK", "four five two one")
                Case "DEPARTURE.ATIS"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.ATIS", "information alpha")
                Case Is = "DEPARTURE.LAND_UNIT.STATION_NAME"
                    sAtcSpeech = sAtcSpeech.Replace("DEPARTURE.LAND_UNIT.STATION_NAME", "Springfield ground")
                Case "APRONS.CURRENT"
                    sAtcSpeech = sAtcSpeech.Replace("APRONS.CURRENT", "apron one")
                Case "ADJACENT.RUNWAY"
                    sAtcSpeech = sAtcSpeech.Replace("ADJACENT.RUNWAY", "runway two seven left")
                Case "ARRIVAL.AIRPORT.NAME"
                    ' If the flight plan, the aircraft or the destination is missing, the token is
                    ' left in the output as literal text.
                    If Not gATCFlightPlan Is Nothing AndAlso Not gAcft Is Nothing AndAlso Not gATCFlightPlan.DestinationAirport Is Nothing Then sAtcSpeech = sAtcSpeech.Replace("ARRIVAL.AIRPORT.NAME", "Shelbyville")
                Case "ARRIVAL.AIRPORT.SAFENAME"
                    If Not gATCFlightPlan Is Nothing AndAlso Not gAcft Is Nothing AndAlso Not gATCFlightPlan.DestinationAirport Is Nothing Then sAtcSpeech = sAtcSpeech.Replace("ARRIVAL.AIRPORT.SAFENAME", "Shelbyville Regional")
                Case "ARRIVAL.RUNWAY"
                    sAtcSpeech = sAtcSpeech.Replace("ARRIVAL.RUNWAY", "runway one eight")
                Case "ARRIVAL.STAR"
                    sAtcSpeech = sAtcSpeech.Replace("ARRIVAL.STAR", "the standard arrival")
                Case "ARRIVAL.FREQUENCY"
                    sAtcSpeech = sAtcSpeech.Replace("ARRIVAL.FREQUENCY", "one one nine point one")
                Case "ARRIVAL.ATIS"
                    sAtcSpeech = sAtcSpeech.Replace("ARRIVAL.ATIS", "information bravo")
                Case "ARRIVAL.LAND_UNIT.STATION_NAME"
                    sAtcSpeech = sAtcSpeech.Replace("ARRIVAL.LAND_UNIT.STATION_NAME", "Shelbyville approach")
                Case "ALT_FLIGHT_LEVEL"
                    If Not gATCFlightPlan Is Nothing Then
                        ' The cruise altitude and 18000 are handed to GenerateAltitudePhonetic;
                        ' with no flight plan a fixed altitude is used instead.
                        sAtcSpeech = sAtcSpeech.Replace("ALT_FLIGHT_LEVEL", GenerateAltitudePhonetic(gATCFlightPlan.CruiseAltitude, 18000))
                    Else
                        sAtcSpeech = sAtcSpeech.Replace("ALT_FLIGHT_LEVEL", "7000 feet")
                    End If
                Case "AIRBORNE_LONG_NBR"
                    sAtcSpeech = sAtcSpeech.Replace("AIRBORNE_LONG_NBR", "one two three four")
                Case "HEADING"
                    sAtcSpeech = sAtcSpeech.Replace("HEADING", "heading two seven zero")
                Case "SPEED"
                    sAtcSpeech = sAtcSpeech.Replace("SPEED", "two five zero knots")
                Case "TIME_ZULU"
                    ' TimeSpan.ToString gives text such as "14:05:09.1234567", and that text is
                    ' what GenerateTimePhonetic receives.
                    sAtcSpeech = sAtcSpeech.Replace("TIME_ZULU", GenerateTimePhonetic(Now.ToUniversalTime.TimeOfDay.ToString, True))
                Case "WIND"
                    ' WIND and QNH go through ReplaceToken so that WIND.CURRENT and QNH.CURRENT
                    ' stay intact; those longer tokens are handled by their own plain-Replace
                    ' cases.
                    sAtcSpeech = ReplaceToken(sAtcSpeech, "WIND", "wind calm")
                Case "QNH"
                    sAtcSpeech = ReplaceToken(sAtcSpeech, "QNH", "altimeter two niner niner two")
                Case "WIND.CURRENT"
                    sAtcSpeech = sAtcSpeech.Replace("WIND.CURRENT", "wind calm")
                Case "QNH.CURRENT"
                    sAtcSpeech = sAtcSpeech.Replace("QNH.CURRENT", "altimeter two niner niner two")
                Case "TAXI.ROUTE"
                    sAtcSpeech = sAtcSpeech.Replace("TAXI.ROUTE", "via alpha")
                Case "HOLD_SHORT"
                    sAtcSpeech = sAtcSpeech.Replace("HOLD_SHORT", "hold short")
                Case "TURN_DIR"
                    ' For example, "TURN_DIR then TURN_DIR_R" becomes "left then TURN_DIR_R", and
                    ' the later TURN_DIR_R word then becomes "right". A plain Replace here would
                    ' give "left then left_R".
                    sAtcSpeech = ReplaceToken(sAtcSpeech, "TURN_DIR", "left")
                Case "SIDE"
                    sAtcSpeech = ReplaceToken(sAtcSpeech, "SIDE", "left side")
                Case "TURN_DIR_R"
                    sAtcSpeech = sAtcSpeech.Replace("TURN_DIR_R", "right")
                Case "SIDE_R"
                    sAtcSpeech = sAtcSpeech.Replace("SIDE_R", "right side")
                Case "TRAFFIC"
                    sAtcSpeech = ReplaceToken(sAtcSpeech, "TRAFFIC", "traffic two o'clock")
                Case "POSITION"
                    sAtcSpeech = sAtcSpeech.Replace("POSITION", "five miles final")
                Case "NEXT.FIX"
                    sAtcSpeech = sAtcSpeech.Replace("NEXT.FIX", "direct to the next fix")
                Case "NEXT.FREQUENCY"
                    sAtcSpeech = sAtcSpeech.Replace("NEXT.FREQUENCY", "one two one point niner")
                Case "CONTACT"
                    sAtcSpeech = sAtcSpeech.Replace("CONTACT", "contact")
                Case "ATC_CALLSIGN"
                    sAtcSpeech = sAtcSpeech.Replace("ATC_CALLSIGN", "Springfield tower")

            End Select
        Next

        ' The ACFT1 token is blanked before the shorter CALLSIGN forms. Each token becomes a
        ' single space, which can leave double spaces in the text.
        sAtcSpeech = sAtcSpeech.Replace("HISTORY.TRAFFICCONTROL.ACFT1", " ").Replace("HISTORY.TRAFFICCONTROL.ACFT.CALLSIGN", " ").Replace("HISTORY.TRAFFICCONTROL.CALLSIGN", " ")

        result = ""

        ' The bookmark name is chosen from the text after substitution, so a template containing
        ' CurrentAcftCallsign is marked with that name.
        If sAtcSpeech.Contains("CurrentAcftCallsign") Then
            result = "<bookmark mark=""CurrentAcftCallsign""/>" & sAtcSpeech
        Else
            result = "<bookmark mark=""HISTORY.TRAFFICCONTROL.ACFT1""/>" & sAtcSpeech
        End If

        ' This check runs on the prefixed result, and the display name is appended only when it is
        ' absent. Templates that used "__" therefore do not repeat it.
        If result.Contains(strDisplayName) Then
            Return result
        Else
            Return result & " " & strDisplayName
        End If
    End Function

    ''' <summary>
    ''' Replaces whole-token occurrences only. A match cannot be preceded by a word character or a
    ''' dot, and cannot be followed by a word character or by a dot plus a word character.
    ''' </summary>
    Private Function ReplaceToken(ByVal sText As String, ByVal sToken As String, ByVal sValue As String) As String
        ' A trailing sentence dot is still allowed, so "WIND." matches. The token is regex-escaped
        ' and "$" in the value is doubled so the value is inserted literally.
        Return Regex.Replace(sText, "(?<![\w.])" & Regex.Escape(sToken) & "(?!\w|\.\w)", sValue.Replace("$", "$$"))
    End Function


End Class
