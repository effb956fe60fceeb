' Handles a spoken request for VFR flight following, working almost entirely through the shared
' globals gATCFlt, gATCFlightPlan, gATC and gAcft. It resolves the destination and departure
' airports from the speech subjects, then builds a new VFR plan or reuses the current one. It
' picks a flight-following state from the controller type and the aircraft's situation, assigns a
' squawk code and an altitude, and records flight variables with SetFlightVar. Last, it composes a
' ground reply or an airborne reply, appending to the caller's response and setting displayText.
Partial Public Class Controller

    ''' <summary>
    ''' Cleared at the start of every request, so it must already hold a dictionary before the first
    ''' call.
    ''' </summary>
    Private ReceivedFlightVars As Dictionary(Of String, String)

    ''' <summary>
    ''' response is only appended to, never reset, and displayText is set only on the two completed
    ''' paths; an early return leaves displayText as the caller passed it.
    ''' </summary>
    Private Sub ProcessVFRFlightFollowingRequest(ByRef response As String, speech As SpeechInteraction, ByRef displayText As String)
        Dim id As String = ""
        Dim destinationName, departureName As String
        Dim altitudeSubject As PhraseSubject
        Dim routeBearing As Integer
        Dim timeNow As DateTime = Now
        Trace.WriteLine(id & timeNow.ToLongTimeString())
        ReceivedFlightVars.Clear()

        ' Three subject lookups run in turn, each only when the previous result was null or empty,
        ' so the first non-empty value wins.
        destinationName = speech.GetSubjectValue("")
        If String.IsNullOrEmpty(destinationName) Then
            destinationName = speech.GetSubjectValue("")
        End If
        If String.IsNullOrEmpty(destinationName) Then
            destinationName = speech.GetSubjectValue("")
        End If
        ' With no destination spoken, the method appends to response and returns before any plan,
        ' state or squawk is touched.
        If destinationName IsNot Nothing AndAlso Not String.IsNullOrEmpty(destinationName) Then
            gATCFlt.SetDestinationAirport(SpokenICAOCodeToLetters(destinationName))
        Else
            response = response & ""
            Return
        End If
        ' Checked after SetDestinationAirport, so a spoken code that resolves to no airport also
        ' ends the request.
        If gATCFlt.DestinationAirport Is Nothing Then
            response = response & ""
            Return
        End If

        departureName = speech.GetSubjectValue("")
        If String.IsNullOrEmpty(departureName) Then
            departureName = speech.GetSubjectValue("")
        End If
        ' Departure falls back to the nearest land airport both when none was spoken and when the
        ' spoken code gives no airport; only a failed fallback ends the request.
        If departureName IsNot Nothing AndAlso Not String.IsNullOrEmpty(departureName) Then
            gATCFlt.SetDepartureAirport(SpokenICAOCodeToLetters(departureName))
        Else
            gATCFlt.SetDepartureAirport(gAcft.NearestLandAirport.ICAO_Code)
        End If
        If gATCFlt.DepartureAirport Is Nothing Then
            gATCFlt.SetDepartureAirport(gAcft.NearestLandAirport.ICAO_Code)
        End If
        If gATCFlt.DepartureAirport Is Nothing Then
            response = response & ""
            Return
        End If

        ' A fresh VFR plan named after the destination replaces the current one when the current
        ' plan is missing, has fewer than two route points, lacks either airport, or targets
        ' another destination.
        If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Route.Count < 2 OrElse gATCFlightPlan.DestinationAirport Is Nothing OrElse gATCFlightPlan.DepartureAirport Is Nothing OrElse gATCFlightPlan.DestinationAirportICAOCode <> gATCFlt.DestinationAirportICAOCode Then
            gATCFlightPlan = New FltPlan With {.Name = "" & gATCFlt.DestinationAirport.ICAO_Code, .Type = FlightPlanType.VFR}
            gATCFlightPlan.SetDepartureAirport(gATCFlt.DepartureAirport, False)
            gATCFlightPlan.SetDestinationAirport(gATCFlt.DestinationAirport, False)
        ElseIf gATCFlightPlan.DestinationAirport.ICAO_Code = gATCFlt.DestinationAirport.ICAO_Code Then
            gATCFlt.SetNearestActiveWaypoint()
        Else
            gATCFlt.CalculateDirectRouteTo(gATCFlt.DestinationAirport)
        End If

        ' Ground-side controller types always give the departure state; Center and any unlisted
        ' type decide by whether the aircraft is on the ground.
        Select Case Me.ATC.Type
            Case ATCControllerType.Departure, ATCControllerType.ClearanceDelivery, ATCControllerType.Apron, ATCControllerType.Ramp, ATCControllerType.Unicom, ATCControllerType.GateControl, ATCControllerType.Ground, ATCControllerType.CTAF, ATCControllerType.Clr_PreTaxi
                gATCFlt.State.State = FlightState.DepartureVFRFlightFollowing
            Case ATCControllerType.Center
                If gAcft.OnGround Then
                    gATCFlt.State.State = FlightState.DepartureVFRFlightFollowing
                Else
                    gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                    gATC.PositionWhenAssignedLastATCCenter = gAcft.Position
                End If
            Case ATCControllerType.Approach, ATCControllerType.Arrival, ATCControllerType.TerminalControlArea, ATCControllerType.RadarControl
                ' Compares what gAcft.Position returns for the departure and destination
                ' positions; a smaller departure value is handled like Center, otherwise the
                ' arrival state is set.
                If gAcft.Position(gATCFlightPlan.DepartureAirport.Position) < gAcft.Position(gATCFlightPlan.DestinationAirport.Position) Then
                    If gAcft.OnGround Then
                        gATCFlt.State.State = FlightState.DepartureVFRFlightFollowing
                    Else
                        gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                        gATC.PositionWhenAssignedLastATCCenter = gAcft.Position
                    End If
                Else
                    gATCFlt.State.State = FlightState.VFRFlightFollowArrival
                End If
            Case Else
                If gAcft.OnGround Then
                    gATCFlt.State.State = FlightState.DepartureVFRFlightFollowing
                Else
                    gATCFlt.State.State = FlightState.EnRouteVFRFlightFollow
                    gATC.PositionWhenAssignedLastATCCenter = gAcft.Position
                End If
        End Select

        gATCFlt.VFRFlightFollowingActivated = True
        ' A squawk is assigned when none exists or the flight still holds the VFR code; CDbl
        ' throws if SquawkCode is not numeric.
        If String.IsNullOrEmpty(gATCFlt.SquawkCode) OrElse CDbl(gATCFlt.SquawkCode) = gVFRSquawkCode Then
            AssignSquawkCode(False)
        End If
        If gAcft.SquawkCode <> CDbl(gATCFlt.SquawkCode) Then
            If Not gAcft.OnGround Then
                ' The Contains check keeps the flag from being added twice when the request is
                ' repeated.
                If Not gATCFlt.State.ConditionFlags.Contains("") Then
                    gATCFlt.State.ConditionFlags.Add("")
                End If
            End If
        End If

        altitudeSubject = speech.GetSubject("")
        If gATCFlightPlan Is Nothing Then
            gATCFlt.CalculateDirectRouteTo(gATCFlt.DestinationAirport)
        End If
        routeBearing = gATCFlightPlan.RouteBearing
        ' Altitude precedence is a spoken altitude, then the cruise altitude of a filed or
        ' activated plan, then a terrain-based value.
        If altitudeSubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(altitudeSubject.Value) Then
            gATC.AssignedAltitude = CalculateBearingBasedAltitude(SpokenAltitudeToInteger(altitudeSubject.Value), routeBearing, True, True)
        ElseIf gATCFlightPlan IsNot Nothing AndAlso {FlightPlanStatus.Filed, FlightPlanStatus.Activated}.Contains(gATCFlightPlan.Status) Then
            gATC.AssignedAltitude = CalculateBearingBasedAltitude(gATCFlightPlan.CruiseAltitude, routeBearing, True, True)
        Else
            Dim bearingToDestination As Single = gAcft.getBearingToAirport(gATCFlt.DestinationAirport)
            ' With no controller airport, the path bearing uses zero magnetic variation.
            Dim magVar As Integer = 0
            If Me.Airport IsNot Nothing Then
                magVar = CInt(Me.Airport.MagVar.Value)
            End If
            Dim maxElevation As Integer = Geo.GetMaxElevationAlongPath(gAcft.Position, bearingToDestination + magVar, gAcft.GetDistanceToAirport(gATCFlt.DestinationAirport), 1.0)
            ' For example, a highest elevation of 3200 along the path with gMinEnrouteAGL at 2000
            ' passes 5200 to CalculateBearingBasedAltitude, together with the truncated bearing.
            gATC.AssignedAltitude = CalculateBearingBasedAltitude(maxElevation + gMinEnrouteAGL, CInt(bearingToDestination), True, True)
        End If
        SetFlightVar("", CStr(gATC.AssignedAltitude))

        ' On the ground, FlightPlanDelivered overwrites the state chosen above, and a flag is
        ' added when the nearest airport lists no tower controllers.
        If gAcft.OnGround Then
            response = response & "" & destinationName & "" & SpokenAssignedAltitude & ""
            response = response & "" & gATCFlt.SpokenSquawkCode & ""
            SetFlightVar("", SpokenICAOCodeToLetters(destinationName))
            SetFlightVar("", gATCFlt.SquawkCode)
            displayText = "" & destinationName & "" & SpokenAssignedAltitude & "" & gATCFlt.SpokenSquawkCode
            gATCFlightPlan.Status = FlightPlanStatus.Delivered
            gATCFlt.State.State = FlightState.FlightPlanDelivered
            If gAcft.NearestAirport.TowerControllers.Count = 0 Then
                If Not gATCFlt.State.ConditionFlags.Contains("") Then
                    gATCFlt.State.ConditionFlags.Add("")
                End If
            End If
        Else
            response = response & ""
            ' The altimeter phrase uses the nearest airport with weather found within the 150
            ' limit passed to GetNearestAirportWithWeather.
            Dim weatherAirport As Airport = FlightData.GetNearestAirportWithWeather(gAcft.Position, 150)
            response = response & "" & gATCFlt.SpokenSquawkCode & GetAltimeterPhrase(False, weatherAirport, False)
            response = response & ""
            displayText = "" & GetAltimeterPhrase(False, weatherAirport, False) & "" & gATCFlt.SpokenSquawkCode
            If Not gATCFlt.State.ConditionFlags.Contains("") Then
                gATCFlt.State.ConditionFlags.Add("")
            End If
            SetFlightVar("", gATCFlt.SquawkCode)
            SetFlightVar("", CStr(gATCFlt.CurrentAltimeter))
            gATCFlt.SetNearestActiveWaypoint()
            ' The tower handoff runs when either the assigned controller or this controller is a
            ' tower; otherwise this controller becomes the assigned one.
            If gATC.AssignedATCController IsNot Nothing AndAlso ((gATC.AssignedATCController.Type = ATCControllerType.Tower) OrElse (Me.ATC.Type = ATCControllerType.Tower)) Then
                ProcessTowerHandoff(response, displayText)
            Else
                gATC.AssignedATCController = Me.ATC
            End If
        End If

        ' This runs after both branches, so the plan always ends the request Activated, replacing
        ' the Delivered status set on the ground path.
        AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled
        gATCFlt.VFRFlightFollowingActivated = True
        gATCFlightPlan.Status = FlightPlanStatus.Activated
    End Sub

End Class
