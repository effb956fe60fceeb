' These handlers build controller speech and the suggested pilot reply when the aircraft strays
' from its approach or enroute course, a speed limit, an assigned altitude or a SID altitude
' restriction. Each one appends to Rtn, may set SugRes, and may update the heading held in gATC
' and the flags or trigger keys in gATCFlt.State. The approach-course pair shares the off-course
' distance, the intercept angle and the correction timer. IsOffApproachCourse, set by the
' off-course handler, is what lets the return handler act. Static Boolean locals flip after each
' call, so successive SpokenAltitudeChange calls get alternating values.
Imports P2A2021
Imports A

Partial Public Class Controller


	''' <summary>
	''' Signed cross-track distance from the previous approach check. A new reading is compared with
	''' it to decide whether the deviation is still growing.
	''' </summary>
	Private mLastDistanceOffCourse As Single
	''' <summary>
	''' IAS recorded when the speed-restriction warning was last issued. Zero means no warning is
	''' outstanding, so the next call issues the first warning.
	''' </summary>
	Private mRestrictionLastIAS As Object
	Private mAltitudeSpeedLastIAS As Object
	''' <summary>
	''' Approach corrections are held off until more than 5 seconds have passed since this time.
	''' Setting it 15 seconds ahead on a new waypoint therefore gives a 20 second grace period.
	''' </summary>
	Private mLastCourseCorrectionTime As Date
	''' <summary>
	''' Intercept angle used by the last correction. Each new correction adds a step to it, up to 20
	''' degrees, and regaining the course resets it to zero.
	''' </summary>
	Private mLastInterceptDegrees As Single
	Private mInterceptStepDegrees As Single


#Region "OnTrigger proc"


#Region "Off and On Course Triggers"


	''' <summary>
	''' Measures the cross-track distance on the current leg and widens the intercept angle step by
	''' step while the deviation keeps growing. It assigns a new heading only when that heading
	''' differs from the current one by at least 5 degrees.
	''' </summary>
	Public Sub rOnOffApproachCourse(ByRef Rtn As String, ByRef SugRes As String)
		Dim NewHeading As Single
		Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H339D6) & Now.ToLongTimeString)
		If (IsNewWaypoint) Then
			mLastCourseCorrectionTime = Now.AddSeconds(15)
			IsNewWaypoint = False
		End If
		' Skips forward past every waypoint whose lowercased identifier equals the fixed value.
		' The leg used below then ends at the first waypoint that does not match it.
		Do While gATCFlt.NextWaypoint.Identifier.ToLower = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H6903)
			gATCFlt.NextWaypoint = gATCFlt.NextWaypoint.SubsequentWaypoint
		Loop
		Dim BearingDegrees = gATCFlt.NextWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)
		' When the next waypoint's TrackDistance is zero, the course is measured instead from the
		' waypoint two back, if one exists.
		If gATCFlt.NextWaypoint.TrackDistance = 0 Then
			If gATCFlt.NextWaypoint.PreviousWaypoint.PreviousWaypoint IsNot Nothing Then
				BearingDegrees = gATCFlt.NextWaypoint.PreviousWaypoint.PreviousWaypoint.Position.BearingToMag(gATCFlt.NextWaypoint.Position, gATCFlt.NextWaypoint.MagVar)
			End If
		End If
		If Now.Subtract(mLastCourseCorrectionTime).TotalSeconds > 5 Then
			' No correction is made once TimeToNextWaypoint has fallen to a quarter or less.
			If gATCFlt.TimeToNextWaypoint > 1 / 4 Then
				Dim DistanceOffCourse = Geo.GetDistanceOffCourseNM(gATCFlt.NextWaypoint.PreviousWaypoint.Position, gATCFlt.NextWaypoint.Position, gAcft.Position)
				' A shrinking deviation only updates the stored distance, so no turn is issued
				' while the aircraft is already closing on the course.
				If Math.Abs(DistanceOffCourse) >= Math.Abs(mLastDistanceOffCourse) Then
					' Deviations of 0.2 NM or less are recorded but not corrected.
					If Math.Abs(DistanceOffCourse) > 1 / 5 Then
						Dim NewDistanceOffCourse As Single
						' On the same side of course, the growth is the difference in distance;
						' after crossing the course it is the sum. Example: last -0.5 and now 0.8
						' gives 1.3.
						If Math.Sign(DistanceOffCourse) = Math.Sign(mLastDistanceOffCourse) Then
							NewDistanceOffCourse = Math.Abs(DistanceOffCourse) - Math.Abs(mLastDistanceOffCourse)
						Else
							NewDistanceOffCourse = Math.Abs(DistanceOffCourse) + Math.Abs(mLastDistanceOffCourse)
						End If
						mLastDistanceOffCourse = DistanceOffCourse
						mApproachCourseHeading = gAcft.WindAdjustedHeading(BearingDegrees)
						' Example steps: a growth of 0.4 gives min(5, 2) = 2 degrees, and 1.5
						' gives min(10, 15) = 10. Any growth of 3 or more gives 15, because 10
						' times the growth is then at least 30.
						If NewDistanceOffCourse < 1 Then
							mInterceptStepDegrees = Math.Min(5, Math.Abs(5 * NewDistanceOffCourse))
						ElseIf NewDistanceOffCourse < 3 Then
							mInterceptStepDegrees = Math.Min(10, Math.Abs(10 * NewDistanceOffCourse))
						Else
							mInterceptStepDegrees = Math.Min(15, Math.Abs(10 * NewDistanceOffCourse))
						End If
						' The step adds to the previous intercept angle, with a cap of 20 degrees.
						' Example: a previous 10 plus a step of 5 gives 15, and a further step of
						' 10 is capped at 20.
						Dim TurnDegrees = Math.Min(mInterceptStepDegrees + mLastInterceptDegrees, 20)
						mLastInterceptDegrees = TurnDegrees
						' A positive off-course distance subtracts the intercept angle from the
						' wind-corrected course; a negative one adds it.
						If DistanceOffCourse > 0 Then
							TurnDegrees *= -1
						End If
						NewHeading = RoundedHeading5Deg(Geo.NormalizeBearing(mApproachCourseHeading + TurnDegrees))
					Else
						mLastDistanceOffCourse = DistanceOffCourse
					End If
				Else
					mLastDistanceOffCourse = DistanceOffCourse
				End If
				' NewHeading stays zero when no correction was computed on this pass, so nothing
				' is spoken.
				If NewHeading > 0 Then
					If Math.Abs(Geo.TurnToBearingDegrees(gATC.AssignedHeading, NewHeading)) >= 5 Then
						mLastCourseCorrectionTime = Now
						If gATC.AssignedHeading <> RoundedHeading5Deg(NewHeading) Then
							gATC.AssignedHeading = RoundedHeading5Deg(NewHeading)
							gATC.NewAssignedHeading = gATC.AssignedHeading
							mLastApproachHeading = gATC.AssignedHeading
							Rtn &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn)
							SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H329AE) & GenerateHeadingPhonetic(gATC.AssignedHeading) & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H77CC)
							' Marks the aircraft as off course so rOnReturnedToApproachCourse will
							' turn it back.
							gATCFlt.State.IsOffApproachCourse = True
						End If
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Runs only after a correction has set the off-course flag and a course heading is stored. It
	''' clears the flag and, if the assigned heading is 5 or more degrees off, turns the aircraft
	''' back to the wind-corrected course.
	''' </summary>
	Public Sub rOnReturnedToApproachCourse(ByRef Rtn As String, ByRef SugRes As String)
		If gATCFlt.State.IsOffApproachCourse Then
			If mApproachCourseHeading <> 0 Then
				Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33A01) & Now.ToLongTimeString)
				gATCFlt.State.IsOffApproachCourse = False
				Dim BearingDegrees = Geo.NormalizeBearing(mApproachCourseHeading)
				If BearingDegrees > 0 Then
					Dim TurnToBearingDegrees = Math.Abs(Geo.TurnToBearingDegrees(gATC.AssignedHeading, RoundedHeading5Deg(BearingDegrees)))
					If TurnToBearingDegrees >= 5 Then
						mLastCourseCorrectionTime = Now
						' Resetting the intercept angle makes the next deviation build up again
						' from a single step.
						mLastInterceptDegrees = 0
						gATC.AssignedHeading = RoundedHeading5Deg(BearingDegrees)
						gATC.NewAssignedHeading = gATC.AssignedHeading
						Rtn &= SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn)
						SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H329AE) & GenerateHeadingPhonetic(gATC.AssignedHeading) & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H77CC)
					End If
				End If
			End If
		End If
	End Sub

#End Region


#End Region

	''' <summary>
	''' Warns while IAS is at or above a lead speed 10 knots over the active restriction. For heavy
	''' aircraft the lead speed is the larger of the restriction and 290. The spoken speed is the
	''' lead speed minus 10, so a 250 restriction gives 250, or 280 for a heavy.
	''' </summary>
	Public Sub rOnOffRestrictedSpeed(ByRef Rtn As String, ByRef SugRes As String)
		Static mRestrictionRepeat As Integer

		If (gATCFlt.ActiveSpeedRestriction > 0) Then
			Dim LeadSpeed = gATCFlt.ActiveSpeedRestriction + 10
			If (gAcft.IsHeavy) Then LeadSpeed = Math.Max(gATCFlt.ActiveSpeedRestriction, 290)
			' The first call after the aircraft slows below the lead speed issues the first
			' warning and records the IAS.
			If (mRestrictionLastIAS = 0) Then
				mRestrictionLastIAS = gAcft.IASKts
				Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33A3A) & LeadSpeed - 10 & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33A4D)
				SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H32D8D)
			Else
				' Dropping below the lead speed clears the recorded IAS, so the next excursion
				' starts again with the first warning.
				If gAcft.IASKts < LeadSpeed Then
					mRestrictionLastIAS = 0
				Else
					' The warning repeats unless IAS has fallen at least 20 knots since the last
					' call, or when the counter exceeds 3. Example: 280 to 270 repeats, while 300
					' to 275 stays silent unless the counter is above 3.
					If mRestrictionLastIAS - gAcft.IASKts < 20 OrElse mRestrictionRepeat > 3 Then
						Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33A6E) & LeadSpeed - 10 & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33AA9)
						SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H32D8D)
						If (mRestrictionRepeat > 3) Then
							mRestrictionRepeat = 0
						Else
							mRestrictionRepeat += 1
						End If
					End If
					mRestrictionLastIAS = gAcft.IASKts
				End If
			End If
		End If

		' The trigger key is removed from HandledTriggers on every call, whichever branch ran.
		gATCFlt.State.HandledTriggers.Remove(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33ABA))
	End Sub

	''' <summary>
	''' Uses the same warning logic as rOnOffRestrictedSpeed, but with a fixed lead speed of 260, or
	''' 290 for heavy aircraft. It does not check for an active restriction.
	''' </summary>
	Public Sub rOnOffAltitudeSpeed(ByRef Rtn As String, ByRef SugRes As String)
		Static mAltitudeSpeedRestrrictionRepeat As Integer
		Dim LeadSpeed = 260
		If (gAcft.IsHeavy) Then LeadSpeed = 290

		If (mAltitudeSpeedLastIAS = 0) Then
			mAltitudeSpeedLastIAS = gAcft.IASKts
			Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33A3A) & LeadSpeed - 10 & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33A4D)
			SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H32D8D)
		Else
			If gAcft.IASKts < LeadSpeed Then
				mAltitudeSpeedLastIAS = 0
			Else
				If mAltitudeSpeedLastIAS - gAcft.IASKts < 20 OrElse mAltitudeSpeedRestrrictionRepeat > 3 Then
					Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33A6E) & LeadSpeed - 10 & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33AA9)
					SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H32D8D)
					If (mAltitudeSpeedRestrrictionRepeat > 3) Then
						mAltitudeSpeedRestrrictionRepeat = 0
					Else
						mAltitudeSpeedRestrrictionRepeat += 1
					End If
				End If
				mAltitudeSpeedLastIAS = gAcft.IASKts
			End If
		End If


		gATCFlt.State.HandledTriggers.Remove(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33ADF))
	End Sub

#Region "Off and On Course Triggers"
	''' <summary>
	''' Computes a wind-corrected heading back onto the course toward the next waypoint. It assigns
	''' that heading only when it differs from the current heading by more than 10 degrees and the
	''' bank is under 15 degrees, so no vector is given mid-turn.
	''' </summary>
	Public Sub rOnOffEnrouteCourse(ByRef Rtn As String, ByRef SugRes As String)
		Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33B00) & gATCFlt.DistanceOffCourse & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H9FB3) & Now.ToLongTimeString)

		Dim BearingDegrees As Integer = gAcft.GetBearingToOnCourse(gATCFlt.NextWaypoint, 20)
		Dim Heading As Integer = gAcft.WindAdjustedHeading(BearingDegrees)
		If Math.Abs(Geo.TurnToBearingDegrees(gAcft.MagHeading, Heading)) > 10 Then
			If Math.Abs(gAcft.BankAngle) < 15 Then
				gATC.AssignedHeading = RoundedHeading5Deg(Heading)
				gATC.NewAssignedHeading = gATC.AssignedHeading
				Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33B2D) & SpokenTurnToFix(gAcft.MagHeading, gATC.AssignedHeading, TurnDirection.ShortestTurn) & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33B58)
				SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H329AE) & GenerateHeadingPhonetic(gATC.AssignedHeading) & c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H77CC)
				gATCFlt.State.IsOffEnrouteCourse = True
			End If
		End If

	End Sub

#End Region


#Region "Vertical Profile Triggers"

	''' <summary>
	''' Acts only in takeoff, departure or enroute IFR states, and only until rOnOffEnrouteAltitude
	''' has added its key on reaching cruise altitude. The tolerance passed on is half of gAltVar.
	''' </summary>
	Public Sub rOnAboveAssignedAltitude(ByRef Rtn As String, ByRef SugRes As String)
		Static mLastClimbDescendHigher As Boolean
		Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33B85) & Now.ToLongTimeString)

		If {FlightState.TakeoffIFR, FlightState.DepartureIFR, FlightState.EnRouteIFR}.Contains(gATCFlt.State.State) Then
			If Not gATCFlt.State.LongHandledTriggers.Contains(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33385)) Then
				Dim ReportAboveFL = 18000
				' Altitudes are reported as flight levels above 18000 unless TransitionAltitude
				' differs, in which case the transition flight level is used.
				If TransitionAltitude <> 18000 Then
					ReportAboveFL = TransitionFlightLevelAltitude
				End If
				Rtn &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar / 2, ReportAboveFL, mLastClimbDescendHigher, True)
				SetSpeechParameter(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H314F3), gATC.AssignedAltitude)
				' When Rtn does not pass the call-sign check, the altitude instruction is also
				' placed in SugRes, after a default opening if SugRes is empty.
				If Not gATCFlt.CallSignIsValid(Rtn) Then
					If String.IsNullOrEmpty(SugRes) Then SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H21A2D)
					SugRes &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar / 2, ReportAboveFL, mLastClimbDescendHigher, True)
				End If
				mLastClimbDescendHigher = Not mLastClimbDescendHigher
			End If
		End If
	End Sub

	''' <summary>
	''' Mirrors rOnAboveAssignedAltitude for the vectored arrival and visual approach states.
	''' </summary>
	Public Sub rOnBelowAssignedAltitude(ByRef Rtn As String, ByRef SugRes As String)
		Static mLastClimbDescendLower As Boolean
		Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33BB8) & Now.ToLongTimeString)

		If {FlightState.VFRVectoredArrival, FlightState.VectoredVisualApproach, FlightState.IFRVectoredArrival}.Contains(gATCFlt.State.State) Then
			If Not gATCFlt.State.LongHandledTriggers.Contains(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33385)) Then
				Dim ReportAboveFL = 18000
				If TransitionAltitude <> 18000 Then
					ReportAboveFL = TransitionFlightLevelAltitude
				End If

				Rtn &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar / 2, ReportAboveFL, mLastClimbDescendLower, True)
				SetSpeechParameter(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H314F3), gATC.AssignedAltitude)
				If Not gATCFlt.CallSignIsValid(Rtn) Then
					If String.IsNullOrEmpty(SugRes) Then SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H21A2D)
					SugRes &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar / 2, ReportAboveFL, mLastClimbDescendLower, True)
				End If
				mLastClimbDescendLower = Not mLastClimbDescendLower
			End If
		End If
	End Sub

	''' <summary>
	''' Acts only after rOnAboveSIDAltitudeRestriction has added its key. Clearing
	''' SIDClimbRestrictionAltitude to zero is what lets rOnOffEnrouteAltitude start speaking.
	''' </summary>
	Public Sub rOnPastLastSIDAltitudeRestriction(ByRef Rtn As String, ByRef SugRes As String)
		If gATCFlt.State.LongHandledTriggers.Contains(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33BEB)) Then
			Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33C1A) & SpokenAssignedAltitude
			SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33C3D) & SpokenAssignedAltitude
			gATCFlt.SIDClimbRestrictionAltitude = 0
		End If
	End Sub

	''' <summary>
	''' If the current SID plan contains a last altitude restriction it adds it to report when we pass that altitude.
	''' </summary>
	''' <param name="Rtn">Controller speech</param>
	''' <param name="SugRes">Suggested player response.</param>
	Public Sub rOnAboveSIDAltitudeRestriction(ByRef Rtn As String, ByRef SugRes As String)
		' The restriction is the next at-or-below constrained waypoint of the assigned SID,
		' counted from the previous waypoint. Speech is given when the aircraft descends at
		' gAltChgRate or faster, or is more than gAltVar above the constraint. Example: a 5000
		' constraint with a gAltVar of 200 speaks above 5200.
		Static mLastSIDAltitudeRestricionHigher As Boolean
		Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33C60) & Now.ToLongTimeString)
		Dim ReportAboveFL = 18000
		If TransitionAltitude <> 18000 Then
			ReportAboveFL = TransitionFlightLevelAltitude
		End If
		Dim AssignedSidPlan = gATC.AssignedSID
		If (AssignedSidPlan IsNot Nothing) Then
			Dim LastAltitudeWpt = AssignedSidPlan.GetNextAtOrBelowAltConstrainedWpt(gATCFlt.NextWaypoint.PreviousWaypoint)
			If (LastAltitudeWpt IsNot Nothing) Then
				If gAcft.VerticalSpeedFPM <= gAltChgRate * -1 OrElse gAcft.IndicatedAltitudeMSL > LastAltitudeWpt.FirstAltitude + gAltVar Then
					Rtn &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, LastAltitudeWpt.FirstAltitude, gAltVar / 2, ReportAboveFL, mLastSIDAltitudeRestricionHigher, True)
					SetSpeechParameter(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H314F3), gATC.AssignedAltitude)
					If Not gATCFlt.CallSignIsValid(Rtn) Then
						Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33C9F) & GeneratePhonetic(LastAltitudeWpt.Identifier)
						If String.IsNullOrEmpty(SugRes) Then SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H21A2D)
						SugRes &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, LastAltitudeWpt.FirstAltitude, gAltVar / 2, ReportAboveFL, mLastSIDAltitudeRestricionHigher, True)
					End If
					mLastSIDAltitudeRestricionHigher = Not mLastSIDAltitudeRestricionHigher
				End If
				' Whether or not anything was spoken, a found restriction removes this trigger's
				' key and records the long key that rOnPastLastSIDAltitudeRestriction checks.
				gATCFlt.State.HandledTriggers.Remove(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33CBE))
				If Not gATCFlt.State.LongHandledTriggers.Contains(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33BEB)) Then gATCFlt.State.LongHandledTriggers.Add(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33BEB))
			End If
		End If
	End Sub

	''' <summary>
	''' Reaching cruise altitude adds the long key that stops the above and below assigned altitude
	''' triggers. Speech happens only when no SID climb restriction is active, using the full
	''' gAltVar as tolerance.
	''' </summary>
	Public Sub rOnOffEnrouteAltitude(ByRef Rtn As String, ByRef SugRes As String)
		Static mLastCruiseAltitudeChangeLower As Boolean
		Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33CF5) & Now.ToLongTimeString)
		If Not gATCFlt.State.LongHandledTriggers.Contains(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33385)) OrElse mAssigningWaypointAltitude Then
			If gAcft.IndicatedAltitudeMSL >= gATCFlightPlan.CruiseAltitude Then
				gATCFlt.State.LongHandledTriggers.Add(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33385))
			End If
		End If
		If gATCFlt.SIDClimbRestrictionAltitude <= 0 Then
			Dim ReportAboveFL = 18000
			If TransitionAltitude <> 18000 Then
				ReportAboveFL = TransitionFlightLevelAltitude
			End If
			Rtn &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar, ReportAboveFL, mLastCruiseAltitudeChangeLower, True)

			SetSpeechParameter(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H314F3), gATC.AssignedAltitude)

			If Not gATCFlt.CallSignIsValid(Rtn) Then
				If String.IsNullOrEmpty(SugRes) Then SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H21A2D)
				SugRes &= SpokenAltitudeChange(gAcft.IndicatedAltitudeMSL, gATC.AssignedAltitude, gAltVar, ReportAboveFL, mLastCruiseAltitudeChangeLower, True)
			End If
			mLastCruiseAltitudeChangeLower = Not mLastCruiseAltitudeChangeLower
		End If
	End Sub

#End Region

	''' <summary>
	''' Clears the assigned heading to zero and the off-course flag, and removes this trigger's key
	''' from HandledTriggers.
	''' </summary>
	Private Sub rOnReturnedToEnrouteCourse(ByRef Rtn As String, ByRef SugRes As String)
		Trace.WriteLine(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33D22) & Now.ToLongTimeString)
		Rtn &= c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33D4B)
		SugRes = c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33D72)
		gATC.AssignedHeading = 0
		gATC.NewAssignedHeading = 0
		gATCFlt.State.HandledTriggers.Remove(c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(&H33D97))
		gATCFlt.State.IsOffEnrouteCourse = False
	End Sub

End Class
