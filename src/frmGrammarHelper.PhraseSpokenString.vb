' Turns a phrase template into the text that would be spoken, by substituting the triple-bracketed
' tokens it contains with values from the form's controls and the current flight state. The method
' first makes sure both airport boxes hold codes that resolve to airports, falling back to
' resource defaults, and works out the phonetic callsign once. It then walks the tokens found in
' the phrase and rewrites the phrase for each one. Finally it blanks leftover airport-code tokens,
' may add a lead-in sentence, and makes sure the callsign appears. As a side effect, empty or
' unresolvable airport boxes are rewritten with the default codes.
Imports GMap.NET
Imports P2A2021.FlightData
Imports System.Text


Partial Public Class frmGrammarHelper
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the substituted phrase. convertAtcAsCS matters only for the runways token: when
    ''' True, one line is produced per runway; when False, only the first runway is used.
    ''' </summary>
    Private Function PhraseSpokenString(phrase As String, Optional convertAtcAsCS As Boolean = True) As String
        ' Only space-separated tokens that begin with the triple bracket are collected, so a token
        ' with punctuation attached, such as "[[[eta]]],", matches no Case below and stays in the
        ' text.
        Dim words = phrase.Split(" ").Where(Function(a) a.StartsWith("[[[")).ToArray()
        If String.IsNullOrEmpty(txtDepartICAO.Text) Then
            txtDepartICAO.Text = My.Resources.DefaultDepartureAirport
        End If
        ' If the typed code does not resolve, the box is reset to the default code and the default
        ' is looked up instead, so deptAirport is then the default airport's lookup result.
        Dim deptAirport As Airport = FlightData.GetAirport(txtDepartICAO.Text, True, True)
        If deptAirport Is Nothing Then
            txtDepartICAO.Text = My.Resources.DefaultDepartureAirport
            deptAirport = GetAirport(My.Resources.DefaultDepartureAirport, False, True)
        End If
        If String.IsNullOrEmpty(txtArrivalICAO.Text) Then
            txtArrivalICAO.Text = My.Resources.DefaultArrivalAirport
        End If
        Dim arrivalAirport As Airport = FlightData.GetAirport(txtArrivalICAO.Text, True, True)
        If arrivalAirport Is Nothing Then
            txtArrivalICAO.Text = My.Resources.DefaultArrivalAirport
            arrivalAirport = GetAirport(My.Resources.DefaultArrivalAirport, False, True)
        End If
        ' The callsign is fixed before the loop because it is needed both for the departname token
        ' and for the final check that the callsign is present.
        Dim phoneticCallsign As String = ""
        If gATCFlt IsNot Nothing Then
            phoneticCallsign = gATCFlt.SpokenCallSign
        Else
            phoneticCallsign = getPhoneticCallSign(False)
        End If

        For Each key As String In words
            ' Each Case replaces every occurrence of its token, so a token repeated in the phrase
            ' is handled in one pass. A Case that exits through Continue For leaves its token in
            ' the text.
            Select Case key
                Case "[[[departicao]]]"
                    phrase = phrase.Replace("[[[departicao]]]", "[[[departicao]]]")

                Case "[[[arrivalicao]]]"
                    phrase = phrase.Replace("[[[arrivalicao]]]", "[[[arrivalicao]]]")

                Case "[[[departatc]]]"
                    phrase = phrase.Replace("[[[departatc]]]", "[[[departatc]]]")

                Case "[[[departapproach]]]"
                    phrase = phrase.Replace("[[[departapproach]]]", "[[[departapproach]]]")

                Case "[[[departname]]]"
                    phrase = phrase.Replace("[[[departname]]]", phoneticCallsign)

                Case "[[[departtower]]]"
                    phrase = phrase.Replace("[[[departtower]]]", "[[[departtower]]]")

                Case "[[[departdepart]]]"
                    phrase = phrase.Replace("[[[departdepart]]]", "[[[departdepart]]]")

                Case "[[[arrivaldepart]]]"
                    phrase = phrase.Replace("[[[arrivaldepart]]]", "[[[arrivaldepart]]]")

                Case "[[[arrivaldest]]]"
                    phrase = phrase.Replace("[[[arrivaldest]]]", "[[[arrivaldest]]]")

                Case "[[[departingatc]]]"
                    phrase = phrase.Replace("[[[departingatc]]]", "[[[departingatc]]]")

                Case "[[[currentatc]]]"
                    phrase = phrase.Replace("[[[currentatc]]]", "[[[currentatc]]]")

                Case "[[[controllertype]]]"
                    Dim controllerType As String
                    ' With no controller selected, the fixed word "ground" is used.
                    If cbControllerNames.SelectedItem IsNot Nothing Then
                        controllerType = SpokenATCControllerType(cbControllerNames.SelectedItem)
                        phrase = phrase.Replace("[[[controllertype]]]", controllerType)
                    Else
                        phrase = phrase.Replace("[[[controllertype]]]", "ground")
                    End If

                Case "[[[nextatc]]]"
                    phrase = phrase.Replace("[[[nextatc]]]", "[[[nextatc]]]")

                Case "[[[controllername]]]"
                    phrase = phrase.Replace("[[[controllername]]]", "[[[controllername]]]")

                Case "[[[arrivalatc]]]"
                    phrase = phrase.Replace("[[[arrivalatc]]]", "[[[arrivalatc]]]")

                Case "[[[departingicao]]]"
                    phrase = phrase.Replace("[[[departingicao]]]", deptAirport.SpokenICAOCode)

                Case "[[[arrivingicao]]]"
                    phrase = phrase.Replace("[[[arrivingicao]]]", arrivalAirport.SpokenICAOCode)

                Case "[[[arrivalname]]]"
                    ' The airport name is padded with spaces on both sides. Without an aircraft
                    ' the token is kept, and the check after the loop relies on that.
                    If gAcft IsNot Nothing Then phrase = phrase.Replace("[[[arrivalname]]]", " " & arrivalAirport.Name & " ")

                Case "[[[destname]]]"
                    If gAcft IsNot Nothing Then phrase = phrase.Replace("[[[destname]]]", " " & arrivalAirport.Name & " ")

                Case "[[[nextfixname]]]"
                    If gATCFlightPlan Is Nothing Then
                        Continue For
                    End If
                    If gAcft Is Nothing Then
                        Continue For
                    End If
                    ' The nearest waypoint is measured from the aircraft's current position, so
                    ' the fix spoken changes as the aircraft moves along the plan.
                    Dim nearestWpt As FPWpt = gATCFlightPlan.NearestWaypoint(gAcft.Position)
                    If nearestWpt Is Nothing Then
                        Continue For
                    End If
                    Dim nearestWptName = nearestWpt.Name
                    phrase = phrase.Replace("[[[nextfixname]]]", nearestWptName)

                Case "[[[subsequentfixname]]]"
                    If gATCFlightPlan Is Nothing Then
                        Continue For
                    End If
                    If gAcft Is Nothing Then
                        Continue For
                    End If
                    Dim nearestWpt As FPWpt = gATCFlightPlan.NearestWaypoint(gAcft.Position)
                    If nearestWpt Is Nothing Then
                        Continue For
                    End If
                    If nearestWpt.SubsequentWaypoint Is Nothing Then
                        Continue For
                    End If
                    Dim subsequentWptName = nearestWpt.SubsequentWaypoint.Name
                    phrase = phrase.Replace("[[[subsequentfixname]]]", subsequentWptName)

                Case "[[[utctime]]]"
                    ' TimeSpan.ToString gives "hh:mm:ss" with a fractional part when one exists,
                    ' and GenerateTimePhonetic receives that string.
                    Dim s = GenerateTimePhonetic(Now.ToUniversalTime().TimeOfDay.ToString(), True)
                    phrase = phrase.Replace("[[[utctime]]]", s)


                Case "[[[eta]]]"
                    If gATCFlightPlan Is Nothing Then
                        Continue For
                    End If
                    If gAcft Is Nothing Then
                        Continue For
                    End If
                    Dim nearestWpt As FPWpt = gATCFlightPlan.NearestWaypoint(gAcft.Position)
                    If nearestWpt Is Nothing Then
                        Continue For
                    End If
                    If nearestWpt.SubsequentWaypoint Is Nothing Then
                        Continue For
                    End If
                    ' A zero ground speed would divide by zero in the line below, so the token is
                    ' left unreplaced.
                    If gAcft.GSKts = 0 Then
                        Continue For
                    End If
                    Dim d = Now.ToUniversalTime().TimeOfDay
                    ' Distance divided by ground speed gives hours, and multiplying by 3600 gives
                    ' seconds. For example, 60 over 120 is 0.5 hours, which is 1800 seconds, so 30
                    ' minutes are added to the current UTC time.
                    Dim distTime As Single = nearestWpt.SubsequentWaypoint.TrackDistance / gAcft.GSKts * 3600
                    ' CInt rounds to the nearest second. A sum past midnight makes
                    ' TimeSpan.ToString add a day prefix, as in "1.00:10:00".
                    Dim eta = d.Add(New TimeSpan(0, 0, CInt(distTime))).ToString()
                    Dim s = GenerateTimePhonetic(eta, True)
                    phrase = phrase.Replace("[[[eta]]]", s)


                ' The whole phrase is copied once per runway and the copies are joined with line
                ' breaks. For runways whose SpokenName values are A and B, "cleared [[[runways]]]"
                ' becomes "cleared A" and "cleared B" on separate lines.
                Case "[[[runways]]]"
                    Dim runwaysBuilder As StringBuilder = New StringBuilder()
                    If deptAirport IsNot Nothing Then
                        ' The "Heard by ATC" phrase set uses arrival runways, and every other set
                        ' uses departure runways. So, for a given selection, only one of the two
                        ' blocks adds lines.
                        If cbPhraseNames.SelectedItem <> "Heard by ATC" Then


                            If convertAtcAsCS Then
                                For Each rnwy In deptAirport.Runways
                                    Dim newText = phrase.Replace("[[[runways]]]", ".[[[runways]]]" & rnwy.SpokenName)
                                    runwaysBuilder.AppendLine(newText)
                                Next
                            ElseIf deptAirport.Runways.Count > 0 Then
                                Dim newText = phrase.Replace("[[[runways]]]", ".[[[runways]]]" & deptAirport.Runways.First().SpokenName)
                                runwaysBuilder.AppendLine(newText)
                            End If
                        End If
                    End If
                    If arrivalAirport IsNot Nothing Then
                        If cbPhraseNames.SelectedItem = "Heard by ATC" Then


                            If convertAtcAsCS Then
                                For Each rnwy In arrivalAirport.Runways
                                    Dim newText = phrase.Replace("[[[runways]]]", ".[[[runways]]]" & rnwy.SpokenName)
                                    runwaysBuilder.AppendLine(newText)
                                Next
                            ElseIf arrivalAirport.Runways.Count > 0 Then
                                Dim newText = phrase.Replace("[[[runways]]]", ".[[[runways]]]" & arrivalAirport.Runways.First().SpokenName)
                                runwaysBuilder.AppendLine(newText)
                            End If
                        End If
                    End If


                    ' The marker inserted before each runway name is removed here. If no line was
                    ' appended, the phrase becomes an empty string.
                    phrase = runwaysBuilder.ToString().Replace(".[[[runways]]]", "").Replace("[[[runways]]]", "")

                Case "[[[sqwk]]]"
                    phrase = phrase.Replace("[[[sqwk]]]", "sixty six")

                Case "[[[departrunway]]]"
                    ' Without runway data the token is kept. When runways exist, the first one in
                    ' the list is always used.
                    If deptAirport.Runways Is Nothing Then
                        Continue For
                    End If
                    If deptAirport.Runways.Count <= 0 Then
                        Continue For
                    End If
                    phrase = phrase.Replace("[[[departrunway]]]", deptAirport.Runways.First().SpokenName)

                Case "[[[arrivalrunway]]]"
                    If arrivalAirport.Runways Is Nothing Then
                        Continue For
                    End If
                    If arrivalAirport.Runways.Count <= 0 Then
                        Continue For
                    End If
                    phrase = phrase.Replace("[[[arrivalrunway]]]", arrivalAirport.Runways.First().SpokenName)

                Case "[[[cruisealtitude]]]"
                    If gATCFlightPlan IsNot Nothing Then
                        ' The altitude is phrased against the departure airport's transition
                        ' level, whichever flight phase the phrase belongs to.
                        phrase = phrase.Replace("[[[cruisealtitude]]]",
                                                GenerateAltitudePhonetic(gATCFlightPlan.CruiseAltitude,
                                                                         deptAirport.TransitionFlightLevelAltitude))
                    Else
                        phrase = phrase.Replace("[[[cruisealtitude]]]", "uncertain altitude")
                    End If

                Case "[[[atis]]]"
                    phrase = phrase.Replace("[[[atis]]]", "charlie")

                Case "[[[subsequentfix]]]"
                    phrase = phrase.Replace("[[[subsequentfix]]]", "BOMBER")

            End Select
        Next

        ' The airport-code tokens were left in place by their cases, so each is replaced with a
        ' single space here.
        phrase = phrase _
            .Replace("[[[departicao]]]", " ") _
            .Replace("[[[arrivalicao]]]", " ")

        Dim arrivalstring As String = ""

        ' This is true only when the arrivalname token survived the loop, which happens when gAcft
        ' is Nothing.
        If phrase.Contains("[[[arrivalname]]]") Then
            arrivalstring = "You are over Charlie. " & phrase
        Else
            arrivalstring = phrase
        End If

        Dim ffs As String
        ' The callsign is appended only if it is not already in the text. String.Contains returns
        ' True for an empty callsign, so nothing is added in that case.
        If Not arrivalstring.Contains(phoneticCallsign) Then
            ffs = arrivalstring & ", " & phoneticCallsign
        Else
            ffs = arrivalstring
        End If
        Return ffs
    End Function

End Class
