Imports System.Xml.Serialization
Imports P2ASharedResources

Partial Public Class FltPlan

    'FltPlan also contains the STEP CLIMB criteria because highest altitude is needed

    ''' <summary>The ground speed to utilize for FMS when boost, climb, and descent is set automatic</summary>
    Private _FMSCruiseSpeed As Single
    Private TODWptTotalDistance As Single

    Public Sub CalcStepClimb()
        LastSIDWptTargetAlt = 0
        If ActiveSIDPlan IsNot Nothing Then
            ' This must run before ActiveWaypoints.Last is read on the next line.
            InitActiveSIDPlanWPts()
            LastSIDWptTargetAlt = ActiveSIDPlan.ActiveWaypoints.Last.TargetAltitude
            Dim TopAltConstrainedSIDWpt = ActiveSIDPlan.AtBelowOrBetweenAltitudeConstrainedWaypoints.LastOrDefault
            If TopAltConstrainedSIDWpt IsNot Nothing Then
                ' This takes the midpoint between the top constrained SID waypoint and the SID
                ' end. Example: 5000 and 9000 give 7000. The Double result is rounded into the
                ' Integer.
                FirstClimbAltitude = TopAltConstrainedSIDWpt.TargetAltitude + (LastSIDWptTargetAlt - TopAltConstrainedSIDWpt.TargetAltitude) / 2
            Else
                FirstClimbAltitude = LastSIDWptTargetAlt / 2
            End If
        ElseIf DepartureAirport IsNot Nothing Then
            Dim dest = DepartureAirport.Elevation
            ' Math.Round rounds halves to even. Elevation 500 gives 3.5, then 4, then 5000 ft;
            ' elevation 1500 gives 4.5, then 4, also 5000 ft; elevation 0 gives 4000 ft.
            FirstClimbAltitude = CInt(Math.Round(CDbl((dest + 3000) / 1000), 0) * 1000 + 1000)
        Else
            FirstClimbAltitude = 3000
        End If
        ' This rounds to the nearest thousand whichever branch set the value, so later steps work
        ' on whole-thousand altitudes.
        FirstClimbAltitude = Math.Round(FirstClimbAltitude / 1000, 0) * 1000
        Dim AltDiff = CruiseAltitude - FirstClimbAltitude
        If AltDiff > 0 Then
            StepClimbIncrement = Math.Round(AltDiff / 1000, 0) * 1000
            Dim repl As Boolean = True

            ' Each Case is a Boolean test compared with True, so the first band that holds wins.
            ' Example: a 30000 ft gap is over 20000, and Math.Round(7.5) rounds to even, 8, giving
            ' 8000 ft steps.
            Select Case repl
                Case StepClimbIncrement > 5000 And StepClimbIncrement <= 10000
                    StepClimbIncrement = Math.Round(StepClimbIncrement / 2000, 0) * 1000
                Case StepClimbIncrement > 10000 And StepClimbIncrement <= 20000
                    StepClimbIncrement = Math.Round(StepClimbIncrement / 3000, 0) * 1000
                Case StepClimbIncrement > 20000
                    StepClimbIncrement = Math.Round(StepClimbIncrement / 4000, 0) * 1000
                Case Else
            End Select
            ' Gaps that round to 1000 ft or less, such as a 400 ft gap rounding to 0, still get a
            ' 2000 ft step.
            If StepClimbIncrement <= 1000 Then
                StepClimbIncrement = 2000
            End If
        Else 'No climb (or negative climb) required for cruise flight plans.
            StepClimbIncrement = 0
            FirstClimbAltitude = CruiseAltitude
        End If

    End Sub

    ''' <summary>Central point to set the route TOD waypoint for either a VFR or IFR altitude oriented plan</summary>
    Private Function SetTODWaypoint(WithThisCloseToDestStartFix As FPWpt, WithThisCruiseAlt As FPWpt, bSetByUser As Boolean) As FPWpt
        If Route.Count < 2 Then Return Nothing
        'FOR SIMPLE ROUTE COMPLETION PLANS (DIRECT DESCENT TO END)    NO TOD NEED APPLY
        If Route.Count <= 2 Then
            TODDescendToWpt = Route.Last
            ' A two-point route descends straight to its end. Example: a 1500 ft pattern height
            ' still gives 2000 ft above the last waypoint.
            TODTargetAltitude = TODDescendToWpt.TargetAltitude + Math.Max(gIFRPatternAGL, 2000)
            Return TODDescendToWpt
        End If
        If PlanGrndSpeed = 0 Then _FMSCruiseSpeed = 250

        Try
            Dim startRouteStartIndex As Integer = 0, startRouteEndIndex As Integer
            If WithThisCloseToDestStartFix IsNot Nothing Then
                ' The match is by reference (Is), so an equal-valued copy of the fix is not found
                ' and the method returns Nothing.
                startRouteStartIndex = Route.FindIndex(Function(f) f Is WithThisCloseToDestStartFix)
                If startRouteStartIndex = -1 Then
                    Return Nothing
                End If
            End If
            startRouteEndIndex = Route.Count - 1
            If WithThisCruiseAlt IsNot Nothing Then
                ' The last occurrence by reference is used, and the cruise point must not come
                ' before the start fix.
                startRouteEndIndex = Route.FindLastIndex(Function(f) f Is WithThisCruiseAlt)
                If startRouteEndIndex = -1 OrElse startRouteEndIndex < startRouteStartIndex Then
                    Return Nothing
                End If
                'Else -  Shouldnt happen and startRouteEndIndex = last route wpt which is index=Route.Count-1
            End If

            'Clear the TOD Wpt before we find it again.
            TODDescendToWpt = Nothing

            ' This walks backwards. Changing i inside the While skips unnamed entries (except the
            ' last) and aircraft-position entries, and they are not visited again. AndAlso binds
            ' tighter than OrElse.
            For i As Integer = startRouteEndIndex To startRouteStartIndex Step -1
                'Only look at original Route wpts. Ignore any entry, approach, hold, etc...Past wpt data.
                While String.IsNullOrEmpty(Route(i).Identifier) AndAlso i < Route.Count - 1 OrElse
                  Route(i).Via.ToUpper.StartsWith(modGlobal.AIRCRAFT)
                    i -= 1
                End While

                ' Index 0, the departure, never gets an automatic speed.
                If i <= 0 Then Exit For

                ' Only waypoints with no speed and no speed constraint are filled, so user or
                ' procedure speeds stay as they are.
                If Route(i).TargetSpeed = 0 AndAlso Route(i).SpeedConstraint = SpeedConstraint.None Then
                    If Route(i).TargetAltitude <= 10000 Then
                        Route(i).TargetSpeed = Math.Min(If(PlanGrndSpeed > 0, PlanGrndSpeed, _FMSCruiseSpeed), 250)
                    Else
                        If Route(i + 1).TargetAltitude <= 10000 Then
                            ' This waypoint is above 10000 ft and the next is at or below it, so
                            ' the speed for this leg comes from GetMaxAutoSpeedAloft for the pair.
                            Route(i).TargetSpeed = GetMaxAutoSpeedAloft(Route(i), Route(i + 1))
                        Else
                            Route(i).TargetSpeed = If(PlanGrndSpeed > 0, PlanGrndSpeed, _FMSCruiseSpeed)
                        End If
                    End If
                End If

            Next

            Dim ap = ActiveApproachPlan
            If ap IsNot Nothing Then
                'LIKE AN ARRIVAL ROUTE - WE DESCEND TO WAYPOINT THAT IS CONSTRAINED AT OR BELOW
                If ap.ActiveWaypoints Is Nothing OrElse ap.ActiveWaypoints.Count = 0 Then ap.Init(Nothing, False)

                'Make sure the Approach Transition wpt data is reloaded to get the correct wpt AltConstraints
                If ap.ActiveWaypoints IsNot Nothing AndAlso ap.ActiveWaypoints.Count > 0 Then
                    ' Only approach waypoints that are still in Route count. FirstOrDefault then
                    ' takes the earliest at-or-below constrained one.
                    Dim ApproachDescendToWptsAltConstrained = ap.AtOrBelowAltitudeConstrainedWaypoints.Where(Function(v) Route.Contains(v)).
                                                     Select(Function(w) w).ToList
                    If ApproachDescendToWptsAltConstrained.Count > 0 Then
                        TODDescendToWpt = ApproachDescendToWptsAltConstrained.Where(Function(f) Route.Contains(f)).Select(Function(i) i).FirstOrDefault
                    End If

                    If TODDescendToWpt Is Nothing Then
                        'Populate the TODDescendToWpt value...best way possible
                        If ap.ApproachTransition IsNot Nothing Then
                            TODDescendToWpt = ap.ActiveWaypoints.First
                        ElseIf Not Type = FlightPlanType.VFR Then
                            TODDescendToWpt = ap.InitialFixWpt
                        Else
                            TODDescendToWpt = ap.ActiveWaypoints.FirstOrDefault
                        End If
                        ' This swaps in the Route's own instance when Route holds an equal entry,
                        ' so later edits land on the Route waypoint.
                        Dim todwptindex = Route.IndexOf(TODDescendToWpt)
                        If todwptindex > -1 Then TODDescendToWpt = Route(todwptindex)
                    Else
                        Dim initialFixIndex = ap.ActiveWaypoints.IndexOf(ap.InitialFixWpt)
                        If initialFixIndex > -1 Then
                            Dim todIndex = ap.ActiveWaypoints.IndexOf(TODDescendToWpt)
                            ' The chosen waypoint lies after the initial fix. If that fix carries
                            ' a restriction that is not none or above-only, the descent targets
                            ' the fix instead.
                            If todIndex > initialFixIndex Then
                                If Not {AltitudeConstraint.NoRestriction, AltitudeConstraint.UserSet_NoRest,
                                        AltitudeConstraint.AboveAltitude1, AltitudeConstraint.UserSet_AboveAlt,
                                        AltitudeConstraint.ATC_AboveAltitude}.Contains(ap.InitialFixWpt.AltitudeConstraint) Then
                                    TODDescendToWpt = ap.InitialFixWpt
                                    todIndex = Route.IndexOf(TODDescendToWpt)
                                    If todIndex > -1 Then TODDescendToWpt = Route(todIndex)
                                End If
                            End If
                        End If
                    End If
                    TODTargetAltitude = TODDescendToWpt.TargetAltitude
                End If
            Else 'User has not selected approach yet, so assume VFR approach
                ' With no approach, the target is the cruise-end waypoint plus pattern height, at
                ' least 2000 ft above it.
                TODDescendToWpt = Route(startRouteEndIndex)
                TODTargetAltitude = TODDescendToWpt.TargetAltitude + Math.Max(gIFRPatternAGL, 2000)
            End If
            Return TODDescendToWpt
        Catch ex As Exception
            Trace.WriteLine("SetTODWaypoint error: " & ex.ToString)
            Return Nothing
        End Try

    End Function

    Public Function CalculateTODDescent(Optional ActualGndSpeed As Integer = 0) As Boolean
        If Route.Count < 2 OrElse DestinationAirport Is Nothing OrElse DepartureAirport Is Nothing Then Return False

        ' Under vectored arrival, no descent is planned when cruise is at or below the second
        ' approach waypoint's target.
        If gATCFlt.State.State = FlightState.IFRVectoredArrival Then
            If CruiseAltitude <= gATCFlightPlan.ActiveApproachPlan.ActiveWaypoints(1).TargetAltitude Then Return False
        End If
        'Once the SID Ends use SID end wpt as TOD wpt start, otherwise set in the enroute plan at the last SID wpt
        TODWptTotalDistance = 0

        Dim PlanRouteWpts As New List(Of FPWpt)
        PlanRouteWpts.AddRange(Route)
        '  Remove any dummy null entries in the Current Plan Route waypoint collection
        PlanRouteWpts.RemoveAll(Function(f) f Is Nothing)
        ' ROUTE_DISTANCE entries are dropped, so indices here differ from Route indices.
        PlanRouteWpts.RemoveAll(Function(f) f.OwnerType = FPWptOwnerType.ROUTE_DISTANCE)

        'NOTE:VFR Case handled in SetTODWaypoint
        Dim TODStartWpt As FPWpt = PlanRouteWpts(0)
        Dim TODStartingAlt As Integer = CruiseAltitude

        '***IF THE PLAN HAS RUNNING SEQUENCER WPTS, we need to look for the End of SID to start the
        '   TOD Descend Path calc.
        If ActiveRouteWpts.Count > 0 Then
            Dim planData As New List(Of FPWpt)
            planData.AddRange(ActiveRouteWpts)

            If ActiveSTARPlan IsNot Nothing Then
                If ActiveSTARPlan.ActiveWaypoints.Count > 0 Then
                    If planData.Count > 0 Then
                        If (planData.Any(Function(f) f.OwnerType = FPWptOwnerType.APPROACH OrElse
                                                     f.OwnerType = FPWptOwnerType.STAR_TRNS)) Then
                            Dim index As Integer = planData.FindIndex(Function(f) f.OwnerType = FPWptOwnerType.APPROACH OrElse
                                                          f.OwnerType = FPWptOwnerType.STAR_TRNS)
                            If index > -1 Then
                                ' This cuts planData at the first approach or STAR-transition
                                ' waypoint, keeping only the part before the arrival.
                                planData.RemoveRange(index, planData.Count - index)
                            End If
                        End If
                    End If
                End If
            End If
            'Just in case the app was init by running a sub-plan seq. - at the threshold.
            If ActiveApproachPlan IsNot Nothing Then
                If ActiveApproachPlan.ActiveWaypoints.Count = 0 Then ActiveApproachPlan.Init(Nothing, False)
            End If

            If planData.Count > 0 Then
                ' If there is NO STAR, remove the Init App Wpt. Its part of the next plan that we are backing up to and from.
                If ActiveSTARPlan Is Nothing AndAlso ActiveApproachPlan IsNot Nothing AndAlso ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                    ' The match is by Identifier, so a same-named last enroute waypoint is treated
                    ' as the approach start.
                    If ActiveApproachPlan.ActiveWaypoints.First.Identifier = planData.Last.Identifier Then
                        planData.RemoveAt(planData.Count - 1)
                    End If
                End If
            End If

            'Make sure there is still a work route to search
            If planData.Count > 0 Then
                Dim InitAppPlanStartIndex As Integer = PlanRouteWpts.IndexOf(planData.First)
                ' The scan stops at index 1. The TOD start moves only when the SID waypoint after
                ' the hit is also a SID waypoint.
                For i As Integer = InitAppPlanStartIndex To 1 Step -1
                    'We want to find the last wpt that is lower than TODStartingAlt scanning backwards.
                    If PlanRouteWpts(i).TargetAltitude < TODStartingAlt AndAlso
                     PlanRouteWpts(i).OwnerType = FPWptOwnerType.SID Then
                        'SET THE ACTUAL START OF THE TOD START WPT ONLY AT THE END OF THE SID
                        If PlanRouteWpts.Count > i + 1 AndAlso PlanRouteWpts(i + 1).OwnerType = FPWptOwnerType.SID Then
                            TODStartWpt = PlanRouteWpts(i + 1)
                        End If
                        Exit For
                    End If
                Next
            End If
        ElseIf ActiveSIDPlan IsNot Nothing Then
            'Set the first Non Restricted Climb TOD needed value. 
            If ActiveSIDPlan.AltitudeConstrainedWaypoints.Count > 0 Then

                Dim LastAtBelowAltPlanWpt As Integer = -1 'No alt checking for negative climb required below SID wpt

                ' if there is an un-restricted SID climb, we assume the climb ends at the end of the SID,
                '   so that the current plan TOD descend path starts there.
                If ActiveSIDPlan.AtAboveOrBetweenAltitudeConstrainedWaypoints.Count > 0 Then
                    Dim topSIDAtAltRestrictedWpt = ActiveSIDPlan.AtAboveOrBetweenAltitudeConstrainedWaypoints.Last
                    ' The +1 points one past the last SID entry. The larger of this and the Route
                    ' position of the top constrained SID waypoint is used.
                    Dim SIDWptLastIndex = ActiveSIDPlan.ActiveWaypoints.FindLastIndex(Function(F) F.OwnerType = FPWptOwnerType.SID) + 1
                    LastAtBelowAltPlanWpt = Math.Max(PlanRouteWpts.IndexOf(topSIDAtAltRestrictedWpt), SIDWptLastIndex)
                    ' The last waypoint is never used as the TOD start.
                    If LastAtBelowAltPlanWpt > -1 AndAlso LastAtBelowAltPlanWpt < PlanRouteWpts.Count - 1 Then
                        TODStartWpt = PlanRouteWpts(LastAtBelowAltPlanWpt)
                    End If
                End If
            End If
        End If

        'Set the end of cruise = destination for a Cruise Route plan. 
        'NOTE: It has to be the last Route wpt unless an Approach Plan sets a TODDescendToWpt at or below that.
        Dim descendToWpt = Route.Last
        If ActiveApproachPlan IsNot Nothing Then
            Dim appWpt = ActiveApproachPlan.AtOrAboveAltitudeConstrainedWaypoints.FirstOrDefault
            ' This is the last approach waypoint that is unrestricted, at-or-below or user
            ' above/below. It is Nothing when none match.
            descendToWpt = ActiveApproachPlan.ActiveWaypoints.
                                Where(Function(w) w.AltitudeConstraint = AltitudeConstraint.NoRestriction Or
                                w.AltitudeConstraint = AltitudeConstraint.AtOrBelowAltitude1 Or
                                w.AltitudeConstraint = AltitudeConstraint.UserSet_Above_Below).
                                Select(Function(x) x).LastOrDefault

            Dim appWptLowAlt As FPWpt = ActiveApproachPlan.AtOrBelowAltitudeConstrainedWaypoints.FirstOrDefault
            If appWptLowAlt IsNot Nothing Then
                ' Whichever of the two comes first in Route is the descent target.
                If Route.IndexOf(descendToWpt) > Route.IndexOf(appWptLowAlt) Then
                    descendToWpt = appWptLowAlt
                End If
            End If
        End If
        TODDescendToWpt = descendToWpt
        If TODDescendToWpt IsNot Nothing Then TODTargetAltitude = TODDescendToWpt.TargetAltitude

        If TODDescendToWpt IsNot Nothing Then
            If TODDescendToWpt.TargetAltitude < CruiseAltitude Then
                'Do TOD Descend calculations for TOD vertical speed and Rates of Descents for the current descent
                CalculateDescent(TODStartWpt, TODStartingAlt, TODDescendToWpt, ActualGndSpeed)

                ' CalculateDescent is expected to set TODWaypoint. On the ground, or with no
                ' aircraft, a missing one stops the calculation with False; airborne, it goes on.
                If TODWaypoint Is Nothing Then
                    If gAcft Is Nothing OrElse gAcft.OnGround Then
                        Dim msgRes As DialogResult = MessageBox.Show(My.Forms.frmP2AMain, "This arrival route does not allow the '2K/20NM' distance for nominal vertical speed rate of descent.
  Check the desnity of each waypoint close to the destination.
  This FAR 'rule' states to use absolute lowest ALT constraint desncent" &
                                                     " method vs. the nominal TOD desecent method.  Use the absolute lowest cosntraint desent anyway?",
                                "TOD Calculation Error",
                                MessageBoxButtons.OK, MessageBoxIcon.Information,
                                MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If

                ' This relies on enum order: values from AtOrAboveAltitude1 up to, but not
                ' including, AtOrBelowAltitude1 count as climb restrictions.
                Dim LstALTRestrictedWptIndex As Integer = Route.FindLastIndex(Function(fp) fp.OwnerType = FPWptOwnerType.SID OrElse
                                             (fp.TargetAltitude > 0 AndAlso
                                             fp.AltitudeConstraint >= AltitudeConstraint.AtOrAboveAltitude1 AndAlso
                                             fp.AltitudeConstraint < AltitudeConstraint.AtOrBelowAltitude1))
                If LstALTRestrictedWptIndex > -1 Then
                    Dim wptsUpToThreshold = Route.Skip(LstALTRestrictedWptIndex + 1)
                    ' This sums LegDistance after that waypoint. With no match it stays 0 from the
                    ' reset above.
                    TODWptTotalDistance = wptsUpToThreshold.Sum(Function(F) F.LegDistance)
                End If
            Else
                ' With no descent needed, the target is pattern altitude over the field. Example:
                ' 600 ft elevation and a 1500 ft pattern give 2100.
                TODTargetAltitude = CInt(DestinationAirport.ElevationFt + gIFRPatternAGL)
            End If
        ElseIf DestinationAirport IsNot Nothing Then
            TODTargetAltitude = CInt(DestinationAirport.ElevationFt + gIFRPatternAGL)
        End If
        Return True
    End Function

End Class
