' Builds a controller's spoken reply to a pilot's information request and appends it to the
' caller's Rtn string. An airport is resolved first: a spoken location takes priority, then the
' current controller's airport, then the nearest land airport within 25 of the aircraft.
' RequestType then picks one branch, which reads assignments from gATC or gATCFlt, or the first
' controller of one kind at that airport. Branches that give a frequency also pass it to
' UpdatePhrase under "Freq" and set gInfoFreq, and most of them exit as soon as a match is
' appended. A RequestType that matches no Case appends nothing.
Imports P2A2021.Form1
Imports P2A2021.ATCController
Imports P2A2021.modGlobalSpeech
Imports P2A2021.modP2AGlobals
Imports P2A2021.WindowsAPI


Partial Public Class Controller

    ''' <summary>
    ''' Rtn is ByRef, so the caller gets its own text with the reply added to the end. Most replies
    ''' begin with a space, but several start straight with a spoken name or type name, so they run
    ''' on directly from existing text. Only the "Freq" branch reads subjects, and only that branch
    ''' can replace Rtn rather than append to it.
    ''' </summary>
    Sub GetInformationResponse(ByRef Rtn As String, ATC As ATCController, RequestType As String, Location As String, Optional subjects As List(Of PhraseSubject) = Nothing)

        Trace.WriteLine("Starting Get Information Request." & vbTab & Now.ToLongTimeString)

        ' p is never assigned up front, so it holds Nothing unless the "Freq" branch finds a fix.
        ' The check after the fix search relies on that to catch an empty result.
        Dim p As NavFix
        Dim a As Airport

        ' This runs on every call, whatever the request type. Nothing placed in
        ' ControllerRequestFreq by an earlier request survives into this one.
        ControllerRequestFreq.Clear()

        ' The controller's own Airport is the starting choice. It is kept only when no location
        ' was spoken and the lookup below is skipped.
        a = Airport

        ' When a location is spoken but GetAirport finds nothing, a becomes Nothing and the
        ' fallbacks below run. The reply then concerns the controller's airport or the nearest
        ' one, not the place that was named.
        If Not String.IsNullOrEmpty(Location) Then a = FlightData.GetAirport(SpokenICAOCodeToLetters(Location), True, True)
        If a Is Nothing Then
            If ATC IsNot Nothing Then a = ATC.Apt
            If a Is Nothing Then
                ' If no land airport lies within 25 of the aircraft, a stays Nothing. Branches
                ' that need an airport then ask the pilot to repeat the location, or report that
                ' they cannot place it.
                a = FlightData.GetNearestLandAirport(gAcft.Position, 25)
            End If
        End If

        Select Case RequestType
            Case "Freq"
                ' This discards any text the caller passed in Rtn. With no subjects there is no
                ' code to search for, so the reply is the one for a position not known below.
                If subjects Is Nothing Then
                    Rtn = ""
                    subjects = New List(Of PhraseSubject)
                End If

                ' Any exception inside this block is caught and written to the trace. Rtn keeps
                ' only what was appended before the failure, and nothing about the error is spoken.
                Try
                    ' Each of the three searches takes the first subject whose Tokens contain the
                    ' keyword. A search that finds nothing yields an empty code, so a missing
                    ' subject and an empty value are treated the same.
                    Dim vorSubject = subjects.Find(Function(s) s.Tokens.Contains("vor"))
                    Dim vorCode As String
                    If vorSubject Is Nothing Then
                        vorCode = ""
                    Else
                        vorCode = vorSubject.Value
                    End If

                    Dim ndbSubject = subjects.Find(Function(s) s.Tokens.Contains("ndb"))
                    Dim ndbCode As String
                    If ndbSubject Is Nothing Then
                        ndbCode = ""
                    Else
                        ndbCode = ndbSubject.Value
                    End If

                    Dim radSubject = subjects.Find(Function(s) s.Tokens.Contains("rad"))
                    Dim rad As String
                    If radSubject Is Nothing Then
                        rad = ""
                    Else
                        rad = radSubject.Value
                    End If

                    ' Without a VOR code, both an NDB code and a radial are needed. A VOR code
                    ' alone is enough, since the VOR path uses no radial.
                    If String.IsNullOrEmpty(vorCode) AndAlso (String.IsNullOrEmpty(ndbCode) OrElse String.IsNullOrEmpty(rad)) Then
                        Rtn = Rtn & " I do not know where you are."
                        Exit Sub
                    End If

                    ' flist stays empty when the radial text matches neither case below or when no
                    ' NDB has the code. p then stays Nothing and the reply is " We have no idea
                    ' where you are."
                    Dim flist As New List(Of NavFix)

                    Dim rstr As String = ""
                    If Not String.IsNullOrEmpty(vorCode) Then
                        ' Every NavFix with the identifier is collected, whatever its type, since
                        ' several stations can share one. rstr stays empty on this path, so the
                        ' reply is just " frequency " followed by the spoken value.
                        flist = FlightData.NavFixes.Where(Function(n) n.Identifier = vorCode).Select(Function(n) n).ToList
                    ElseIf Not String.IsNullOrEmpty(ndbCode) Then
                        If Not String.IsNullOrEmpty(rad) Then
                            ' The radial must equal one of these two strings exactly. Any other
                            ' text leaves flist empty.
                            Select Case rad
                                Case "Approach Radial"
                                    Dim v As NDB
                                    ' Several NDBs may share the code, so ordering by
                                    ' DistanceFromAircraft and taking the first picks the nearest.
                                    ' FirstOrDefault gives Nothing when no NDB has the code.
                                    v = (From nf In FlightData.NDBs Where nf.Identifier = ndbCode Select nf Order By nf.DistanceFromAircraft).FirstOrDefault
                                    If v IsNot Nothing Then
                                        ' The NavFix search matches on identifier alone, so fixes
                                        ' of other types that share the NDB's code are collected
                                        ' too. The nearest of them decides, through its Type
                                        ' below, whether a VOR or an NDB frequency is read.
                                        flist = FlightData.NavFixes.Where(Function(n) n.Identifier = v.Identifier).Select(Function(n) n).ToList
                                        rstr = v.SpokenName & " Approach Radial"
                                    End If
                                Case "Departure Radial"
                                    Dim n As NDB
                                    n = (From nf In FlightData.NDBs Where nf.Identifier = ndbCode Select nf Order By nf.DistanceFromAircraft).FirstOrDefault
                                    If n IsNot Nothing Then
                                        flist = FlightData.NavFixes.Where(Function(d) d.Identifier = n.Identifier).Select(Function(d) d).ToList
                                        rstr = n.SpokenName & " Departure Radial"
                                    End If
                            End Select
                        End If
                    End If


                    ' One match is used as it is, and several are narrowed to the nearest. For
                    ' example, fixes with the same code 40 and 300 away give the one 40 away.
                    If flist.Count = 1 Then
                        p = flist.First
                    ElseIf flist.Count > 1 Then
                        p = flist.OrderBy(Function(f) f.DistanceFromAircraft).Select(Function(f) f).FirstOrDefault
                    End If

                    If p Is Nothing Then
                        Rtn = Rtn & " We have no idea where you are."
                        Exit Sub
                    End If

                    Dim spk As String
                    ' Only the three VOR types and NDB yield a frequency, and any other fix type
                    ' gives an empty string. If GetVOR or GetNDB should give Nothing, reading
                    ' Frequency throws and the Catch below takes over.
                    Select Case p.Type
                        Case NavFixType.VOR, NavFixType.VORTAC, NavFixType.VORDME
                            spk = GenerateFrequecyPhonetic(FlightData.GetVOR(p.Identifier, "").Frequency)
                        Case NavFixType.NDB
                            spk = GenerateFrequecyPhonetic(FlightData.GetNDB(p.Identifier, "").Frequency)
                        Case Else
                            spk = ""
                    End Select

                    If String.IsNullOrEmpty(spk) Then
                        Rtn = Rtn & " I am lost."
                        Exit Sub
                    End If

                    ' With a found NDB and an approach radial, the reply is the NDB's spoken name,
                    ' then " Approach Radial frequency ", then the spoken frequency. This branch
                    ' neither calls UpdatePhrase nor sets gInfoFreq.
                    Rtn = Rtn & rstr & " frequency " & spk
                Catch ex As Exception
                    Trace.WriteLine("GetInformationResponse Freq failed @ " & Now.ToString & " " & ex.ToString)
                End Try


            Case "LocalATCCtlr"
                ' The runway and the items in the next branches come from the global gATC, not
                ' from the ATC passed in.
                If gATC.AssignedRunway IsNot Nothing Then
                    Rtn = Rtn & " You are cleared to expect runway " & gATC.AssignedRunway.SpokenName
                Else
                    Rtn = Rtn & " No assigned runway at this time."
                End If


            Case "What Freq"
                ' Without a controller, or for types outside this list, nothing is appended at
                ' all.
                If ATC IsNot Nothing AndAlso {ATCControllerType.Center, ATCControllerType.RadarControl, ATCControllerType.RadarDirector, ATCControllerType.Approach, ATCControllerType.Twr_FSS, ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Apr, ATCControllerType.Twr_Uni, ATCControllerType.App_Dep}.Contains(ATC.Type) Then
                    ' The approach's own Airport supplies the spoken airport name, so that Airport
                    ' must be set whenever an approach is assigned.
                    If gATC.AssignedApproach IsNot Nothing Then
                        Rtn = Rtn & " you are cleared for the " & gATC.AssignedApproach.SpokenName & " at " & gATC.AssignedApproach.Airport.SpokenName
                    Else
                        Rtn = Rtn & " Nothing assigned."
                    End If
                End If


            Case "NAV_Alt"
                ' Zero or a negative altitude counts as no assignment. The assigned value is
                ' passed to UpdatePhrase under "Alt", as the other branches do with their own
                ' keys.
                If gATC.AssignedAltitude > 0 Then
                    Rtn = Rtn & " We cleared you to " & SpokenAssignedAltitude
                    UpdatePhrase("Alt", gATC.AssignedAltitude)
                Else
                    Rtn = Rtn & " No Altitude Assigned"
                End If


            Case "NAV_Hdg"
                ' A heading of zero counts as no assignment, the same test that altitude uses.
                If gATC.AssignedHeading > 0 Then
                    Rtn = Rtn & " Radar Vectors " & GenerateHeadingPhonetic(gATC.AssignedHeading)
                    UpdatePhrase("Hdg", gATC.AssignedHeading)
                Else
                    Rtn = Rtn & " No Heading assigned."
                End If


            Case "NAV_FREQ"
                If gATC.AssignedATCController IsNot Nothing Then
                    ' gInfoFreq is set before the reply is built. Each branch that passes a
                    ' frequency to UpdatePhrase does the same.
                    gInfoFreq = True
                    Rtn = Rtn & " Listen for " & gATC.SpokenAssignedATCController & " on Frequency " & gATC.SpokenAssignedFreq
                    UpdatePhrase("Freq", gATC.AssignedFreq)
                Else
                    Rtn = Rtn & " No Frequency assigned."
                End If


            Case "Altimeter"
                ' Altimeter sources are tried in order: the airport's current weather, then the
                ' nearest airport with weather within 100 of the aircraft, then the aircraft's own
                ' setting. After those come the nearest report with an altimeter within 100 of the
                ' airport, and finally a message that none is known.
                Dim wx As METAR
                If a IsNot Nothing Then
                    If a.CurrentWeather Is Nothing Then
                        ' When one is found, this replaces a, so the reply names the airport that
                        ' supplied the weather rather than the one asked about.
                        Dim wa As Airport = FlightData.GetNearestAirportWithWeather(gAcft.Position, 100)
                        If wa IsNot Nothing Then a = wa
                    End If
                    ' If no airport with weather was found, a is still the original airport. wx is
                    ' then Nothing and the fallbacks below are used.
                    wx = a.CurrentWeather
                    ' A report counts as usable only with an Altimeter above zero. Otherwise the
                    ' fallbacks run even when weather exists.
                    If wx IsNot Nothing AndAlso wx.Altimeter > 0 Then
                        ' A gUnitsOfMeasure of zero stores the report's Altimeter, and any other
                        ' value stores its QNH. The same choice is repeated for the report found
                        ' further below.
                        If gUnitsOfMeasure = 0 Then
                            gATCFlt.LastReportedAltimeter = wx.Altimeter
                        Else
                            gATCFlt.LastReportedAltimeter = wx.QNH
                        End If

                        UpdatePhrase("Altimeter", gATCFlt.LastReportedAltimeter.ToString)
                        ' The spoken text comes from the airport's SpokenAltimeter, not from the
                        ' stored LastReportedAltimeter. No space is added before it.
                        Rtn = Rtn & a.SpokenAltimeter & " at " & a.SpokenName
                    Else
                        ' The test reads CurrentAltimeter against 20, but both unit settings store
                        ' CurrentAcftAltimeter.
                        If gATCFlt.CurrentAltimeter > 20 Then
                            'give user altimeter
                            If gUnitsOfMeasure = 0 Then
                                gATCFlt.LastReportedAltimeter = gATCFlt.CurrentAcftAltimeter
                            Else
                                gATCFlt.LastReportedAltimeter = gATCFlt.CurrentAcftAltimeter
                            End If
                            UpdatePhrase("Altimeter", gATCFlt.LastReportedAltimeter.ToString)
                            Rtn = Rtn & " Set Altimeter "
                            Rtn = Rtn & gATCFlt.SpokenAltimeterSetting
                        Else

                            ' This search is centred on the airport's position, not the
                            ' aircraft's. An airport far from the aircraft is answered with
                            ' weather near that airport.
                            wx = FlightData.GetNearestWeatherWithAltimeter(a.Position, 100)
                            If wx IsNot Nothing Then
                                Dim alt As Single = wx.Altimeter
                                Dim baro As Single = wx.QNH
                                If gUnitsOfMeasure = 0 Then
                                    gATCFlt.LastReportedAltimeter = wx.Altimeter
                                Else
                                    gATCFlt.LastReportedAltimeter = wx.QNH
                                End If
                                UpdatePhrase("Altimeter", gATCFlt.LastReportedAltimeter.ToString)
                                ' The airport is looked up again by the report's ICAO code to get
                                ' both the spoken altimeter and its spoken name. A station that is
                                ' no known airport gives the altimeter alone.
                                Dim af As Airport = FlightData.GetAirport(wx.ICAO, False, True)
                                If af IsNot Nothing Then
                                    Rtn = Rtn & af.SpokenAltimeter & " at " & af.SpokenName
                                Else
                                    Rtn = Rtn & " Set Altimeter " & GenerateAltimeterPhonetic(gATCFlt.LastReportedAltimeter)
                                End If
                            Else
                                Rtn = Rtn & " I don't have a current altimeter setting."
                            End If
                        End If
                    End If
                ElseIf Not String.IsNullOrEmpty(Location) Then
                    ' This repeat request appears only when every fallback for the airport failed.
                    ' That means the spoken location was unknown, the controller had no airport,
                    ' and no land airport lay within 25.
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' This is reached only when no airport resolved and no location was spoken.
                    ' With a location but no airport, the branch above asks for the location again.
                    Rtn = Rtn & CurrentAltimeterSetting(True, Nothing, False)
                    ' The stored phrase value here is CurrentAltimeter, not LastReportedAltimeter.
                    UpdatePhrase("Altimeter", gATCFlt.CurrentAltimeter.ToString)
                End If

            Case "SQK_Code"
                ' The squawk code needs no airport, so this branch runs even when a is Nothing.
                Rtn = Rtn & " Squawk Code " & gATCFlt.SpokenSquawkCode
                UpdatePhrase("SQK_Code", gATCFlt.SquawkCode)

            Case "WX_Winds"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' Winds are spoken only when the airport has current weather. gPronounceWhinds
                    ' only chooses between a longer and a shorter "not available" message.
                    If a.CurrentWeather IsNot Nothing Then
                        Rtn = Rtn & a.SpokenName & gATCFlt.SpokenWinds(a)
                    Else
                        If gPronounceWhinds Then
                            Rtn = Rtn & " Winds Not Available. Try again in a few moments."
                        Else
                            Rtn = Rtn & " Winds not available."
                        End If
                    End If
                End If

            Case "WX_Wthr"
                If a Is Nothing Then
                    Rtn = Rtn & " I don't know where you or this airport are."
                    Exit Sub
                Else
                    Dim txt As String = getWeatherReadback(a)
                    ' The readback is checked for the marker text as a case-sensitive substring.
                    ' When the marker is found, the whole readback is replaced by a message
                    ' telling the pilot to retry closer to the airport.
                    If txt.Contains("Wx is not available") Then
                        Rtn = Rtn & " Wx Not Available at this position. Try again when closer to Airport."
                    Else
                        Rtn = Rtn & txt
                    End If
                End If


            Case "CURR_RWY"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' And binds tighter than Or here. Active runways are recomputed when neither
                    ' forced selection is set and no "Landing" trigger has been handled. They are
                    ' also recomputed whenever the airport has neither arrival nor departure
                    ' runways, even when a forced selection is set.
                    If Not gForcePilotRunwaySelect AndAlso Not gForceArrRwy AndAlso Not gATCFlt.State.LongHandledTriggers.Contains("Landing") OrElse a.ArrivalRunways.Count = 0 AndAlso a.DepartureRunways.Count = 0 Then a.SetActiveRunways(False)
                    Rtn = Rtn & GetSpokenActiveRunways(a)
                End If


            Case "Pattern Direction"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' The following line reads VFRArrivalRunway with no further check. It relies
                    ' on SetVFRArrivalRunway leaving a runway set, since there is no Try in this
                    ' branch.
                    If a.VFRArrivalRunway Is Nothing Then a.SetVFRArrivalRunway(Nothing, False)
                    Rtn = Rtn & " The Pattern direction is " & a.VFRArrivalRunway.CurrentPatternDirection
                End If

            Case "Pattern Altitude"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    If a.VFRArrivalRunway Is Nothing Then a.SetVFRArrivalRunway(Nothing, False)
                    Rtn = Rtn & " The Pattern Altitude is " & a.VFRArrivalRunway.PatternAltitudeFt
                End If

            Case "Tower_Freq"
                ' This is a fixed reply with no lookup and no use of the airport.
                Rtn = Rtn & " No tower available."

            Case "AtisFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else

                    ' Only the first tower controller is looked at. If that entry is Nothing,
                    ' later entries are not tried, and the reply falls through to the checks
                    ' below.
                    If a.TowerControllers.Count > 0 Then
                        If a.TowerControllers(0) IsNot Nothing Then
                            ' The tower frequency is given only when there is no current
                            ' controller or it is not a tower type.
                            If ATC Is Nothing OrElse Not {ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_FSS, ATCControllerType.Twr_Uni, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Clr_Twr, ATCControllerType.Gnd_Twr}.Contains(ATC.Type) Then
                                Dim freq = a.TowerControllers(0).Freq
                                UpdatePhrase("Freq", freq)
                                gInfoFreq = True
                                Rtn = Rtn & a.TowerControllers(0).TypeName & " frequency " & a.TowerControllers(0).SpokenFreq
                                Exit Sub
                            End If
                        End If
                    End If

                    ' This is reached when the airport has no usable first tower controller, or
                    ' when the current controller is already one of the tower types.
                    If ControllerIsTower() Then
                        Rtn = Rtn & " You are already on tower frequency."
                    Else
                        Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                    End If
                End If

            Case "FISFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' This request answers with the airport's first ATIS controller. The reply
                    ' starts with that controller's TypeName, with no space before it.
                    If a.ATISControllers.Count > 0 Then
                        If a.ATISControllers(0) IsNot Nothing Then
                            Dim freq = a.ATISControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.ATISControllers(0).TypeName & " frequency " & a.ATISControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                End If

            Case "RadarFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    If a.RadarControllers.Count > 0 Then
                        If a.RadarControllers(0) IsNot Nothing Then
                            Dim freq = a.RadarControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.RadarControllers(0).TypeName & " frequency " & a.RadarControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                End If


            Case "DirectorFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    If a.RadarDirectors.Count > 0 Then
                        If a.RadarDirectors(0) IsNot Nothing Then
                            Dim freq = a.RadarDirectors(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.RadarDirectors(0).TypeName & " frequency " & a.RadarDirectors(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                End If


            Case "DeptFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' Departure controllers are tried first, then radar controllers, then radar
                    ' directors. The first list whose first entry is not Nothing gives the
                    ' frequency.
                    If a.DepartureControllers.Count > 0 Then
                        If a.DepartureControllers(0) IsNot Nothing Then
                            Dim freq = a.DepartureControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.DepartureControllers(0).TypeName & " frequency " & a.DepartureControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    If a.RadarControllers.Count > 0 Then
                        If a.RadarControllers(0) IsNot Nothing Then
                            Dim freq = a.RadarControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.RadarControllers(0).TypeName & " frequency " & a.RadarControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    If a.RadarDirectors.Count > 0 Then
                        If a.RadarDirectors(0) IsNot Nothing Then
                            Dim freq = a.RadarDirectors(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.RadarDirectors(0).TypeName & " frequency " & a.RadarDirectors(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                End If


            Case "ApprFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' The same fallback order as the departure request applies, with approach
                    ' controllers tried first.
                    If a.ApproachControllers.Count > 0 Then
                        If a.ApproachControllers(0) IsNot Nothing Then
                            Dim freq = a.ApproachControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.ApproachControllers(0).TypeName & " frequency " & a.ApproachControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    If a.RadarControllers.Count > 0 Then
                        If a.RadarControllers(0) IsNot Nothing Then
                            Dim freq = a.RadarControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.RadarControllers(0).TypeName & " frequency " & a.RadarControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    If a.RadarDirectors.Count > 0 Then
                        If a.RadarDirectors(0) IsNot Nothing Then
                            Dim freq = a.RadarDirectors(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.RadarDirectors(0).TypeName & " frequency " & a.RadarDirectors(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                End If


            Case "ClrFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    If a.ClearanceDeliveryControllers.Count > 0 Then
                        If a.ClearanceDeliveryControllers(0) IsNot Nothing Then
                            Dim freq = a.ClearanceDeliveryControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.ClearanceDeliveryControllers(0).TypeName & " frequency " & a.ClearanceDeliveryControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                End If


            Case "GndFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    If a.GroundControllers.Count > 0 Then
                        If a.GroundControllers(0) IsNot Nothing Then
                            ' When the current controller is Clr_Gnd_Twr, ground is treated as
                            ' combined with clearance delivery. No frequency is stored then, but
                            ' the branch still exits before the "Unknown Frequency" reply.
                            If ATC Is Nothing OrElse ATC.Type <> ATCControllerType.Clr_Gnd_Twr Then
                                Dim freq = a.GroundControllers(0).Freq
                                UpdatePhrase("Freq", freq)
                                gInfoFreq = True
                                Rtn = Rtn & a.GroundControllers(0).TypeName & " frequency " & a.GroundControllers(0).SpokenFreq
                            Else
                                Rtn = Rtn & " Combined ground and Clearance Del on Clearance Del Freq"
                            End If
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " Unknown Frequency. Sorry can not help you at this location."
                End If


            Case "CTAF"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    If a.CTAFControllers.Count > 0 Then
                        If a.CTAFControllers(0) IsNot Nothing Then
                            Dim freq = a.CTAFControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.CTAFControllers(0).TypeName & " frequency " & a.CTAFControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    ' The first character of ICAO_Code chooses between two fixed replies. For
                    ' example, "KXYZ" starts with "K" and gets the CTAF reply. An empty ICAO_Code
                    ' would make First throw, and this branch has no Try.
                    If {"C", "K", "P"}.Contains(CStr(a.ICAO_Code.First)) Then
                        Rtn = Rtn & " Standard C. T. A. F. 1 2 3 decimal 9 5 on the " & a.SpokenName & " CTAF"
                    Else
                        Rtn = Rtn & " Standard U. N. I. C. O. M. 12 3 decimal 8 3 at " & a.SpokenName
                    End If
                End If


            Case "MulticomFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    If a.MulticomControllers.Count > 0 Then
                        If a.MulticomControllers(0) IsNot Nothing Then
                            Dim freq = a.MulticomControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            ' The reply calls the frequency UNICOM and does not use the
                            ' controller's TypeName as the other branches do.
                            Rtn = Rtn & " UNICOM Frequency " & a.MulticomControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " There is no Unicom Frequency listed for " & a.SpokenName
                End If


            Case "FSSFreq"
                ' When no airport is known or it has no center controller, the first airport
                ' within 50 of the aircraft that has one replaces it. The order is whatever
                ' GetAirportsWithinRange returns. The frequency then comes from that airport's FSS
                ' controllers, not its center controller.
                If a Is Nothing OrElse Not a.Controllers.Any(Function(c) c.IsCenter) Then
                    a = FlightData.GetAirportsWithinRange(gAcft.Position, 50, True).Where(Function(ap) ap.Controllers.Any(Function(ac) ac.IsCenter)).Select(Function(ap) ap).FirstOrDefault
                    If a Is Nothing Then
                        Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                        Exit Sub
                    End If
                End If

                If a.FSSControllers.Count > 0 Then
                    If a.FSSControllers(0) IsNot Nothing Then
                        Dim freq = a.FSSControllers(0).Freq
                        UpdatePhrase("Freq", freq)
                        gInfoFreq = True
                        Rtn = Rtn & a.FSSControllers(0).FullName & " frequency " & a.FSSControllers(0).SpokenFreq
                        Exit Sub
                    End If
                End If
                Rtn = Rtn & " There is no FSS Frequency listed for " & a.SpokenName


            Case "CenterFreq"
                Dim Ctr As ATCController
                ' The airport's nearest center controller is preferred. Without one, the center
                ' comes from gATC.GetATCCenter, which also covers the case where no airport was
                ' resolved.
                If a IsNot Nothing AndAlso a.NearestCenterController IsNot Nothing Then
                    Ctr = a.NearestCenterController
                Else
                    Ctr = gATC.GetATCCenter
                End If

                If Ctr IsNot Nothing Then
                    Dim freq = Ctr.Freq
                    UpdatePhrase("Freq", freq)
                    gInfoFreq = True
                    Rtn = Rtn & Ctr.FullName & " frequency " & Ctr.SpokenFreq
                Else
                    If {"HOLDING FREQUENCY", "HLD FREQ"}.Contains(RequestType) Then
                        Rtn = Rtn & " Holding frequency is usually CTAF at airport."

                    ElseIf {"EN ROUTE FREQUENCY", "ENROUTE FREQ"}.Contains(RequestType) Then
                        Rtn = Rtn & " En Route frequency is usually ACR Radar or MARS."

                    Else
                        Rtn = Rtn & " Stay current on current frequency."
                    End If
                End If


            Case "UnicomFreq"
                If a Is Nothing Then
                    Rtn = Rtn & " I did not understand you. Repeat Please for Location " & GeneratePhonetic(Location)
                Else
                    ' The reply names the controller by FullName rather than TypeName, as the FSS
                    ' branch does.
                    If a.UnicomControllers.Count > 0 Then
                        If a.UnicomControllers(0) IsNot Nothing Then
                            Dim freq = a.UnicomControllers(0).Freq
                            UpdatePhrase("Freq", freq)
                            gInfoFreq = True
                            Rtn = Rtn & a.UnicomControllers(0).FullName & " frequency " & a.UnicomControllers(0).SpokenFreq
                            Exit Sub
                        End If
                    End If
                    Rtn = Rtn & " There is no Unicom Frequency listed for " & a.SpokenName
                End If

        End Select

    End Sub

End Class
