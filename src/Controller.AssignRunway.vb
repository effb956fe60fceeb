' Handles spoken requests to assign or change runways. AssignRunwaySpeech resolves the airport
' named in the "Rwy" subject, or falls back to the controller's own airport, and then calls
' AssignRunway to build a reply with weather, altimeter and the expected VFR arrival runway.
' AssignDepartureRunway picks the controller from the "Atl", "ATC1" or "TWR" subjects. On the
' ground path it sets a departure runway: it records the user's choice for VFR or unplanned
' flights, or rebuilds and refiles the ATC flight plan for IFR. On the airborne "TWR" path it sets
' an arrival runway in the same two ways. All three append to the ByRef ReplyPhrase and set
' Instructions, and they share the global aircraft, ATC and flight plan state.
Option Strict Off
Option Explicit On

Imports System.Text
Imports Pilot2ATC.Classes

Partial Public Class Controller

    ''' <summary>
    ''' Appends to ReplyPhrase instead of replacing it, so callers can chain several answers;
    ''' Instructions is set only when a runway reply is produced.
    ''' </summary>
    Private Sub AssignRunwaySpeech(ByRef ReplyPhrase As String, ByVal Interaction As SpeechInteraction, ByRef Instructions As String)

        System.Diagnostics.Trace.WriteLine("AssignRunway " & Now.ToLongTimeString)

        Dim Apt As Airport = Nothing
        Dim Subj As PhraseSubject

        Subj = Interaction.GetSubject("Rwy")
        ' With no airport named, the controller's own airport is used, so this path never reports
        ' "not found".
        If Subj Is Nothing OrElse String.IsNullOrEmpty(Subj.Value) Then
            Apt = Me.Airport
        Else
            ' A five-token value that begins "RWY " has every "RWY " removed before it is matched
            ' as a code. For example, "RWY K S E A" becomes "K S E A", which is then passed to the
            ' spoken-code helper.
            If Subj.Value.Split(New Char() {" "c}).Count = 5 Then
                If Subj.Value.ToUpper.StartsWith("RWY ") Then
                    Subj.Value = Subj.Value.ToUpper.Replace("RWY ", "") 'use of "Rwy" messes up name
                End If
            End If

            'Some airports have code beginning with a number e.g. 79G
            Apt = FlightData.GetAirport(modGlobalSpeech.SpokenICAOCodeToLetters(Subj.Value), True, True)
            ' Returns early with only the apology, leaving Instructions unchanged.
            If Apt Is Nothing Then
                ReplyPhrase &= "Sorry, I could not find an airport called " & Subj.Value
                Return
            End If
        End If

        If Not Apt Is Nothing Then
            ReplyPhrase &= AssignRunway(Apt)
            Instructions = "Assigned runway"
        End If

    End Sub

    ''' <summary>
    ''' Builds one spoken sentence. If the requested airport has no usable METAR, a nearby airport
    ''' that has one is used, and the runway is still taken from the requested airport.
    ''' </summary>
    Private Function AssignRunway(ByVal AirportObj As Airport) As String

        System.Diagnostics.Trace.WriteLine("AssignRunway2 " & Now.ToLongTimeString)

        'Get weather at this airport
        Dim RequestedAirport As Airport = AirportObj
        ' A Nothing airport yields only the apology in the Else branch.
        If Not AirportObj Is Nothing Then
            Dim m As METAR = AirportObj.CurrentWeather
            Dim sb As New StringBuilder
            ' "Not available" in FullString is treated the same as a missing METAR.
            If m Is Nothing OrElse m.FullString = "Not available" Then
                sb.Append("nearest equipped airport, ")
                ' Searches for the nearest airport with weather, within 25, around the requested
                ' airport. AirportObj now refers to that other airport for the weather part.
                AirportObj = FlightData.GetNearestAirportWithWeather(RequestedAirport.Position, 25)
                If AirportObj Is Nothing Then
                    ' With no reporting airport nearby, the reply is just "nearest equipped
                    ' airport, " and no runway is given.
                    Return sb.ToString
                Else
                    sb.Append(AirportObj.SpokenName & ", reports ")
                    m = AirportObj.CurrentWeather
                End If
            End If
            If Not m Is Nothing Then
                If Not m.FullString = "Not available" Then
                    sb.Append(AirportObj.SpokenName & " is reporting " & SpokenSkyCondition(m.SkyCondition) & ", ")
                    ' A positive numeric visibility is spoken digit by digit in miles. Any other
                    ' non-empty text is read as it stands. An empty value adds only a separator.
                    If IsNumeric(m.VisibilitySM) AndAlso CType(m.VisibilitySM, Double) > 0 Then
                        'UW-M visabilitiy format
                        sb.Append(" visibility " & GenerateSmallNumberPhonetic(m.VisibilitySM) & " miles, ")
                    ElseIf Not String.IsNullOrEmpty(m.VisibilitySM) Then
                        sb.Append(" visibility " & m.VisibilitySM)
                    Else
                        sb.Append(", ")
                    End If

                    sb.Append(modGlobalSpeech.GetSpokenWinds(m.WindDirStr, m.WindSpeedKts, m.WindGustKts))
                    ' An altimeter of 0 is taken as missing. The nearest METAR with an altimeter
                    ' within 100 is then used, and its station is named. If none is found, the
                    ' altimeter is left out.
                    If m.Altimeter = 0 Then
                        'Try nearer (closer) standalone metars
                        Dim m2 As METAR = FlightData.GetNearestWeatherWithAltimeter(AirportObj.Position, 100)
                        If Not m2 Is Nothing Then
                            Dim af As Airport = FlightData.GetAirport(m2.ICAO, False, True)
                            If Not af Is Nothing Then
                                sb.Append(", " & af.SpokenAltimeter & " at " & af.SpokenName & ", ")
                            End If
                        Else
                            'No Altimeter info available.
                        End If
                    Else
                        sb.Append(", altimeter " & AirportObj.SpokenAltimeter & ", ")
                    End If
                End If
            End If

            ' A VFR arrival runway is chosen only when none is set yet. The sentence below reads
            ' this property's name and pattern direction.
            If RequestedAirport.VFRArrivalRunway Is Nothing Then RequestedAirport.SetVFRArrivalRunway(Nothing, False)

            ' When the weather came from a fallback airport, the requested airport is named again
            ' so the runway is tied to the right field.
            If Not ReferenceEquals(RequestedAirport, AirportObj) Then
                sb.Append(" " & RequestedAirport.SpokenName)
            Else
                sb.Append(" ")
            End If

            sb.Append("Expect Runway " & RequestedAirport.VFRArrivalRunway.SpokenName & " " & RequestedAirport.VFRArrivalRunway.CurrentPatternDirection & " for arrivals.")

            ' Assigning to the function name sets the return value.
            AssignRunway = sb.ToString
        Else
            AssignRunway = "Sorry.  I don't know anything about that airport."
        End If

    End Function

    ''' <summary>
    ''' Sets a departure runway for the ground controller ("ATC1") or an arrival runway for the
    ''' tower ("TWR"). The path taken depends on whether an ATC flight plan exists and whether it is
    ''' VFR.
    ''' </summary>
    Private Sub AssignDepartureRunway(ByRef ReplyPhrase As String, ByVal Interaction As SpeechInteraction, ByRef Instructions As String)

        Dim RwyName As String = ""
        Dim s As PhraseSubject
        Dim AtcSubj As PhraseSubject

        s = Interaction.GetSubject("Rwy")
        If Not s Is Nothing Then
            If Not String.IsNullOrEmpty(s.Value) Then
                ' The spoken runway is converted to a runway name. Everything below needs a
                ' non-empty name, which also means s is non-Nothing from here on.
                RwyName = modGlobalSpeech.SpokenRunwayToRunwayName(s.Value, False)
            End If
        End If

        System.Diagnostics.Trace.WriteLine("AssignDepartureRunway " & IIf(gAcft.OnGround, "on ramp", "Airborne") & " " & RwyName)

        If String.IsNullOrEmpty(RwyName) Then
            ReplyPhrase &= "Sorry, say again runway? "
            Instructions = "Asking for runway name"
            Return
        End If

        AtcSubj = Interaction.GetSubject("Atl")
        ' Without "Atl", the "ATC1" subject is used. With "Atl", a new subject is made whose name
        ' comes from whether the aircraft is on the ground ("ATC1") or airborne ("TWR").
        If AtcSubj Is Nothing Then
            AtcSubj = Interaction.GetSubject("ATC1")
        Else
            AtcSubj = New PhraseSubject
            If gAcft.OnGround Then
                AtcSubj.Name = "ATC1"
            Else
                AtcSubj.Name = "TWR"
            End If
        End If

        ' "TWR" is tried last, so "ATC1" takes priority when both subjects are present.
        If AtcSubj Is Nothing Then AtcSubj = Interaction.GetSubject("TWR")

        If AtcSubj Is Nothing Then
            ReplyPhrase &= "Sorry, say again to whom?"
            Instructions = "Asking for name"
            Return
        End If

        'Which flight Plan are we going to work with
        Dim fp As FltPlan = gGPSFlightPlan

        If gAcft Is Nothing Then Return
        Dim Ap As Airport

        ' Any other controller name ends the request with no reply added.
        Select Case AtcSubj.Name
            Case "ATC1"
                System.Diagnostics.Trace.WriteLine("Dep runway " & s.Value)

                If Not fp Is Nothing Then
                    ' The GPS flight plan's departure airport is used if a plan exists; otherwise
                    ' the aircraft's nearest airport is used.
                    Ap = fp.DepartureAirport
                Else
                    Ap = gAcft.NearestAirport
                End If

                If Ap Is Nothing Then
                    Return
                End If

                ' With no ATC plan or a VFR one, the user's runway is forced. The runway becomes
                ' both the airport's active departure runway and the ATC's assigned runway.
                If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then
                    gForceDepRwy = True
                    Ap.UserSelectedDepRwy = Ap.GetRunway(RwyName)

                    ' An unknown runway name leaves UserSelectedDepRwy as Nothing. gForceDepRwy
                    ' has already been set at this point.
                    If Ap.UserSelectedDepRwy Is Nothing Then
                        ReplyPhrase = ReplyPhrase & "Could not find runway " & s.Value & " at this airport"
                        Instructions = "Asking for a valid runway name"
                        Return
                    End If

                    Ap.ActiveDepartureRunway = Ap.UserSelectedDepRwy

                    gATC.AssignedRunway = Ap.ActiveDepartureRunway

                    ReplyPhrase &= "Request accepted " & s.Value & "."

                    ' If the aircraft is not near the takeoff position, a controller is requested
                    ' for the airport with "1". A handoff is spoken only when that controller's
                    ' type differs from the current one.
                    If Not gATC.AssignedRunway.NearTakoffPosition(gAcft.Position) Then

                        ' A False result ends the method. The acceptance text already appended is
                        ' kept.
                        If Not gATC.AssignControllerFor(Ap, "1", Nothing) Then
                            'Stay with this ATC
                            Return
                        End If

                        If Not Me.ATC.TypeName = gATC.AssignedATCController.TypeName Then
                            ReplyPhrase = ReplyPhrase & " Contact " & gATC.AssignedATCController.TypeName & " " & gATC.AssignedATCController.SpokenFreq & ", " & FrequencyHandoffInstructions(False)
                            Instructions = "Changing to " & gATC.AssignedATCController.TypeName & " " & gATC.AssignedATCController.SpokenFreq
                        Else
                            ReplyPhrase = ReplyPhrase & " Do not report for arrivlal we will tell you when to start flightplan"
                            Instructions = "Assigned runway"
                        End If
                    Else
                        ReplyPhrase = ReplyPhrase & " Do not report for arrivlal we will tell you when to start flightplan"
                        Instructions = "Assigned runway"
                    End If
                Else
                    ' IFR path. A different controller returned for "201" causes a handoff and an
                    ' immediate return, with no runway change.
                    If gATC.AssignControllerFor(Ap, "201", Nothing) Then
                        If Not Me.ATC.TypeName = gATC.AssignedATCController.TypeName Then
                            ReplyPhrase = ReplyPhrase & " Contact " & gATC.AssignedATCController.TypeName & " " & gATC.AssignedATCController.SpokenFreq & " "
                            Instructions = "Changing to " & gATC.AssignedATCController.TypeName & " " & gATC.AssignedATCController.SpokenFreq
                            Return

                        End If
                    End If
                    ' Asking for the runway already assigned changes nothing.
                    If RwyName = gATC.AssignedRunway.RwyName Then
                        'Commander has already been assigned the correct runway.
                        Return
                    End If

                    If Not gAcft.OnGround Then Return
                    ' Changes the runway on the GPS plan and clones it into the ATC plan.
                    ' CloningFlightPlan is held True while the route is rebuilt. The first route
                    ' point is then marked passed and the departure is set up. The filed/changed
                    ' handlers run, the GPS active waypoint is reset, and the ATC plan is marked
                    ' Filed.
                    If Not gGPSFlightPlan Is Nothing AndAlso Not fp Is Nothing Then
                        Ap.ChangeDepartureRunway(RwyName, fp, True)
                        gATCFlightPlan = fp.Clone(True)
                        gATCFlightPlan.CloningFlightPlan = True
                        System.Diagnostics.Trace.WriteLine("Rebuild ATC from AssignDepartureRunway")
                        gATCFlightPlan.BuildFPRoute(True)
                        gATCFlightPlan.CloningFlightPlan = False
                        If gATCFlightPlan.Route.Count > 0 Then
                            gATCFlightPlan.Route(0).Passed = True
                        End If
                        Ap.SetUpForDeparture(fp, RwyName, True)
                        gOnGPSFlightPlanFiled(fp)
                        gOnGPSFlightPlanChanged(fp)
                        gGPS.SetNearestActiveWaypoint()
                        gATCFlightPlan.Status = FlightPlanStatus.Filed
                    End If

                    ' The reply differs only by whether a SID is active, and both set "Ready for
                    ' clearance".
                    If Not gATCFlightPlan.ActiveSIDPlan Is Nothing Then
                        ReplyPhrase &= "Request accepted " & s.Value & " will read you your clearance"
                        Instructions = "Ready for clearance"
                    Else
                        ReplyPhrase = ReplyPhrase & "Request accepted " & s.Value & "."
                        Instructions = "Ready for clearance"
                    End If
                End If

            Case "TWR"
                ' Arrival runways are only handled while airborne; on the ground this case does
                ' nothing.
                If Not gAcft.OnGround Then
                    System.Diagnostics.Trace.WriteLine("AssignArrivalRunway " & s.Value)

                    If Not fp Is Nothing Then
                        Ap = fp.DestinationAirport
                    Else
                        Ap = gAcft.NearestAirport
                    End If

                    If Not Ap Is Nothing Then
                        ' The VFR arrival path mirrors the departure path, using gForceArrRwy and
                        ' UserSelectedArrRwy.
                        If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then
                            gForceArrRwy = True
                            Ap.UserSelectedArrRwy = Ap.GetRunway(RwyName)

                            If Not Ap.UserSelectedArrRwy Is Nothing Then
                                Ap.ActiveArrivalRunway = Ap.UserSelectedArrRwy
                                gATC.AssignedRunway = Ap.ActiveArrivalRunway

                                ReplyPhrase = ReplyPhrase & "Request accepted for arrival " & s.Value & "."

                                ' The controller is requested for "Airborne", passing the current
                                ' ATC. A different type triggers a handoff; the same type gives
                                ' the pattern-entry phrase instead.
                                If gATC.AssignControllerFor(Ap, "Airborne", Me.ATC) Then
                                    If Not Me.ATC.TypeName = gATC.AssignedATCController.TypeName Then
                                        ReplyPhrase = ReplyPhrase & " Contact " & gATC.AssignedATCController.TypeName & " " & gATC.AssignedATCController.SpokenFreq & " " & FrequencyHandoffInstructions(False)
                                        Instructions = "Changing to " & gATC.AssignedATCController.TypeName & " " & gATC.AssignedATCController.SpokenFreq
                                    Else
                                        ReplyPhrase &= ". expect pattern entry from " & gATC.AssignedRunway.CurrentPatternDirection & " for " & gATC.AssignedRunway.SpokenName
                                        Instructions = "Assigned runway"
                                    End If
                                End If
                            Else
                                ReplyPhrase = ReplyPhrase & "Could not find runway " & s.Value
                                Instructions = "Wildly inaccurate runway name given request a valid runwayname at this airport"
                            End If

                        ElseIf (Not gATCFlt.State.LongHandledTriggers.Contains("ArrivalStdIAP")) OrElse
                            (gATCFlt.State.State = FlightState.EnRouteIFR OrElse
                            {FlightState.TODDescent, FlightState.IFRDescent, FlightState.STARDescent}.Contains(gATCFlt.State.State) AndAlso
                            gAcft(gATCFlightPlan.DestinationAirport.Position) / gAcft.GSNMperMin <
                            gAcft.IndicatedAltitudeMSL / gATCFlightPlan.DescentRate * 1.5
                            ) Then

                            ' This IFR branch is reached when "ArrivalStdIAP" has not yet been
                            ' handled, or when the flight is en route IFR, or when it is
                            ' descending and near enough. AndAlso binds tighter than OrElse, so
                            ' the time test applies only to the descent states. Near enough means
                            ' that gAcft for the destination position, divided by GSNMperMin, is
                            ' below 1.5 times altitude over descent rate. For example, 6000 ft at
                            ' 1000 ft/min gives 9; 30 nm at 4 nm/min gives 7.5, which passes.
                            If RwyName <> gATC.AssignedRunway.RwyName Then
                                fp = gATCFlightPlan
                                If Not fp Is Nothing Then
                                    ' The ATC flight plan, not the GPS plan, is changed, validated
                                    ' and refiled. The assigned approach, STAR and runway are then
                                    ' taken from it.
                                    Ap.ChangeArrivalRunway(RwyName, fp, True)
                                    fp.Validate(True, 0, False)
                                    fp.FileFltPlan()

                                    gATC.AssignedApproach = fp.ActiveApproachPlan
                                    gATC.AssignedSTAR = fp.ActiveSTARPlan
                                    gATC.AssignedRunway = fp.ActiveApproachPlan.Runway

                                    ' The flag is set on the current ATC plan, then gATCFlightPlan
                                    ' is replaced by a fresh clone of fp and the flag is cleared
                                    ' on that clone. Only then is the vector start point set.
                                    gATCFlightPlan.CloningFlightPlan = True
                                    gATCFlightPlan = fp.Clone(True)
                                    gATCFlightPlan.CloningFlightPlan = False
                                    gATCFlightPlan.SetVectorStartPoint(False)

                                    ' The runway-changing flag is raised before
                                    ' SetUpArrivalStrings builds the reply and instructions.
                                    gArrivalRunwayChanging = True
                                    SetUpArrivalStrings(ReplyPhrase, Instructions)
                                End If
                            End If
                        End If
                    End If
                End If

            Case Else
                Return
        End Select

    End Sub

End Class
