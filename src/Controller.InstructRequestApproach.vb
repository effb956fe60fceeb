' Answers a pilot's request or report about an approach and builds the controller's reply by
' appending to the ByRef transmit and displayInstructionText strings. It first derives a flight
' phase from the flight plan if none is set yet, then resolves the arrival airport. A tower
' answers requests itself, either with VFR pattern entry or by upgrading to IFR and setting up or
' restating an instrument approach. Other controllers handle requests and reports along a general
' path: debounce, validate the airport and runway, hand off, build the flight plan, decide on
' vectors, assign a STAR, run the matching SetUp routine, issue a descent and add weather. The
' steps share gATCFlt.State (short-lived HandledTriggers and persistent LongHandledTriggers
' markers), gATC's assignments and gATCFlightPlan, so the order of these steps matters.
#If Not DEBUG Then
#Const CATCHEXCEPTIONSINPARMSANDACTIONS1 = True
#End If
Option Strict On
Option Explicit On

Imports System.Xml.Serialization

Partial Public Class Controller

    ''' <summary>
    ''' preInteraction supplies the recognised subjects: airport, approach type, runway, vectors and
    ''' pattern. Most branches append to text that earlier handlers may already have written, but
    ''' several replace displayInstructionText outright.
    ''' </summary>
    Private Sub Instruct_Request_Approach(ByRef transmit As String, ByVal preInteraction As SpeechInteraction, ByRef displayInstructionText As String)

        Dim approachTypeName As String
        Dim vectors As Boolean
        Dim airportSubject, approachSubject As PhraseSubject
        Dim arrivalAirport As Airport
        Dim instrumentApproach As Boolean

        Trace.WriteLine("" & Now.ToLongTimeString())

        ' Marks this trigger as in progress. Most exits below remove it again before leaving, and
        ' the last line of the method removes it on the normal path.
        gATCFlt.State.HandledTriggers.Add("")

        approachTypeName = ""

        ' Once the flight is cleared for approach and either persistent marker is present, the
        ' request has already been answered, so the method releases its trigger and returns with
        ' transmit unchanged.
        If gATCFlt.State.State = FlightState.ClearedForApproach Then
            If gATCFlt.State.LongHandledTriggers.Contains("") OrElse gATCFlt.State.LongHandledTriggers.Contains("") Then
                gATCFlt.State.HandledTriggers.Remove("")
                Exit Sub
            End If
        End If

        ' Initialized means no phase has been derived yet. For an IFR plan the phase comes from
        ' the part of the plan that holds the next waypoint.
        If gATCFlt.State.State = FlightState.Initialized Then

            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.IFR Then

                gATCFlt.SetNearestActiveWaypoint()

                ' Fallback for when no active waypoint was found. It takes the route waypoint that
                ' sorts first by wpt.Position(gAcft.Position), which is used here as a distance.
                ' It runs only when the route has more than one waypoint.
                If gATCFlt.NextWaypoint Is Nothing Then
                    If gATCFlightPlan.Route.Count > 1 Then
                        Dim nearestWpt As FPWpt = (From wpt In gATCFlightPlan.Route Order By wpt.Position(gAcft.Position) Select wpt).FirstOrDefault()
                        gATCFlt.SetNextWaypoint(nearestWpt)
                    End If
                End If

                ' The tests run in the order route, STAR, approach, and the first section that
                ' contains the next waypoint sets the state. If no section contains it, the state
                ' stays Initialized.
                If gATCFlightPlan.ActiveRouteWpts IsNot Nothing AndAlso gATCFlightPlan.ActiveRouteWpts.Contains(gATCFlt.NextWaypoint) Then
                    gATCFlt.State.State = FlightState.EnRouteIFR
                ElseIf gATCFlightPlan.ActiveSTARPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveSTARPlan.ActiveWaypoints.Contains(gATCFlt.NextWaypoint) Then
                    gATCFlt.State.State = FlightState.STARArrival
                ElseIf gATCFlightPlan.ActiveApproachPlan IsNot Nothing AndAlso gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints.Contains(gATCFlt.NextWaypoint) Then
                    gATCFlt.State.State = FlightState.IFRDescent
                End If

                ' These are assigned even when the plan has no STAR or approach, which clears any
                ' earlier assignment. The runway is copied only when an approach exists.
                gATC.AssignedSTAR = gATCFlightPlan.ActiveSTARPlan
                gATC.AssignedApproach = gATCFlightPlan.ActiveApproachPlan
                If gATC.AssignedApproach IsNot Nothing Then
                    gATC.AssignedRunway = gATC.AssignedApproach.Runway
                End If

            Else

                gATCFlt.State.State = FlightState.EnRouteVFR

            End If

        End If

        ' Here vectors only records whether the phrase carried that subject. It can be recomputed
        ' on the general path further down.
        vectors = preInteraction.GetSubject("") IsNot Nothing
        airportSubject = preInteraction.GetSubject("")
        approachSubject = preInteraction.GetSubject("")

        ' A controller with its own airport that is not Center keeps that airport. Center, or a
        ' controller without an airport, tries the spoken airport, then the ATC plan's
        ' destination, then the GPS plan's destination, then the nearest airport.
        arrivalAirport = Me.Airport

        If Me.Airport IsNot Nothing AndAlso Not {ATCControllerType.Center}.Contains(Me.ATC.Type.Value) Then

            arrivalAirport = Me.Airport

        Else

            If airportSubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(airportSubject.Value) Then
                arrivalAirport = FlightData.GetAirport(airportSubject.Value, False, True)
            End If

            If arrivalAirport Is Nothing Then

                If gATCFlightPlan IsNot Nothing Then
                    arrivalAirport = gATCFlightPlan.DestinationAirport
                ElseIf gGPSFlightPlan IsNot Nothing Then
                    arrivalAirport = gGPSFlightPlan.DestinationAirport
                Else
                    arrivalAirport = gAcft.NearestAirport
                End If

                ' A controller that had no airport adopts the resolved one through the m_Airport
                ' field, so later uses of Me.Airport in this call see it.
                If arrivalAirport IsNot Nothing AndAlso Me.Airport Is Nothing Then
                    m_Airport = arrivalAirport
                End If

            End If

        End If

        instrumentApproach = False

        If approachSubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(approachSubject.Value) Then

            approachTypeName = approachSubject.Value

            ' AndAlso binds tighter than OrElse, so this reads as vectors OrElse (both name
            ' tests). A vectors request alone is therefore enough to make the approach
            ' instrumental.
            If vectors OrElse Not approachTypeName.Contains("") AndAlso approachTypeName <> "" Then
                instrumentApproach = True
            End If

        End If

        ' Tower handling of a request. It takes either the VFR pattern route or the IFR upgrade
        ' route, and afterwards the assigned approach's type decides which reply is built.
        If preInteraction.InteractionTypes.Contains(SpeechInteractionType.Request) AndAlso ControllerIsTower() Then

            ' Pattern entry needs three things: no vectors, no instrument approach, and no IFR
            ' plan.
            If Not vectors AndAlso Not instrumentApproach AndAlso (gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR) Then

                ' The squawk is only corrected when the code differs from the VFR code and the
                ' flight is in a flight-following arrival.
                If gAcft.SquawkCode <> gVFRSquawkCode Then
                    If gATCFlt.State.State = FlightState.VFRFlightFollowArrival Then
                        CheckSquawk(transmit, displayInstructionText)
                    End If
                End If

                ' The airport picks its VFR arrival runway for the aircraft's position, taking the
                ' pilot's requested runway into account. The pattern built below is anchored to
                ' that runway.
                Me.Airport.SetUpVFRArrivalOperations(gAcft.Position, GetRequestedRunway(preInteraction))

                Dim patternType As ApproachType = ApproachType.VFRPattern
                ' The pattern subject carries an ApproachType as integer text. With no pattern
                ' subject, the standard VFR pattern is used.
                Dim patternValue As String = preInteraction.GetSubjectValue("")

                If patternValue IsNot Nothing Then
                    patternType = CType(CInt(patternValue), ApproachType)
                End If

                Dim finalApproach As FINALApproach = Me.Airport.CreateVFRApproach(gAcft.Position, Me.Airport.VFRArrivalRunway, patternType)

                ' Wrapping the final approach in a new ApproachPlan replaces any approach assigned
                ' earlier.
                gATC.AssignedApproach = New ApproachPlan(finalApproach)

            Else

                ' IFR upgrade: an empty plan is created if none exists and marked IFR. The IFR
                ' squawk is then assigned before CheckSquawk phrases it.
                If gATCFlightPlan Is Nothing Then
                    gATCFlightPlan = New FltPlan()
                End If

                gATCFlightPlan.Type = FlightPlanType.IFR

                AssignIFRSquawkCode(False)
                CheckSquawk(transmit, displayInstructionText)

            End If

            ' Keeps the assigned runway in step with whichever approach the branch above left
            ' assigned.
            If gATC.AssignedApproach IsNot Nothing Then
                gATC.AssignedRunway = gATC.AssignedApproach.Runway
            End If

            ' Already cleared and the marker is not yet recorded, so the reply becomes the
            ' approach clearance itself, with this controller's frequency as the handoff
            ' frequency.
            If gATCFlt.State.State = FlightState.ClearedForApproach AndAlso Not gATCFlt.State.LongHandledTriggers.Contains("") Then

                HandoffFreq = Me.ATC.Freq
                Instruct_Approach_Clearance(transmit, preInteraction, displayInstructionText)
                gATCFlt.State.HandledTriggers.Remove("")
                Exit Sub

            End If

            If gATC.AssignedATCController Is Nothing Then
                gATC.AssignedATCController = Me.ATC
            End If

            ' Instrument types are any type other than Unknown, visual straight-in and the two VFR
            ' patterns. This block always ends the call, whether or not it produced any text.
            If gATC.AssignedApproach IsNot Nothing AndAlso Not {ApproachType.Unknown, ApproachType.VisualStraightIn, ApproachType.VFRPattern, ApproachType.VFROverheadPattern}.Contains(gATC.AssignedApproach.Type) Then

                gATCFlt.State.LongHandledTriggers.Add("")

                Dim instrumentApproachNames As New List(Of String)
                ' Only an assigned approach whose name, trimmed and upper-cased, is in this list
                ' gets set up or restated. Any other name falls through to the exit without a
                ' reply.
                instrumentApproachNames.AddRange({"", "", "", "", "", "", "", "", "", ""})

                If instrumentApproachNames.Contains(gATC.AssignedApproach.ApproachTypeName.Trim().ToUpper()) Then

                    ' A full setup happens only when the approach's first waypoint is already on
                    ' the plan's route, the approach has no transition, and that waypoint has not
                    ' been passed. Otherwise the existing clearance is repeated.
                    If gATCFlightPlan.Route.IndexOf(gATC.AssignedApproach.ActiveWaypoints.First()) > -1 AndAlso gATC.AssignedApproach.ApproachTransition Is Nothing AndAlso Not gATC.AssignedApproach.ActiveWaypoints.First().Passed Then

                        approachTypeName = gATC.AssignedApproach.ApproachTypeName.Trim().ToUpper()

                        If Not String.IsNullOrEmpty(approachTypeName) Then

                            Trace.WriteLine("" & gATC.AssignedRunway.Name & "")

                            ' Approach names are grouped by kind, and every SetUp call here is
                            ' given True for both flags. A name missing from these cases leaves
                            ' transmit unchanged.
                            Select Case approachTypeName
                                Case "", "", ""
                                    SetUpILSApproach(transmit, displayInstructionText, gATC.AssignedRunway, True, True)
                                Case "", "", ""
                                    SetUpRNAVApproach(transmit, displayInstructionText, gATC.AssignedRunway, True, True)
                                Case "", ""
                                    SetUpVORApproach(transmit, displayInstructionText, True, True)
                                Case "", ""
                                    SetUpNDBApproach(transmit, displayInstructionText, True, True)
                                Case ""
                                    SetUpVisualApproach(transmit, displayInstructionText, gATC.AssignedRunway, True, True, True)
                            End Select

                        End If

                    Else

                        ' The first approach waypoint is named only while it is still ahead of the
                        ' aircraft. The approach name and the spoken runway always follow.
                        If Not gATC.AssignedApproach.ActiveWaypoints.First().Passed Then

                            transmit = transmit & "" & gATC.AssignedApproach.ActiveWaypoints.First().Identifier

                            If String.IsNullOrEmpty(displayInstructionText) Then
                                displayInstructionText = "" & gATC.AssignedApproach.ActiveWaypoints.First().Identifier
                            Else
                                displayInstructionText = displayInstructionText & "" & gATC.AssignedApproach.ActiveWaypoints.First().Identifier
                            End If

                        End If

                        transmit = transmit & "" & gATC.AssignedApproach.ApproachTypeName & "" & gATC.SpokenAssignedRunway

                        ' The extra phrase is added only the first time. The marker added after
                        ' the text records that it has been said.
                        If Not gATCFlt.State.LongHandledTriggers.Contains("") Then
                            transmit = transmit & ""
                        End If

                        If String.IsNullOrEmpty(displayInstructionText) Then
                            displayInstructionText = ""
                        End If

                        displayInstructionText = displayInstructionText & "" & gATC.AssignedApproach.ApproachTypeName & "" & gATC.SpokenAssignedRunway

                        gATCFlt.State.LongHandledTriggers.Add("")

                    End If

                End If

                ' Releases the short trigger and records the persistent marker on every route out
                ' of the instrument block, including the route where no reply was built.
                gATCFlt.State.HandledTriggers.Remove("")
                gATCFlt.State.LongHandledTriggers.Add("")
                Exit Sub

            End If

            ' By operator precedence this is (VFR plan and no vectors) OrElse (no vectors and a
            ' visual or VFR-pattern approach assigned). Either case leads to pattern-entry
            ' instructions.
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Type = FlightPlanType.VFR AndAlso Not vectors OrElse Not vectors AndAlso gATC.AssignedApproach IsNot Nothing AndAlso {ApproachType.VFRPattern, ApproachType.VFROverheadPattern, ApproachType.VisualStraightIn}.Contains(gATC.AssignedApproach.Type) Then

                ' With a plan but no approach, the destination's active pattern is used. Otherwise
                ' a new VFR plan wraps the assigned approach and replaces any plan already
                ' present.
                If gATCFlightPlan IsNot Nothing AndAlso gATC.AssignedApproach Is Nothing Then
                    gATCFlightPlan.DestinationAirport.SetUpVFRArrivalOperations(gAcft.Position, "")
                    gATC.AssignedRunway = gATCFlightPlan.DestinationAirport.VFRArrivalRunway
                    gATC.AssignedApproach = New ApproachPlan(gATCFlightPlan.DestinationAirport.ActivePattern)
                Else
                    gATCFlightPlan = New FltPlan() With {.Type = FlightPlanType.VFR, .ActiveApproachPlan = gATC.AssignedApproach}
                End If

                ' A fallback direction is used when the runway reports no current pattern
                ' direction.
                Dim patternDirection As String = gATC.AssignedRunway.CurrentPatternDirection

                If String.IsNullOrEmpty(patternDirection) Then
                    patternDirection = ""
                End If

                transmit = transmit & ""
                ' The display text is reset here while transmit keeps what came before, so the
                ' screen shows only the pattern instruction.
                displayInstructionText = ""

                If gATC.AssignedApproach IsNot Nothing Then

                    ' An approach without active waypoints is initialised first, so that First()
                    ' below has an element to read.
                    If gATC.AssignedApproach.ActiveWaypoints Is Nothing OrElse gATC.AssignedApproach.ActiveWaypoints.Count = 0 Then
                        gATC.AssignedApproach.Init(Nothing, False)
                    End If

                    Dim firstWptIdentifier As String = gATC.AssignedApproach.ActiveWaypoints.First().Identifier

                    ' The first waypoint's identifier chooses the pattern leg to join. The last
                    ' case speaks a whole-number distance to the runway, floored, so 4.7 is spoken
                    ' as 4.
                    Select Case firstWptIdentifier
                        Case "", "", ""
                            transmit = transmit & "" & patternDirection & ""
                            displayInstructionText = displayInstructionText & "" & patternDirection & ""
                        Case ""
                            transmit = transmit & "" & patternDirection & ""
                            displayInstructionText = displayInstructionText & "" & patternDirection & ""
                        Case ""
                            transmit = transmit & "" & patternDirection & ""
                            displayInstructionText = displayInstructionText & "" & patternDirection & ""
                        Case ""
                            transmit = transmit & ""
                            displayInstructionText = displayInstructionText & ""
                        Case ""
                            Dim distance As Double = Math.Floor(CDbl(gATC.AssignedApproach.ActiveWaypoints.First().Position(gATC.AssignedRunway.Position)))
                            transmit = transmit & "" & GenerateNumberPhonetic(CSng(distance)) & ""
                            displayInstructionText = displayInstructionText & "" & GenerateNumberPhonetic(CSng(distance)) & ""
                    End Select

                    transmit = transmit & "" & gATC.AssignedRunway.SpokenName
                    displayInstructionText = displayInstructionText & "" & gATC.AssignedRunway.SpokenName

                    ' The flight becomes a VFR arrival and the call ends here, so none of the
                    ' general path below runs.
                    gATCFlt.State.State = FlightState.VFRArrival
                    gATCFlt.State.HandledTriggers.Remove("")
                    Exit Sub

                End If

            End If

        End If

        ' General path: the current controller becomes the assigned controller if none is set yet.
        If gATC.AssignedATCController Is Nothing Then
            gATC.AssignedATCController = Me.ATC
        End If

        If preInteraction.InteractionTypes.Contains(SpeechInteractionType.Request) OrElse preInteraction.InteractionTypes.Contains(SpeechInteractionType.Report) Then

            ' Debounce. A request within 10 seconds of the previous one is dropped unless the
            ' flight is in a missed approach. The timestamp is still refreshed, so requests at
            ' t=0, 8 and 16 drop both later ones, since each comes within 10 s of the one before.
            If Now.Subtract(mLastApproachRequestTime).TotalSeconds < 10 AndAlso gATCFlt.State.State <> FlightState.MissedApproach Then
                mLastApproachRequestTime = Now
                gATCFlt.State.HandledTriggers.Remove("")
                Exit Sub
            End If

            mLastApproachRequestTime = Now

            Dim runwaySubject As PhraseSubject = preInteraction.GetSubject("")

            ' A runway value equal to the specific string tested here is replaced with the
            ' assigned runway's spoken name, so the later checks compare real runway names.
            If runwaySubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(runwaySubject.Value) AndAlso runwaySubject.Value = "" Then
                runwaySubject.Value = gATC.AssignedRunway.SpokenName
            End If

            ' During a vectored visual approach, a request that names this airport and the runway
            ' already assigned repeats what is set, so only the squawk is checked.
            If gATCFlt.State.State = FlightState.VectoredVisualApproach AndAlso approachSubject IsNot Nothing Then
                If approachSubject.Value = "" AndAlso airportSubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(airportSubject.Value) Then
                    If SpokenICAOCodeToLetters(airportSubject.Value) = Me.Airport.ICAO_Code AndAlso runwaySubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(runwaySubject.Value) Then
                        If SpokenRunwayToRunwayName(runwaySubject.Value, True) = gATC.AssignedRunway.Name Then
                            CheckSquawk(transmit, displayInstructionText)
                            gATCFlt.State.HandledTriggers.Remove("")
                            Exit Sub
                        End If
                    End If
                End If
            End If

            If airportSubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(airportSubject.Value) Then

                ' The spoken airport is converted to letters and looked up again. An unknown
                ' airport ends the call with a fixed phrase.
                arrivalAirport = FlightData.GetAirport(SpokenICAOCodeToLetters(airportSubject.Value), True, True)

                If arrivalAirport Is Nothing Then
                    transmit = transmit & ""
                    gATCFlt.State.HandledTriggers.Remove("")
                    Exit Sub
                End If

                ' A plan going to some other destination is dropped, so that the plan-building
                ' step below creates a fresh one.
                If gATCFlightPlan IsNot Nothing AndAlso arrivalAirport.ICAO_Code <> gATCFlightPlan.DestinationAirportICAOCode Then
                    gATCFlightPlan = Nothing
                End If

                If arrivalAirport IsNot Me.Airport Then

                    ' A different airport within gApproachRadius + 20 of the aircraft that has
                    ' approach or radar facilities gets a handoff to its approach controller, but
                    ' only when that controller uses another frequency. If such an airport has no
                    ' such controller, the call continues without adopting the airport.
                    If arrivalAirport IsNot Nothing AndAlso gAcft(arrivalAirport.Position) < gApproachRadius + 20 AndAlso (arrivalAirport.ApproachControllers.Count > 0 OrElse arrivalAirport.RadarControllers.Count > 0 OrElse arrivalAirport.RadarDirectors.Count > 0) Then

                        Dim approachController As ATCController = gATC.GetController(ATCControllerType.Approach, arrivalAirport)

                        If approachController IsNot Nothing AndAlso approachController.Freq <> Me.ATC.Freq Then
                            transmit = transmit & "" & approachController.FullName & "" & approachController.SpokenFreq & "" & SignOffPhrase(False)
                            displayInstructionText = "" & approachController.FullName & "" & approachController.SpokenFreq & ""
                            gATCFlt.State.HandledTriggers.Remove("")
                            Exit Sub
                        End If

                    Else

                        ' Otherwise this controller adopts the requested airport as its own.
                        If arrivalAirport IsNot Nothing Then
                            m_Airport = arrivalAirport
                        Else
                            arrivalAirport = Me.Airport
                        End If

                    End If

                End If

            End If

            If arrivalAirport Is Nothing Then
                transmit = transmit & ""
                gATCFlt.State.HandledTriggers.Remove("")
                Exit Sub
            End If

            If runwaySubject IsNot Nothing AndAlso Not String.IsNullOrEmpty(runwaySubject.Value) Then

                ' With gForcePilotRunwaySelect, any runway that exists is accepted. Without it,
                ' the runway must also match the airport's IFR arrival runway when one is set, and
                ' otherwise the reply names the runway in use. These exits clear the display text.
                If gForcePilotRunwaySelect Then

                    Dim requestedRunway As Runway = arrivalAirport.GetRunway(SpokenRunwayToRunwayName(runwaySubject.Value, True))

                    If requestedRunway IsNot Nothing Then
                        gATC.AssignedRunway = requestedRunway
                    Else
                        transmit = transmit & "" & runwaySubject.Value & "" & arrivalAirport.SpokenName & ""
                        displayInstructionText = ""
                        Exit Sub
                    End If

                Else

                    Dim requestedRunway As Runway = arrivalAirport.GetRunway(SpokenRunwayToRunwayName(runwaySubject.Value, True))

                    If requestedRunway Is Nothing Then
                        transmit = transmit & "" & runwaySubject.Value & "" & arrivalAirport.SpokenName & ""
                        displayInstructionText = ""
                        Exit Sub
                    End If

                    If arrivalAirport.IFRArrivalRunway IsNot Nothing AndAlso requestedRunway.Name <> arrivalAirport.IFRArrivalRunway.Name Then
                        transmit = transmit & "" & arrivalAirport.IFRArrivalRunway.SpokenName & ""
                        displayInstructionText = ""
                        Exit Sub
                    End If

                    gATC.AssignedRunway = requestedRunway

                End If

            ElseIf gATC.AssignedRunway Is Nothing Then

                ' No runway was spoken and none is assigned. The airport is set up for arrival if
                ' it has not picked an IFR runway yet, and that runway is then assigned.
                If arrivalAirport.IFRArrivalRunway Is Nothing Then
                    arrivalAirport.SetUpForArrival(gATCFlightPlan, True, True, "", True, "")
                End If

                gATC.AssignedRunway = arrivalAirport.IFRArrivalRunway

            End If

            ' Controllers that are not approach, tower or Center do not vector. They hand off when
            ' AssignApproachController succeeds, and the call ends either way.
            If Not ControllerIsApproach() AndAlso Not ControllerIsTower() AndAlso Me.ATC.Type <> ATCControllerType.Center Then

                If gATC.AssignApproachController(arrivalAirport) Then
                    transmit = transmit & "" & gATC.AssignedATCController.SpokenName.Trim() & "" & gATC.AssignedATCController.SpokenFreq & "" & SignOffPhrase(False)
                    displayInstructionText = "" & gATC.AssignedATCController.TypeName & "" & gATC.AssignedATCController.SpokenFreq & ""
                End If

                gATCFlt.State.HandledTriggers.Remove("")
                Exit Sub

            End If

            ' The plan is rebuilt when it is missing, has no route, or the flight is in a missed
            ' approach. It starts at the aircraft with altitude rounded to the nearest 100, so
            ' 4,349 gives 4,300 and 4,351 gives 4,400.
            If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Route Is Nothing OrElse gATCFlightPlan.Route.Count = 0 OrElse gATCFlt.State.State = FlightState.MissedApproach Then

                gATCFlightPlan = New FltPlan() With {.DestinationAirport = arrivalAirport, .DepartureAirport = arrivalAirport}

                Dim startWpt As New FPWpt() With {.Position = gAcft.Position, .Name = "", .Identifier = "", .Type = FPWaypointType.Named, .OwnerType = FPWptOwnerType.Route, .TargetAltitude = CInt(Math.Round(gAcft.IndicatedAltitudeMSL / 100, 0) * 100)}

                gATCFlightPlan.AddWaypoint(startWpt)

            End If

            If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Type = FlightPlanType.VFR Then

                ' VFR flights get the VFR code, except in the two flight-following states, which
                ' keep their code. IFR flights get an IFR code and a squawk instruction.
                If gAcft.SquawkCode <> gVFRSquawkCode AndAlso Not {FlightState.VFRFlightFollowArrival, FlightState.EnRouteVFRFlightFollow}.Contains(gATCFlt.State.State) Then
                    gAcft.SquawkCode = gVFRSquawkCode
                End If

            Else

                AssignIFRSquawkCode(False)
                CheckSquawk(transmit, displayInstructionText)

            End If

            ' Vectors are decided in order: an explicit subject or a missed approach means yes,
            ' and VFR phases mean no. Otherwise, unless the flight is already cleared, vectors
            ' depend on whether the plan finds a vector start waypoint. When cleared, the earlier
            ' value stands.
            If preInteraction.GetSubject("") IsNot Nothing Then
                vectors = True
            ElseIf gATCFlt.State.State = FlightState.MissedApproach Then
                vectors = True
            ElseIf {FlightState.EnRouteVFR, FlightState.VFRArrival, FlightState.DepartureVFR}.Contains(gATCFlt.State.State) Then
                vectors = False
            ElseIf gATCFlt.State.State <> FlightState.ClearedForApproach Then
                gATCFlightPlan.SetVectorStartPoint(False)
                vectors = gATCFlightPlan.VectorStartWpt IsNot Nothing
            End If

            If Not String.IsNullOrEmpty(approachTypeName) Then

                If approachSubject Is Nothing AndAlso Not arrivalAirport.AirportIFRArrivalOperationsSetupComplete AndAlso Not arrivalAirport.AirportVFRArrivalOperationsSetupComplete Then

                    ' A failed arrival setup blanks both outputs and ends the call, so nothing
                    ' partial is transmitted.
                    If Not arrivalAirport.SetUpForArrival(gATCFlightPlan, True, False, GetRequestedRunway(preInteraction), True, GetRequestedApproach(preInteraction)) Then
                        transmit = ""
                        displayInstructionText = ""
                        gATCFlt.State.HandledTriggers.Remove("")
                        Exit Sub
                    End If

                End If

                If approachSubject IsNot Nothing Then

                    ' By precedence this is Contains(first) OrElse (Contains(second) AndAlso Not
                    ' vectors). The first marker alone is enough to make the plan VFR.
                    If approachSubject.Value.Contains("") OrElse approachSubject.Value.Contains("") AndAlso Not vectors Then
                        gATCFlightPlan.Type = FlightPlanType.VFR
                    Else
                        gATCFlightPlan.Type = FlightPlanType.IFR
                    End If

                Else

                    gATCFlightPlan.Type = FlightPlanType.VFR

                End If

                ' STARs are considered only for the listed approach names, without vectors, when
                ' gATCAssignsSTARs is set and a STAR is already assigned.
                If {"", "", "", "", "", ""}.Contains(approachTypeName) AndAlso Not vectors AndAlso gATCAssignsSTARs AndAlso gATC.AssignedSTAR IsNot Nothing Then

                    Dim star As STARPlan = gATC.AssignedSTAR

                    If star IsNot Nothing Then

                        Dim starFirstWpt As FPWpt = star.ActiveWaypoints.First()

                        ' The STAR is flown when its first waypoint is nearer the destination than
                        ' the aircraft is. The plan is then revalidated at the current ground
                        ' speed, and the reply names the entry waypoint, the STAR and any
                        ' transition.
                        If starFirstWpt.Position(gATCFlightPlan.DestinationAirport.Position) < gAcft(gATCFlightPlan.DestinationAirport.Position) Then

                            gATC.AssignedSTAR = star
                            gATCFlightPlan.ActiveSTARPlan = star
                            gATCFlightPlan.Validate(True, gAcft.GSKts, False)

                            transmit = transmit & "" & starFirstWpt.Name & "" & gATC.AssignedSTAR.Name & ""

                            If String.IsNullOrEmpty(displayInstructionText) Then
                                displayInstructionText = displayInstructionText & "" & starFirstWpt.Name & "" & gATC.AssignedSTAR.Name & ""
                            Else
                                displayInstructionText = displayInstructionText & "" & starFirstWpt.Name & "" & gATC.AssignedSTAR.Name & ""
                            End If

                            If Not String.IsNullOrEmpty(gATC.AssignedSTAR.EnrouteTransitionName) Then
                                transmit = transmit & "" & gATC.AssignedSTAR.EnrouteTransitionName & ""
                                displayInstructionText = displayInstructionText & "" & gATC.AssignedSTAR.EnrouteTransitionName & ""
                            End If

                        Else

                            ' star was copied from gATC.AssignedSTAR, so the name test holds.
                            ' Whether the STAR is restated or dropped therefore depends on the
                            ' marker and on whether the flight is cleared.
                            If star.Name = gATC.AssignedSTAR.Name AndAlso Not gATCFlt.State.LongHandledTriggers.Contains("") AndAlso gATCFlt.State.State <> FlightState.ClearedForApproach Then

                                transmit = transmit & "" & gATC.AssignedSTAR.Name & ""

                                If String.IsNullOrEmpty(displayInstructionText) Then
                                    displayInstructionText = displayInstructionText & "" & gATC.AssignedSTAR.Name & ""
                                Else
                                    displayInstructionText = displayInstructionText & "" & gATC.AssignedSTAR.Name & ""
                                End If

                                If Not String.IsNullOrEmpty(gATC.AssignedSTAR.EnrouteTransitionName) Then
                                    transmit = transmit & "" & gATC.AssignedSTAR.EnrouteTransitionName & ""
                                    displayInstructionText = displayInstructionText & "" & gATC.AssignedSTAR.EnrouteTransitionName & ""
                                End If

                            Else

                                gATC.AssignedSTAR = Nothing

                            End If

                        End If

                        ' Still at cruise altitude means no descent has been given yet. The
                        ' descent is to the lower of the STAR's last target and the plan's
                        ' top-of-descent target, for example 8,000 and 10,000 give 8,000.
                        If gATC.AssignedSTAR IsNot Nothing AndAlso gATC.AssignedAltitude = gATCFlightPlan.CruiseAltitude Then
                            gATC.NewAssignedAltitude = Math.Min(gATC.AssignedSTAR.ActiveWaypoints.Last().TargetAltitude, gATCFlightPlan.TODTargetAltitude)
                            gATC.AssignedAltitude = gATC.NewAssignedAltitude
                        End If

                    End If

                    ' Runway fallback chain: the ATC-assigned approach when ATC assigns
                    ' approaches, then the plan's approach, then the airport's recommended
                    ' approach, then the STAR's runway.
                    If gATC.AssignedRunway Is Nothing Then

                        Dim approach As ApproachPlan

                        If gATCAssignsApproaches Then
                            approach = gATC.AssignedApproach
                        ElseIf gATCFlightPlan.ActiveApproachPlan IsNot Nothing Then
                            approach = gATCFlightPlan.ActiveApproachPlan
                        Else
                            approach = arrivalAirport.RecommendedApproachPlan
                        End If

                        If approach IsNot Nothing Then
                            gATC.AssignedRunway = approach.Runway
                        ElseIf star IsNot Nothing Then
                            gATC.AssignedRunway = arrivalAirport.GetRunway(star.RunwayName)
                        End If

                    End If

                End If

                If Not String.IsNullOrEmpty(approachTypeName) Then

                    gATCFlt.State.LongHandledTriggers.Remove("")

                    ' Set only while the SetUp routines below run, and cleared once the approach
                    ' has been copied into the plan.
                    mSettingUpApproach = True

                    Trace.WriteLine("" & approachTypeName & "" & gATC.AssignedRunway.Name & "" & vectors.ToString())

                    ' Dispatches on the approach name. A name with no case gets no setup but still
                    ' continues to the altitude and weather steps.
                    Select Case approachTypeName
                        Case ""
                            SetUpILSApproach(transmit, displayInstructionText, gATC.AssignedRunway, vectors, True)
                        Case ""
                            SetUpVORApproach(transmit, displayInstructionText, vectors, True)
                        Case ""
                            SetUpNDBApproach(transmit, displayInstructionText, vectors, True)
                        Case "", ""
                            SetUpRNAVApproach(transmit, displayInstructionText, gATC.AssignedRunway, vectors, True)
                        Case "", ""
                            SetUpVFRApproach(transmit, displayInstructionText, gATC.AssignedRunway, vectors)
                        Case ""
                            SetUpContactApproach(transmit, displayInstructionText, gATC.AssignedRunway, vectors)
                        Case ""
                            SetUpVisualApproach(transmit, displayInstructionText, gATC.AssignedRunway, vectors, True, False)

                            ' For a visual approach the squawk is rechecked when it is the VFR
                            ' code, differs from the flight's code, or none has been assigned.
                            ' This happens only for an IFR plan or with vectors.
                            If gAcft.SquawkCode = gVFRSquawkCode OrElse gAcft.SquawkCode <> CDbl(gATCFlt.SquawkCode) OrElse Not mSquawkAssigned Then
                                If gATCFlightPlan.Type = FlightPlanType.IFR OrElse vectors Then
                                    CheckSquawk(transmit, displayInstructionText)
                                End If
                            End If
                    End Select

                    ' The altitude below is based on the next waypoint. When that waypoint has the
                    ' specific identifier tested below, the waypoint after it is used instead.
                    Dim nextWpt As FPWpt = gATCFlt.NextWaypoint

                    If nextWpt Is Nothing Then
                        gATCFlt.SetNearestActiveWaypoint()
                        nextWpt = gATCFlt.NextWaypoint
                    End If

                    If nextWpt IsNot Nothing AndAlso nextWpt.Identifier = "" Then
                        nextWpt = gATCFlt.NextWaypoint.SubsequentWaypoint
                    End If

                    ' An altitude is issued only when none is assigned or the flight is in a
                    ' missed approach. It starts from the higher of the waypoint's target and
                    ' minimum safe altitude, and is refined from the first final-approach fix when
                    ' that fix has a target.
                    If Not approachTypeName.Contains("") AndAlso approachTypeName <> "" AndAlso (gATC.AssignedAltitude = 0 OrElse gATCFlt.State.State = FlightState.MissedApproach) Then

                        gATC.AssignedAltitude = 0
                        If nextWpt IsNot Nothing Then
                            gATC.NewAssignedAltitude = Math.Max(nextWpt.TargetAltitude, nextWpt.MinSafeAltitude)
                        End If

                        If gATC.AssignedApproach IsNot Nothing AndAlso gATC.AssignedApproach.FinalApproachRoute.Count > 0 AndAlso gATC.AssignedApproach.FinalApproachRoute.First() IsNot Nothing AndAlso gATC.AssignedApproach.FinalApproachRoute.First().TargetAltitude > 0 Then

                            If gATC.AssignedApproach.FinalApproachRoute.First().Identifier = "" Then
                                gATC.AssignedApproach.FinalApproachRoute.RemoveAt(0)
                            End If

                            ' The floor is the first fix's target, raised to the first at-or-above
                            ' constraint when one exists.
                            Dim minAltitude As Integer = gATC.AssignedApproach.FinalApproachRoute.First().TargetAltitude

                            If gATC.AssignedApproach.AtOrAboveAltitudeConstrainedWaypoints.Count > 0 Then
                                minAltitude = Math.Max(gATC.AssignedApproach.FinalApproachRoute.First().TargetAltitude, gATC.AssignedApproach.AtOrAboveAltitudeConstrainedWaypoints(0).TargetAltitude)
                            End If

                            ' Integer Mod truncates to the thousand below, so 7,850 gives 7,000.
                            Dim currentAltitude As Integer = gAcft.ActualAltitudeMSL - gAcft.ActualAltitudeMSL Mod 1000

                            ' For example, with the fix at 9,000, a floor of 5,000 and the
                            ' aircraft at 7,850, the aircraft keeps 7,000. At 12,400 with a
                            ' gDescentIncrement of 3,000 it gets max(5,000, 9,000) = 9,000.
                            If currentAltitude < gATC.AssignedApproach.FinalApproachRoute.First().TargetAltitude AndAlso currentAltitude > minAltitude Then
                                gATC.NewAssignedAltitude = currentAltitude
                            ElseIf gATC.AssignedApproach.FinalApproachRoute.First().Identifier = "" AndAlso gAcft.ActualAltitudeMSL > gATC.AssignedApproach.FinalApproachRoute.First().TargetAltitude - 1000 Then
                                gATC.NewAssignedAltitude = gATC.AssignedApproach.FinalApproachRoute.First().TargetAltitude
                            ElseIf gDescentIncrement > 0 Then
                                gATC.NewAssignedAltitude = Math.Max(minAltitude, currentAltitude - gDescentIncrement)
                            Else
                                gATC.NewAssignedAltitude = Math.Max(minAltitude, currentAltitude)
                            End If

                        End If

                        ' Turns the chosen NewAssignedAltitude into the spoken and displayed
                        ' altitude instruction.
                        CheckAssignedAltitude(transmit, displayInstructionText, True, True, False)

                    End If

                    ' Keeps the plan's active approach equal to the ATC assignment made by the
                    ' setup routines.
                    gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach

                    mSettingUpApproach = False

                    gATCFlt.State.LongHandledTriggers.Add("")

                End If

                ' Weather is appended unless transmit already contains either phrase, which avoids
                ' repeating it.
                If Not transmit.Contains("") AndAlso Not transmit.ToLower().Contains("") Then
                    transmit = transmit & GetWeatherPhrase(False, arrivalAirport, False)
                End If

            End If

        End If

        ' Normal exit: releases the trigger marked at the start of the call.
        gATCFlt.State.HandledTriggers.Remove("")

    End Sub

End Class
