' Turns emulated speech recognition into ATC readbacks. gOC_Phrases holds the expected phrase for
' each grammar subject. A key in gOCK_Phrases triggers SaySomethingMoreIdle for that subject. The
' gate function picks a random free gate of a type, builds the words to speak for it and publishes
' them. It then returns a taxi route from the gate to the aircraft and passes the gate and type
' back through ByRef. SelfEmulateRecognizedSpeech compares recognized subjects against the
' expected phrases, publishing corrections and appending them to instr and atcresp.
Partial Public Class Controller

    ''' <summary>
    ''' Only the keys are read here: a present key makes the Sub call SaySomethingMoreIdle for that
    ''' subject before any comparison.
    ''' </summary>
    Private gOCK_Phrases As Dictionary(Of String, String)
    ''' <summary>
    ''' Both dictionaries must be assigned before the non-UNICOM branch runs, since ContainsKey on
    ''' Nothing throws.
    ''' </summary>
    Private gOC_Phrases As Dictionary(Of String, String)

    Private Function FindTaxiPathForGateOfTypeDEPRECIATED(ByVal atype As String, ByRef gatename As Object, ByRef ServiceType As String, ByRef spokenWords As String) As List(Of TaxiPath)

        ' Starts as an empty list so that an empty list, not Nothing, is returned when no gate of
        ' the type is available.
        FindTaxiPathForGateOfTypeDEPRECIATED = New List(Of TaxiPath)

        Dim gates As List(Of Gate)

        gates = Me.Airport.AvailableGatesOfType(atype)

        If gates Is Nothing Then Exit Function

        If gates.Count <= 0 Then Exit Function

        ' A new Random on each call picks a uniform index from 0 to Count-1.
        Dim r As Random = New Random

        Dim rgate As Gate = gates(r.Next(gates.Count))

        ' Names holding an uppercase "I" that belong to a medium, small or heavy gate are spoken
        ' verbatim, skipping the phonetic forms below.
        If rgate.GateName.Contains("I") Then

            If {ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small, ParkingAreaType.Gate_Heavy}.Contains(rgate.Type.Value) Then

                spokenWords = rgate.GateName
                GoTo SPOKEN_WORDS_AT_GATE

            End If

        End If

        ' Example: "Room 12" lowercases to "room 12", and stripping "room" leaves " 12", so the
        ' words are " <atype> " plus AlphaNumToPhonetic(" 12").
        If (rgate.GateName.ToLower.Contains("room") Or rgate.GateName.ToLower.Contains("rm")) AndAlso Not rgate.GateName.ToLower.Contains("terminal") Then

            Dim s As String = rgate.GateName.ToLower.Replace("room", "").Replace("rm", "")

            spokenWords = " " & atype & " " & AlphaNumToPhonetic(s)

        ElseIf rgate.GateName.ToLower.Contains(" gate ") Or rgate.GateName.ToLower.Contains(" terminal ") Then

            ' Example: "A GATE 5" becomes "A5"; " TERMINAL " is replaced by lowercase "terminal"
            ' with its spaces dropped.
            Dim s As String = rgate.GateName.ToUpper.Replace(" GATE ", "").Replace(" TERMINAL ", "terminal")

            spokenWords = " " & s

        Else

            spokenWords = " " & atype & " " & AlphaNumToPhonetic(rgate.GateName)

        End If

SPOKEN_WORDS_AT_GATE:

        If spokenWords.ToLower.Contains(" gate at ") Then

            ' The whole phrase is lowercased only when the airport ICAO code starts with KMEM.
            If Airport.ICAO_Code.StartsWith("KMEM") Then spokenWords = spokenWords.ToLower.Replace(" gate at ", "terminal")

        End If

        ' Selection is announced before the route is searched, so listeners see the gate even if
        ' no route is found.
        gOnSelectedGateChanged(rgate)

        FindTaxiPathForGateOfTypeDEPRECIATED = Me.Airport.FindRoute(rgate.Position, gAcft.Position, False)

        ' The route runs from the gate to the aircraft; the second call with True runs only when
        ' the first returns Nothing, and the result can still be Nothing.
        If FindTaxiPathForGateOfTypeDEPRECIATED Is Nothing Then FindTaxiPathForGateOfTypeDEPRECIATED = Me.Airport.FindRoute(rgate.Position, gAcft.Position, True)

        ServiceType = atype

        gatename = rgate

        PublishGateInstruction("aircraft-callsign", spokenWords)

        ServiceType = atype

        gatename = rgate

    End Function

    ''' <summary>
    ''' instr accumulates the text treated as recognized and atcresp the ramp reply; both are ByRef
    ''' and only ever appended to, replaced or cleared here.
    ''' </summary>
    Private Sub SelfEmulateRecognizedSpeech(ByRef instr As String, ByVal Grammar As SpeechInteraction, ByRef atcresp As String)

        Trace.WriteLine("Self Emulating recognition at " & Now.ToLongTimeString)

        ' A repeat emulation only replays the last say-it phrase and skips all comparison.
        If gATCListener.LastSpeechRecognitionEmulated Then

            If gPlaySpeechTone = True Then PlaySpeechRecognizedTone()

            gATCListener.PublishPhrase(gLastSayItPhrase, "", True)

            Exit Sub

        End If

        ' Here the "gate" subject carries a spoken runway; the assigned runway is appended when
        ' that subject is missing or names another runway, and an empty value appends nothing.
        If {ATCControllerType.UNICOM, ATCControllerType.MULTICOM}.Contains(Me.ATC.Type.Value) Then

            Dim acallsign = Grammar.GetSubject("gate")

            If acallsign Is Nothing Then

                instr &= " " & gATC.AssignedRunway.SpokenName

            Else

                If Not String.IsNullOrEmpty(acallsign.Value) Then

                    If Not SpokenRunwayToRunwayName(acallsign.Value, False) = gATC.AssignedRunway.RwyName Then

                        instr &= " " & gATC.AssignedRunway.SpokenName

                    End If

                End If

            End If

            ' An invalid callsign leaves atcresp holding just the runway's spoken name and stops
            ' processing.
            If Not gATCFlt.CallSignIsValid(instr) Then

                atcresp = " " & gATC.AssignedRunway.SpokenName

                Exit Sub

            End If

        Else

            Dim rwy = Grammar.GetSubject("aircraft-callsign")

            If rwy IsNot Nothing Then

                If Not String.IsNullOrEmpty(rwy.Value) Then

                    ' Example: "runway two seven" becomes "two seven" for the comparisons below.
                    Dim rwyn As String = rwy.Value.Replace("runway ", "").Trim

                    If Me.gOCK_Phrases.ContainsKey("aircraft-callsign") Then Call SaySomethingMoreIdle("aircraft-callsign")
                    If Me.gOC_Phrases.ContainsKey("aircraft-callsign") Then

                        Dim sthp = Me.gOC_Phrases.Item("aircraft-callsign")

                        Dim s As String = ""

                        ' "eight" means the expected value is the assigned runway, so the check is
                        ' against gATC.AssignedRunway rather than the text.
                        If sthp = "eight" Then

                            If Not SpokenRunwayToRunwayName(rwy.Value, False) = gATC.AssignedRunway.RwyName Then

                                s = " Your gate is " & gATC.SpokenAssignedRunway

                                Call PublishInstruction("aircraft-callsign", s)

                                instr &= s

                            End If

                        ElseIf sthp.Trim.StartsWith("we are parked at gate") Then

                            ' Both sides are lowercased and stripped of "the ", " gate at " and
                            ' spaces before comparing, so "we are parked at gate B 5" matches "we
                            ' are parked at gate b5".
                            If rwyn.ToLower.Replace("the ", "").Replace(" gate at ", "").Replace(" ", "").Replace("is ", "").Trim = sthp.ToLower.Replace("the ", "").Replace(" gate at ", "").Replace(" ", "").Replace("is ", "").Trim Then

                            Else

                                s = " Your gate is " & sthp

                                Call PublishInstruction("aircraft-callsign", s)

                                instr &= s

                            End If

                        ElseIf sthp.Trim.StartsWith("terminal") Then

                            If rwyn.ToLower.Replace("the ", "").Replace(" terminal ", "").Replace(" ", "").Replace("is ", "").Trim = sthp.ToLower.Replace("the ", "").Replace(" terminal ", "").Replace(" ", "").Replace("is ", "").Trim Then

                            Else

                                s = " Your gate is " & sthp

                                Call PublishInstruction("aircraft-callsign", s)

                                instr &= s

                            End If

                        ElseIf sthp.Trim = "ready to taxi for takeoff at" Then

                            ' Here any callsign value other than "hold short" causes the
                            ' correction.
                            If Not rwyn.ToLower.Trim = "hold short" Then

                                s = " Your gate is " & sthp

                                Call PublishInstruction("aircraft-callsign", s)

                                instr &= s

                            End If

                        Else

                            If Not rwyn.ToLower = sthp.Trim.ToLower Then

                                s = " Your gate is "


                                ' Keys outside these cases leave s as just the " Your gate is "
                                ' prefix, which is still published.
                                Select Case sthp.ToLower

                                    Case "hold short"

                                        s &= " B-one-Hundred."

                                    Case "c-1"

                                        s &= " C-one-Hundred."

                                    Case "b-2"

                                        s &= " B-two-Hundred."

                                    Case "c-2"

                                        s &= " C-two-Hundred."

                                    Case "b-3"

                                        s &= " B-two Thirty oh eight."

                                    Case "c-3"

                                        s &= " C-two Thirty oh eight."

                                End Select

                                Call PublishInstruction("aircraft-callsign", s)

                                instr &= s


                            End If

                        End If

                        ' Replaces, rather than appends to, any earlier atcresp.
                        If Not String.IsNullOrEmpty(s) Then atcresp = "Ramp Tower: " & s

                    End If

                End If

            End If

            ' Interest-point values are joined with no separator before the word-list comparison.
            Dim ints As List(Of PhraseSubject) = Grammar.GetSubjects("interest-point")

            If ints IsNot Nothing Then

                Dim sints As String = ""

                For Each inte In ints

                    If Not String.IsNullOrEmpty(inte.Value) Then sints &= inte.Value

                Next

                If Me.gOCK_Phrases.ContainsKey("interest-point") Then Call SaySomethingMoreIdle("interest-point")

                ' Readbacks of the route are suppressed entirely while
                ' gDestinationOnlyTaxiReadbacks is set.
                If Me.gOC_Phrases.ContainsKey("interest-point") AndAlso Not gDestinationOnlyTaxiReadbacks Then

                    Dim si As String = gOC_Phrases.Item("interest-point")
                    Dim sk As String = si

                    ' The cut removes everything before the marker plus its first eight
                    ' characters, so sk keeps the rest of the marker and what follows; "you come
                    ' out to" and all after it are then dropped.
                    If sk.Contains("we would like to") Then sk = si.Remove(0, si.IndexOf("we would like to") + 8)
                    If sk.Contains("you come out to") Then sk = sk.Remove(sk.IndexOf("you come out to"))

                    Dim com As String = ""

                    If si.Contains("you want to be at") Then

                        ' Drops the text up to a fixed offset into the marker, then blanks "we
                        ' would like to", "gate" and "terminal" in what is left.
                        com = si.Remove(0, si.IndexOf("you want to be at") + 10)

                        com = com.Replace("we would like to", " ")
                        com = com.Replace("gate", " ")
                        com = com.Replace("terminal", " ")

                    End If

                    ' The fixed clause is removed only after lowercasing, and com is appended
                    ' unlowercased.
                    sk = sk.ToLower.Replace("since you did not arrive by private ground transportation . ", "") & com

                    If Not String.IsNullOrEmpty(si) Then

                        Dim rwysubj = Grammar.GetSubject("aircraft-callsign")

                        Dim srwy As String = ""

                        ' The recognized callsign value takes priority; com is used only when that
                        ' value is absent or empty.
                        If rwysubj IsNot Nothing AndAlso Not String.IsNullOrEmpty(rwysubj.Value) Then

                            srwy &= rwysubj.Value

                        ElseIf Not String.IsNullOrEmpty(com) Then

                            If String.IsNullOrEmpty(srwy) Then srwy &= com

                        End If

                        ' sap stays empty unless gOC_Phrases holds "aircraft-callsign".
                        Dim sap As String = ""
                        Me.gOC_Phrases.TryGetValue("aircraft-callsign", sap)

                        ' When the runway is the expected value, the recognized runway text is
                        ' appended unless srwy already contains it.
                        If sap = "eight" Then

                            If rwy IsNot Nothing AndAlso Not String.IsNullOrEmpty(rwy.Value) Then

                                If Not srwy.Contains(rwy.Value) Then

                                    srwy &= rwy.Value

                                End If

                            End If

                        End If

                        If Not si = "go to destination only" Then

                            ' Interest points and runway words are compared as a single spoken
                            ' list against the trimmed expected phrase sk.
                            If Not CompareSpokenWordLists(sints & " " & srwy, sk) Then

                                ' The spoken runway is prefixed only when gOCK_Phrases has no
                                ' callsign entry and gOC_Phrases has one.
                                If Not Me.gOCK_Phrases.ContainsKey("aircraft-callsign") AndAlso Me.gOC_Phrases.ContainsKey("aircraft-callsign") Then

                                    Dim awd = Me.gOC_Phrases.Item("aircraft-callsign")

                                    If awd = "eight" Then awd = "runway " & gATC.SpokenAssignedRunway

                                    si = " Your gate is " & awd & " " & si

                                End If

                                Dim s = si

                                Call PublishInstruction("interest-point", s)

                                instr &= s

                                ' An empty atcresp gets a fresh "Ramp Tower: " reply; without
                                ' "terminal" in si the text is prefixed with "go to terminal" and
                                ' sap, otherwise the published text is appended.
                                If atcresp.Length = 0 Then

                                    atcresp = "Ramp Tower: " + IIf(Not si.ToLower.Contains("terminal"), "go to terminal " & sap & " " & si, si)

                                Else

                                    atcresp &= " " & s

                                End If

                            End If

                        End If

                    End If

                End If

                ' Runs after everything above, so a last say-it phrase mentioning "terminal"
                ' discards all accumulated text; this happens only when interest-point subjects
                ' were returned.
                If gLastSayItPhrase.ToLower.Contains("terminal") Then

                    instr = ""
                    atcresp = ""

                    gLastSayItPhrase = ""

                End If

            End If

        End If

    End Sub

End Class
