' Handles a pilot's taxi request to the current controller by appending spoken text to the ByRef
' currentReadback and a matching suffix to the ByRef currentTriggerName. First it checks that the
' pilot addressed this station. UNICOM/MULTICOM stations can only answer hold short. The staffed
' types listed further down may instead hand the pilot to another controller and stop. Otherwise a
' destination keyword (apronName) is resolved from the spoken GateName/Apron/Gate subjects, the
' flight plan and the flight state. A gate, fuel point or runway is then chosen and routed to with
' Airport.FindRoute, stored as gAcft.TaxiRoute, its hold points are pruned, and it is phrased for
' the readback, with shared globals such as gATC, gAcft, gSelectedGate and gATCFlt.State read and
' written along the way.
Partial Public Class Controller
    ''' <summary>
    ''' currentReadback and currentTriggerName are only appended to, except where the
    ''' addressed-station check replaces the trigger with "NotYou". Controller types that are in
    ''' neither list below leave both untouched.
    ''' </summary>
    Private Sub ControllerIsCallingPilot(ByRef currentReadback As String, ByVal subjects As SpeechInteraction, ByRef currentTriggerName As String)

        Trace.WriteLine("Handle Pilot responding... in the air" & Now.ToLongTimeString)

        ' Default destination type; it survives into the TaxiRoute only on paths that never
        ' overwrite it, such as a gate whose name contains "runway".
        Dim toLocationType As String = "PickUpMe"
        Dim toLocationObj As Object = Nothing

        ' When both the spoken controller name and ATISInfoName are present and differ, the pilot
        ' is told who is answering. Example: ATISInfoName "X Tower" with a different spoken name
        ' appends ", this is X Tower, say again". The trigger is then replaced, not appended, and
        ' nothing else runs.
        Dim atcSubjectValue = subjects.GetSubjectValue("Controller")
        If Not String.IsNullOrEmpty(atcSubjectValue) AndAlso Not String.IsNullOrEmpty(ATISInfoName) Then
            If atcSubjectValue <> ATISInfoName Then
                currentReadback &= ", this is " & ATISInfoName & ", say again"
                currentTriggerName = "NotYou"
                Exit Sub
            End If
        End If

        ' hold short...
        Dim requestedRunwayName As String = subjects.GetSubjectValue("Runway")

        ' For UNICOM/MULTICOM only a hold-short reply is possible, and only when a runway was
        ' spoken and one is already assigned. Otherwise the method ends with no text added,
        ' because all remaining logic sits in the ElseIf below.
        If {ATCControllerType.UNICOM, ATCControllerType.MULTICOM}.Contains(ATC.Type.Value) Then
            If Not String.IsNullOrEmpty(requestedRunwayName) AndAlso gATC.AssignedRunway IsNot Nothing Then
                currentReadback &= " HoldShort " & gATC.AssignedRunway.SpokenName
                Exit Sub
            End If
        ElseIf {ATCControllerType.ClearanceDelivery, ATCControllerType.Information, ATCControllerType.Info_FIS, ATCControllerType.Operations, ATCControllerType.Clr_Gnd, ATCControllerType.Clr_Twr, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Clr_PreTaxi, ATCControllerType.Twr_FSS, ATCControllerType.Tower, ATCControllerType.Info_Twr, ATCControllerType.Twr_Dep, ATCControllerType.Twr_Apr, ATCControllerType.Twr_Uni, ATCControllerType.Ground, ATCControllerType.Gnd_Twr}.Contains(ATC.Type.Value) Then

            ' Staffed controller types reach everything from here on: hand-off, destination
            ' choice, routing and phrasing.
            Dim RWcontrollerAssigned As String = ""

            ' RequestAirport falls back to the nearest land airport within gMinFreqDistance,
            ' truncated to Integer, when the controller has no airport. The rest of this method
            ' reads the Airport member.
            If ATC.Airport IsNot Nothing Then
                RequestAirport = ATC.Airport
            Else
                RequestAirport = gAcft.GetNearestLandAirport(CInt(gMinFreqDistance))
            End If

            ' A spoken runway overrides the assigned runway only when gForcePilotRunwaySelect is
            ' set and Airport.GetRunway resolves the converted name. An unresolved name leaves the
            ' assignment as it was.
            If Not String.IsNullOrEmpty(requestedRunwayName) Then
                RWcontrollerAssigned = SpokenRunwayToRunwayName(requestedRunwayName, True)
                If gForcePilotRunwaySelect Then
                    Dim RWObj As Runway = Airport.GetRunway(RWcontrollerAssigned)
                    If RWObj IsNot Nothing Then gATC.AssignedRunway = RWObj
                End If

            End If

            ' Both collections are emptied on every staffed-controller request, before any
            ' hand-off can end the method.
            acftFile.Clear()
            acftFolder.Clear()

            ' A caller-supplied trigger is kept. Later branches append to it, so a hand-off
            ' produces "NeedApproach" followed by the controller type name and frequency.
            If String.IsNullOrEmpty(currentTriggerName) Then currentTriggerName = "NeedApproach"

            ' Passed as the third FindRoute argument. Each route lookup below retries with True
            ' when a False lookup returns Nothing.
            Dim useSimnavToward As Boolean = gAcft.OnRunway(gAcft.NearestRunway)

            ' When no GateName was recognised but Apron or Gate was, the subject "Apron Parking"
            ' is synthesised. Because it contains no " to ", it ends in the fallback near the end
            ' of the gate parsing, where flight state and flight plan can replace it.
            Dim atcGateName As PhraseSubject = subjects.GetSubject("GateName")
            If atcGateName Is Nothing Then
                If subjects.GetSubject("Apron") IsNot Nothing OrElse subjects.GetSubject("Gate") IsNot Nothing Then
                    atcGateName = New PhraseSubject With {.Name = "GateName", .Value = "Apron Parking"}
                End If

            End If

            'Do we already have a RW assigned?
            If gATC.AssignedRunway IsNot Nothing Then

                ' On the assigned runway and not talking to a tower, an ILS clearance with a tower
                ' hand-off is given only if the flight plan ends at the nearest airport.
                ' AssignTowerController is evaluated before the flight plan null check, so its
                ' assignment happens even when no plan exists.
                If gAcft.OnRunway(gATC.AssignedRunway) Then

                    If Not ControllerIsTower() Then
                        If gATC.AssignTowerController(Me.Airport) AndAlso gATCFlightPlan IsNot Nothing Then
                            If gATCFlightPlan.DestinationAirportICAOCode = gAcft.NearestAirport.ICAO_Code Then
                                currentReadback &= " Tower cleared for ILS approach.  Call " & gATC.SpokenAssignedATCController & " at " & gATC.SpokenAssignedFreq & " for landing"
                                currentTriggerName &= gATC.AssignedATCController.TypeName & " at " & gATC.SpokenAssignedFreq
                                FullReadback &= "Initiate Hand-off at Frequency " & gATC.SpokenAssignedFreq & " "
                                AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If

            ' Hand-off priority when not talking to ground: ground if the airport lists any ground
            ' controllers. Otherwise, if this station is not a tower: tower, then info when
            ' gInfoActsAsTower, then FSS when gFSSActsAsTower. When ground controllers exist but
            ' assignment fails or returns this same controller (checked by ReferenceEquals), the
            ' ElseIf chain is skipped and routing continues here.
            If Not ATC.IsGround() Then
                If Airport IsNot Nothing AndAlso Airport.GroundControllers.Count > 0 Then
                    'assign a ground controller
                    If gATC.AssignGroundController(Airport) AndAlso gATC.AssignedATCController IsNot Nothing AndAlso Not ReferenceEquals(ATC, gATC.AssignedATCController) Then
                        currentReadback &= " Contact " & gATC.SpokenAssignedATCController & " at " & gATC.SpokenAssignedFreq & " "
                        AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
                        currentTriggerName &= gATC.AssignedATCController.TypeName & " at " & gATC.SpokenAssignedFreq & " "
                        Exit Sub
                    End If
                ElseIf Not ControllerIsTower() Then
                    If Airport IsNot Nothing AndAlso Airport.TowerControllers.Count > 0 Then
                        'assign a tower controller
                        If gATC.AssignTowerController(Airport) Then
                            currentReadback &= " Contact " & gATC.SpokenAssignedATCController & " at " & gATC.SpokenAssignedFreq & " "
                            AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
                            currentTriggerName &= gATC.AssignedATCController.TypeName & " at " & gATC.SpokenAssignedFreq & " "
                            Exit Sub
                        End If
                    ElseIf gInfoActsAsTower AndAlso Not Me.ATC.IsInfo() Then
                        If gATC.AssignInfoController(Airport) Then
                            currentReadback &= " Contact " & gATC.SpokenAssignedATCController & " at " & gATC.SpokenAssignedFreq & " "
                            AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
                            currentTriggerName &= gATC.AssignedATCController.TypeName & " at " & gATC.SpokenAssignedFreq & " "
                            Exit Sub
                        End If
                    ElseIf gFSSActsAsTower AndAlso Not Me.ATC.IsFSS() Then
                        If gATC.AssignFSSController(Airport) Then
                            currentReadback &= " Contact " & gATC.SpokenAssignedATCController & " at " & gATC.SpokenAssignedFreq & " "
                            AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
                            currentTriggerName &= gATC.AssignedATCController.TypeName & " at " & gATC.SpokenAssignedFreq & " "
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' destinations stays Nothing unless a branch below finds a route; toLocationAtName is
            ' the phrase spoken after "Taxi to".
            Dim destinations As List(Of TaxiPath) = Nothing
            Dim toLocationAtName = ""
            Dim selectedGate As Gate = Nothing
            Dim apronName = ""
            ' No gate was named, so apronName comes from context. The departure test runs first,
            ' so a plan that departs from and lands at the nearest airport yields "Departure".
            ' When neither test holds, apronName stays "", which the Select treats as a departure.
            If atcGateName Is Nothing OrElse String.IsNullOrEmpty(atcGateName.Value) Then
                If gATCFlt.State.State = FlightState.TaxiOut OrElse (gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirportICAOCode = gAcft.NearestAirport.ICAO_Code) Then
                    apronName = "Departure"
                ElseIf (gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirportICAOCode = gAcft.NearestAirport.ICAO_Code) OrElse gATCFlt.State.State = FlightState.TaxiIn Then

                    'preset gate by flightplan
                    If gSelectedGate IsNot Nothing AndAlso Airport.GateList.Contains(gSelectedGate) Then selectedGate = gSelectedGate
                    ' The enum name of the gate type doubles as a Select label. Example: a
                    ' Gate_Medium gate gives "Gate_Medium", which matches the gate case below.
                    If selectedGate IsNot Nothing Then
                        apronName = [Enum].GetName(GetType(ParkingAreaType), selectedGate.Type)
                    Else
                        apronName = "Gate"
                    End If

                End If

            Else
                ' Removes "Name:" and "Value:" labels that may be left in the recognised value
                ' before any comparison.
                atcGateName.Value = atcGateName.Value.Replace("Name:", "").Replace("Value:", "").Trim
                ' For an airline call sign, "Parking" prefers gSelectedGate over a fresh
                ' AvailableAirlineGate. The chosen gate's type name becomes both the subject value
                ' and apronName. If no gate is found, apronName stays empty and the fallback below
                ' decides.
                If gCallSign.Type = CallSignType.Airline Then
                    If atcGateName.Value = "Parking" Then
                        If gSelectedGate Is Nothing Then
                            selectedGate = Airport.AvailableAirlineGate(gCallSign.AirlineCode)
                        Else
                            selectedGate = gSelectedGate
                        End If
                        If selectedGate IsNot Nothing Then
                            atcGateName = New PhraseSubject With {.Name = "GateName"}
                            atcGateName.Value = [Enum].GetName(GetType(ParkingAreaType), selectedGate.Type)
                            apronName = atcGateName.Value
                        End If
                    Else
                        ' Parses "<area> to <spoken gate>". Example: "Gate_Heavy to B 12" gives
                        ' apronName "Gate_Heavy" and passes "B 12" to SpokenGateToGateName; the
                        ' Substring start skips the four characters of " to ".
                        If atcGateName.Value.StartsWith("Gate") AndAlso atcGateName.Value.Contains(" to ") Then

                            apronName = atcGateName.Value.Substring(0, atcGateName.Value.IndexOf(" to "))
                            Dim selectedAptName = SpokenGateToGateName(atcGateName.Value.Substring(atcGateName.Value.IndexOf(" to ") + " to ".Length))
                            If Not String.IsNullOrEmpty(selectedAptName) Then
                                selectedGate = Airport.FindGate(selectedAptName)
                            End If
                        End If
                    End If

                ElseIf gCallSign.Type = CallSignType.Military AndAlso atcGateName.Value = "Parking" Then

                    ' A military "Parking" request keeps the preselected gate only if it is a
                    ' military cargo or combat ramp. apronName is "Ramp_Mil" either way.
                    If gSelectedGate IsNot Nothing Then
                        If {ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat}.Contains(gSelectedGate.Type.Value) Then
                            selectedGate = gSelectedGate
                        End If
                    End If
                    apronName = "Ramp_Mil"

                Else
                    If atcGateName.Value = "Parking" Then
                        apronName = "Parking"
                    Else
                        ' Same " to " parsing as the airline case, but the found gate is written
                        ' to the global gSelectedGate rather than the local selectedGate.
                        If atcGateName.Value.StartsWith("Apron Parking") AndAlso atcGateName.Value.Contains(" to ") Then

                            apronName = atcGateName.Value.Substring(0, atcGateName.Value.IndexOf(" to "))
                            Dim selectedAptName = SpokenGateToGateName(atcGateName.Value.Substring(atcGateName.Value.IndexOf(" to ") + " to ".Length))
                            If Not String.IsNullOrEmpty(selectedAptName) Then
                                gSelectedGate = Airport.FindGate(selectedAptName)
                            End If
                        End If

                    End If
                End If

                ' Fallback when no rule above set apronName. The text before " to " is used, or
                ' else the whole value. A value containing none of the listed keywords, as judged
                ' by StringContainsOneOf, is replaced by the departure/arrival choice from flight
                ' state and plan. When neither applies, the raw value is kept.
                If String.IsNullOrEmpty(apronName) Then

                    If atcGateName.Value.Contains(" to ") Then
                        apronName = atcGateName.Value.Substring(0, atcGateName.Value.IndexOf(" to "))
                    Else
                        apronName = atcGateName.Value
                        If Not StringContainsOneOf(apronName, {"FuelPoint", "Gate", "Ramp", "Arrival", "Runway"}.ToList()) Then
                            If gATCFlt.State.State = FlightState.TaxiOut OrElse (gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirportICAOCode = gAcft.NearestAirport.ICAO_Code) Then
                                apronName = "Departure"
                            ElseIf (gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirportICAOCode = gAcft.NearestAirport.ICAO_Code) OrElse gATCFlt.State.State = FlightState.TaxiIn Then
                                'preset gate by flightplan
                                If gSelectedGate IsNot Nothing AndAlso Airport.GateList.Contains(gSelectedGate) Then
                                    selectedGate = gSelectedGate
                                    apronName = [Enum].GetName(GetType(ParkingAreaType), selectedGate.Type)
                                Else
                                    apronName = "Gate"
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Labels are stripped again because the fallback can copy unstripped text into
            ' apronName.
            apronName = apronName.Replace("Name:", "").Replace("Value:", "").Trim
            ' Every named case sets TaxiIn. Case Else sets TaxiOut, so "", "Departure" and any
            ' unrecognised keyword such as "Takeoff" or "Fuel" produce a route to the departure
            ' runway.
            Select Case apronName
                Case "Holding_Point"
                    gATCFlt.State.State = FlightState.TaxiIn
                    ' With no fuel points the request ends with only that sentence appended. This
                    ' check also keeps nearFuelPoint from being Nothing below.
                    If Airport.FuelPoints.Count = 0 Then
                        currentReadback &= " our airport has no FuelPoints."
                        Exit Sub
                    End If
                    ' The nearest fuel point is chosen by ordering on pt.Position(gAcft.Position).
                    ' Every FindRoute call in this method passes the target first and the aircraft
                    ' position second.
                    Dim nearFuelPoint As FuelPoint = Airport.FuelPoints.OrderBy(Function(pt) pt.Position(gAcft.Position)).FirstOrDefault
                    destinations = Airport.FindRoute(nearFuelPoint.Position, gAcft.Position, useSimnavToward)
                    If destinations Is Nothing AndAlso Not useSimnavToward Then
                        destinations = Airport.FindRoute(nearFuelPoint.Position, gAcft.Position, True)
                    End If
                    toLocationAtName = " the nearest fuel point"
                    AddRequestToLog("GateName", "Holding_Point")
                    toLocationType = "FuelPoint"
                    toLocationObj = nearFuelPoint

                Case "Parking", "Ramp_GA_Medium", "Ramp_GA_Large", "Ramp_GA_Small", "Ramp_GA"
                    gATCFlt.State.State = FlightState.TaxiIn
                    ' A preselected gate is reused only if it is one of the four general aviation
                    ' ramp types.
                    Dim curGate As Gate = Nothing
                    If gSelectedGate IsNot Nothing Then
                        If {ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Large, ParkingAreaType.Ramp_GA_Small, ParkingAreaType.Ramp_GA}.Contains(gSelectedGate.Type.Value) Then
                            curGate = gSelectedGate
                        End If
                    End If
                    If curGate Is Nothing Then

                        ' Without a usable preselection, any GA ramp in the airport's gate list
                        ' may be picked. The pick is random via a new Random, not by distance, and
                        ' is announced through gOnSelectedGateChanged.
                        Dim nearestGate = Airport.GateList.Where(Function(gt) ({ParkingAreaType.Ramp_GA, ParkingAreaType.Ramp_GA_Small, ParkingAreaType.Ramp_GA_Medium, ParkingAreaType.Ramp_GA_Large}.Contains(gt.Type.Value))).Select(Function(gt) gt)

                        If nearestGate IsNot Nothing AndAlso nearestGate.Count > 0 Then
                            Dim r As New Random()
                            curGate = nearestGate(r.Next(nearestGate.Count))
                            gOnSelectedGateChanged(curGate)
                        End If

                    End If

                    If curGate IsNot Nothing Then
                        'Calculate the route
                        destinations = Airport.FindRoute(curGate.Position, gAcft.Position, useSimnavToward)
                        If destinations Is Nothing AndAlso Not useSimnavToward Then
                            destinations = Airport.FindRoute(curGate.Position, gAcft.Position, True)
                        End If
                        toLocationAtName = " the nearest general aviation ramp"
                        AddRequestToLog("GateName", "availableGate")
                    Else
                        ' When no GA ramp exists, the type and object are cleared and the method
                        ' ends with the apology as the only added text.
                        currentReadback &= " Sorry we have no ramp available at moment."
                        toLocationType = ""
                        toLocationObj = Nothing
                        Exit Sub
                    End If
                    toLocationType = "Ramp"
                    toLocationObj = curGate

                Case "Cargo", "Ramp_Cargo"
                    gATCFlt.State.State = FlightState.TaxiIn

                    If selectedGate Is Nothing Then
                        If gCallSign.Type = CallSignType.Airline AndAlso Not String.IsNullOrEmpty(gCallSign.AirlineCode) Then

                            ' True only when gSelectedGate is a Ramp_Cargo gate. AndAlso keeps
                            ' AirlineCodes from being read on a Nothing gate.
                            Dim shouldLook As Boolean? = gSelectedGate IsNot Nothing AndAlso gSelectedGate.Type = ParkingAreaType.Ramp_Cargo

                            If shouldLook AndAlso gSelectedGate.AirlineCodes.Contains(gCallSign.AirlineCode) Then
                                selectedGate = gSelectedGate
                            Else
                                ' Otherwise an available gate of the "Cargo" or "Ramp_Cargo" kind
                                ' is requested for the airline code.
                                selectedGate = Airport.AvailableAirlineGateOfType(gCallSign.AirlineCode, apronName)
                            End If
                        End If
                    End If

                    ' For any call sign type, a preselected cargo or military-cargo ramp is the
                    ' last resort before FindTaxiRoute.
                    If selectedGate Is Nothing AndAlso gSelectedGate IsNot Nothing Then
                        If {ParkingAreaType.Ramp_Cargo, ParkingAreaType.Ramp_Mil_Cargo}.Contains(gSelectedGate.Type.Value) Then
                            selectedGate = gSelectedGate
                        End If
                    End If

                    If selectedGate IsNot Nothing Then

                        gOnSelectedGateChanged(selectedGate)

                        'Calculate the route
                        destinations = Airport.FindRoute(selectedGate.Position, gAcft.Position, useSimnavToward)
                        If destinations Is Nothing AndAlso Not useSimnavToward Then
                            destinations = Airport.FindRoute(selectedGate.Position, gAcft.Position, True)
                        End If

                        ' The words ramp, apron and parking are stripped from the lowercased name
                        ' before phonetic conversion. Example: "Ramp 3" becomes " 3", giving "
                        ' Safe Taxi to the ramp on " plus AlphaNumToPhonetic(" 3").
                        If selectedGate.GateName.ToLower.Contains("ramp") OrElse selectedGate.GateName.ToLower.Contains("apron") Then
                            Dim pk As String = selectedGate.GateName.ToLower.Replace("ramp", "").Replace("apron", "").Replace("parking", "")
                            toLocationAtName = " Safe Taxi to the ramp on " & AlphaNumToPhonetic(pk)
                        Else
                            toLocationAtName = " Safe Taxi to the ramp on " & AlphaNumToPhonetic(selectedGate.GateName)
                        End If
                        toLocationType = "Cargo"
                        toLocationObj = selectedGate
                        AddRequestToLog("GateName", toLocationAtName)
                    Else
                        'try to get any available gate that can serve
                        destinations = FindTaxiRoute(apronName, toLocationObj, toLocationType, toLocationAtName)
                        If destinations Is Nothing OrElse destinations.Count = 0 Then
                            currentReadback &= " no cargo ramp is available at the moment"
                            Exit Sub
                        End If
                    End If

                Case "Ramp_Mil", "Ramp_Mil_Cargo", "Ramp_Mil_Combat"
                    gATCFlt.State.State = FlightState.TaxiIn

                    ' Only a military call sign triggers a fresh lookup by GateOfType(apronName)
                    ' when the preselection is not a military ramp. Other call signs rely on the
                    ' check that follows.
                    If selectedGate Is Nothing Then
                        If gCallSign.Type = CallSignType.Military Then
                            If gSelectedGate IsNot Nothing AndAlso {ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat}.Contains(gSelectedGate.Type.Value) Then
                                selectedGate = gSelectedGate
                            Else
                                selectedGate = Airport.GateOfType(apronName)
                            End If

                        End If
                    End If
                    If selectedGate Is Nothing AndAlso gSelectedGate IsNot Nothing Then
                        If {ParkingAreaType.Ramp_Mil_Cargo, ParkingAreaType.Ramp_Mil_Combat}.Contains(gSelectedGate.Type.Value) Then
                            selectedGate = gSelectedGate
                        End If
                    End If
                    If selectedGate IsNot Nothing Then

                        gOnSelectedGateChanged(selectedGate)

                        'Calculate the route
                        destinations = Airport.FindRoute(selectedGate.Position, gAcft.Position, useSimnavToward)
                        If destinations Is Nothing AndAlso Not useSimnavToward Then
                            destinations = Airport.FindRoute(selectedGate.Position, gAcft.Position, True)
                        End If

                        ' Same name stripping as the cargo branch, phrased as " clear to the ramp
                        ' at ".
                        If selectedGate.GateName.ToLower.Contains("ramp") OrElse selectedGate.GateName.ToLower.Contains("apron") Then
                            Dim pk As String = selectedGate.GateName.ToLower.Replace("ramp", "").Replace("apron", "").Replace("parking", "")
                            toLocationAtName = " clear to the ramp at " & AlphaNumToPhonetic(pk)
                        Else
                            toLocationAtName = " clear to the ramp at " & AlphaNumToPhonetic(selectedGate.GateName)
                        End If
                        toLocationType = "Ramp_Mil"
                        toLocationObj = selectedGate
                        AddRequestToLog("GateName", toLocationAtName)
                    Else
                        'try to get any available gate that can serve
                        destinations = FindTaxiRoute(apronName, toLocationObj, toLocationType, toLocationAtName)
                        If destinations Is Nothing OrElse destinations.Count = 0 Then
                            currentReadback &= " no military ramp is available at the moment"
                            Exit Sub
                        End If

                    End If

                Case "Gate", "Gate_Small", "Gate_Medium", "Gate_Heavy"
                    gATCFlt.State.State = FlightState.TaxiIn

                    ' Heavy call signs always look for Gate_Heavy, overriding the spoken gate
                    ' size.
                    If gCallSign.IsHeavy Then apronName = "Gate_Heavy"
                    If selectedGate Is Nothing Then
                        If gCallSign.Type = CallSignType.Airline AndAlso Not String.IsNullOrEmpty(gCallSign.AirlineCode) Then

                            ' The preselected gate is kept when it is at the nearest airport, is a
                            ' gate type, and either lists this airline or the nearest airport has
                            ' no available airline gate of the requested type.
                            If gSelectedGate IsNot Nothing AndAlso gSelectedGate.Airport.ICAO_Code = gAcft.NearestAirport.ICAO_Code AndAlso {ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small}.Contains(gSelectedGate.Type.Value) AndAlso (gSelectedGate.AirlineCodes.Contains(gCallSign.AirlineCode) OrElse gAcft.NearestAirport.AvailableAirlineGatesOfType(gCallSign.AirlineCode, apronName).Count = 0) Then
                                selectedGate = gSelectedGate
                            Else
                                ' Fallback order: an available airline gate of the type, then the
                                ' preselection at the nearest airport regardless of type. After
                                ' that, for heavies an available gate of the type; for others any
                                ' available airline gate, then an available gate of the type.
                                selectedGate = Airport.AvailableAirlineGateOfType(gCallSign.AirlineCode, apronName)

                                If selectedGate Is Nothing Then
                                    If gSelectedGate IsNot Nothing AndAlso gSelectedGate.Airport.ICAO_Code = gAcft.NearestAirport.ICAO_Code Then
                                        selectedGate = gSelectedGate
                                    ElseIf apronName = "Gate_Heavy" Then
                                        selectedGate = Airport.AvailableGateOfType(apronName)
                                    Else
                                        selectedGate = Airport.AvailableAirlineGate(gCallSign.AirlineCode)
                                        If selectedGate Is Nothing Then
                                            selectedGate = Airport.AvailableGateOfType(apronName)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Non-airline call signs, or airlines with nothing found, use a same-airport
                    ' gate-type preselection. A preselected gate at another airport is cleared
                    ' globally and leaves selectedGate Nothing, so FindTaxiRoute decides. With no
                    ' gate-type preselection, the nearest available non-airline gate is used.
                    If selectedGate Is Nothing Then
                        If gSelectedGate IsNot Nothing AndAlso {ParkingAreaType.Gate_Heavy, ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small}.Contains(gSelectedGate.Type.Value) Then
                            If gSelectedGate.Airport.ICAO_Code = gAcft.NearestAirport.ICAO_Code Then
                                selectedGate = gSelectedGate
                            Else
                                gSelectedGate = Nothing
                            End If
                        Else
                            selectedGate = gAcft.NearestAirport.NearestAvailableNonAirlineGate
                        End If
                    End If

                    If selectedGate IsNot Nothing Then

                        gOnSelectedGateChanged(selectedGate)

                        'Calculate the route
                        destinations = Airport.FindRoute(selectedGate.Position, gAcft.Position, useSimnavToward)
                        If destinations Is Nothing AndAlso Not useSimnavToward Then
                            destinations = Airport.FindRoute(selectedGate.Position, gAcft.Position, True)
                        End If

                        ' Phrasing depends on the gate name. Names with gate or stand are spoken
                        ' as written with the keyword case restored, for example "gate a12" to
                        ' "GATE A12" to "Gate A12". Ramp, apron or parking names are stripped and
                        ' spoken phonetically. Other names are spoken phonetically after " gate ".
                        If selectedGate.GateName.ToLower.Contains("ramp") OrElse selectedGate.GateName.ToLower.Contains("apron") OrElse selectedGate.GateName.ToLower.Contains("gate") OrElse selectedGate.GateName.ToLower.Contains("stand") OrElse (selectedGate.GateName.ToLower.Contains("parking") AndAlso Not selectedGate.GateName.ToLower.Contains("runway")) Then

                            Dim pk As String = selectedGate.GateName.ToLower.Replace("ramp", "").Replace("apron", "").Replace("parking", "")
                            If selectedGate.GateName.ToLower.Contains("gate") OrElse selectedGate.GateName.ToLower.Contains("stand") Then
                                pk = selectedGate.GateName.ToUpper.Replace("GATE", "Gate").Replace("STAND", "Stand")
                                toLocationAtName = " " & pk
                                toLocationType = "Gate"
                            Else
                                ' The enum type name decides between "the ramp" and "gate" wording
                                ' and the route's toLocationType.
                                If [Enum].GetName(GetType(ParkingAreaType), selectedGate.Type).Contains("Ramp") Then
                                    toLocationAtName = " the ramp "
                                    toLocationType = "Ramp"
                                Else
                                    toLocationAtName = " gate "
                                    toLocationType = "Gate"
                                End If
                                toLocationAtName &= AlphaNumToPhonetic(pk)
                            End If

                        Else
                            ' A gate-type parking whose name contains "runway" is spoken by its
                            ' raw name, leaving toLocationType at its "PickUpMe" default.
                            If selectedGate.GateName.ToLower.Contains("runway") AndAlso {ParkingAreaType.Gate_Medium, ParkingAreaType.Gate_Small, ParkingAreaType.Gate_Heavy}.Contains(selectedGate.Type.Value) Then
                                toLocationAtName = selectedGate.GateName
                            Else
                                toLocationAtName = " gate " & AlphaNumToPhonetic(selectedGate.GateName)
                                toLocationType = "Gate"
                            End If
                        End If
                        ' For ICAO codes beginning "56", "Gate" is spoken as "Stand".
                        ' String.Replace is case-sensitive, so the lowercase " gate " prefix is
                        ' not changed.
                        If Airport.ICAO_Code.StartsWith("56") Then
                            toLocationAtName = toLocationAtName.Replace("Gate", "Stand")
                        End If
                        toLocationObj = selectedGate
                        AddRequestToLog("GateName", toLocationAtName)
                    Else
                        'try to get any available gate that can serve
                        destinations = FindTaxiRoute(apronName, toLocationObj, toLocationType, toLocationAtName)
                        If destinations Is Nothing OrElse destinations.Count = 0 Then
                            currentReadback &= " our airport is at the moment full please select another airport"
                            Exit Sub
                        End If

                    End If

                Case "Hangar"
                    gATCFlt.State.State = FlightState.TaxiIn
                    ' Hangar routes come only from FindTaxiRoute. An empty result ends the method
                    ' with the no-hangar message.
                    destinations = FindTaxiRoute(apronName, toLocationObj, toLocationType, toLocationAtName)
                    If destinations Is Nothing OrElse destinations.Count = 0 Then
                        currentReadback &= " there is no Hangar at this airport"
                        Exit Sub
                    End If

                Case Else
                    gATCFlt.State.State = FlightState.TaxiOut

                    ' Without an assigned runway, the airport is asked to set an IFR departure
                    ' runway only for an IFR plan, and a VFR one otherwise. Runway choice: no plan
                    ' or VFR tries VFRDepartureRunway, ActiveDepartureRunway, then
                    ' GetDepartureRunway. Any other plan type tries ActiveDepartureRunway, then
                    ' GetDepartureRunway.
                    If gATC.AssignedRunway Is Nothing Then
                        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.IFR Then
                            Airport.SetIFRDepartureRunway(Nothing, False)
                        Else
                            Airport.SetVFRDepartureRunway(Nothing, False)
                        End If
                        If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then
                            If Airport.VFRDepartureRunway IsNot Nothing Then
                                gATC.AssignedRunway = Airport.VFRDepartureRunway
                            ElseIf Airport.ActiveDepartureRunway IsNot Nothing Then
                                gATC.AssignedRunway = Airport.ActiveDepartureRunway
                            Else
                                gATC.AssignedRunway = Airport.GetDepartureRunway()
                            End If

                        Else
                            If Airport.ActiveDepartureRunway IsNot Nothing Then
                                gATC.AssignedRunway = Airport.ActiveDepartureRunway
                            Else
                                gATC.AssignedRunway = Airport.GetDepartureRunway()
                            End If
                        End If
                    End If

                    AddRequestToLog("GateName", "Departure")

                    ' This FindRoute overload takes the runway object rather than a position as
                    ' the target.
                    destinations = Airport.FindRoute(gATC.AssignedRunway, gAcft.Position, useSimnavToward)
                    If destinations Is Nothing AndAlso Not useSimnavToward Then
                        destinations = Airport.FindRoute(gATC.AssignedRunway, gAcft.Position, True)
                    End If

                    toLocationAtName = "Runway " & gATC.SpokenAssignedRunway
                    toLocationType = "DepartureRunway"
                    toLocationObj = gATC.AssignedRunway
            End Select

            ' Routing succeeded only when FindRoute or FindTaxiRoute returned a non-empty list.
            ' Otherwise control drops to the runway and unable handling after this block.
            If destinations IsNot Nothing Then
                If destinations.Count > 0 Then

                    ' Hold-short paths are dropped before the route is stored. This can empty the
                    ' list, which the check further down treats as unable to route.
                    Dim taxiRouteRemoveCount = destinations.RemoveAll(Function(pt) pt.HoldShort = True)

                    gAcft.TaxiRoute = New TaxiRoute(Airport) With {.ToLocationObj = toLocationObj, .ToLocationType = toLocationType, .Paths = destinations}

                    ' A runway route with no hold points gets one at the assigned runway's takeoff
                    ' position. It is added both to the route and to gAcft.ComingHoldPoints, which
                    ' must stay in step.
                    If gAcft.TaxiRoute.HoldPoints.Count = 0 Then

                        If toLocationAtName.StartsWith("Runway") Then
                            Dim hp As New TaxiHoldPoint With {.Position = gATC.AssignedRunway.TakeoffPosition, .Runway = gATC.AssignedRunway}
                            hp.RunwayName = hp.Runway.Name

                            gAcft.TaxiRoute.HoldPoints.Add(hp) : gAcft.ComingHoldPoints.Add(hp)
                        End If

                    End If

                    ' Hold points for a runway the aircraft is already on, or is within 0.1 of,
                    ' are removed. The route's list is matched by runway name and ComingHoldPoints
                    ' by runway reference.
                    If gAcft.OnRunway(gAcft.NearestRunway) Then
                        If gAcft.TaxiRoute.HoldPoints.RemoveAll(Function(x) x.RunwayName = gAcft.NearestRunway.Name) > 0 Then
                            gAcft.ComingHoldPoints.RemoveAll(Function(x) x.Runway Is gAcft.NearestRunway)
                        End If
                    ElseIf gAcft.NearRunway(gATC.AssignedRunway, 0.1) Then
                        If gAcft.TaxiRoute.HoldPoints.RemoveAll(Function(x) x.RunwayName = gATC.AssignedRunway.Name) > 0 Then
                            Dim rmCount = gAcft.ComingHoldPoints.RemoveAll(Function(x) x.Runway Is gATC.AssignedRunway)
                        End If
                    End If

                    ' Consecutive hold points for the same runway closer than 0.2 are merged. A
                    ' later TakeOff or HoldingPoint point wins over the earlier one, and otherwise
                    ' the later one is dropped. The loop runs backwards so RemoveAt never shifts
                    ' an index still to be visited.
                    If gAcft.TaxiRoute.HoldPoints.Count > 1 Then
                        For i = gAcft.TaxiRoute.HoldPoints.Count - 1 To 1 Step -1
                            If gAcft.TaxiRoute.HoldPoints(i).RunwayName = gAcft.TaxiRoute.HoldPoints(i - 1).RunwayName AndAlso gAcft.TaxiRoute.HoldPoints(i).Position(gAcft.TaxiRoute.HoldPoints(i - 1).Position) < 0.2 Then
                                If gAcft.TaxiRoute.HoldPoints(i).TaxiPt.Type = TaxiPointType.TakeOff OrElse gAcft.TaxiRoute.HoldPoints(i).TaxiPt.Type = TaxiPointType.HoldingPoint Then
                                    gAcft.ComingHoldPoints.Remove(gAcft.TaxiRoute.HoldPoints(i - 1))
                                    gAcft.TaxiRoute.HoldPoints.RemoveAt(i - 1)
                                Else
                                    Dim removed = gAcft.ComingHoldPoints.Remove(gAcft.TaxiRoute.HoldPoints(i))
                                    gAcft.TaxiRoute.HoldPoints.RemoveAt(i)
                                End If

                            End If
                        Next
                    End If

                    Dim strTaxiRoute = GenerateTaxiRoutePhonetic(gAcft.TaxiRoute)
                    Dim strTaxiRouteRW As String = strTaxiRoute
                    ' SpokenRoute keeps only the text after "onto Runway", up to the first " to".
                    ' Example: "A B onto Runway 27 to X" gives "27". Without "onto Runway", the
                    ' whole route is cut at its first " to".
                    If strTaxiRouteRW.Contains("onto Runway") Then
                        strTaxiRouteRW = strTaxiRoute.Remove(0, strTaxiRoute.IndexOf("onto Runway") + "onto Runway".Length).TrimStart

                    End If
                    If strTaxiRouteRW.Contains(" to") Then
                        strTaxiRouteRW = strTaxiRouteRW.Remove(strTaxiRouteRW.IndexOf(" to"))
                    End If
                    Dim strHoldShortRW As String = ""
                    ' The +10 skips the nine characters of "HoldShort" plus one more. The Hold,
                    ' Runway and Enter words are then blanked, leaving the runway identifiers for
                    ' HoldShortRunways.
                    If strTaxiRoute.Contains("HoldShort") Then
                        strHoldShortRW = strTaxiRoute.Remove(0, strTaxiRoute.IndexOf("HoldShort") + 10)
                        strHoldShortRW = strHoldShortRW.Replace("Hold", " ")
                        strHoldShortRW = strHoldShortRW.Replace("Runway", " ")
                        strHoldShortRW = strHoldShortRW.Replace("Enter", " ")
                    End If
                    SpokenRoute = strTaxiRouteRW
                    HoldShortRunways = strHoldShortRW

                    gATCListener.OnTaxiRouteChanged(gAcft.TaxiRoute)

                    ' A single path named HANGAR replaces, rather than appends to, FullReadback.
                    ' If the aircraft is on the assigned runway it moves to AtDepartureRunway. A
                    ' non-tower station then either adds a frequency hand-off or the no-tower
                    ' advisory with a switch to TakeoffVFR.
                    If destinations.Count = 1 AndAlso destinations(0).Name.ToUpper = "HANGAR" Then
                        AddRequestToLog("TaxiRoute", "HANGAR")
                        FullReadback = "Taxi to Hangar " & toLocationAtName
                        If gAcft.OnRunway(gATC.AssignedRunway) Then
                            gATCFlt.State.State = FlightState.AtDepartureRunway
                            If Not ControllerIsTower() Then
                                If gATC.AssignTowerController(Airport) Then
                                    FullReadback &= " Unicom " & gATC.SpokenAssignedFreq & " "
                                    AddRequestToLog("ATCHandoff", CStr(gATC.AssignedFreq))
                                Else
                                    FullReadback &= NoTowerAdvisory()
                                    gATCFlt.State.State = FlightState.TakeoffVFR
                                End If
                            ElseIf gATCFlt.State.State = FlightState.TaxiOut Then
                                FullReadback &= ", Normal Taxi to hangar "
                            End If
                        End If
                    Else
                        ' An emptied path list or a phonetic route under three characters gives
                        ' the unable phrase instead of a route.
                        If destinations.Count = 0 OrElse strTaxiRoute.Trim.Length < 3 Then
                            FullReadback = " unable route to " & toLocationAtName & ", advise if you need help finding your way there"
                        Else
                            FullReadback = " Taxi to " & toLocationAtName & " " & strTaxiRoute
                            AddRequestToLog("TaxiRoute", strTaxiRoute)
                        End If
                    End If

                    currentReadback &= FullReadback
                    ' The trigger receives the readback minus its first subjects.CallSign.Length
                    ' characters. Remove needs currentReadback to be at least that long.
                    currentTriggerName &= currentReadback.Remove(0, subjects.CallSign.Length)

                    Exit Sub
                End If
            End If

            ' With no route while already on the assigned runway during TaxiOut, the
            ' arrive-at-runway trigger is fired instead of any readback text.
            If gAcft.OnRunway(gATC.AssignedRunway) Then
                If gATCFlt.State.State = FlightState.TaxiOut Then
                    gATCListener.ATCController.RespondToFlightTrigger(FlightTrigger.ArriveAtDepartureRunway)
                    Exit Sub
                End If
            End If

            ' Keywords such as "Takeoff", "Tie_Down" or "Fuel" have no case of their own, so they
            ' reach Case Else. If that runway route fails, the unable message adds "Per your
            ' request".
            FullReadback = " unable route to " & toLocationAtName
            If {"Takeoff", "Tie_Down", "Fuel"}.Contains(apronName) Then
                FullReadback &= " Per your request"
            End If
            currentReadback &= FullReadback
            currentTriggerName &= " unable route to " & toLocationAtName
        End If

    End Sub
End Class
