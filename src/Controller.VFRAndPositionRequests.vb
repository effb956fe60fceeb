' Handles pilot voice requests about VFR flight plans, flight following, departure and landing
' time reports, and position reports over a named fix. Each request handler appends its reply to
' NewSpeech and sets or extends NewHotWord. They read and change the shared globals for the
' aircraft, ATC assignments, the flight state and the ATC flight plan. A position report can build
' a direct-to route, restart the direct-to wait and trigger an altitude check. The two helper
' functions pull a weather type and a runway from the recognised phrase subjects.
Option Strict Off
Option Explicit On

Imports P2A2021.modP2ADataGlobal

Imports P2A2021.modP2AGlobals

Partial Public Class Controller

    ''' <summary>
    ''' Set to True only around the CheckAssignedAltitude call in SetCurrentPosition, and back to
    ''' False right after it.
    ''' </summary>
    Private bPilotDirectTo As Boolean

    Private Sub VFRCancellationRequest(ByRef NewSpeech As String, ByVal Interaction As SpeechInteraction, ByRef NewHotWord As String)
        Trace.WriteLine("VFRCancellationRequest:" & Now.ToLongTimeString)

        AirborneTrafficAlertsOn = False
        gATCFlt.VFRFlightFollowingActivated = False

        NewSpeech = NewSpeech & " Roger, VFR flight plan cancelled."

        ' The state to restore is worked out before State.Clear() below. On the ground it stays
        ' Initialized. In the air, any state other than DepartureIFR becomes EnRouteVFR.
        Dim priorstate As FlightState = FlightState.Initialized
        If Not gAcft.OnGround Then
            Select Case gATCFlt.State.State
                Case FlightState.DepartureIFR
                    priorstate = FlightState.DepartureVFR ' shouldn't be possible to be here because this goes to departure VFR instead
                Case Else
                    priorstate = FlightState.EnRouteVFR
            End Select
            ' Airborne cancellation drops the assigned altitude and every assigned procedure,
            ' since the flight plan becomes VFR.
            gATC.AssignedAltitude = 0
            gATC.AssignedApproach = Nothing
            gATC.AssignedSID = Nothing
            gATC.AssignedSTAR = Nothing

        End If

        gATCFlightPlan.Type = FlightPlanType.VFR

        ' The position confirmation and sign-off are added to the speech while
        ' AssignedATCController is still set. The controller is cleared only afterwards.
        ConfirmPosition(NewSpeech, NewHotWord)
        NewSpeech = NewSpeech & Me.GetATCSignoff(False)

        gATC.AssignedATCController = Nothing

        ' Clear runs before the state assignment, so the state saved above is what remains.
        gATCFlt.State.Clear()

        gATCFlt.State.State = priorstate


    End Sub

    Private Sub VFRFlightFollowingRequest(ByRef NewSpeech As String, ByVal Interaction As SpeechInteraction, ByRef NewHotWord As String)
        Trace.WriteLine("VFRFlightFollowingRequest:" & Now.ToLongTimeString)

        AirborneTrafficAlertsOn = False
        gATCFlt.VFRFlightFollowingActivated = False

        NewSpeech = NewSpeech & " Roger, VFR flight following cancelled."

        ' On the ground the flight goes back to Initialized. In the air, each flight-following
        ' state maps to its plain VFR state, and any other state is left unchanged.
        If gAcft.OnGround Then
            gATCFlt.State.State = FlightState.Initialized
        Else

            Select Case gATCFlt.State.State
                Case FlightState.DepartureVFRFlightFollowing
                    gATCFlt.State.State = FlightState.DepartureVFR
                Case FlightState.EnRouteVFRFlightFollow
                    gATCFlt.State.State = FlightState.EnRouteVFR
                Case FlightState.VFRFlightFollowArrival
                    gATCFlt.State.State = FlightState.VFRArrival
            End Select

        End If

        ConfirmPosition(NewSpeech, NewHotWord)
        NewSpeech = NewSpeech & Me.GetATCSignoff(False)

        gATC.AssignedATCController = Nothing
    End Sub

    Private Sub SetCurrentAirport(ByRef NewSpeech As String, ByVal Interaction As SpeechInteraction, ByRef NewHotWord As String)
        Dim STitle As String = "SetCurrentAirport:"
        Dim ds As PhraseSubject = Nothing
        Dim ts As PhraseSubject = Nothing
        Dim ss As PhraseSubject = Nothing
        Dim zTime As String = ""
        Dim destCode As String = ""

        Trace.WriteLine(STitle & Now.ToLongTimeString)

        If gATCFlightPlan Is Nothing Then
            NewSpeech = NewSpeech & " An IFR flight plan is required first."
            Return
        End If

        ' SA_AIRPORT supplies the departure code and SA_TIME is used as the arrival code. Both
        ' must be present, or the reply falls back to a default airport.
        ds = Interaction.GetSubject("SA_AIRPORT")
        ts = Interaction.GetSubject("SA_TIME")
        ss = Interaction.GetSubject("SA_ZULU")

        ' With no spoken time, the current spoken Zulu time is used. A subject named SA_ZULU gets
        ' " Zulu" appended, so a value of 1430 gives "1430 Zulu".
        If ss Is Nothing OrElse String.IsNullOrEmpty(ss.Value) Then
            zTime = SpokenZuluTime
        Else
            zTime = ss.Value
            If ss.Name = "SA_ZULU" Then zTime = zTime & " Zulu"
        End If

        If ds Is Nothing OrElse String.IsNullOrEmpty(ds.Value) OrElse ts Is Nothing OrElse String.IsNullOrEmpty(ts.Value) Then

            Dim na As Airport
            ' The fallback uses the flight plan's departure airport if it has one, and otherwise
            ' the airport nearest the aircraft.
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing Then
                na = gATCFlightPlan.DepartureAirport
            Else
                na = gAcft.NearestAirport
            End If
            NewSpeech = NewSpeech & " Roger, I'll mark time " & zTime & " in the flight log as departure from " & SpokenCurrentAirportName(na) & ", current altimeter " & GenerateAltimeterPhonetic(na.CurrentAltimeter)
            NewHotWord = "Current altimeter " & GenerateAltimeterPhonetic(na.CurrentAltimeter)
            Return
        End If

        destCode = SpokenICAOCodeToLetters(ds.Value)
        ' The spoken code is turned into letters before the lookup. An unknown airport ends the
        ' request after replying with the raw spoken value.
        Dim depAp As Airport = FlightData.GetAirport(destCode, True, True)
        If depAp Is Nothing Then
            NewSpeech = NewSpeech & " No airport named " & ds.Value & " was found."
            Return
        End If
        Dim arrivalCode As String = SpokenICAOCodeToLetters(ts.Value)

        ' The wording changes only when both codes match the plan's departure and destination and
        ' the plan is not VFR. In that one case the reply is "Departure point set to". Every other
        ' case gives the same "mark time" reply as the fallback.
        If destCode = gATCFlightPlan.DepartureAirportICAOCode Then
            If arrivalCode = gATCFlightPlan.DestinationAirportICAOCode Then
                If gATCFlightPlan.Type = FlightPlanType.VFR Then
                    NewSpeech = NewSpeech & " Roger, I'll mark time " & zTime & " in the flight log as departure from " & SpokenCurrentAirportName(depAp) & ", current altimeter " & GenerateAltimeterPhonetic(depAp.CurrentAltimeter)
                    NewHotWord = "Current altimeter " & GenerateAltimeterPhonetic(depAp.CurrentAltimeter)
                Else
                    NewSpeech = NewSpeech & " Departure point set to " & SpokenCurrentAirportName(depAp) & ", current altimeter " & GenerateAltimeterPhonetic(depAp.CurrentAltimeter)
                    NewHotWord = "Current altimeter " & GenerateAltimeterPhonetic(depAp.CurrentAltimeter)
                End If
                Return
            End If
        End If
        NewSpeech = NewSpeech & " Roger, I'll mark time " & zTime & " in the flight log as departure from " & SpokenCurrentAirportName(depAp) & ", current altimeter " & GenerateAltimeterPhonetic(depAp.CurrentAltimeter)
        NewHotWord = "Current altimeter " & GenerateAltimeterPhonetic(depAp.CurrentAltimeter)
    End Sub

    Private Sub LandingTimeReport(ByRef NewSpeech As String, ByVal Interaction As SpeechInteraction, ByRef NewHotWord As String)
        Trace.WriteLine("LandingTimeReport " & Now.ToLongTimeString)

        If gATCFlightPlan Is Nothing Then
            NewSpeech = NewSpeech & " An active flight plan is required first."
            Return
        End If

        Dim ts As PhraseSubject = Interaction.GetSubject("SA_ZULU")

        Dim zTime As String = ""

        ' The time is resolved the same way as in SetCurrentAirport. Only the speech and hot word
        ' are produced; no flight state changes.
        If ts Is Nothing OrElse String.IsNullOrEmpty(ts.Value) Then
            zTime = SpokenZuluTime
        Else
            zTime = ts.Value
            If ts.Name = "SA_ZULU" Then zTime = zTime & " Zulu"
        End If
        NewSpeech = NewSpeech & " Landing time is " & zTime & "."
        NewHotWord = "Landing time reported."

    End Sub

    Private Sub SetCurrentPosition(ByRef NewSpeech As String, ByVal Interaction As SpeechInteraction, ByRef NewHotWord As String)
        Trace.WriteLine("SetCurrentPosition" & Now.ToLongTimeString)

        Dim fixSubjectTitle As String = "SA_FIX"

        Dim ds As PhraseSubject = Interaction.GetSubject(fixSubjectTitle)


        If ds Is Nothing OrElse String.IsNullOrEmpty(ds.Value) Then
            NewSpeech = NewSpeech & " Fix name required."
            Return
        End If


        Dim newHeading As String = ATC.PreferredSpokenUserCallSign
        Dim nearNavFix As NavFix = Nothing

        Dim dds As PhraseSubject = Interaction.GetSubject(fixSubjectTitle)
        If dds IsNot Nothing AndAlso Not String.IsNullOrEmpty(dds.Value) Then

            ' The nearest fix with the spoken identifier is searched for relative to the
            ' aircraft's current position.
            nearNavFix = FlightData.GetNearestNavFix(SpokenICAOCodeToLetters(dds.Value), gAcft.Position) 'first priority is to check for nearby fixes

        End If

        If nearNavFix Is Nothing Then
            NewSpeech = NewSpeech & " No fix named " & dds.Value & " was found."
            Return ' not valid,return
        End If

        ' With no flight plan, a position report creates an activated VFR plan named after the
        ' fix. Its departure airport is then filled in from the nearest airport.
        If gATCFlightPlan Is Nothing Then


            gATCFlightPlan = New FltPlan With {
                .Name = "VFR to " & nearNavFix.Identifier,
                .Type = FlightPlanType.VFR,
                .Status = FlightPlanStatus.Activated
            }

        End If

        If gATCFlightPlan.DepartureAirport Is Nothing Then
            gATCFlightPlan.DepartureAirport = gAcft.NearestAirport

        End If

        gATCFlt.SetNearestActiveWaypoint()


        ' The turn point lies ahead on the current heading. Its distance is the turn distance plus
        ' TAS/1200 NM, which is the distance flown in 3 seconds. At 120 knots TAS this adds 0.1
        ' NM.
        Dim turnDistance = Geo.GetTurnDistance(gAcft.MagHeading, CInt(gAcft.GetBearingToFix(nearNavFix.Position)), gAcft.TASKts) + gAcft.TASKts / 1200
        Dim newTurnPosition As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(gAcft.Position, gAcft.MagHeading, turnDistance)

        Dim result As DirectToResult = CreateDirectToFPL(gATCFlightPlan, newTurnPosition, gATCFlt.NextWaypoint, New FPWpt(nearNavFix), False)
        ' Only Approved and NewTODAndDescentRate count as success. On success, the assigned SID,
        ' STAR and approach are taken from the plan's active procedures.
        If {DirectToResult.Approved, DirectToResult.NewTODAndDescentRate}.Contains(result) Then

            gATC.AssignedSID = gATCFlightPlan.ActiveSIDPlan
            gATC.AssignedSTAR = gATCFlightPlan.ActiveSTARPlan
            gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
            gATCFlt.SetNearestActiveWaypoint()

            NewSpeech = NewSpeech & " Roger, I'll mark our current position as passing over " + GeneratePhonetic(nearNavFix.Identifier) + "."

            ' An existing hot word is kept and the phrase is appended to it. Otherwise a shorter
            ' phrase is used.
            If NewHotWord.Length > 0 Then
                NewHotWord = NewHotWord & " Roger, I'll mark our current position as passing over " + GeneratePhonetic(nearNavFix.Identifier) + "."
            Else
                NewHotWord = "Current position passing over " + GeneratePhonetic(nearNavFix.Identifier) + "."
            End If

            ' "Proceed direct" is added only when the route has more than three entries and the
            ' fix is not the destination airport.
            If gATCFlightPlan.Route.Count > 3 Then
                If Not nearNavFix.Identifier = gATCFlightPlan.DestinationAirportICAOCode Then
                    NewSpeech = NewSpeech & " We will proceed direct "
                    NewHotWord = NewHotWord & " We will proceed direct "
                End If
            End If

            If gATCFlightPlan.Type = FlightPlanType.VFR Then
                NewSpeech = NewSpeech & " This will be our VFR arrival point "
                NewHotWord = NewHotWord & " This will be our VFR arrival point "
            End If

            If result = DirectToResult.NewTODAndDescentRate Then

                Dim fpw As FPWpt = gATCFlightPlan.FindNextWaypoint(gAcft.Position, 0)

                ' A descent is announced only when the next waypoint's target altitude is below
                ' the current assigned altitude. The transition altitude comes from the
                ' controller's airport, or from the nearest land airport if that is Nothing.
                If fpw.TargetAltitude < gATC.AssignedAltitude Then
                    Dim ap As Airport = Airport
                    If ap Is Nothing Then ap = gAcft.NearestLandAirport
                    NewSpeech = NewSpeech & " We'll begin descent to target altitude of " & fpw.Name & " , " & GenerateAltitudePhonetic(fpw.TargetAltitude, ap.TransitionAltitude.Value)
                End If

            End If

            ' The direct-to wait starts before the next waypoint is recomputed. If none is found,
            ' the plan is validated and the lookup is tried once more.
            gATCFlt.State.StartDirectToWait(gDirectToPauseSeconds)
            gATCFlt.SetNearestActiveWaypoint()

            bPilotDirectTo = True


            If gATCFlt.NextWaypoint Is Nothing Then
                gATCFlightPlan.Validate(True, 0, False)
                gATCFlt.SetNearestActiveWaypoint()
            End If

            If gATCFlt.NextWaypoint IsNot Nothing Then
                ' When the next waypoint's minimum safe altitude is above the indicated altitude,
                ' the new assignment is the higher of that minimum and the current assignment. For
                ' example, a minimum of 5000 with 3000 assigned gives 5000. Values above the
                ' transition altitude are converted to a flight level.
                If gATCFlt.NextWaypoint.MinSafeAltitude > gAcft.IndicatedAltitudeMSL Then
                    gATC.NewAssignedAltitude = Math.Max(gATCFlt.NextWaypoint.MinSafeAltitude, gATC.AssignedAltitude)
                    If gATC.NewAssignedAltitude > TransitionAltitude Then gATC.NewAssignedAltitude = CInt(ConvertToFlightLevelAltitude(gATC.NewAssignedAltitude, True))
                End If
            End If

            CheckAssignedAltitude(NewSpeech, NewHotWord, True, False, False)

            bPilotDirectTo = False


            gATCFlightPlan.Status = FlightPlanStatus.Activated

        Else
            ' When the direct-to is rejected, the reply states the fix but the route is left
            ' unchanged.
            NewSpeech = NewSpeech & " Current position to reported as passing over " + GeneratePhonetic(nearNavFix.Identifier) + ", no routing created."
            If NewHotWord.Length > 0 Then
                NewHotWord = NewHotWord & ", no routing created."
            Else
                NewHotWord = ", no routing created."
            End If
        End If


    End Sub

    Private Function GetWeatherTypeFromSpeech(ByVal Interaction As SpeechInteraction) As String
        Dim weatherSubject As PhraseSubject = Interaction.GetSubject("S_WEATHER")
        ' Without an S_WEATHER subject the function returns "CONDITIONS". The match on "wind" is
        ' case-sensitive. A value of "rain wind" returns the text before it, "rain ", including
        ' the trailing space.
        Dim weatherType As String = "CONDITIONS"
        If weatherSubject IsNot Nothing Then
            If weatherSubject.Value.Contains("wind") Then
                weatherType = weatherSubject.Value.Substring(0, weatherSubject.Value.IndexOf("wind"))
            Else
                weatherType = weatherSubject.Value
            End If
        End If
        Return weatherType
    End Function
    Private Function GetRunwaySelectFromSpeech(ByVal Interaction As SpeechInteraction) As Runway

        Dim runwaySubject As PhraseSubject = Interaction.GetSubject("S_RWY")
        Dim runwaySpoken As String = GetRunwayNumberFromSpeech(Interaction)

        Dim rn As Runway

        ' A runway is looked up only when gForcePilotRunwaySelect is set and a runway number was
        ' spoken. In all other cases, and when the airport has no such runway, rn is returned
        ' without being assigned, so it is Nothing.
        If gForcePilotRunwaySelect Then
            If Not String.IsNullOrEmpty(runwaySpoken) Then
                Dim rw As Runway = Airport.GetRunway(runwaySpoken)
                If rw IsNot Nothing Then
                    rn = rw
                End If
            End If
        End If
        Return rn


    End Function
End Class
