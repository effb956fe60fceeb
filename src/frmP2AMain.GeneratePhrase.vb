Partial Public Class frmP2AMain
    Inherits System.Windows.Forms.Form

    ' The placeholders GeneratePhrase fills start with different marks (****, {mhz}, [{RWY}], (DIS),
    ' ++wpt), so the start they share is the empty one: every word of a phrase reaches the Select
    ' Case, which acts only on its placeholders.
    Private ReadOnly _PromptPhraseReplacementChar As String = ""

    ' Placeholders of the form {name}, like {mhz} of the Say It phrases (Data/GrammarData.xml); their
    ' texts are hidden, so each stands as its own name in braces.
    Private Const PROMPT_UTC_TIME As String = "{PROMPT_UTC_TIME}"
    Private Const PROMPT_UTC_TIME_IN As String = "{PROMPT_UTC_TIME_IN}"
    Private Const PROMPT_CRUISE_ALT As String = "{PROMPT_CRUISE_ALT}"
    Private Const PROMPT_FPLN_CRUISE_ALT As String = "{PROMPT_FPLN_CRUISE_ALT}"
    Private Const PROMPT_NEXT_LOWER_ALT As String = "{PROMPT_NEXT_LOWER_ALT}"
    Private Const PROMPT_ATC_ASSIGNED_ALT As String = "{PROMPT_ATC_ASSIGNED_ALT}"
    ' A hidden text: a phrase holding it takes the runway's name alone.
    Private Const APRT_NEAR_RWY_SEARCH_CLOSEST As String = "{APRT_NEAR_RWY_SEARCH_CLOSEST}"
    ' The words said before a runway's name where a runway placeholder is filled ("runway two eight
    ' left"): the phrases carry none of their own ([FROM ][{RWY}]).
    Private Const APRT_RWY_PROMPT_PRECEEDING_PHRASE As String = "runway "

    '''<summary>
    ''' Replaces the placeholders in a prompt phrase with actual terms for prompting.
    ''' **18H => Current heading assigned to the aircraft.
    ''' [DEP] => Departure airport ICAO code of the ATC FPLN.
    ''' [DST] => Destination airport ICAO code of the ATC FPLN.
    ''' [APT] => Nearest airport
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Normal phrases can make use of tokens (or variables) to replace parts of the phrase with prompt context.
    ''' </remarks>
    Private Function GeneratePhrase(ts As String) As String
        ' Any exception lands in the Catch, which traces it, after which the function returns
        ' Nothing rather than a partly filled phrase.
        Try

            'Replace phrase placeholders with actual terms for prompting.
            Dim words() As String = ts.Split(" ")
            ' Only whole space-separated words that start with _PromptPhraseReplacementChar are
            ' examined, so a placeholder with punctuation attached is not matched. A new case
            ' label must start with that character to be reached. The words are split before any
            ' replacement, so filled-in text is never rescanned.
            Dim valid_words As IEnumerable(Of String) = words.Where(Function(w) w.StartsWith(_PromptPhraseReplacementChar) = True)
            For Each s As String In valid_words
                Dim sPhrase As String = ""
                Select Case s
                    Case "****"
                        ' When the guarded object is missing, the placeholder is left in the
                        ' returned text; only {UserPosition} is always removed.
                        If gATCListener IsNot Nothing Then
                            sPhrase = gATCListener.ATCController.ATC.PreferredSpokenUserCallSign
                            ' Replace fills every occurrence at once, so a repeated placeholder is
                            ' handled at its first word and later repeats find nothing left.
                            ts = ts.Replace("****", sPhrase)
                        End If
                    Case "{mhz}"
                        If gATCFlt IsNot Nothing AndAlso gATCFlt.SpokenSquawkCode <> "" Then
                            sPhrase = gATCFlt.SpokenSquawkCode
                            ts = ts.Replace("{mhz}", sPhrase)
                        End If
                    Case "{ActiveFreq}"
                        If gATC IsNot Nothing AndAlso gATC.AssignedATCController IsNot Nothing Then
                            sPhrase = gATC.AssignedATCController.SpokenFreq
                            ts = ts.Replace("{ActiveFreq}", sPhrase)
                        End If
                    Case "{UserPosition}"
                        If gATC IsNot Nothing Then
                            If gATC.AssignedATCController IsNot Nothing Then
                                sPhrase = gATC.AssignedATCController.TypeName
                                ts = ts.Replace("{UserPosition}", sPhrase)
                            ElseIf gRadioStack.ActiveComController IsNot Nothing Then
                                ' The controller type name from the radio stack gets a trailing
                                ' space that the assigned controller branch does not add.
                                ts = ts.Replace("{UserPosition}", gRadioStack.ActiveComController.TypeName & " ")
                            Else
                                ts = ts.Replace("{UserPosition}", "")
                            End If
                        Else
                            ts = ts.Replace("{UserPosition}", "")
                        End If
                    Case "**18H"
                        ' A heading of zero is taken as none assigned, and the placeholder stays
                        ' in the text.
                        If gATC IsNot Nothing AndAlso gATC.AssignedHeading <> 0 Then
                            sPhrase = gATC.SpokenAssignedHeading
                            ts = ts.Replace("**18H", sPhrase)
                        End If
                    Case "[DEP]"
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing Then
                            sPhrase = gATCFlightPlan.DepartureAirport.SpokenICAOCode
                            ts = ts.Replace("[DEP]", sPhrase)
                        End If
                    Case "[DST]"
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
                            sPhrase = gATCFlightPlan.DestinationAirport.SpokenICAOCode
                            ts = ts.Replace("[DST]", sPhrase)
                        End If
                    Case "[APT]"
                        If gAcft IsNot Nothing Then
                            ts = ts.Replace("[APT]", " " & gAcft.NearestAirport.Name & " ")
                        End If
                    Case "[AP]"
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
                            sPhrase = gATCFlightPlan.DestinationAirport.SpokenName
                            ts = ts.Replace("[AP]", sPhrase)
                        End If
                    Case "(DIS)"
                        If gATCFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
                            ' Math.Round rounds ties to even, so 12.5 gives 12 and 13.5 gives 14
                            ' before " miles" is appended.
                            sPhrase = Math.Round(gAcft.GetDistanceToAirport(gATCFlightPlan.DestinationAirport), 0) & " miles"
                            ts = ts.Replace("(DIS)", sPhrase)
                        End If
                    Case "(CMP)"
                        If gATCFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then
                            sPhrase = gAcft.getCompassBearingFromPosition(gATCFlightPlan.DestinationAirport.Position)
                            ts = ts.Replace("(CMP)", sPhrase)
                        End If
                    Case "++toc"
                        If gATCFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing Then
                            Dim wpt As FPWpt = gATCFlightPlan.NearestWaypoint(gAcft.Position)
                            If wpt IsNot Nothing Then
                                sPhrase = wpt.Name
                                ts = ts.Replace("++toc", sPhrase)
                            End If
                        End If
                    Case "++wpt"
                        If gATCFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing Then
                            Dim wpt As FPWpt = gATCFlightPlan.NearestWaypoint(gAcft.Position)
                            If wpt IsNot Nothing AndAlso wpt.SubsequentWaypoint IsNot Nothing Then
                                sPhrase = wpt.SubsequentWaypoint.Name
                                ts = ts.Replace("++wpt", sPhrase)
                            End If
                        End If
                    Case CStr(PROMPT_UTC_TIME)
                        ' The local clock is converted to UTC, and the time of day is passed as
                        ' text such as 14:05:09.1234567.
                        Dim ts3 As TimeSpan = CDate(Now).ToUniversalTime.TimeOfDay
                        sPhrase = GenerateTimePhonetic(ts3.ToString, True)
                        ts = ts.Replace(CStr(PROMPT_UTC_TIME), sPhrase)
                    Case CStr(PROMPT_UTC_TIME_IN)
                        If gATCFlightPlan IsNot Nothing AndAlso gAcft IsNot Nothing Then
                            Dim wpt As FPWpt = gATCFlightPlan.NearestWaypoint(gAcft.Position)
                            If wpt IsNot Nothing AndAlso wpt.SubsequentWaypoint IsNot Nothing AndAlso gAcft.GSKts > 0 Then
                                Dim ts2 As TimeSpan = CDate(Now).ToUniversalTime.TimeOfDay
                                '3600 seconds/hr
                                Dim sec As Single = wpt.SubsequentWaypoint.TrackDistance / gAcft.GSKts * 3600
                                ' Past midnight the TimeSpan carries a day, so 23:50:00 plus 900 s
                                ' prints as 1.00:05:00 rather than wrapping to 00:05:00.
                                Dim ts3 As TimeSpan = ts2.Add(New TimeSpan(0, 0, CInt(sec)))
                                sPhrase = GenerateTimePhonetic(ts3.ToString, True)
                                ts = ts.Replace(CStr(PROMPT_UTC_TIME_IN), sPhrase)
                            End If
                        End If
                    ' The runway token is never replaced in ts itself. Each runway instead adds a
                    ' separate GrammarData copy of the phrase to bsPhrases, so the returned phrase
                    ' still contains [|RW|].
                    Case "[|RW|]"
                        Dim usrAP As Airport = Nothing
                        If gAcft IsNot Nothing AndAlso gAcft.OnGround = True Then
                            usrAP = gAcft.NearestLandAirport
                        ElseIf gATCFlightPlan Is Nothing Then
                            usrAP = Nothing
                        ElseIf ts.Contains("[DEP]") = True Then
                            usrAP = gATCFlightPlan.DepartureAirport
                        Else
                            usrAP = gATCFlightPlan.DestinationAirport
                        End If
                        'Add a New GramarData Phrase and Name for every Runway at the airport/user selected destination.
                        If usrAP Is Nothing Then Exit Select
                        Dim rwy As Runway
                        ' Each variant copies ts as it stands at this point. Placeholders that
                        ' come after this token in the word order stay unfilled in the variants,
                        ' and the variants also skip the model-name clean-up done after the loop.
                        For Each rwy In usrAP.Runways
                            Dim gdata As GrammarData
                            ' The test upper-cases ts, so APRT_NEAR_RWY_SEARCH_CLOSEST can only
                            ' match if it holds no lower-case letters.
                            If ts.ToUpper.Contains(APRT_NEAR_RWY_SEARCH_CLOSEST) = True Then
                                'If the generic search closest is specified then the runway token is
                                'replaced with the actual runway name only.
                                gdata = New GrammarData With {
                                    .Phrase = ts.Replace("[|RW|]", rwy.SpokenName),
                                    .PhraseName = bsPhrases.Current.Name
                                }
                            Else
                                gdata = New GrammarData With {
                                    .Phrase = ts.Replace("[|RW|]", APRT_RWY_PROMPT_PRECEEDING_PHRASE & rwy.SpokenName),
                                    .PhraseName = bsPhrases.Current.Name
                                }
                            End If
                            bsPhrases.Add(gdata)
                        Next
                        If usrAP.Runways.Count > 0 Then sPhrase = usrAP.Runways(0).RwyName
                        'Refresh the phrase bindings with the new phrases.
                        UIBindingSourceAction(bsPhrases, Sub(bs) bs.ResetBindings(False))
                    Case "[{RWY}]"
                        If gATCListener IsNot Nothing AndAlso gATCListener.ATCController IsNot Nothing Then
                            Dim rwy As Runway = Nothing
                            'Most likely this prompt is being requested by an ATC, so we should only say the assigned RW for the ATC being contacted.
                            If gATC.AssignedRunway IsNot Nothing Then
                                If gATC.AssignedATCController IsNot Nothing Then
                                    If gATC.AssignedATCController.Airport IsNot Nothing Then
                                        ' An assigned runway is only spoken when it belongs to the
                                        ' airport of the assigned controller. A runway assigned at
                                        ' another airport falls through to the flight plan
                                        ' lookups.
                                        If gATC.AssignedRunway.Airport.ICAO_Code = gATC.AssignedATCController.Airport.ICAO_Code Then
                                            rwy = gATC.AssignedRunway
                                        End If
                                    End If
                                End If
                            End If
                            If rwy Is Nothing Then
                                'Do we have an ATC Flight plan with an active departure runway?
                                If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport.ActiveDepartureRunway IsNot Nothing Then
                                    rwy = gATCFlightPlan.DepartureAirport.ActiveDepartureRunway
                                ElseIf (gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR) Then
                                    'No ATC FPLN or VFR ATC FPLN, fall back to GPS FPLN
                                    If gAcft.OnGround = True AndAlso gAcft.NearestLandAirport IsNot Nothing Then
                                        ' Building the phrase has side effects here. It sets up
                                        ' departure operations from the GPS plan and overwrites
                                        ' gATC.AssignedRunway, which later prompts then treat as
                                        ' the assigned runway.
                                        gAcft.NearestLandAirport.SetUpIFRDepartureOperations(gGPSFlightPlan, "", False)
                                        gATC.AssignedRunway = gAcft.NearestLandAirport.ActiveDepartureRunway
                                        If gATC.AssignedRunway IsNot Nothing Then
                                            rwy = gATC.AssignedRunway
                                        Else
                                            ' With no runway found, the optional bracketed
                                            ' fragments around the token are removed so the phrase
                                            ' still reads without a runway.
                                            ts = ts.Replace("[FROM ]", "").Replace("[ FROM]", "").Replace("[ ]", "").Replace("[{RWY}]", "")
                                        End If
                                    ElseIf gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.DepartureAirport IsNot Nothing Then
                                        gGPSFlightPlan.DepartureAirport.SetUpIFRDepartureOperations(gGPSFlightPlan, "", False)
                                        gATC.AssignedRunway = gGPSFlightPlan.DepartureAirport.ActiveDepartureRunway
                                        If gATC.AssignedRunway IsNot Nothing Then
                                            rwy = gATC.AssignedRunway
                                        Else
                                            ts = ts.Replace("[FROM ]", "").Replace("[ FROM]", "").Replace("[ ]", "").Replace("[{RWY}]", "")
                                        End If
                                    End If
                                Else
                                    'IFR ATC FPLN without an active departure runway
                                    ts = ts.Replace("[FROM ]", "")
                                End If
                            End If
                            If rwy IsNot Nothing Then
                                sPhrase = rwy.SpokenName
                                If ts.ToUpper.Contains(APRT_NEAR_RWY_SEARCH_CLOSEST) Then
                                    ts = ts.Replace("[{RWY}]", sPhrase)
                                Else
                                    ts = ts.Replace("[{RWY}]", APRT_RWY_PROMPT_PRECEEDING_PHRASE & sPhrase)
                                End If
                                sPhrase = rwy.RwyName
                            End If
                        End If
                    Case "[{DST-RWY}]"
                        If gATCListener IsNot Nothing AndAlso gATCListener.ATCController IsNot Nothing Then
                            Dim rwy As Runway = Nothing
                            'Most likely this prompt is being requested by an ATC, so we should only say the assigned RW for the ATC being contacted.
                            If gATC.AssignedRunway IsNot Nothing Then
                                If gATC.AssignedATCController IsNot Nothing Then
                                    If gATC.AssignedATCController.Airport IsNot Nothing Then
                                        If gATC.AssignedRunway.Airport.ICAO_Code = gATC.AssignedATCController.Airport.ICAO_Code Then
                                            rwy = gATC.AssignedRunway
                                        End If
                                    End If
                                End If
                            End If
                            If rwy Is Nothing Then
                                'Do we have an ATC Flight plan with an active arrival runway?
                                If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport.ActiveArrivalRunway IsNot Nothing Then
                                    rwy = gATCFlightPlan.DestinationAirport.ActiveArrivalRunway
                                ElseIf (gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR) Then
                                    'No ATC FPLN or VFR ATC FPLN, fall back to GPS FPLN
                                    If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.DestinationAirport IsNot Nothing Then
                                        ' This has the same side effect as the departure case:
                                        ' arrival operations are set up from the GPS plan and
                                        ' gATC.AssignedRunway is overwritten with the arrival
                                        ' runway.
                                        gGPSFlightPlan.DestinationAirport.SetUpIFRArrivalOperations(gGPSFlightPlan, Nothing, False)
                                        gATC.AssignedRunway = gGPSFlightPlan.DestinationAirport.ActiveArrivalRunway
                                        If gATC.AssignedRunway IsNot Nothing Then
                                            rwy = gATC.AssignedRunway
                                        Else
                                            ts = ts.Replace("[ TO]", "")
                                        End If
                                    End If
                                Else
                                    'IFR ATC FPLN without an active arrival runway
                                    ts = ts.Replace("[ TO]", "")
                                End If
                            End If
                            If rwy IsNot Nothing Then
                                sPhrase = rwy.SpokenName
                                If ts.ToUpper.Contains(APRT_NEAR_RWY_SEARCH_CLOSEST) Then
                                    ts = ts.Replace("[{DST-RWY}]", sPhrase)
                                Else
                                    ts = ts.Replace("[{DST-RWY}]", APRT_RWY_PROMPT_PRECEEDING_PHRASE & sPhrase)
                                End If
                                sPhrase = rwy.RwyName
                            End If
                        End If
                    Case CStr(PROMPT_CRUISE_ALT)
                        ' This falls back from the flight plan cruise altitude to the current
                        ' indicated altitude. When neither is above zero or no controller is
                        ' known, it uses 4000 with a 10000 transition.
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.CruiseAltitude > 0 AndAlso gATCListener IsNot Nothing AndAlso gATCListener.ATCController IsNot Nothing Then
                            sPhrase = GenerateAltitudePhonetic(gATCFlightPlan.CruiseAltitude, gATCListener.ATCController.TransitionFlightLevelAltitude)
                        ElseIf gAcft IsNot Nothing AndAlso gAcft.IndicatedAltitudeMSL > 0 AndAlso gATCListener IsNot Nothing AndAlso gATCListener.ATCController IsNot Nothing Then
                            sPhrase = GenerateAltitudePhonetic(gAcft.IndicatedAltitudeMSL, gATCListener.ATCController.TransitionFlightLevelAltitude)
                        Else
                            sPhrase = GenerateAltitudePhonetic(4000, 10000)
                        End If
                        ts = ts.Replace(CStr(PROMPT_CRUISE_ALT), sPhrase)
                    Case CStr(PROMPT_FPLN_CRUISE_ALT)
                        If gATCFlightPlan IsNot Nothing Then
                            'Use the ATC FPLN if they have told us their cruise to get it.
                            sPhrase = GenerateAltitudePhonetic(gATCFlightPlan.CruiseAltitude, If(gATCListener IsNot Nothing AndAlso gATCListener.ATCController IsNot Nothing, gATCListener.ATCController.TransitionFlightLevelAltitude, 10000))
                            ts = ts.Replace(CStr(PROMPT_FPLN_CRUISE_ALT), sPhrase)
                        End If
                    Case CStr(PROMPT_NEXT_LOWER_ALT)
                        'Round the aircraft altitude to the nearest hundred feet and convert it into a phonetic altitude for ATC phrase etc.
                        If gAcft IsNot Nothing Then
                            ' Math.Round rounds ties to even, so 4349 becomes 4300, 4350 becomes
                            ' 4400 and 4250 becomes 4200.
                            Dim wrkAlt As Integer = Math.Round(gAcft.IndicatedAltitudeMSL / 100, 0) * 100
                            sPhrase = GenerateAltitudePhonetic(wrkAlt, If(gATCListener IsNot Nothing AndAlso gATCListener.ATCController IsNot Nothing, gATCListener.ATCController.TransitionFlightLevelAltitude, 10000))
                            ts = ts.Replace(CStr(PROMPT_NEXT_LOWER_ALT), sPhrase)
                        End If
                    Case CStr(PROMPT_ATC_ASSIGNED_ALT)
                        If gAcft IsNot Nothing Then
                            sPhrase = GenerateAltitudePhonetic(gATC.AssignedAltitude, If(gATCListener IsNot Nothing AndAlso gATCListener.ATCController IsNot Nothing, gATCListener.ATCController.TransitionFlightLevelAltitude, 10000))
                            ts = ts.Replace(CStr(PROMPT_ATC_ASSIGNED_ALT), sPhrase)
                        End If
                End Select
            Next

            ' The model variant names are blanked only after all placeholders are filled, so names
            ' brought in by a replacement are blanked as well.
            ts = ts.Replace(aircraftModel.GALE_MSFS_VARIANT_NAME, " ").Replace(aircraftModel.KOD_MSFS_VARIANT_NAME, " ")

            Return ts

        Catch ex As Exception

            Trace.WriteLine(NameOf(GeneratePhrase))
            Trace.WriteLine(ex.ToString)

        End Try

    End Function

End Class

' Holder of hidden constants (see src/A/StringTableAliases.vb): the simulator's names of two
' aircraft variants, which GeneratePhrase blanks out of a phrase; each stands as its own name in braces.
Friend NotInheritable Class aircraftModel
    Friend Const GALE_MSFS_VARIANT_NAME As String = "{aircraftModel.GALE_MSFS_VARIANT_NAME}"
    Friend Const KOD_MSFS_VARIANT_NAME As String = "{aircraftModel.KOD_MSFS_VARIANT_NAME}"
End Class
