' Part of the controller that turns speech-recognized requests into ATC replies, building up
' spoken text in a ByRef reply string and a suggested pilot response string that callers pass
' through several handlers. CheckAssignedAltitude commits a pending new altitude from the shared
' gATC state into AssignedAltitude, first raising it to a terrain or flight minimum when asked,
' and speaks either the change or a maintain instruction. The squawk and radar-contact code works
' as a pair: CheckRadarContact first lets SetFlightSquawkCode choose a code, then asks for a
' squawk and sets the RadarContact flag, and on a later call declares contact once the aircraft's
' transponder matches. The remaining handlers answer unable-initial-contact phrases and hand the
' flight to a spoken controller type at a spoken or current airport.
Partial Public Class Controller

    ''' <summary>
    ''' Time of the most recent committed altitude assignment, stamped only when AssignedAltitude
    ''' actually changes in CheckAssignedAltitude.
    ''' </summary>
    Private LastAltAssigned As Date

    ''' <summary>
    ''' Set by UnableInitialContact; nothing in this part clears it.
    ''' </summary>
    Private InitialContactUnable As Boolean

    ''' <summary>
    ''' Indicates if the ATC currently is issuing an altitude assignment, or is in the process of changing an AssignedAltitude
    ''' </summary>
    Private IsChangingAssignedAltitude As Boolean


    Public Sub CheckAssignedAltitude(ByRef Rtn As String, ByRef SugRes As String, ByVal EnforceMinAltitude As Boolean, Optional ByVal IsAppr As Boolean = False, Optional ByVal MaintainAlt As Boolean = False)
        Trace.WriteLine("Controller.CheckAssignedAltitude called. Controller.AssignedAltitude=" & gATC.AssignedAltitude & "; Controller.NewAssignedAltitude=" & gATC.NewAssignedAltitude & "; Acft.IndAlt=" & gAcft.IndicatedAltitudeMSL & "; AltVar=" & CInt(gAltVar) & "; time=" & Now.ToLongTimeString)

        ' Guards against re-entry while an assignment is being processed; the Finally block clears
        ' the flag on every exit, including the Return and exceptions.
        If IsChangingAssignedAltitude Then Exit Sub
        Try
            IsChangingAssignedAltitude = True
            Dim AssignedChange As Boolean = False
            Dim CheckedAltitude As Boolean = False
            ' Above the transition altitude both values are compared as flight levels, so
            ' AssignedChange, despite its name, is True when old and new give the same level;
            ' below it the raw feet must match. CheckedAltitude records that the previous
            ' assignment was in the flight-level range.
            If gATC.AssignedAltitude > TransitionAltitude Then
                CheckedAltitude = True
                AssignedChange = (ConvertToFlightLevel(gATC.AssignedAltitude, TransitionAltitude, False) = ConvertToFlightLevel(gATC.NewAssignedAltitude, TransitionAltitude, False))
            Else
                AssignedChange = (gATC.AssignedAltitude = gATC.NewAssignedAltitude)
            End If
            ' Spoken phrasing switches to flight levels at TransFLAlt: 18000 by default, or
            ' TransitionFlightLevelAltitude for any other transition altitude.
            Dim TransFLAlt As Integer = 18000
            If TransitionAltitude <> 18000 Then
                TransFLAlt = TransitionFlightLevelAltitude
            End If
            If gATC.NewAssignedAltitude > 60000 Then gATC.NewAssignedAltitude = 60000
            ' A zero or negative request means there is no new assignment, so the method returns
            ' without output.
            If gATC.NewAssignedAltitude > 0 Then
                ' Proceed when the request differs, or when it matches but the aircraft is still
                ' above it without descending faster than gAltChgRate. For example, with
                ' gAltChgRate 500 a vertical speed of -200 passes (-200 > -500), so the clearance
                ' is reissued.
                If Not AssignedChange OrElse ((gAcft.VerticalSpeedFPM > (gAltChgRate * -1)) AndAlso gAcft.IndicatedAltitudeMSL > gATC.NewAssignedAltitude) Then
                    Dim rr As Boolean = gATCFlt.State.DynamicFlightTriggers.Remove(DynamicFlightTriggerType.GoAroundAscendingToMinimumAltitude)    ''so we can start observing the new assigned altitude
                    If gATC.NewAssignedAltitude < gATC.AssignedAltitude Then
                        ''negotiating the altitude lower, so see if it is a valid altitude for a curr or new crse
                        If EnforceMinAltitude Then
                            Dim MinAlt As Integer
                            If IsAppr Then
                                Dim MinMag As Integer = 0
                                If Airport IsNot Nothing Then MinMag = Airport.MagVar
                                ' Approach minimum: the highest elevation on the path from the
                                ' aircraft to the next waypoint, with the bearing corrected by the
                                ' airport's magnetic variation (0 when there is no airport), plus
                                ' gMinApproachAGL of clearance.
                                MinAlt = Geo.GetMaxElevationAlongPath(gAcft.Position, gAcft.GetBearingToFix(gATCFlt.NextWaypoint.Position) + MinMag, gAcft.DistanceTo(gATCFlt.NextWaypoint.Position), 0.5) + gMinApproachAGL
                            Else
                                MinAlt = gATCFlt.FlightMinAltitude
                            End If
                            ' A request below the minimum is not honoured directly. On the first
                            ' such request the requested value is kept as DesiredDescendToAltitude
                            ' and the assignment becomes a bearing-based altitude at the minimum.
                            ' If that lies within 1000 ft of the request (for example, request
                            ' 3000 and result 4000), it counts as reached and a descent trigger is
                            ' queued; otherwise the go-around climb trigger starts.
                            If MinAlt > gATC.NewAssignedAltitude Then
                                If gATCFlt.State.DesiredDescendToAltitude = 0 Then     'registers that the pilot is remembering he is required to come down to this minimum altitude and flight should continue at the desired altitude until the min alt is reached
                                    gATCFlt.State.DesiredDescendToAltitude = gATC.NewAssignedAltitude
                                    gATC.NewAssignedAltitude = CalculateBearingBasedAltitude(MinAlt, gATCFlightPlan.RouteBearing, gATCFlightPlan.Type = FlightPlanType.VFR, True)
                                    If Math.Abs(gATCFlt.State.DesiredDescendToAltitude - gATC.NewAssignedAltitude) <= 1000 Then
                                        gATCFlt.State.DesiredDescendToAltitude = gATC.NewAssignedAltitude
                                        gTargetAltitude = gATC.NewAssignedAltitude
                                        gATCFlt.State.LongHandledTriggers.Add(LongHandledTriggerType.DescendToDesiredAltitudeAfterLeavingMinControllerAssignedAltitude)
                                    Else
                                        gATCFlt.State.DynamicFlightTriggers.Add(DynamicFlightTriggerType.GoAroundAscendingToMinimumAltitude)
                                    End If
                                Else
                                    ' With a desired descent already pending, the assignment drops
                                    ' only to the minimum and never rises above the current one.
                                    ' Assigned 5000 with MinAlt 4200 gives 4200; MinAlt 6000 keeps
                                    ' 5000 and falls through to the unchanged branch below.
                                    gATC.NewAssignedAltitude = Math.Min(MinAlt, gATC.AssignedAltitude)
                                End If
                            End If
                        End If
                    End If
                    ' Commits the change, marks it as controller-set, and publishes the new value.
                    If gATC.NewAssignedAltitude <> gATC.AssignedAltitude Then
                        gATCFlt.State.ControllerSetAltitude = True
                        gATC.AssignedAltitude = gATC.NewAssignedAltitude
                        LastAltAssigned = Now
                        SetProcessDataPair("AssignedAltitude", gATC.AssignedAltitude.ToString)
                        ' An empty result means there is nothing to say, and Rtn and SugRes are
                        ' then left as they were.
                        Dim s As String = SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar, TransFLAlt, False, MaintainAlt)
                        If Not String.IsNullOrEmpty(s) Then
                            Rtn &= vbCrLf & s
                            If SugRes Is Nothing OrElse SugRes.Length = 0 Then
                                SugRes = "I say " & s
                            Else
                                SugRes &= vbCrLf & s
                            End If
                        End If
                        If SugRes IsNot Nothing Then SugRes = SugRes.Replace(vbCr, vbCrLf).Replace(vbLf & vbLf, vbCrLf)
                        ' When the new assignment is below TransFLAlt and the previous one was
                        ' above the transition altitude, the flight-level check-in text is
                        ' appended to both strings, unless Rtn already mentions "one eight" or
                        ' "anticipate level".
                        If gATC.AssignedAltitude < TransFLAlt Then
                            If CheckedAltitude AndAlso Not Rtn.ToUpper.Contains("ONE EIGHT") AndAlso Not Rtn.ToLower.Contains("anticipate level") Then
                                Rtn &= CheckInFlightLevel(True, Nothing, False) & vbCrLf
                                SugRes &= CheckInFlightLevel(True, Nothing, False) & vbCrLf
                            End If
                        End If
                    Else
                        ' The altitude ended up unchanged (possibly after the minimum clamp
                        ' above), so the phrase is built with maintain set. When that yields
                        ' nothing and MaintainAlt was requested, an explicit maintain phrase is
                        ' spoken instead.
                        Dim s As String = SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar, TransFLAlt, False, True)
                        If String.IsNullOrEmpty(s.Trim) AndAlso MaintainAlt Then
                            Rtn &= vbCrLf & "maintain " & gATC.SpokenAssignedAltitude(TransFLAlt)
                            If SugRes Is Nothing OrElse SugRes.Length = 0 Then
                                SugRes = "I say "
                            End If
                            SugRes &= vbCrLf & "maintain " & gATC.SpokenAssignedAltitude(TransFLAlt)
                        Else
                            Rtn &= vbCrLf & s
                            If SugRes Is Nothing OrElse SugRes.Length = 0 Then
                                SugRes = "I say " & s
                            Else
                                SugRes &= vbCrLf & s
                            End If
                        End If
                    End If
                Else  '' negotiating a lower altitude before we clear the previously assigned altitude
                    ' The same altitude is already assigned and the aircraft is either descending
                    ' fast enough or at or below it, so only an explicit maintain request produces
                    ' output.
                    If MaintainAlt Then
                        Rtn &= vbCrLf & "maintain " & gATC.SpokenAssignedAltitude(TransFLAlt)
                        If SugRes Is Nothing OrElse SugRes.Length = 0 Then
                            SugRes = "I say "
                        End If
                        SugRes &= vbCrLf & "maintain " & gATC.SpokenAssignedAltitude(TransFLAlt)
                    End If
                End If
            End If
            Return
        Catch ex As Exception
            ' Errors are only traced; Rtn and SugRes keep whatever was appended before the
            ' failure.
            Trace.WriteLine("Error in [Controller.CheckAssignedAltitude]")
            Trace.WriteLine(ex.ToString)
        Finally
            IsChangingAssignedAltitude = False
        End Try
    End Sub

    ''' <summary>
    ''' The ATC will assign a new squawk code to the flight.
    ''' </summary>
    Private Sub SetFlightSquawkCode(Optional ByVal AlwaysAssignNewCode As Boolean = False)
        ' In the three VFR flight-following states a discrete code has already been issued, so the
        ' VFR-code shortcut is skipped there.
        If gATCFlt.State.State <> FlightState.DepartureVFRFlightFollowing AndAlso gATCFlt.State.State <> FlightState.EnRouteVFRFlightFollow AndAlso
               gATCFlt.State.State <> FlightState.VFRFlightFollowArrival Then       ''VFR Discrete SQ Code has already been issued IFR and we are going back to VFR flight following.
            If Not gATCFlt.VFRFlightFollowingActivated Then
                ' Outside those states, with flight following not activated and either no plan or
                ' a VFR plan, the flight gets the VFR squawk and nothing more is assigned.
                If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then     ''if on departure there is no flight plan, ATC will issue a VFR Unique Squawk Code
                    gATCFlt.SetVFRSquawkCode()
                    Exit Sub
                End If
            End If
        End If
        ' Otherwise a random code is generated when the flight still has the VFR code, when
        ' forced, or when gATCAssignsSquawkCodes is False; in every other case the existing code
        ' is kept.
        If gATCFlt.SquawkCode = gVFRSquawkCode OrElse AlwaysAssignNewCode OrElse Not gATCAssignsSquawkCodes Then    '' we will fly with a VFR Squawk code. We have already filed an IFR flight plan, so now every time we request to return to IFR flight mgmt -> get new squawk code
            gATCFlt.GenerateRandomSquawkCode()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only on the call that declares radar contact; every other path, including
    ''' falling off the end, returns False because a Boolean function defaults to False.
    ''' NotUnderstood and Sugg collect spoken text and must not be Nothing, since their methods are
    ''' called directly.
    ''' </summary>
    Private Function CheckRadarContact(ByRef NotUnderstood As String, ByRef Sugg As String) As Boolean
        Trace.WriteLine("Checking Radar Contact. " & Now.ToLongTimeString)
        SetFlightSquawkCode(False)
        ' The RadarContact flag is added when the clearance gives the squawk (AssignClearanceCode)
        ' or below when a non-VFR squawk is issued, so contact is declared only after a squawk was given.
        If gATCFlt.State.ConditionFlags.Contains(ConditionType.RadarContact) Then        ''aircraft has first requested radar contact
            If gAcft.SquawkCode = gATCFlt.SquawkCode OrElse Not gATCAssignsSquawkCodes Then
                If RadarContact Then
                    If gATCFlt.SquawkCode <> gVFRSquawkCode Then
                        ' Contact is not announced on the ground, when the aircraft already has
                        ' it, or in the cleared-for-takeoff and takeoff states; the flag then
                        ' stays set for a later call.
                        If gAcft.OnGround OrElse gAcft.RadarContact OrElse {FlightState.ClearedForTakeoff, FlightState.TakeoffIFR, FlightState.TakeoffVFR}.Contains(gATCFlt.State.State) Then
                            Return False
                        Else
                            If Not NotUnderstood.ToLower.Contains("you radar contact") Then NotUnderstood &= ", radar contact"
                            ' Clearing the flag makes this announcement a one-off, so the next
                            ' call falls through to the squawk check below.
                            Dim rtn As Boolean = gATCFlt.State.ConditionFlags.Remove(ConditionType.RadarContact)
                            gAcft.RadarContact = True
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        ' If no radar-contact phrase was produced and the transponder does not match, the
        ' controller asks for the assigned squawk. The flag is raised here only for a non-VFR
        ' code, so a VFR code never leads to a contact announcement.
        If Not NotUnderstood.ToLower.Contains("radar contact") Then
            If gATCFlt.SquawkCode <> gAcft.SquawkCode Then
                If Not gATCFlt.State.ConditionFlags.Contains(ConditionType.RadarContact) Then
                    If gATCFlt.SquawkCode <> gVFRSquawkCode Then gATCFlt.State.ConditionFlags.Add(ConditionType.RadarContact)
                End If
                NotUnderstood &= vbCrLf & "squawk " & gATCFlt.SpokenSquawkCode
                If Sugg.Length = 0 Then Sugg = "I say "
                Sugg &= vbCrLf & "squawk " & gATCFlt.SpokenSquawkCode
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets InitialContactUnable and replaces, rather than appends to, the suggestion; Response is
    ''' not read.
    ''' </summary>
    Private Sub UnableInitialContact(ByRef CommandText As String, ByVal Response As SpeechInteraction, ByRef Sugg As String)
        Trace.WriteLine("Unable Initial Contact and Reason. " & Now.ToLongTimeString)
        InitialContactUnable = True
        CommandText &= vbCrLf & "unable initial contact and reason"       ''this is the only way to mark that all initial contact functions are complete
        Sugg = "unable initial contact and reason"
    End Sub

    ''' <summary>
    ''' Only appends a line break to the command text and clears the suggestion.
    ''' </summary>
    Private Sub FlightFollowingUnableInitialContact(ByRef CommandText As String, ByVal Response As SpeechInteraction, ByRef Sugg As String)
        Trace.WriteLine("Unable Flight Following Initial Contact and Reason. " & Now.ToLongTimeString)
        CommandText &= vbCrLf
        Sugg = ""
    End Sub

    ''' <summary>
    ''' Hands the flight to a controller type spoken in Response at a spoken airport, falling back
    ''' to the current Airport when no airport is named or found.
    ''' </summary>
    Private Sub CondidtionFlightFollowingVectorsChangeArpt(ByRef Rtn As String, ByVal Response As SpeechInteraction, ByRef Sugg As String)
        Trace.WriteLine("CondidtionFlightFollowingVectorsChangeArpt. " & Now.ToLongTimeString)
        Dim Arpt As Airport = Nothing
        Dim SubjAirportCode As PhraseSubject = Response.GetSubject("AirportCodeLetter")
        If SubjAirportCode Is Nothing Then SubjAirportCode = Response.GetSubject("AirportName")
        If SubjAirportCode IsNot Nothing Then
            Dim code As String = SubjAirportCode.Value
            If Not String.IsNullOrEmpty(code) Then
                Arpt = FlightData.GetAirport(SpokenICAOCodeToLetters(code), True, True)     ''currently the speech recognition engine is outputting NATO Phonetic, so it needs to be converted to ICAO letters
            End If
        End If
        If Arpt Is Nothing Then Arpt = Airport
        Dim SubjControllerTypes As List(Of PhraseSubject) = Response.GetSubjects("ControllerCode")
        Dim SubjControllerType As PhraseSubject = Nothing
        ' When several controller codes were recognized, the last one is used.
        If SubjControllerTypes.Count > 0 Then SubjControllerType = SubjControllerTypes.Last
        If SubjControllerType IsNot Nothing AndAlso Not String.IsNullOrEmpty(SubjControllerType.Value) Then
            ' The code is the numeric value of ATCControllerType; a non-numeric or missing code
            ' skips everything and clears Sugg at the end.
            If IsNumeric(SubjControllerType.Value) Then
                Dim CtrlType As ATCControllerType = CType(Integer.Parse(SubjControllerType.Value), ATCControllerType)
                ' Without any airport only a Center request may continue; any other type is
                ' answered with not-in-database.
                If Arpt Is Nothing Then
                    If Not {ATCControllerType.Center}.Contains(CtrlType) Then
                        Rtn = Rtn & ", That airport is not in my database"
                        Sugg = Sugg & ", no result"
                        Exit Sub
                    End If
                End If
                If CtrlType = 0 Then
                    Rtn = Rtn & ""
                    Sugg = Sugg & ", no result"
                    Exit Sub
                End If
                ' On a successful assignment the reply names the new controller and frequency with
                ' contact instructions, the frequency is published, and InitialContactComplete is
                ' set back to False.
                If CtrlType = ATCControllerType.Center AndAlso gATC.AssignCenterController(Arpt) Then
                    Rtn = Rtn & "" & gATC.AssignedATCController.SpokenName.Trim & "" & gATC.SpokenAssignedFreq & GetContactInstructions(False)
                    If String.IsNullOrEmpty(Sugg) Then
                        Sugg = "I say "
                    End If
                    Sugg = Sugg & gATC.AssignedATCController.TypeName & "" & gATC.SpokenAssignedFreq
                    SetProcessDataPair("", CStr(gATC.AssignedFreq))
                    InitialContactComplete = False
                    Exit Sub
                End If
                ' An information request goes to the airport's FSS when it has one, and otherwise
                ' to its tower.
                If CtrlType = ATCControllerType.Information AndAlso Arpt IsNot Nothing Then
                    Dim Ctrls As List(Of ATCController) = Arpt.Controllers.ToList
                    If Ctrls.Find(Function(ctrl) ctrl.ControllerType = ATCControllerType.FSS) Is Nothing Then
                        CtrlType = ATCControllerType.Tower
                    Else
                        CtrlType = ATCControllerType.FSS
                    End If
                End If
                If gATC.AssignController(CtrlType, Arpt) Then
                    Rtn = Rtn & "" & gATC.AssignedATCController.SpokenName.Trim & "" & gATC.SpokenAssignedFreq & GetContactInstructions(False)
                    If String.IsNullOrEmpty(Sugg) Then
                        Sugg = "I say "
                    End If
                    If gATC.AssignedATCController.TypeName.StartsWith("") Then
                        Sugg = Sugg & "" & gATC.SpokenAssignedFreq
                    Else
                        Sugg = Sugg & gATC.AssignedATCController.TypeName & "" & gATC.SpokenAssignedFreq
                    End If
                    SetProcessDataPair("", CStr(gATC.AssignedFreq))
                    InitialContactComplete = False
                    Exit Sub
                End If
                ' If no controller could be assigned, the reply names the requested type and the
                ' airport's spoken name, and Sugg is left as it was.
                Rtn = Rtn & "" & [Enum].GetName(CtrlType.GetType, CtrlType) & "" & If(Arpt Is Nothing, "", Arpt.SpokenName)
                Exit Sub
            End If
        End If
        Rtn = Rtn & ""
        Sugg = ""
    End Sub
End Class
