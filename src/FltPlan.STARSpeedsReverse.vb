Option Strict On

Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports P2ASimConnect
Imports System.Math
Imports GMap.NET.MapProviders
Imports System.Net.WebRequestMethods
Imports P2A2021.Runway
Imports P2A2021.Pilot2ATCFuelCalculator


Partial Public Class FltPlan

    Private BACAFT As Integer

    Function CalcSTARSpeedsAndAltitudesAndRemoveTODReverse() As Boolean

        'Creates a list of waypoints on the reverse route in order to calculate the speed and altitude of each wp of the STAR on the way in
        Dim ReverseRoute As List(Of FPWpt)


        'This is used to calculate the first altitude and the speed constraints of what will be the last waypoint of the STAR on the way in
        Dim DepEndTODAltiFirstCleanReverseAnot As Integer
        Dim DepEndTODAlti As Integer
        Dim DepEndSpeed As Integer
        Dim DepEndSpeedConst As SpeedConstraint

        'Check that there is an active STAR on this route
        If ActiveSTARPlan Is Nothing OrElse ActiveSTARPlan.ActiveWaypoints Is Nothing OrElse ActiveSTARPlan.ActiveWaypoints.Count = 0 Then Return False

        'The waypoint corresponding to the last waypoint of the STAR on the way in is now on the first waypoint of the route on the way back
        Dim IndexOfLastSTARPointOnReversePlan As Integer = DisplayRoute.IndexOf(ActiveSTARPlan.ActiveWaypoints.Last) + 1


        ' The entry after the STAR's last waypoint seeds the walk. This value stays fixed as the
        ' cap when the STAR has no STARWpt waypoint.
        DepEndTODAltiFirstCleanReverseAnot = DisplayRoute.Item(IndexOfLastSTARPointOnReversePlan).TargetAltitude
        ' Unlike the cap above, this advances to each waypoint's result as the walk moves back.
        DepEndTODAlti = DisplayRoute.Item(IndexOfLastSTARPointOnReversePlan).TargetAltitude
        DepEndSpeed = DisplayRoute.Item(IndexOfLastSTARPointOnReversePlan).TargetSpeed
        ' Once a waypoint carries an all-aircraft speed limit, every waypoint before it inherits
        ' that speed.
        DepEndSpeedConst = SpeedConstraint.NoRestriction

        ' This is the plan's own list, not a copy, so every target written below changes the STAR
        ' waypoints themselves.
        ReverseRoute = ActiveSTARPlan.ActiveWaypoints


        'If the cruise altitude is negative = VFR and the ground speed is a negative, as the value is required for the ETE and distance computing
        If Me.CruiseAltitude <= 0 OrElse Me.PlanGrndSpeed <= 0 Then Return True

        For Ind = ReverseRoute.Count - 1 To 0 Step -1

            'This section of the code calculates the actual SPEED target value for each waypoint of the STAR on the way in
            'To calculate the target speed values for the STAR, it's easier to work from the FIRST waypoint of the STAR / LAST on the reverse list
            'So it's better to loop through the waypoint list in reverse order
            'If the waypoint has a speed restriction then use it else use the previous one until we arrive at the first waypoint


            If ReverseRoute(Ind).SpeedConstraint = SpeedConstraint.AllAircraft OrElse DepEndSpeedConst = SpeedConstraint.AllAircraft Then
                DepEndSpeedConst = SpeedConstraint.AllAircraft
                If ReverseRoute(Ind).FirstSpeed.HasValue AndAlso ReverseRoute(Ind).FirstSpeed > 0 Then DepEndSpeed = ReverseRoute.Item(Ind).FirstSpeed.Value
                ReverseRoute.Item(Ind).TargetSpeed = DepEndSpeed
                ' Left as not calculated, so the 10000 ft speed adjustment below keeps this limit.
                ReverseRoute.Item(Ind).TargetSpeedCalculated = False
            ElseIf ReverseRoute(Ind).SecondSpeed.HasValue AndAlso ReverseRoute(Ind).SecondSpeed <> 0 Then
                ReverseRoute.Item(Ind).TargetSpeed = ReverseRoute.Item(Ind).SecondSpeed.Value
                ReverseRoute.Item(Ind).TargetSpeedCalculated = False
            ElseIf DepEndSpeed > 0 AndAlso ReverseRoute.Item(Ind).SpeedConstraint = SpeedConstraint.NoRestriction Then
                ReverseRoute.Item(Ind).TargetSpeed = DepEndSpeed
                ReverseRoute.Item(Ind).TargetSpeedCalculated = True
            Else
                ReverseRoute.Item(Ind).TargetSpeed = CInt(Me.PlanGrndSpeed)
                ReverseRoute.Item(Ind).TargetSpeedCalculated = True
            End If


            Dim STARTODPointOTDToUpdate As FPWpt
            If ReverseRoute.Item(Ind).TrackDistance = 0 Then

                If Ind = 0 Then
                    ' The STAR's first waypoint has no earlier STAR point, so the distance comes
                    ' from the route entry before it.
                    STARTODPointOTDToUpdate = DisplayRoute.Item(DisplayRoute.IndexOf(ReverseRoute.Item(Ind)) - 1)
                Else
                    STARTODPointOTDToUpdate = ReverseRoute.Item(Ind - 1)
                End If

                'As the FIRST waypoint (First on reverse route), has a TrackDistance of zero as it is the starting point for the ETE calculation, we need to look into the actual displayed route to get the distance to the previous waypoint
                ReverseRoute.Item(Ind).TrackDistance = STARTODPointOTDToUpdate.Position.GetDistanceFrom(ReverseRoute.Item(Ind).Position)
                ' Hours are distance over speed, so 25 at 250 gives 6 minutes. TargetSpeed must be
                ' above zero here.
                ReverseRoute.Item(Ind).TrackETE = TimeSpan.FromHours(ReverseRoute.Item(Ind).TrackDistance / ReverseRoute.Item(Ind).TargetSpeed)
            End If


            'Arriving here, we have knowledge of the speed on this waypoint, the actual distance to the next waypoint and the ETE to the next waypoint
            'Now is the time to calculate the target ALTITUDE to this waypoint making sure it takes into account any previous ALTITUDE restrictions.

            Dim IndexOfASTARFirstRestrictedAltitudeWaypoint As Integer = ReverseRoute.FindLastIndex(Function(WptLoc) WptLoc.WptTypeN = WptNum.STARWpt)
            'Lists have a function called FindLastIndex() but you need a PREDICATE to search it with.
            If ReverseRoute.Item(Ind).TrackETE.TotalMinutes > 0 Then
                ' Adds the climb over this leg's time to the altitude of the waypoint after it,
                ' rounded to the nearest hundred. Example: 3000 + 6 min × 1500 = 12000. Midpoints
                ' round to even, so 12250 gives 12200.
                ReverseRoute.Item(Ind).TargetAltitude = CInt(Math.Round((DepEndTODAlti + (ReverseRoute.Item(Ind).TrackETE.TotalMinutes * DescentRate)) / 100, 0) * 100)

                If IndexOfASTARFirstRestrictedAltitudeWaypoint > -1 Then
                    'As we are going BACK UP the flightplan, the MINIMUM altitude of the first restriction is the LOWEST altitude that a waypoint can be
                    If {AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude}.Contains(ReverseRoute.Item(IndexOfASTARFirstRestrictedAltitudeWaypoint).AltitudeConstraint) Then
                        ReverseRoute.Item(Ind).TargetAltitude = Min(ReverseRoute.Item(Ind).TargetAltitude, CInt(ReverseRoute.Item(IndexOfASTARFirstRestrictedAltitudeWaypoint).FirstAltitude))
                    ElseIf {AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude}.Contains(ReverseRoute.Item(IndexOfASTARFirstRestrictedAltitudeWaypoint).AltitudeConstraint) Then
                        'This looks back for another waypoint FURTHER down the list with an altitude restriction
                        IndexOfASTARFirstRestrictedAltitudeWaypoint = ReverseRoute.FindLastIndex(Function(WptLoc) WptLoc.AltitudeConstraint = AltitudeConstraint.AtAltitude1 OrElse WptLoc.AltitudeConstraint = AltitudeConstraint.ATC_AtAltitude)
                    ElseIf {AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.BetweenAlt1AndAlt2}.Contains(ReverseRoute.Item(IndexOfASTARFirstRestrictedAltitudeWaypoint).AltitudeConstraint) Then
                        ' Waypoints after a between-restriction are capped at its second altitude,
                        ' and the restricted waypoint at its first. Earlier waypoints get no cap.
                        If Ind > IndexOfASTARFirstRestrictedAltitudeWaypoint Then ReverseRoute.Item(Ind).TargetAltitude = Min(ReverseRoute.Item(Ind).TargetAltitude, CInt(ReverseRoute.Item(IndexOfASTARFirstRestrictedAltitudeWaypoint).SecondAltitude))
                        If Ind = IndexOfASTARFirstRestrictedAltitudeWaypoint Then ReverseRoute.Item(Ind).TargetAltitude = Min(ReverseRoute.Item(Ind).TargetAltitude, CInt(ReverseRoute.Item(IndexOfASTARFirstRestrictedAltitudeWaypoint).FirstAltitude))
                    End If
                Else
                    ' With no STARWpt waypoint, no target may exceed the altitude of the entry
                    ' after the STAR.
                    ReverseRoute.Item(Ind).TargetAltitude = Min(ReverseRoute.Item(Ind).TargetAltitude, DepEndTODAltiFirstCleanReverseAnot)
                End If

            Else
                ' A leg with no time adds no climb.
                ReverseRoute.Item(Ind).TargetAltitude = DepEndTODAlti
            End If

            ReverseRoute.Item(Ind).TargetAltitudeCalculated = True
            DepEndTODAlti = ReverseRoute.Item(Ind).TargetAltitude
            'End of calculation of the target altitude for this waypoint


            If ReverseRoute.Item(Ind).TargetSpeedCalculated Then

                ' Only calculated speeds change. At or below 10000 ft the speed is capped at 250.
                If ReverseRoute.Item(Ind).TargetAltitude <= 10000 Then
                    ReverseRoute.Item(Ind).TargetSpeed = CInt(Min(250, Me.PlanGrndSpeed))
                ElseIf Ind < ReverseRoute.Count - 1 Then
                    If ReverseRoute.Item(Ind + 1).TargetAltitude <= 10000 AndAlso ReverseRoute.Item(Ind).TargetAltitude > 10000 Then
                        ReverseRoute.Item(Ind).TargetSpeed = GetSpeedIfDecreasingAltitudeWithin1Wpt(ReverseRoute.Item(Ind), ReverseRoute.Item(Ind + 1))
                    Else
                        ReverseRoute.Item(Ind).TargetSpeed = CInt(Me.PlanGrndSpeed)
                    End If
                Else
                    ' The STAR's last waypoint has no following waypoint to compare against, so it
                    ' keeps the plan speed.
                    ReverseRoute.Item(Ind).TargetSpeed = CInt(Me.PlanGrndSpeed)
                End If


            End If

        Next


        Dim AtOrBelowAlt As List(Of Integer) = Me.ActiveSTARPlan.AtOrAboveAltitudeConstraints
        ' The Count check is needed because Max throws on an empty list.
        If AtOrBelowAlt.Count > 0 AndAlso CruiseAltitude < AtOrBelowAlt.Max Then
            ' With a zero bearing, no alert is shown.
            If Me.RouteBearing <> 0 Then
                BACAFT = modP2ADataGlobal.CalculateBearingBasedAltitude(AtOrBelowAlt.Max, Me.RouteBearing, Me.Type = FlightPlanType.VFR, True)
                MessageBox.Show("ALTITUDE RESTRICTION ALERT!" & BACAFT & " feet is the minimum OPTIMAL Cruise altitude for this route." & vbNewLine &
                               "However one of the star restrictions does not enable that altitude to be reached!" & vbNewLine &
                               vbNewLine &
                               "Should targeted TOD altitudes be adjusted before adding a STAR and/or restarting the flight to ensure correct descents?",
                              "Important ATC Alert", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
        End If

        ' Returns True even after the alert. The alert changes no waypoint.
        Return True

    End Function

End Class
