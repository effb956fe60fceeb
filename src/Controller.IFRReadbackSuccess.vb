' Builds the controller's reply after a pilot reads back an IFR clearance correctly. It activates
' the flight plan and chooses the airport to use for the handoff. A grounded aircraft is then sent
' to ground, tower, departure or center frequencies. An airborne aircraft under a radar-type
' controller instead has its tracked flight moved into an IFR state. Text is appended to the
' caller's ByRef Rtn and SugRes, and Rtn is also returned. Apart from the early empty return,
' every path ends at RetRes, and the code reads and changes the shared globals gATC, gATCFlt,
' gAcft and gATCFlightPlan.
Option Strict Off
Option Explicit On

Imports P2A2021.modP2ADataGlobal
Imports P2A2021.modGlobalSpeech
Imports P2A2021.modSimGlobal

Partial Public Class Controller
    ''' <summary>
    ''' Holds the airport picked for the handoff. It is updated only when the selection block below
    ''' runs and keeps its previous value when that block is skipped.
    ''' </summary>
    Private mHandoffAirport As Airport
    ''' <summary>
    ''' Cleared on every successful readback together with the pending readbacks, so no entries
    ''' carry over from an earlier clearance.
    ''' </summary>
    Private c83e2a0119818ddbee8db53a7b7a114d3 As New Dictionary(Of String, String)


    ''' <summary>
    ''' Rtn arrives holding the caller's text and is only appended to. SugRes is replaced in some
    ''' branches and appended to in others. With no flight plan the result is an empty string and
    ''' both arguments are left untouched.
    ''' </summary>
    Function IFRReadbackSuccess(ByRef Rtn As String, ByRef SugRes As String) As String

        Trace.WriteLine("IFRReadbackSuccess NowTime=" & Now.ToLongTimeString)
        If gATCFlightPlan Is Nothing Then Return ""

        ' Starts from the current controller's airport; the block below may replace it.
        Dim Apt As Airport = ATC.Apt
        If Apt IsNot Nothing Then
            ' An airborne aircraft keeps the controller's airport and skips the handoff-airport
            ' selection.
            If Not gAcft.OnGround Then GoTo CheckTypeControllerNowDone
            ' On the ground, only a center, radar, approach or departure controller forces a new
            ' airport; any other controller type keeps its own airport.
            If Not {ATCControllerType.Center, _
                    ATCControllerType.RadarControl, _
                    ATCControllerType.RadarDirector, _
                    ATCControllerType.Approach, _
                    ATCControllerType.Departure}.Contains(ATC.Type.Value) Then GoTo CheckTypeControllerNowDone
        End If
        ' Reached when the controller has no airport or the ground case above applies. The flight
        ' plan's departure airport wins over the nearest land airport.
        If gATCFlightPlan.DepartureAirport IsNot Nothing Then
            Apt = gATCFlightPlan.DepartureAirport
        Else
            Apt = gAcft.NearestLandAirport
        End If
        mHandoffAirport = Apt
CheckTypeControllerNowDone:
        _PendingReadbacks.Clear()
        c83e2a0119818ddbee8db53a7b7a114d3.Clear()

        ' The plan is activated before any branch runs, including the airborne ones.
        gATCFlightPlan.Status = FlightPlanStatus.Activated

        If gAcft.OnGround Then
            ' A grounded aircraft is routed to local ground or tower frequencies only if the
            ' airport has such controllers and the current controller is not Center or
            ' RadarControl. Otherwise control falls through to the departure and center handoff
            ' below.
            If Apt.GroundControllers.Count > 0 _
            OrElse Apt.TowerControllers.Count > 0 Then
                If Not {ATCControllerType.Center, _
                        ATCControllerType.RadarControl}.Contains(ATC.Type.Value) Then

                    Rtn &= vbCrLf & GetControllerIFRFreq(True, Apt, False)

                    ' This assignment replaces whatever SugRes the caller passed in; the later
                    ' lines in this branch append to it.
                    SugRes = vbCrLf & "Continue with " & GetControllerIFRFreq(True, Apt, False)

                    If Apt.GroundControllers.Count > 0 Then
                        ' A controller that already handles ground traffic is not reassigned, and
                        ' the pilot is only told to continue ground operations.
                        If Not {ATCControllerType.Ground, _
                                ATCControllerType.Gnd_Twr, _
                                ATCControllerType.Clr_Gnd_Twr, _
                                ATCControllerType.Operations, _
                                ATCControllerType.Clr_Gnd}.Contains(ATC.Type.Value) Then
                            gATC.AssignGroundController(Apt)
                            AssignFrequencyToObject("Apt", gATC.AssignedFreq)
                            Rtn &= vbCrLf & "and switch to Ground Control " & gATC.SpokenAssignedFreq
                            If gAcft.IsAirline Then
                                Rtn &= vbCrLf & "for ground operations with airline op's " & ControlTypeToString(False)
                            Else
                                Rtn &= vbCrLf & "for ground operations with general aviation inspector " & ControlTypeToString(False)
                            End If
                            SugRes &= vbCrLf & "and switch to Ground Control " & gATC.SpokenAssignedFreq
                            AssignFrequencyToObject("Apt", gATC.AssignedFreq)
                        Else
                            If gAcft.IsAirline Then
                                Rtn &= vbCrLf & "Continue ground operations with airline op's"
                            Else
                                Rtn &= vbCrLf & "Continue ground operations with general aviation inspector"
                            End If
                        End If
                    ElseIf Apt.TowerControllers.Count > 0 Then 'airplane Controller assignment code
                        ' Ground controllers take priority, so tower is used only when the airport
                        ' has none.
                        If Not ControllerIsTower() Then
                            gATC.AssignTowerController(Apt)
                            AssignFrequencyToObject("Apt", gATC.AssignedFreq)
                            Rtn &= vbCrLf & "and switch to Tower Control " & gATC.SpokenAssignedFreq
                            If gAcft.IsAirline Then
                                Rtn &= vbCrLf & "for ground operations with airline op's " & ControlTypeToString(False)
                            Else
                                Rtn &= vbCrLf & "for ground operations with general aviation inspector " & ControlTypeToString(False)
                            End If
                            SugRes &= vbCrLf & "and switch to Tower Control " & gATC.SpokenAssignedFreq
                            AssignFrequencyToObject("Apt", gATC.AssignedFreq)
                        Else
                            If gAcft.IsAirline Then
                                Rtn &= vbCrLf & "Continue ground operations with airline op's"
                            Else
                                Rtn &= vbCrLf & "Continue ground operations with general aviation inspector"
                            End If
                        End If
                    End If

                    GoTo RetRes

                End If
            End If
            ' Departure is preferred over Center, and Center over the published-departure
            ' fallback. In each Select only DomesticUS plans get handoff text; any other plan type
            ' leaves just the appended line break.
            If Apt.DepartureControllers.Count > 0 Then
                Rtn &= vbCrLf
                Select Case gATCFlightPlan.Type
                    Case FlightPlanType.DomesticUS
                        gATC.AssignDepartureController(Apt)
                        AssignFrequencyToObject("Apt", gATC.AssignedFreq)
                        Rtn &= " and switch to Departure/Approach Control " & gATC.SpokenAssignedFreq & "."
                        SugRes = "Switch to Departure/Approach Control " & gATC.SpokenAssignedFreq & "."
                End Select
                GoTo RetRes
            ElseIf Apt.NearestCenterController IsNot Nothing Then
                Rtn &= vbCrLf
                Select Case gATCFlightPlan.Type
                    Case FlightPlanType.DomesticUS
                        ' When the current controller is already Center, no new assignment is made
                        ' and the pilot is told to call ATC for deviations instead.
                        If ATC.Type <> ATCControllerType.Center Then
                            gATC.AssignCenterController(Apt)
                            AssignFrequencyToObject("Apt", gATC.AssignedFreq)
                            Rtn &= " and switch to Center Control " & gATC.SpokenAssignedFreq & "."
                            SugRes = "Switch to Center Control " & gATC.SpokenAssignedFreq & "."
                        Else
                            Rtn &= " You may want to call ATC for permission to go off of your flight plan as weather needs dictate."
                            SugRes = "To call ATC to fly off of your flight Plan."
                        End If
                        GoTo RetRes
                End Select
            Else
                Rtn &= vbCrLf
                Select Case gATCFlightPlan.Type
                    Case FlightPlanType.DomesticUS
                        Rtn &= " However, at this time you don't have a Departure or Center controller assigned. So continue on the published IFR departure actually flown. Again in this case, ATC will try to keep you out of trouble."
                        SugRes = " Actually fly Published IFR Departure Procedure."
                End Select
                GoTo RetRes
            End If
        Else 'APP/DEP or Ctr
            ' In the airborne branch, only these radar-environment controller types change the
            ' flight state. Any other controller adds just a line break.
            If {ATCControllerType.Center, _
                ATCControllerType.RadarControl, _
                ATCControllerType.RadarDirector, _
                ATCControllerType.Approach, _
                ATCControllerType.Departure, _
                ATCControllerType.App_Dep, _
                ATCControllerType.Twr_Dep}.Contains(ATC.Type.Value) Then
                ' Center, radar and approach controllers put the flight en route. Departure,
                ' App_Dep and Twr_Dep put it in the departure phase.
                If ATC.Type = ATCControllerType.Center _
                OrElse ATC.Type = ATCControllerType.RadarControl _
                OrElse ATC.Type = ATCControllerType.RadarDirector _
                OrElse ATC.Type = ATCControllerType.Approach Then
                    gATCFlt.State.State = FlightState.EnRouteIFR
                ElseIf ATC.Type = ATCControllerType.Departure _
                OrElse ATC.Type = ATCControllerType.App_Dep _
                OrElse ATC.Type = ATCControllerType.Twr_Dep Then
                    gATCFlt.State.State = FlightState.DepartureIFR
                End If
                Rtn &= vbCrLf
                ' The check keeps the Departing flag from being added twice when a readback
                ' repeats.
                If Not gATCFlt.State.ConditionFlags.Contains(FlightStateConditions.Departing) Then gATCFlt.State.ConditionFlags.Add(FlightStateConditions.Departing)
                ' Stores the nearest waypoint, current altitude, heading and position as the last
                ' reported values at the moment of clearance.
                gATCFlt.SetNearestActiveWaypoint()
                gATCFlt.LastReportedAltitude = gAcft.IndicatedAltitudeMSL
                gATCFlt.LastReportedHeading = gAcft.MagHeading
                gATC.PositionWhenAssignedLastATCCenter = gAcft.Position
                ' Compares actual altitude, not indicated. For example, with a transition level of
                ' 18000 an aircraft at 12000 gets the frequency line, while one at 20000 gets only
                ' the line break.
                If gAcft.ActualAltitudeMSL < Me.TransitionFlightLevelAltitude Then
                    Rtn &= GetControllerIFRFreq(True, Apt, False)
                    SugRes = vbCrLf & "Continue with " & GetControllerIFRFreq(True, Apt, False)
                End If
            Else
                Rtn &= vbCrLf

            End If
        End If
' The same text is returned and also left in the ByRef Rtn, so the caller can use either.
RetRes:
        Return Rtn
    End Function


End Class
