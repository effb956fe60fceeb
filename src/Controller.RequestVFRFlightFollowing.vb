' Handles a pilot's request for VFR flight following and the pilot's readback of the resulting
' instructions, as part of the Controller class. RequestVFRFlightFollowing settles a destination,
' builds or reuses a two-point VFR plan, and picks the runway, cruise altitude, squawk and
' departure frequency. It appends the controller's words to the ByRef strings and stores the
' issued values with SetFlightSwapValue. VFRReadback compares the pilot's spoken values with those
' fetched through FlightSwapValue and queues corrections in _FlightSwapList. It then either
' reports errors or activates the plan and hands off to ground or tower. The request must run
' first, because the readback only proceeds when the plan status is Delivered, Activated or
' ReadbackErrors.
Option Strict Off
Option Explicit On

Imports System.Speech.Synthesis
Imports System.Math
Imports ADGV


Partial Public Class Controller

    ''' <summary>
    ''' Fallback airport, set whenever the current controller gives no usable airport.
    ''' </summary>
    Private _ATCAirport As Airport

    ''' <summary>
    ''' Correction phrases for the readback in progress; emptied at the start of each VFRReadback,
    ''' and its values are spoken in enumeration order when any exist.
    ''' </summary>
    Private _FlightSwapList As Dictionary(Of String, String)

    ''' <summary>
    ''' Builds the flight-following clearance into CurrentControllersSaying and the expected pilot
    ''' reply into ControllersReplySaying. Every early exit leaves the plan status unchanged, so a
    ''' readback after such an exit fails its guard.
    ''' </summary>
    Private Sub RequestVFRFlightFollowing(ByRef CurrentControllersSaying As String,
        Interaction As SpeechInteraction, ByRef ControllersReplySaying As String)

        Trace.WriteLine(My.Resources.VFR_Flight_Requests_VFR_Filght_Follo & Now.ToLongTimeString)

        ' The current controller becomes the assigned one when none is set yet.
        If gATC.AssignedATCController Is Nothing Then
            gATC.AssignedATCController = ATC
        End If
        Dim APt As Airport = ATC.Apt

        ' A controller without an airport falls back to the nearest land airport, which later
        ' becomes the plan's departure point.
        If APt Is Nothing Then

            APt = gAcft.NearestLandAirport

            _ATCAirport = APt

        End If

        ' An aircraft on the ground talking to an en-route or radar controller is redirected to an
        ' airport controller instead. Clearance delivery is tried first, then ground, then tower,
        ' and the first successful assignment wins.
        If gAcft.OnGround AndAlso (ATC.Type.Value = ATCControllerType.Center OrElse ATC.Type.Value = ATCControllerType.RadarControl OrElse
            ATC.Type.Value = ATCControllerType.RadarDirector OrElse ATC.Type.Value = ATCControllerType.Approach OrElse ATC.Type.Value = ATCControllerType.Departure) Then
            Dim ControllersAirborneATC As ATCController = Nothing

            If gATC.AssignClearanceDeliveryController(Airport) Then
                ControllersAirborneATC = gATC.AssignedATCController
            ElseIf gATC.AssignGroundController(Airport) Then
                ControllersAirborneATC = gATC.AssignedATCController
            ElseIf gATC.AssignTowerController(Airport) Then
                ControllersAirborneATC = gATC.AssignedATCController
            End If

            ' A redirect ends the request here, and only the new frequency is stored for the
            ' readback to check.
            If ControllersAirborneATC IsNot Nothing Then

                CurrentControllersSaying &= My.Resources.Contact + gATC.SpokenAssignedATCController + " " + gATC.SpokenAssignedFreq + ". "

                SetFlightSwapValue(SST_VFRFrequency, CStr(gATC.AssignedFreq))

                ControllersReplySaying = gATC.AssignedATCController.TypeName + " " + gATC.SpokenAssignedFreq

                Exit Sub

            End If

            ' A caller who named a station other than ATISInfoName is told who this is and asked
            ' to switch.
            Dim Val As String = Interaction.GetSubjectValue(mGSST.SST_CallingController)

            If Not String.IsNullOrEmpty(Val) Then

                If (Not String.IsNullOrEmpty(ATISInfoName)) AndAlso Val <> ATISInfoName Then

                    CurrentControllersSaying &= My.Resources.This_is + ATISInfoName + My.Resources.On_the_ground_contact
                    ControllersReplySaying = My.Resources.Switching_to
                    Exit Sub

                End If

            End If

        End If

        ' The spoken airport comes from the current-airport subject, falling back to the
        ' originating-airport subject.
        Dim avS As PhraseSubject = Interaction.GetSubject(SST_VFRCurrentAirport)

        If avS Is Nothing Then avS = Interaction.GetSubject(SST_OriginatingAirport)

        ' Without an existing plan's destination or a spoken airport there is no destination to
        ' build from. A VFR GPS plan only changes which question is asked.
        If (gATCFlightPlan Is Nothing OrElse gATCFlightPlan.DestinationAirport Is Nothing) AndAlso (avS Is Nothing OrElse String.IsNullOrEmpty(avS.Value)) Then

            If gGPSFlightPlan IsNot Nothing AndAlso gGPSFlightPlan.Type = FlightPlanType.VFR Then
                CurrentControllersSaying &= My.Resources.Could_you_repeat_your_current_airport_ICAO_code
                Exit Sub
            End If

            CurrentControllersSaying &= My.Resources.What_airport_are_you_departing_from
            Exit Sub

        End If

        ' An existing plan's destination takes precedence over anything spoken; otherwise the
        ' spoken phonetic code is turned into letters and looked up.
        If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing Then

            gATCFlt.DestinationAirportICAOCode = gATCFlightPlan.DestinationAirport.ICAO_Code
            gATCFlt.SetDestinationAirport(gATCFlt.DestinationAirportICAOCode)
        Else
            gATCFlt.DestinationAirportICAOCode = SpokenICAOCodeToLetters(avS.Value)
            gATCFlt.SetDestinationAirport(gATCFlt.DestinationAirportICAOCode)

            ' An unknown code stops the request, and the controller repeats the code as it was
            ' heard.
            If gATCFlt.DestinationAirport Is Nothing Then
                CurrentControllersSaying &= My.Resources.Is_not_in_my_database + avS.Value
                Exit Sub
            End If
        End If

        If gATCFlt IsNot Nothing AndAlso gATCFlt.DestinationAirport IsNot Nothing Then

            ' A new plan is built only when there is none or its destination differs, so a
            ' matching plan keeps its route and altitude. The new route has exactly two waypoints,
            ' the fallback airport and the destination, which the course calculation below relies
            ' on.
            If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.DestinationAirportICAOCode <> gATCFlt.DestinationAirport.ICAO_Code Then

                gATCFlightPlan = New FltPlan With {.Type = FlightPlanType.VFR}
                'create a simple flight plan to the destination airport.
                gATCFlightPlan.AddWaypoint(New FPWpt(APt))
                gATCFlightPlan.AddWaypoint(New FPWpt(gATCFlt.DestinationAirport))
                'could be some issue with this if departing back at the departure airport
                gATCFlightPlan.DepartureAirport = APt
                gATCFlightPlan.DestinationAirport = gATCFlt.DestinationAirport

            End If

            ' A reused plan is forced to VFR even if it was filed otherwise.
            gATCFlightPlan.Type = FlightPlanType.VFR

        End If

        ' Departure setup runs only when no runway is assigned, but the VFR departure runway then
        ' replaces the assignment in every case.
        If gATC.AssignedRunway Is Nothing Then APt.SetUpForDeparture(gATCFlightPlan, "", False)

        gATC.AssignedRunway = APt.VFRDepartureRunway

        Dim Ps As PhraseSubject = Interaction.GetSubject(SST_VFRAltitude)

        ' A spoken altitude always wins. Otherwise an empty altitude is derived from the minimum
        ' safe altitude plus 1000 and the magnetic course from the first to the last route point.
        ' A round-thousand altitude gets 500 added, so 4000 becomes 4500 while 4500 is left as it
        ' is.
        If Ps IsNot Nothing AndAlso Not String.IsNullOrEmpty(Ps.Value) Then

            gATCFlightPlan.CruiseAltitude = SpokenAltitudeToInteger(Ps.Value)

        Else

            If gATCFlightPlan.CruiseAltitude = 0 Then
                gATCFlightPlan.CruiseAltitude = CalculateBearingBasedAltitude(gATCFlightPlan.MinimumSafeAltitude + 1000,
                Geo.GetMagneticCourseDegrees(gATCFlightPlan.Route.First.Position, gATCFlightPlan.Route.Last.Position, gATCFlightPlan.DestinationAirport.MagVar.Value),
                True, True)
            ElseIf gATCFlightPlan.CruiseAltitude Mod 1000 = 0 Then
                gATCFlightPlan.CruiseAltitude += 500
            End If

        End If

        'assign altitude 
        gATC.AssignedAltitude = gATCFlightPlan.CruiseAltitude

        ' The nearest active waypoint is only updated once airborne.
        If Not gAcft.OnGround Then
            gATCFlt.SetNearestActiveWaypoint()
        End If

        ' A new random code is drawn when none exists, when the current code equals the VFR code,
        ' or when ATC does not assign codes. OrElse ensures CDbl is never reached for an empty
        ' code.
        If String.IsNullOrEmpty(gATCFlt.SquawkCode) OrElse (CDbl(gATCFlt.SquawkCode) = gVFRSquawkCode OrElse gATCAssignsSquawkCodes = False) Then

            gATCFlt.GenerateRandomSquawkCode()

        End If

        ' The flag is set when an airborne transponder does not show the assigned code, or on the
        ' ground at an airport without tower controllers. The Contains check keeps it from being
        ' added twice.
        If (gAcft.SquawkCode <> CDbl(gATCFlt.SquawkCode) AndAlso Not gAcft.OnGround) OrElse (gAcft.OnGround AndAlso gAcft.NearestAirport.TowerControllers.Count = 0) Then
            If Not gATCFlt.State.ConditionFlags.Contains("Squawk code inset") Then
                gATCFlt.State.ConditionFlags.Add("Squawk code inset")
            End If
        End If


        CurrentControllersSaying &= My.Resources.Am_fling_VFR_From + gATCFlt.DestinationAirport.SpokenICAOCode + My.Resources.At + SpokenAssignedAltitude + My.Resources.Comma

        CurrentControllersSaying &= My.Resources.Squak_Numbers + gATCFlt.SpokenSquawkCode + ", "

        ' The destination is stored as plain letters, which is the form VFRReadback compares
        ' against.
        SetFlightSwapValue(SST_Destination, SpokenICAOCodeToLetters(gATCFlt.DestinationAirport.SpokenICAOCode))

        SetFlightSwapValue(SST_Squawk, gATCFlt.SquawkCode)

        ControllersReplySaying = "Fly VFR from " & gATCFlt.DestinationAirport.SpokenICAOCode & My.Resources.At + SpokenAssignedAltitude + My.Resources.Squak_Numbers + gATCFlt.SpokenSquawkCode

        ' Only the first departure controller is used, and its frequency becomes the value the
        ' readback checks.
        If APt IsNot Nothing AndAlso APt.DepartureControllers.Count > 0 Then

            Dim AirportDepartureAtc As ATCController = APt.DepartureControllers(0)

            If AirportDepartureAtc IsNot Nothing Then

                CurrentControllersSaying &= vbCrLf & AirportDepartureAtc.TypeName + " " + GenerateFrequecyPhonetic(AirportDepartureAtc.Freq)
                ControllersReplySaying &= My.Resources.Comma & AirportDepartureAtc.TypeName + " " + GenerateFrequecyPhonetic(AirportDepartureAtc.Freq) + My.Resources.Comma
                SetFlightSwapValue(SST_VFRFrequency, CStr(AirportDepartureAtc.Freq))

            End If
        End If

        ' Delivered status is what lets VFRReadback accept the pilot's next transmission.
        gATCFlt.State.State = FlightState.FlightPlanDelivered

        AirborneTrafficAlertsOn = gAirborneTrafficAlertsEnabled

        gATCFlt.VFRFlightFollowingActivated = True
        gATCFlightPlan.Status = FlightPlanStatus.Delivered

        ' The plan is exported only when clearance export is enabled.
        If gExportClearedFltPln Then
            ExportFlightPlanInProgress()
        End If

    End Sub


    ''' <summary>
    ''' Checks the pilot's readback against the values issued by RequestVFRFlightFollowing. It
    ''' either speaks a list of corrections or confirms the clearance and hands the aircraft on.
    ''' </summary>
    Private Sub VFRReadback(ByRef CurrentControllersSaying As String, Interaction As SpeechInteraction,
                             ByRef ControllersReplySaying As String)

        Trace.WriteLine(My.Resources.VFR_Read_Back____ + Now.ToLongTimeString)

        ' Clearing first means only corrections found in this transmission are spoken.
        _FlightSwapList.Clear()

        Dim APt As Airport = ATC.Apt

        ' Without its own airport, or on the ground with a radar-type controller, the airport
        ' becomes the plan's departure airport, or else the nearest land airport.
        If APt Is Nothing OrElse (gAcft.OnGround AndAlso (ATC.Type.Value = ATCControllerType.Center OrElse ATC.Type.Value = ATCControllerType.RadarControl OrElse
 ATC.Type.Value = ATCControllerType.RadarDirector OrElse ATC.Type.Value = ATCControllerType.Approach OrElse ATC.Type.Value = ATCControllerType.Departure)) Then

            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing Then

                APt = gATCFlightPlan.DepartureAirport

            Else

                APt = gAcft.NearestLandAirport

            End If

            _ATCAirport = APt

        End If

        ' The readback is refused unless a delivered, activated or previously failed plan exists
        ' and the callsign matches the flight.
        If gATCFlightPlan Is Nothing OrElse (Not {FlightPlanStatus.Delivered, FlightPlanStatus.Activated, FlightPlanStatus.ReadbackErrors}.Contains(gATCFlightPlan.Status) OrElse
            (Not gATCFlt.CallSignIsValid(Interaction.CallSign))) Then

            CurrentControllersSaying &= My.Resources.Sorry_say_again_callsign
            Exit Sub

        End If

        ' A correction is queued when the destination was not read back at all, or when its
        ' letters, trimmed, differ from the plan's code in upper case.
        Dim avS As PhraseSubject = Interaction.GetSubject(SST_Destination)

        'check if the player has changed the destination during the transmission
        If avS Is Nothing OrElse (avS IsNot Nothing AndAlso Not String.IsNullOrEmpty(avS.Value) AndAlso
            gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.DestinationAirport IsNot Nothing AndAlso
            SpokenPhoneticAlphaToLetterString(avS.Value.Trim) <> gATCFlightPlan.DestinationAirportICAOCode.Trim.ToUpper()
            ) Then
            FlightSwap(SpeechInteraction.SST_Destination, GeneratePhonetic(gATCFlightPlan.DestinationAirportICAOCode).Trim)
        End If

        Dim avS1 As PhraseSubject = Interaction.GetSubject(SST_VFRAltitude)

        ' The altitude may be heard under either the VFR altitude subject or the general one.
        If avS1 Is Nothing Then avS1 = Interaction.GetSubject(SST_Altitude)

        If avS1 IsNot Nothing AndAlso Not String.IsNullOrEmpty(avS1.Value) Then

            ' The comparison runs only when a numeric stored value exists, and the correction
            ' repeats the assigned altitude rather than the stored one.
            Dim ts As String = FlightSwapValue(SST_Altitude)

            If Not String.IsNullOrEmpty(ts) Then

                If IsNumeric(ts) AndAlso SpokenAltitudeToInteger(avS1.Value) <> Integer.Parse(ts) Then

                    'the player has changed the altitude

                    FlightSwap(SST_Altitude, My.Resources.At + GenerateAltitudePhonetic(gATC.AssignedAltitude, TransitionFlightLevelAltitude))
                End If
            End If

        End If

        If Not gEasyClearanceReadback Then  'Controller asks the player to repeat more exact info

            ' Frequency and squawk are only checked when easy readback is off.
            Dim avS2 As PhraseSubject = Interaction.GetSubject(SST_VFRFrequency)

            If avS2 IsNot Nothing AndAlso Not String.IsNullOrEmpty(avS2.Value) Then

                ' The frequency is only compared on the ground at a known airport that has a
                ' departure controller.
                If gAcft.OnGround AndAlso APt IsNot Nothing Then
                    'only check the ground frequency is on the ground.
                    If APt.DepartureControllers.Count > 0 AndAlso APt.DepartureControllers(0) IsNot Nothing Then

                        'check only the first departure controller because we would have already set the departure controller if they requested a frequency
                        Dim ts As String = FlightSwapValue(SST_VFRFrequency)

                        If Not String.IsNullOrEmpty(ts) Then

                            ' The spoken frequency is converted to Single and compared exactly
                            ' with the stored value; the correction names the currently assigned
                            ' controller and frequency.
                            If IsNumeric(ts) AndAlso SpokenFreqToSingle(avS2.Value, False) <> Single.Parse(ts) Then

                                'the player has changed the frequency during the transmission
                                FlightSwap(SST_VFRFrequency, gATC.AssignedATCController.ShortName + My.Resources.on_the_frequency + gATC.AssignedATCController.SpokenFreq)
                            End If
                        End If

                    End If

                End If

            End If

            Dim avS6 As PhraseSubject = Interaction.GetSubject(SST_Squawk)

            If avS6 IsNot Nothing AndAlso Not String.IsNullOrEmpty(avS6.Value) Then

                'check to see if squawk value has changed
                Dim ts As String = FlightSwapValue(SST_Squawk)

                ' The spoken squawk is compared numerically with the stored code, and the
                ' correction repeats the flight's squawk code.
                If Not String.IsNullOrEmpty(ts) Then

                    'check to see if squawk value has changed, if changed set the correction
                    If IsNumeric(ts) AndAlso SpokenSmallNumberToSingle(avS6.Value) <> Integer.Parse(ts) Then
                        FlightSwap(SST_Squawk, My.Resources.Squak_Numbers + GenerateSmallNumberPhonetic(gATCFlt.SquawkCode))
                    End If

                End If

            End If

        End If

        ' Errors set the status to ReadbackErrors, which the guard above still accepts, so the
        ' pilot can simply try again. The expected reply is rebuilt from the corrections alone.
        If _FlightSwapList.Count > 0 Then 'we have logged corrections

            gATCFlightPlan.Status = FlightPlanStatus.ReadbackErrors

            CurrentControllersSaying &= My.Resources.VFR_ReadbackErrors
            ControllersReplySaying = ""

            For Each kvt In _FlightSwapList

                CurrentControllersSaying &= kvt.Value
                ControllersReplySaying &= kvt.Value

            Next

        Else

            ' A clean readback activates the plan.
            gATCFlightPlan.Status = FlightPlanStatus.Activated

            If Not gAcft.OnGround Then
                ' Airborne flights in any of the three VFR states move into the flight-following
                ' departure state; other states are left alone.
                If {FlightState.DepartureVFR, FlightState.TakeoffVFR, FlightState.EnRouteVFR}.Contains(gATCFlt.State.State) Then
                    gATCFlt.State.State = FlightState.DepartureVFRFlightFollowing
                End If
            End If

            CurrentControllersSaying &= My.Resources.VFR_ReadbackCorrect + CreateClearedVFRFlightSayKey(True, APt, False)
            ControllersReplySaying = CreateClearedVFRFlightSayKey(True, APt, False)

            ' On the ground at an airport with ground or tower controllers, a runway is ensured
            ' before the takeoff instruction is spoken.
            If gAcft.OnGround AndAlso (APt.GroundControllers.Count > 0 OrElse APt.TowerControllers.Count > 0) Then

                'we are on the ground with a Tower or Ground Controller
                If gATC.AssignedRunway Is Nothing Then APt.SetUpForDeparture(gATCFlightPlan, "", False)

                CurrentControllersSaying &= My.Resources.Take_off_at + gATC.AssignedRunway.SpokenName

                ControllersReplySaying &= My.Resources.Take_off_at + gATC.AssignedRunway.SpokenName

                ' If the current controller is not ground-capable, the aircraft is handed to the
                ' airport's ground controller and the new frequency is stored for the next check.
                If APt.GroundControllers.Count > 0 Then

                    'Here we make sure we are speaking to the correct ground controller
                    If Not {ATCControllerType.Ground, ATCControllerType.Gnd_Twr, ATCControllerType.Clr_Gnd_Twr, ATCControllerType.Operations, ATCControllerType.Clr_Gnd}.Contains(ATC.Type.Value) Then

                        Dim Result As Boolean = gATC.AssignGroundController(APt)

                        CurrentControllersSaying &= My.Resources.Contact + " on " + gATC.SpokenAssignedFreq + CreateClearedVFRFlightSayKey(False)
                        ControllersReplySaying &= My.Resources.Ground_Numbers + gATC.SpokenAssignedFreq + ", Fly VFR."
                        SetFlightSwapValue(SST_VFRFrequency, CStr(gATC.AssignedFreq))
                        Exit Sub
                    End If

                    ' Already on a suitable ground controller, so nothing more is said.
                    CurrentControllersSaying &= ""
                    Exit Sub

                ElseIf Not ControllerIsTower() Then
                    'Here we make sure we are speaking to the correct tower controller
                    If APt.TowerControllers.Count > 0 Then

                        ' Without ground controllers, a non-tower controller hands the aircraft to
                        ' tower instead.
                        gATC.AssignTowerController(APt)
                        CurrentControllersSaying &= My.Resources.Contact & " on " & gATC.SpokenAssignedFreq & CreateClearedVFRFlightSayKey(False)
                        ControllersReplySaying &= My.Resources.Tower_Numbers + gATC.SpokenAssignedFreq + ", Fly VFR."

                        SetFlightSwapValue(SST_VFRFrequency, CStr(gATC.AssignedFreq))
                        Exit Sub

                    End If
                End If

                ' Reached when the current controller already handles the aircraft from here.
                CurrentControllersSaying &= ""
                Exit Sub

            ElseIf {ATCControllerType.FSS, ATCControllerType.UNICOM, ATCControllerType.MULTICOM, ATCControllerType.Info_FIS}.Contains(ATC.Type.Value) Then
                'Flight following complete
                Exit Sub

            ElseIf gAcft.OnGround Then

                ' Reached on the ground when the airport has no ground or tower controller and the
                ' current controller is not FSS, UNICOM, MULTICOM or FIS.
                CurrentControllersSaying &= vbCrLf & " The next stage of readback is not implimented. let me know how you go."
                ControllersReplySaying &= " The next action required is to be handed off to the tower for take off when clear. an additional step (trigger) would need to be added for this."

            End If

        End If

    End Sub

End Class
