' Handles a pilot's IFR takeoff request and the pilot's later readback of the takeoff clearance.
' The request handler first checks the controller type and the flight plan and looks up the
' runway. It then sets the flight state and the assigned altitude, writes the clearance into
' simRet and the expected pilot readback into rspk, and records the items the pilot must read
' back. It finishes by adding a long-handled trigger, which the readback handler removes. The
' readback handler compares the spoken runway and heading with AssignedTakeoffRunway and
' AssignedTakeoffHeading, so a request must have set these before its readback is checked.
' Controllers of other types do not issue a clearance; they hand the pilot to another controller's
' frequency.
#Region "Imports"

Imports System.Data.Entity
Imports P2A2021.Audio
Imports P2A2021.CustomDataGridView
Imports P2A2021.DataGridViewAutoFilter
Imports P2A2021.SpeechLib
Imports P2A2021.SpeechMaterials
Imports P2A2021.XPlaneConnector

#End Region

Partial Public Class Controller

    ''' <summary>
    ''' Expected readback items, keyed by the same subject names passed to spk.GetSubject. The
    ''' readback handler replaces the whole dictionary with the corrections it finds, so only those
    ''' remain due.
    ''' </summary>
    Private ReadBacks As Dictionary(Of String, String)
    ''' <summary>
    ''' Runway looked up from the departure airport by the request handler. While it is Nothing, the
    ''' readback handler checks nothing.
    ''' </summary>
    Private AssignedTakeoffRunway As Runway

    ''' <summary>
    ''' Magnetic heading in the range 0 to 359 given in the clearance, including any 30 degree
    ''' offset. The readback is compared against this exact value.
    ''' </summary>
    Private AssignedTakeoffHeading As Integer
    ''' <summary>
    ''' UTC time of day when the clearance was issued. It is the base for the expected departure and
    ''' off-blocks times.
    ''' </summary>
    Private AircraftDepartureTime As TimeSpan

#Region "Departure Functions"

    ''' <summary>
    ''' simRet collects the controller's text by appending to it. rspk is overwritten with the
    ''' readback the pilot is expected to give. Every early return leaves the flight state and
    ''' flight plan unchanged.
    ''' </summary>
    Private Sub TakeoffRequestIFRHandler(ByRef simRet As String, spk As SpeechInteraction, ByRef rspk As String)
        Trace.WriteLine(SRVariable.Item(239577) & Now.ToLongTimeString)
        '  "Cleared for takeoff IFR."
        If {ATCControllerType.Tower,
            ATCControllerType.Info_Twr,
            ATCControllerType.Info_FIS,
            ATCControllerType.Information,
            ATCControllerType.Twr_FSS,
            ATCControllerType.Twr_Dep,
            ATCControllerType.Twr_Apr,
            ATCControllerType.Twr_Uni,
            ATCControllerType.Departure,
            ATCControllerType.Center,
            ATCControllerType.Approach,
            ATCControllerType.App_Dep,
            ATCControllerType.RadarControl,
            ATCControllerType.RadarDirector,
            ATCControllerType.Gnd_Twr,
            ATCControllerType.Clr_Gnd_Twr,
            ATCControllerType.Clr_Twr}.Contains(Me.ATC.Type.Value) Then
            ' Filed plans pass this check but are stopped by the next one, so a filed but
            ' undelivered plan gets a different message from a missing plan.
            If gATCFlightPlan Is Nothing OrElse
                  Not {FlightPlanStatus.Filed,
                       FlightPlanStatus.Delivered,
                       FlightPlanStatus.Activated}.Contains(gATCFlightPlan.Status) OrElse
                  Not gATCFlt.CallSignIsValid(spk.CallSign) Then
                'We do not have a valid flight plan on file for this callsign
                ' or the flight plan on file hasn't been delivered or activated
                simRet &= SRVariable.Item(235370) '  "We do not have a record of your flight. "
                Return
            End If

            If Not {FlightPlanStatus.Delivered,
                    FlightPlanStatus.Activated}.Contains(gATCFlightPlan.Status) Then
                simRet &= SRVariable.Item(239626) '  "You should have a clearance before taking takeoff clearance."
                Return
            End If

            Dim rwyPhrase As PhraseSubject = spk.GetSubject(SRVariable.Item(64573)) '"active_runway")
            ' A missing or empty runway subject aborts before any state is changed.
            If rwyPhrase Is Nothing OrElse String.IsNullOrEmpty(rwyPhrase.Value) Then
                simRet &= SRVariable.Item(239778) '  "Verify active runway. "
                Return
            End If
            Dim activeRunway As String = rwyPhrase.Value
            ' runwayName is the airport's naming form, used for the lookup. activeRunway keeps the
            ' spoken form, which is used in the clearance text and the readback.
            Dim runwayName As String = SpokenRunwayToRunwayName(activeRunway, True)
            If Not String.IsNullOrEmpty(activeRunway) Then
                ' An unknown runway name aborts here, still before the flight plan or flight state
                ' is changed.
                AssignedTakeoffRunway = gATCFlightPlan.DepartureAirport.GetRunway(runwayName)
                If AssignedTakeoffRunway Is Nothing Then
                    simRet &= SRVariable.Item(239778) '  "Verify active runway. "
                    Return
                End If
            End If

            'Prepare to track the state of this takeoff clearance
            ClearReadbacks()

            'New flight plan status is 'Activated'
            gATCFlightPlan.Status = FlightPlanStatus.Activated

            'Start tracking aircraft as Takeoff. 
            gATCFlt.State.State = FlightState.TakeoffIFR

            'Make sure that gAtcFlightplan has a stepclimb number
            If gATCFlightPlan.StepClimbIncrement = 0 Then gATCFlightPlan.CalcStepClimb()

            ' Zero means no altitude has been assigned yet. Example: at 1,240 ft MSL with a step
            ' climb of 2,000, the sum is 3,240; rounding down gives 3,000, and a 9,000 cruise
            ' altitude leaves 3,000. gNextAssignedAltitude keeps the unrounded 3,240.
            If gATC.AssignedAltitude = 0 Then
                gNextAssignedAltitude = gAcft.IndicatedAltitudeMSL + gATCFlightPlan.StepClimbIncrement
                'Round down to nearest 1000
                gATC.AssignedAltitude = gNextAssignedAltitude - gNextAssignedAltitude Mod 1000
                ' and make sure it's at or below the Flight Plan's altitude
                gATC.AssignedAltitude = Math.Min(gATCFlightPlan.CruiseAltitude, gATC.AssignedAltitude)
            Else
                ' An altitude that is already assigned is kept, and the next altitude simply
                ' mirrors it.
                gNextAssignedAltitude = gATC.AssignedAltitude
            End If

            simRet &= SRVariable.Item(239863) '  "Cleared for takeoff. "

            ' rspk is assigned here rather than appended to, so each request starts a fresh
            ' expected readback.
            rspk = SRVariable.Item(137773) & spk.CallSign & SRVariable.Item(239930) ' readback = "November 12116, cleared for takeoff. "
            If Not String.IsNullOrEmpty(activeRunway) Then
                simRet = simRet & SRVariable.Item(132211) & activeRunway
                rspk &= SRVariable.Item(132211) & activeRunway
                ' The runway is recorded under the same subject key that the readback handler
                ' later looks up.
                Me.AddToReadBackList(SRVariable.Item(64573), activeRunway) ' runway
            End If

            Dim departureHeadingPhrase As PhraseSubject = spk.GetSubject(SRVariable.Item(28989)) '"departure_heading")
            If departureHeadingPhrase IsNot Nothing Then
                If Not String.IsNullOrEmpty(departureHeadingPhrase.Value) Then
                    simRet &= SRVariable.Item(42427) & departureHeadingPhrase.Value
                    rspk &= SRVariable.Item(42427) & departureHeadingPhrase.Value
                    ' The spoken departure heading is recorded under its own key, separate from
                    ' the computed heading recorded later under the heading key.
                    Me.AddToReadBackList(SRVariable.Item(28989), SpokenICAOCodeToLetters(departureHeadingPhrase.Value))
                End If
            End If
            'Get the next FPwpt that we are departing toward
            Dim nextWpt As FPWpt = gATCFlightPlan.Route(1)
            ' Route(1) is the first waypoint after the route's start. When it matches the marker
            ' in item 16183, Route(2) is used instead, so the route needs at least that many
            ' entries.
            If nextWpt.Identifier = SRVariable.Item(16183) Then '"$TOD"
                nextWpt = gATCFlightPlan.Route(2)
            End If

            ' Course from the departure airport to the next waypoint, corrected by the airport's
            ' magnetic variation.
            AssignedTakeoffHeading = Geo.GetMagneticCourseDegrees(gATCFlightPlan.DepartureAirport.Position, nextWpt.Position,
                                                                  gATCFlightPlan.DepartureAirport.MagVar.Value)
            ' Tell them which direction to turn and which fix to aim for, unless
            ' we are nearly on the correct heading
            ' Make sure the fix is at least 30 degrees away from the runway heading
            Dim turnDirection As String = GetTurnDirection(CInt(AssignedTakeoffRunway.Heading.Value), AssignedTakeoffHeading)

            ' Worked example: runway heading 270 and course 040 give 230; Min(230, 130) is 130,
            ' which is more than 5, so a turn is issued. Adding 330 is the same as subtracting 30
            ' modulo 360, so course 040 becomes 010 for a left turn and 070 otherwise.
            Dim headingDelta As Integer = Math.Abs(CInt((AssignedTakeoffHeading - AssignedTakeoffRunway.Heading).Value)) Mod 360
            If Math.Min(headingDelta, 360 - headingDelta) > 5 Then
                If turnDirection = SRVariable.Item(10353) Then '"left"
                    AssignedTakeoffHeading = (AssignedTakeoffHeading + 330) Mod 360
                Else
                    AssignedTakeoffHeading = (AssignedTakeoffHeading + 30) Mod 360
                End If
                ' simRet and rspk use different connector items (240045 and 55658) before the fix
                ' name.
                simRet &= SRVariable.Item(239979) & turnDirection & SRVariable.Item(240020) & GenerateHeadingPhonetic(AssignedTakeoffHeading) & SRVariable.Item(240045) & GeneratePhonetic(nextWpt.Identifier)
                rspk &= SRVariable.Item(239979) & turnDirection & SRVariable.Item(240020) & GenerateHeadingPhonetic(AssignedTakeoffHeading) & SRVariable.Item(55658) & GeneratePhonetic(nextWpt.Identifier)
            Else
                ' Reached only when the course is within 5 degrees of the runway heading. The
                ' initial altitude is only spoken; gATC.AssignedAltitude is not changed.
                Dim initialAltitude As Integer
                If gATC.AssignedRunway IsNot Nothing Then
                    ' Preference order: pattern altitude plus 500 for the assigned runway, then
                    ' the same for the airport's active departure runway, then field elevation
                    ' plus 1,500. For example, an 800 ft field elevation gives 2,300.
                    initialAltitude = CInt(gATC.AssignedRunway.PatternAltitudeFt + 500)
                ElseIf gATCFlightPlan.DepartureAirport.ActiveDepartureRunway IsNot Nothing Then
                    initialAltitude = CInt(gATCFlightPlan.DepartureAirport.ActiveDepartureRunway.PatternAltitudeFt + 500)
                Else
                    initialAltitude = CInt(gATCFlightPlan.DepartureAirport.ElevationFt + 1500)
                End If
                simRet &= SRVariable.Item(240088) & GenerateHeadingPhonetic(AssignedTakeoffHeading) & SRVariable.Item(240153) & CStr(initialAltitude) & SRVariable.Item(240180)
                rspk &= SRVariable.Item(240088) & GenerateHeadingPhonetic(AssignedTakeoffHeading) & SRVariable.Item(240153) & CStr(initialAltitude) & SRVariable.Item(240247)
            End If
            ' Recorded in both branches, using the heading after any 30 degree offset.
            Me.AddToReadBackList(SRVariable.Item(66915), CStr(AssignedTakeoffHeading))

            simRet &= SRVariable.Item(240294) & Me.SpokenAssignedAltitude
            rspk &= SRVariable.Item(240294) & Me.SpokenAssignedAltitude
            Me.AddToReadBackList(SRVariable.Item(201971), CStr(gATC.AssignedAltitude))
            'Save the current time as when the aircraft was to leave the gate
            AircraftDepartureTime = Now.ToUniversalTime.TimeOfDay

            ' Example: a clearance at 14:02:10 UTC gives an expected departure of 14:09:10 and an
            ' off-blocks time of 14:14:10, which is five minutes after the expected departure. The
            ' TimeSpan.ToString values are passed in hh:mm:ss form.
            Dim expectedDepartureTime As TimeSpan = AircraftDepartureTime.Add(New TimeSpan(0, 7, 0))
            Dim expectedOffBlocksTime As TimeSpan = expectedDepartureTime.Add(New TimeSpan(0, 5, 0))
            'Round these times off to 15 minute points
            Dim expectedDepartureTimePh As String = GenerateTimePhonetic(expectedDepartureTime.ToString, True)
            Dim departureTimePh As String = GenerateTimePhonetic(AircraftDepartureTime.ToString, True)
            Dim offBlocksTimePh As String = GenerateTimePhonetic(expectedOffBlocksTime.ToString, True)

            simRet &= SRVariable.Item(240335) & expectedDepartureTimePh 'departure clearance is valid at and edct given, plus your rwy offset
            rspk &= SRVariable.Item(240335) & expectedDepartureTimePh
            ' The off-blocks and departure times are added only to simRet; the expected readback
            ' covers only the departure time.
            simRet &= SRVariable.Item(240400)
            'Shortly after the expected departure time, when you are off the gate
            simRet &= offBlocksTimePh & SRVariable.Item(240497) & departureTimePh
            ' AssignedAltitude can still be zero, for example when the climb sum is below 1,000 or
            ' the cruise altitude is zero. In that case the first route waypoint's target altitude
            ' is used.
            If gATC.AssignedAltitude > 0 Then
                gATC.NewAssignedAltitude = gATC.AssignedAltitude
            Else
                gATC.NewAssignedAltitude = gATCFlightPlan.Route(1).TargetAltitude
            End If
            ' This trigger marks the clearance as awaiting readback, and the readback handler
            ' removes it. The condition flag is added only once, so repeated requests don't
            ' duplicate it.
            gATCFlt.State.LongHandledTriggers.Add(SRVariable.Item(209758))
            If Not gATCFlt.State.ConditionFlags.Contains(SRVariable.Item(204398)) Then
                gATCFlt.State.ConditionFlags.Add(SRVariable.Item(204398))
            End If
            Return
        End If

        ' Reached only when the current controller type is not in the list above; the pilot is
        ' directed to another controller.
        Dim newController As ATCController = Nothing

        If gATCFlightPlan Is Nothing Then
            simRet &= SRVariable.Item(235370) '  "We do not have a record of your flight. "
            Return
        End If

        ' Order of preference: tower, then departure, then approach, then the current controller
        ' if it is an Information or Info_FIS type, then Center. Each Assign call that returns
        ' True leaves its choice in AssignedATCController.
        If True = gATC.AssignTowerController(gATCFlightPlan.DepartureAirport) Then
            newController = gATC.AssignedATCController
        ElseIf True = gATC.AssignDepartureController(gATCFlightPlan.DepartureAirport) Then
            newController = gATC.AssignedATCController
        ElseIf True = gATC.AssignApproachController(gATCFlightPlan.DepartureAirport) Then
            newController = gATC.AssignedATCController
        ElseIf True = (gATC.AssignedATCController IsNot Nothing AndAlso
                       {ATCControllerType.Information,
                        ATCControllerType.Info_FIS}.Contains(gATC.AssignedATCController.Type.Value)) Then
            newController = gATC.AssignedATCController
        ElseIf True = gATC.AssignController(ATCControllerType.Center, gATCFlightPlan.DepartureAirport) Then
            newController = gATC.AssignedATCController
        End If

        If newController IsNot Nothing Then
            simRet &= SRVariable.Item(205300) & newController.Name & SRVariable.Item(141318) & newController.SpokenFreq & SRVariable.Item(240524)
            ' rspk starts with a different item (205192) from simRet's 205300, so the pilot's
            ' version of the frequency change is worded differently.
            rspk = SRVariable.Item(205192) & newController.Name & SRVariable.Item(141318) & newController.SpokenFreq & SRVariable.Item(240524) 'Departure Ctrl, 125.30.  
            Return
        End If
        ' No controller could be assigned, so both strings carry the refusal.
        simRet &= SRVariable.Item(240559) '  Unable to comply. "
        rspk = SRVariable.Item(240648) '  "Unable to comply; Unable to comply. "

    End Sub

    ''' <summary>
    ''' Builds a dictionary of corrections from the pilot's readback. With gEasyClearanceReadback
    ''' set, no checks run and the dictionary stays empty, so the readback is always accepted.
    ''' </summary>
    Private Sub TakeoffIFRReadbackHandler(ByRef simRet As String, spk As SpeechInteraction, ByRef rspk As String)
        Trace.WriteLine(SRVariable.Item(240741) & Now.ToLongTimeString)

        ' The request's trigger is removed before any check, so it is gone whether or not the
        ' readback is accepted.
        Dim handled As Boolean = gATCFlt.State.LongHandledTriggers.Remove(SRVariable.Item(209758))

        Dim readBackItems As New Dictionary(Of String, String)
        ' When no runway was assigned, simRet and rspk are left unchanged.
        If AssignedTakeoffRunway IsNot Nothing Then
            If Not gEasyClearanceReadback Then
                ' Same calculation as in the request handler, but it uses the stored heading after
                ' the 30 degree offset, so the result can differ from the value used there.
                Dim headingDelta As Integer = Math.Abs(CInt((AssignedTakeoffHeading - AssignedTakeoffRunway.Heading).Value)) Mod 360
                Dim rwyPhrase As PhraseSubject = spk.GetSubject(SRVariable.Item(64573)) ' "active_runway")
                If rwyPhrase IsNot Nothing AndAlso Not String.IsNullOrEmpty(rwyPhrase.Value) Then
                    ' A mismatched runway is corrected using the runway's spoken name and recorded
                    ' again as expected.
                    If SpokenRunwayToRunwayName(rwyPhrase.Value, True) <> AssignedTakeoffRunway.Name.ToUpper Then
                        'Verification of and corrections to the runway
                        readBackItems.Add(SRVariable.Item(64573), SRVariable.Item(240792) & AssignedTakeoffRunway.SpokenName)
                        Me.AddToReadBackList(SRVariable.Item(64573), AssignedTakeoffRunway.SpokenName)
                    End If
                ElseIf Me.ReadBacks. _
                    ContainsKey(SRVariable.Item(64573)) Then ' "active_runway")) Then
                    ' The runway was expected but not read back at all, so the same correction is
                    ' issued.
                    readBackItems.Add(SRVariable.Item(64573), SRVariable.Item(240792) & AssignedTakeoffRunway.SpokenName)
                    Me.AddToReadBackList(SRVariable.Item(64573), AssignedTakeoffRunway.SpokenName)
                End If
                Dim headingPhrase As PhraseSubject = spk.GetSubject(SRVariable.Item(240855))
                If headingPhrase IsNot Nothing AndAlso Not String.IsNullOrEmpty(headingPhrase.Value) Then
                    ' The comparison is on integers, so spoken forms such as 070 and 70 match.
                    If SpokenHeadingToInteger(headingPhrase.Value) <> AssignedTakeoffHeading Then
                        'Verification of and corrections to the heading
                        If Math.Min(headingDelta, 360 - headingDelta) > 5 Then
                            Dim turnDirection As String = GetTurnDirection(CInt(AssignedTakeoffRunway.Heading.Value), AssignedTakeoffHeading)
                            ' Each key is added at most once per call, because the runway and
                            ' heading branches are exclusive, so Add never meets a duplicate key.
                            readBackItems.Add(SRVariable.Item(66915),
                                              SRVariable.Item(239979) & turnDirection & SRVariable.Item(240020) & GenerateHeadingPhonetic(AssignedTakeoffHeading))
                        Else
                            readBackItems.Add(SRVariable.Item(66915),
                                              SRVariable.Item(240088) & GenerateHeadingPhonetic(AssignedTakeoffHeading))
                        End If
                        Me.AddToReadBackList(SRVariable.Item(66915), CStr(AssignedTakeoffHeading)) ' heading
                    End If
                ElseIf Me.ReadBacks. _
                    ContainsKey(SRVariable.Item(66915)) Then 'heading
                    ' The pilot left out an expected heading. The correction repeats it, with the
                    ' turn wording when it is more than 5 degrees off the runway heading.
                    If Math.Min(headingDelta, 360 - headingDelta) > 5 Then
                        Dim turnDirection As String = GetTurnDirection(CInt(AssignedTakeoffRunway.Heading.Value), AssignedTakeoffHeading)
                        readBackItems.Add(SRVariable.Item(66915), SRVariable.Item(239979) & turnDirection & SRVariable.Item(240020) & GenerateHeadingPhonetic(AssignedTakeoffHeading))
                    Else
                        readBackItems.Add(SRVariable.Item(66915), SRVariable.Item(240088) & GenerateHeadingPhonetic(AssignedTakeoffHeading))
                    End If
                    Me.AddToReadBackList(SRVariable.Item(66915), CStr(AssignedTakeoffHeading)) ' heading
                End If

            End If
            ' The old expectations are discarded, so a later readback only has to cover these
            ' corrections.
            Me.ReadBacks = readBackItems

            ' Outstanding corrections are spoken, and the pilot is expected to read back each one.
            If Me.ReadBacks.Count > 0 Then
                simRet &= SRVariable.Item(239930)
                rspk = SRVariable.Item(240902) '  "Read back. "
                For Each itm As KeyValuePair(Of String, String) In Me.ReadBacks
                    simRet &= SRVariable.Item(30668) & itm.Value
                    rspk &= SRVariable.Item(30668) & itm.Value
                Next
            Else
                ' Everything was read back correctly, so the readback list is cleared and the
                ' pilot is handed off or dismissed according to the controller type.
                ClearReadbacks()
                If ControllerIsTower() Then
                    ' When the departure airport has departure controllers, the pilot is handed
                    ' off directly. Otherwise a Center controller is assigned for this airport,
                    ' and its type name and frequency are announced before the handoff text.
                    If gATCFlightPlan.DepartureAirport.DepartureControllers.Count > 0 Then
                        simRet &= SRVariable.Item(240951) & HandoffToPreviouslyAssignedController(False) '  "You are handed off "
                    Else 'Because no departure controller is assigned to this airport, we must
                        ' create one in the point of handoff, which is gATCFliuhtPlan.Route(1).VNAVBottomAltitude
                        gATC.AssignController(ATCControllerType.Center, Me.Airport)
                        simRet = simRet & SRVariable.Item(241058) & gATC.AssignedATCController.TypeName & SRVariable.Item(141318) & gATC.AssignedATCController.SpokenFreq & SRVariable.Item(241115) & HandoffToPreviouslyAssignedController(False) ' frequency now. So long."
                    End If
                ElseIf {ATCControllerType.Center,
                        ATCControllerType.RadarControl,
                        ATCControllerType.RadarDirector,
                        ATCControllerType.Approach,
                        ATCControllerType.Departure,
                        ATCControllerType.App_Dep}.Contains(Me.ATC.Type.Value) Then
                    ' Radar, approach, departure and center controllers give a fixed reply without
                    ' a frequency change.
                    simRet &= SRVariable.Item(241148)
                ElseIf {ATCControllerType.Information,
                        ATCControllerType.Info_FIS}.Contains(Me.ATC.Type.Value) Then
                    'Try to find the center controller
                    Dim ctr As ATCController = Me.ATC.Airport.NearestCenterController
                    ' With no nearest center controller, the reply matches the radar types' fixed
                    ' reply.
                    If ctr Is Nothing Then
                        simRet &= SRVariable.Item(241148)
                    Else
                        simRet = simRet & SRVariable.Item(241241) & ctr.SpokenFreq & SRVariable.Item(241318) '  "Contact Center on 119.30; good day. "
                    End If
                End If
                rspk = SRVariable.Item(208269) 'Readback complete.
                ' A separate trigger marks the completed readback, and the flight stays in the
                ' TakeoffIFR state.
                gATCFlt.State.LongHandledTriggers.Add(SRVariable.Item(213669)) ' "Takeoff IFR, Readback")
                gATCFlt.State.State = FlightState.TakeoffIFR
            End If
        End If
    End Sub


#End Region

End Class
