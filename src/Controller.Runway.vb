Imports Protection

Partial Public Class Controller
	'this function sets up all of the metrics that are needed for an VFR straight-in approach for an aircraft not in the pattern.
	' NOTE subsequent calls check will see if the flight is a vectored arrival and the "I" and "TFC" code won't be spoken if 
	' it is a vectored flight.. UNLESS the pattern altitude was entered.
	Private Sub SetUpSpokenVFRStraightInApproach(ByRef pTransmitText As String, ByRef pLogMsg As String, pRunway As Runway, pVectoredArrival As Boolean)
		' Builds a VFR straight-in pattern entry: chooses the runway and approach, sets flight
		' state and next waypoint, and appends the reply to pTransmitText and pLogMsg.
		Trace.WriteLine(EncodedStrings.GetString(261058) & Now.ToLongTimeString)

		'If gForcePilotRunwaySelect is true and pRunway is provided from the SimConnectMediator 
		' (false = straight in, true = overhead or alt code), then use pRunway and change the Tower to match
		If pRunway IsNot Nothing AndAlso gForcePilotRunwaySelect Then
			gATC.AssignedRunway = pRunway
			m_Airport = pRunway.Airport
		Else
			' When no airport is set yet, the runway's airport becomes the working airport, or the
			' nearest one when no runway was asked for.
			If Airport Is Nothing Then
				m_Airport = If(pRunway Is Nothing, gAcft.NearestLandAirport, pRunway.Airport)
			End If

			' Arrival setup runs only when the airport is not already in VFR operations. Otherwise
			' the previously assigned runway is kept.
			If Airport.AirportOperationsType <> FlightPlanType.VFR Then
				' An empty name is passed when the pilot requested no runway.
				Airport.SetUpVFRArrivalOperations(gAcft.Position, CStr(If(pRunway Is Nothing, "", pRunway.Name)))
				gATC.AssignedRunway = Airport.VFRArrivalRunway
			End If
		End If

		Dim tmpText As String = ""
		Dim currentPatternDirection As String
		' Without an assigned runway nothing is appended to pTransmitText, and pLogMsg is left as
		' it was.
		If gATC.AssignedRunway IsNot Nothing Then
			'Set the assigned RunwayEnd and approach to this one.
			gATC.AssignedApproachType = ApproachType.VFRPattern
			gATC.AssignedApproach = New ApproachPlan(Airport.CreateVFRApproach(gAcft.Position, gATC.AssignedRunway, ApproachType.VFRPattern))

			'Here, we need to set up the FltPlan for the VFR entry into the pattern.
			If gATCFlightPlan Is Nothing Then
				' A plan is created only when none exists. An existing plan keeps its name and
				' type and only receives the new approach.
				gATCFlightPlan = New FltPlan With {
				.Name = EncodedStrings.GetString(36549),
				.Type = FlightPlanType.VFR}
			End If

			Trace.WriteLine(EncodedStrings.GetString(42109))
			gATCFlightPlan.ActiveApproachPlan = gATC.AssignedApproach

			' In the non-vectored branch this is overwritten with the first waypoint of the final
			' approach route.
			gATCFlt.NextWaypoint = gATC.AssignedApproach.FINALApproach.NextWaypoint
			If gATCFlt.NextWaypoint IsNot Nothing Then
				Trace.WriteLine(EncodedStrings.GetString(258763) & gATCFlt.NextWaypoint.Identifier & EncodedStrings.GetString(17498) & Now.ToLongTimeString)
			End If

			currentPatternDirection = gATC.AssignedApproach.Runway.CurrentPatternDirection
			If pVectoredArrival Then

				gATCFlt.State.State = FlightState.VFRVectoredArrival

				'This should work for both standard VFR pattern vectoring and OverHead
				tmpText &= EncodedStrings.GetString(261111)

				' The vectored branch replaces any earlier log text instead of appending to it.
				pLogMsg = EncodedStrings.GetString(261150)
				' NextWaypoint must be set by this point. Only the trace above tolerates Nothing,
				' and reading Name here does not.
				Select Case gATCFlt.NextWaypoint.Name
					Case EncodedStrings.GetString(27702), EncodedStrings.GetString(27719), EncodedStrings.GetString(62189)
						tmpText &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(222707)
						pLogMsg &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(222707)
					Case EncodedStrings.GetString(27744)
						tmpText &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(257450)
						pLogMsg &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(257450)
					Case EncodedStrings.GetString(27679)
						tmpText &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(257463)
						pLogMsg &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(257463)
					Case EncodedStrings.GetString(27765)
						If pVectoredArrival Then
							tmpText &= EncodedStrings.GetString(261206)
							pLogMsg &= EncodedStrings.GetString(261206)
						Else
							tmpText &= EncodedStrings.GetString(33709)
							pLogMsg &= EncodedStrings.GetString(33709)
						End If
				End Select

				tmpText &= EncodedStrings.GetString(257519) & gATC.AssignedRunway.SpokenName
				pLogMsg &= EncodedStrings.GetString(257519) & gATC.AssignedRunway.SpokenName
			Else
				If gATCFlt.VFRFlightFollowingActivated Then
					gATCFlt.State.State = FlightState.VFRFlightFollowArrival
				Else
					gATCFlt.State.State = FlightState.VFRArrival
				End If

				With gATC.AssignedApproach
					gATCFlt.NextWaypoint = .FINALApproach.ActiveApproachRoute.First
					If gATCFlt.NextWaypoint IsNot Nothing Then
						Trace.WriteLine(EncodedStrings.GetString(258763) & gATCFlt.NextWaypoint.Identifier & EncodedStrings.GetString(17498) & Now.ToLongTimeString)
					End If

					' only say "I" and "cleard to land right runway 20" if within 15 miles and we are a tower 
					' otherwise omit them... This is because if we are more than 15 miles away, and the actual runway in use 
					'is one other than what pilot has selected, it causes confusion in interNATive users in the text output.
					If gAcft.GetDistanceToAirport(Airport) > 15 OrElse ControllerIsTower() = False Then

						tmpText &= EncodedStrings.GetString(261221)
						' An empty log gets its own opening text. Otherwise the spoken fragment is
						' appended.
						If String.IsNullOrEmpty(pLogMsg) Then
							pLogMsg = EncodedStrings.GetString(261262)
						Else
							pLogMsg &= EncodedStrings.GetString(261221)
						End If
					Else
						tmpText &= EncodedStrings.GetString(261303)
						If String.IsNullOrEmpty(pLogMsg) Then
							pLogMsg = EncodedStrings.GetString(261340)
						Else
							pLogMsg &= EncodedStrings.GetString(261303)
						End If
					End If

					Select Case gATCFlt.NextWaypoint.Name
						Case EncodedStrings.GetString(27702), EncodedStrings.GetString(27719), EncodedStrings.GetString(62189)
							tmpText &= EncodedStrings.GetString(261377) & currentPatternDirection & EncodedStrings.GetString(261382) & gATC.AssignedRunway.SpokenName
							pLogMsg &= EncodedStrings.GetString(261377) & currentPatternDirection & EncodedStrings.GetString(261382) & gATC.AssignedRunway.SpokenName
							' Without an airport there is no transition altitude, so the pattern
							' altitude is given as plain digits instead of phonetics.
							If Airport IsNot Nothing Then
								tmpText += EncodedStrings.GetString(261425) & GenerateAltitudePhonetic(CInt(gATC.AssignedRunway.PatternAltitudeFt.ToString), Airport.TransitionAltitudeFt)
								pLogMsg += EncodedStrings.GetString(261468) & GenerateAltitudePhonetic(CInt(gATC.AssignedRunway.PatternAltitudeFt.ToString), Airport.TransitionAltitudeFt)
							Else
								tmpText += EncodedStrings.GetString(261425) & gATC.AssignedRunway.PatternAltitudeFt.ToString
								pLogMsg += EncodedStrings.GetString(261468) & gATC.AssignedRunway.PatternAltitudeFt.ToString
							End If

							If ControllerIsTower() Then
								tmpText &= EncodedStrings.GetString(261505)
							End If
						Case EncodedStrings.GetString(27744)
							tmpText &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(261538) & gATC.AssignedRunway.SpokenName
							pLogMsg &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(261538) & gATC.AssignedRunway.SpokenName
							If ControllerIsTower() Then
								tmpText &= EncodedStrings.GetString(261573)
							End If
						Case EncodedStrings.GetString(27679)
							tmpText &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(261598) & gATC.AssignedRunway.SpokenName
							pLogMsg &= EncodedStrings.GetString(261199) & currentPatternDirection & EncodedStrings.GetString(261598) & gATC.AssignedRunway.SpokenName
							If ControllerIsTower() Then
								tmpText &= EncodedStrings.GetString(261651)
							End If
						Case EncodedStrings.GetString(27765)
							If pVectoredArrival Then
								tmpText &= EncodedStrings.GetString(261206)
								pLogMsg &= EncodedStrings.GetString(261206)
							Else
								tmpText &= EncodedStrings.GetString(33709)
								pLogMsg &= EncodedStrings.GetString(33709)
							End If
					End Select

				End With
			End If

			' Only non-tower controllers add the airport name and pattern altitude. This uses the
			' controller's TransitionAltitude rather than the airport's.
			If ControllerIsTower() = False Then
				tmpText &= EncodedStrings.GetString(42427) & Airport.SpokenName & EncodedStrings.GetString(261678) & GenerateAltitudePhonetic(CInt(gATC.AssignedApproach.Runway.PatternAltitudeFt), TransitionAltitude)
			End If

			' The reply goes after the caller's existing text, so earlier content in pTransmitText
			' is kept.
			pTransmitText = pTransmitText & EncodedStrings.GetString(30668) & tmpText
		End If

	End Sub

	' sets up the VFR overhead pattern entry.
	Private Sub SetUpVFROverheadPatternEntry(ByRef pTransmitText As String, ByRef pLogMsg As String, pRunway As Runway, pVectoredArrival As Boolean)
		' Sets up an overhead join: picks the runway, builds the approach from the aircraft
		' position, sets the pattern altitude, state and first waypoint, and appends the reply.
		Dim cmc As String = EncodedStrings.GetString(261723)
		Trace.WriteLine(cmc & Now.ToLongTimeString)

		'Here, we are performing an "Overhead" Join into the pattern.
		' Create a new approach as we would normally do, from our position to the runway,
		'Once established on final, we revert back to our normal VFR pattern approach.  The big difference 
		'Is that we don't cross the "Initial Point" as we normally do.
		' we are just setting the Aircraft Straight into the pattern.

		gATC.AssignedApproachType = ApproachType.VFROverheadPattern

		If Airport Is Nothing Then
			m_Airport = If(pRunway Is Nothing, gAcft.NearestLandAirport, pRunway.Airport)
		End If

		'If gForcePilotRunwaySelect is true and pRunway is provided from the SimConnectMediator 
		' (false = straight in, true = overhead or alt code), then use pRunway and change the Tower to match
		If pRunway IsNot Nothing AndAlso gForcePilotRunwaySelect Then
			gATC.AssignedRunway = pRunway
			m_Airport = pRunway.Airport
		Else

			If Airport.AirportOperationsType <> FlightPlanType.VFR Then
				Airport.SetUpVFRArrivalOperations(gAcft.Position, CStr(If(pRunway Is Nothing, "", pRunway.Name)))
				gATC.AssignedRunway = Airport.VFRArrivalRunway
			End If
		End If

		' The approach is built even when the runway was not reassigned above, using whatever
		' runway is already assigned.
		gATC.AssignedApproach = New ApproachPlan(Airport.CreateVFRApproach(gAcft.Position, gATC.AssignedRunway, ApproachType.VFROverheadPattern))

		If gATC.AssignedApproach IsNot Nothing Then
			' The runway is taken back from the approach so that later text and altitudes match
			' the runway the approach actually uses.
			gATC.AssignedRunway = gATC.AssignedApproach.Runway
		End If

		Dim currentPatternDirection = gATC.AssignedApproach.Runway.CurrentPatternDirection

		' Both values are set so the new and current assigned altitude agree on the pattern
		' altitude.
		gATC.NewAssignedAltitude = gATC.AssignedRunway.ConvertedPatternAltitude
		gATC.AssignedAltitude = gATC.AssignedRunway.ConvertedPatternAltitude

		If pVectoredArrival Then
			gATCFlt.State.State = FlightState.VFRVectoredArrival
			' At 5 or more from the runway the route starts at the first approach waypoint.
			If gAcft.DistanceToRunway(gATC.AssignedRunway) >= 5 Then
				pTransmitText = pTransmitText & EncodedStrings.GetString(261776) & gATC.AssignedRunway.SpokenName & EncodedStrings.GetString(42427) & gATC.AssignedRunway.Airport.SpokenName
				' The vectored branch replaces the log text, while the non-vectored branch appends
				' to it.
				pLogMsg = EncodedStrings.GetString(261873) & gATC.AssignedRunway.SpokenName & EncodedStrings.GetString(42427) & gATC.AssignedRunway.Airport.SpokenName
				gATCFlt.NextWaypoint = gATC.AssignedApproach.ActiveWaypoints.First
				Trace.WriteLine(EncodedStrings.GetString(258763) & gATCFlt.NextWaypoint.Identifier & EncodedStrings.GetString(17498) & Now.ToLongTimeString)
			Else
				pTransmitText = pTransmitText & EncodedStrings.GetString(261970) & gATC.AssignedRunway.SpokenName & EncodedStrings.GetString(42427) & gATC.AssignedRunway.Airport.SpokenName
				pLogMsg = EncodedStrings.GetString(262065) & gATC.AssignedRunway.SpokenName & EncodedStrings.GetString(42427) & gATC.AssignedRunway.Airport.SpokenName
				' Index 1 skips the first approach waypoint when closer than 5, so the approach
				' must hold at least two waypoints.
				gATCFlt.NextWaypoint = gATC.AssignedApproach.ActiveWaypoints(1)
				Trace.WriteLine(EncodedStrings.GetString(258763) & gATCFlt.NextWaypoint.Identifier & EncodedStrings.GetString(17498) & Now.ToLongTimeString)
			End If
		Else
			gATCFlt.State.State = FlightState.VFRArrival
			' TransitionAltitude.Value requires the runway's airport to have a transition
			' altitude, even though it is spoken only on this branch.
			Dim tmpAltitude = GenerateAltitudePhonetic(CInt(gATC.AssignedRunway.PatternAltitudeFt), gATC.AssignedRunway.Airport.TransitionAltitude.Value)
			If gAcft.DistanceToRunway(gATC.AssignedRunway) >= 5 Then
				pTransmitText = pTransmitText & EncodedStrings.GetString(261425) & tmpAltitude & EncodedStrings.GetString(262160)
				pLogMsg = pLogMsg & EncodedStrings.GetString(261425) & tmpAltitude & EncodedStrings.GetString(262215)
				gATCFlt.NextWaypoint = gATC.AssignedApproach.ActiveWaypoints.First
				Trace.WriteLine(EncodedStrings.GetString(258763) & gATCFlt.NextWaypoint.Identifier & EncodedStrings.GetString(17498) & Now.ToLongTimeString)
			Else
				pTransmitText = pTransmitText & EncodedStrings.GetString(261425) & tmpAltitude & EncodedStrings.GetString(262280)
				pLogMsg = pLogMsg & EncodedStrings.GetString(261425) & tmpAltitude & EncodedStrings.GetString(262329)
				gATCFlt.NextWaypoint = gATC.AssignedApproach.ActiveWaypoints(1)
				Trace.WriteLine(EncodedStrings.GetString(258763) & gATCFlt.NextWaypoint.Identifier & EncodedStrings.GetString(17498) & Now.ToLongTimeString)
			End If
		End If
	End Sub

End Class
