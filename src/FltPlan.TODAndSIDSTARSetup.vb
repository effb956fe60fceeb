' Computes a top-of-descent (TOD) point for the flight plan and trims the Route list around the
' active SID and STAR procedures. SetupTOD first removes invisible waypoints and fills in missing
' speed targets. It then chooses a descend-to waypoint from the STAR, the approach or the
' destination, and inserts a temporary "@TOD" waypoint at the spot where a descent at DescentRate
' from CruiseAltitude ends exactly on that waypoint. AddSID/RemoveSID and SetSTAR/RemoveSTAR only
' set or clear the shared ActiveSIDPlan and ActiveSTARPlan fields, which SetupTOD, SetupSID and
' SetupSTAR read. Those fields must therefore be set before the setup routines run.
Imports System.Speech

Partial Public Class FltPlan
#Region "properties"
    ''' <summary>
    ''' Fallback ground speed, set to 400 by SetupTOD when the plan's ground speed is zero.
    ''' </summary>
    Dim _defaultGrndSpeed As Single
#End Region

#Region "Computations"
    ''' <summary>
    ''' Works on Route in place: the invisible-waypoint removals and speed fills made at the start
    ''' stay in the route even if a later step exits early or throws.
    ''' </summary>
    Private Sub SetupTOD()
        Const cDefaultSpeed As Single = 400.0

        ' ----- TOD
        ' Define TOD waypoint by temporary waypoint "TOD"
        If Route.Count < 2 Then Exit Sub

        ' Only this field changes here; every distance and time below still divides or multiplies
        ' by PlanGrndSpeed.
        If Me.PlanGrndSpeed = 0 Then _defaultGrndSpeed = cDefaultSpeed

        ' Any exception is shown in a message box and traced, not rethrown, so callers never see
        ' SetupTOD fail.
        Try
            ' relax the route to obtain speeds in waypoints when deciding top-of-descent location
            ' During relaxation: 
            '   - remove all invisible waypoints
            '   - compute speed targets in passing points (if none is given)
            For i As Integer = Route.Count - 1 To 0 Step -1
                ' invisible waypoint
                If Route(i).Identifier = FP_WaypointList_Waypoint_InvisibleName Then
                    ' Folding the removed leg's length into the following waypoint keeps the total
                    ' track distance unchanged. The loop runs backward so removals don't shift
                    ' indexes still to be visited.
                    Route(i + 1).TrackDistance += Route(i).TrackDistance
                    Route.RemoveAt(i)

                ElseIf i > 0 Then
                    ' visible waypoint, propagate speed constraints if necessary
                    If Route(i).TargetSpeed = 0 Then
                        ' Speeds are filled only where the waypoint is marked as calculated and
                        ' has no target yet; index 0 is never given one.
                        If Route(i).TargetSpeedCalculated Then
                            If i < Route.Count - 1 Then
                                ' The last waypoint at or above 10000 ft before one below it gets
                                ' a speed chosen from the pair by GetBestTargetSpeed instead of a
                                ' flat value.
                                If Route(i).TargetAltitude >= 10000 AndAlso Route(i + 1).TargetAltitude < 10000 Then
                                    ' first target speed in plan after TOP
                                    Route(i).TargetSpeed = GetBestTargetSpeed(Route(i), Route(i + 1))
                                    Continue For
                                End If
                            End If
                            ' any other case
                            If Route(i).TargetAltitude >= 10000 OrElse gATCIgnoresAltitudeSpeedLimit Then
                                ' At or above 10000 ft, or when the ATC speed limit is ignored,
                                ' the plan ground speed is used; below that, GetDefaultTargetSpeed
                                ' supplies it.
                                Route(i).TargetSpeed = Me.PlanGrndSpeed
                            Else
                                Route(i).TargetSpeed = GetDefaultTargetSpeed()
                            End If
                        End If
                    End If
                End If
            Next i

            ' Despite its name, StarIndex ends up as the route index of the last
            ' altitude-constrained SID waypoint, i.e. where the SID part ends; it stays 0 with no
            ' SID.
            Dim StarIndex As Integer
            Dim SidIndex As Integer
            TODWaypoint = Nothing

            ' find last SID altitude constraint to locate end of SID path
            StarIndex = 0
            If ActiveSIDPlan IsNot Nothing Then
                Dim sid As List(Of FPWpt)
                sid = ActiveSIDPlan.AtBelowOrBetweenAltitudeConstrainedWaypoints
                ' IndexOf returns -1 when the waypoint is not in Route.
                If sid.Count > 0 Then StarIndex = Route.IndexOf(sid.Last())
                sid = ActiveSIDPlan.AtOrAboveAltitudeConstrainedWaypoints
                If sid.Count > 0 Then
                    SidIndex = Route.IndexOf(sid.Last())
                    ' Of the two kinds of SID constraint, the one later in the route marks the end
                    ' of the SID.
                    If SidIndex > StarIndex Then
                        StarIndex = SidIndex
                    End If
                End If
            End If

            TODDescendToWpt = Nothing
            ' find STAR descend-to waypoint
            If ActiveSTARPlan IsNot Nothing Then
                Dim star As List(Of FPWpt)
                Dim i As Integer
                star = ActiveSTARPlan.AltitudeConstrainedWaypoints
                For i = 0 To star.Count - 1
                    ' A run of "above" constraints is followed while their altitudes do not fall.
                    ' For example, above 8000, above 9000, above 7000 picks the 9000 ft waypoint
                    ' and stops at 7000.
                    If {AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude}.Contains(star(i).AltitudeConstraint) Then
                        If TODDescendToWpt Is Nothing Then
                            TODDescendToWpt = star(i)
                        Else
                            If TODDescendToWpt.FirstAltitude > star(i).FirstAltitude Then Exit For
                            TODDescendToWpt = star(i)
                        End If
                    Else
                        ' Any other kind of constraint is taken at once, except on the STAR entry
                        ' waypoint itself, which is skipped.
                        If star(i).Identifier <> ActiveSTARPlan.ActiveWaypoints.First.Identifier Then
                            TODDescendToWpt = star(i)
                            Exit For
                        End If
                    End If
                Next
                ' no constrained waypoint found, go get last active waypoint
                If TODDescendToWpt Is Nothing Then
                    TODDescendToWpt = ActiveSTARPlan.ActiveWaypoints.Last
                    ' An unconstrained fallback waypoint gets a target of its minimum safe
                    ' altitude plus 1500 ft.
                    If CInt(TODDescendToWpt.AltitudeConstraint) = 0 Then
                        TODDescendToWpt.TargetAltitude = TODDescendToWpt.MinSafeAltitude + 1500
                    End If
                End If
            End If

            ' no STAR or 
            ' restriction-less waypoint, TOD is controlled by Approach
            If TODDescendToWpt Is Nothing OrElse CInt(TODDescendToWpt.AltitudeConstraint) = 0 OrElse _
                TODDescendToWpt.TargetAltitude >= CruiseAltitude Then

                ' When no approach waypoints exist, the STAR choice (possibly Nothing) is kept and
                ' handled by the fallback below.
                If ActiveApproachPlan IsNot Nothing Then
                    If ActiveApproachPlan.ActiveWaypoints IsNot Nothing Then
                        If ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                            ' target Approach
                            ' first lower altitude constrained waypoint 
                            Dim alc = ActiveApproachPlan.AtOrBelowAltitudeConstrainedWaypoints
                            If alc.Count > 0 Then
                                ' The first at-or-below approach constraint is preferred;
                                ' otherwise the first approach waypoint is used.
                                TODDescendToWpt = alc.First
                            Else
                                TODDescendToWpt = ActiveApproachPlan.ActiveWaypoints.First
                            End If
                        End If
                    End If
                End If
            End If

            Dim RunwayPatternAltitude As Integer = gIFRPatternAGL
            If Type = FlightPlanType.VFR Then RunwayPatternAltitude = gVFRPatternAGL
            ' If no TOD waypoint found, or the TOD waypoint is the last SID waypoint,
            ' set TOD to last waypoint

            If TODDescendToWpt Is Nothing OrElse
                (ActiveSIDPlan IsNot Nothing AndAlso TODDescendToWpt Is Route(StarIndex)) Then
                ' Descending to the SID end makes no sense, so in that case the destination is
                ' targeted at pattern height above its target altitude.
                TODDescendToWpt = Route(Route.Count - 1)
                TODTargetAltitude = TODDescendToWpt.TargetAltitude + RunwayPatternAltitude
            Else
                TODTargetAltitude = TODDescendToWpt.TargetAltitude
            End If
            ' The target is clamped to at least destination elevation plus pattern altitude. A
            ' target at or above cruise is replaced by that floor on the last waypoint.
            If TODTargetAltitude >= CruiseAltitude Then
                TODTargetAltitude = DestinationAirport.Elevation + RunwayPatternAltitude
                TODDescendToWpt = Route.Last
            ElseIf TODTargetAltitude < DestinationAirport.Elevation + RunwayPatternAltitude Then
                TODTargetAltitude = DestinationAirport.Elevation + RunwayPatternAltitude
            End If
            ' Reached only when the airport floor itself is above cruise, so no descent is
            ' possible.
            If TODTargetAltitude > CruiseAltitude Then Exit Sub

            ' end of Relaxation

            ' now insert TOD waypoint within a relaxed route
            ' TOD waypoint is a temporary trigger. It marks the point where the aircraft will start descending to reach
            ' the next constraint waypoint

            ' Relax TODTargetAltitude to figure alt factor
            TODTargetAltitude = Math.Round(TODTargetAltitude / 100, 0) * 100

            ' The search starts at index 1, so the origin at index 0 can never be the descend-to
            ' waypoint; -1 means it wasn't found.
            Dim DescToWptIdx As Integer = Route.IndexOf(TODDescendToWpt, 1)
            Dim TodD As Integer = 0
            Dim TOD As Integer = 0
            Dim D As Integer = CruiseAltitude - TODTargetAltitude

            ' A descend-to waypoint before the SID end (or missing) gives no room to descend, so
            ' no TOD is placed.
            If StarIndex > DescToWptIdx Then
                Exit Sub
            End If

            If StarIndex = DescToWptIdx Then ' entry point speed is specified, use it instead of guessed values
                If TODDescendToWpt.TrackDistance > 0 Then
                    If TODDescendToWpt.TargetSpeed > 0 Then
                        ' Descent length in track units is minutes of descent times speed per
                        ' minute. For example, (35000-3000)/2000 = 16 min at 300 gives 5 per
                        ' minute, so 80.
                        Dim XTODD As Double = Math.Round((CruiseAltitude - TODTargetAltitude) / DescentRate * (TODDescendToWpt.TargetSpeed / 60), 1)
                        ' Remaining length of the leg before the TOD. The TOD is placed at that
                        ' fraction from the previous waypoint along the leg.
                        Dim XTODT As Double = TODDescendToWpt.TrackDistance - XTODD
                        Dim loc As GeoPoint = Geo.GetIntermediatePoint(TODDescendToWpt.PreviousWaypoint.Position, _
                            TODDescendToWpt.Position, XTODT / TODDescendToWpt.TrackDistance)
                        ' The leg is split in two: descend-to keeps the descent part and the TOD
                        ' takes the remainder, so the total stays the same.
                        TODDescendToWpt.TrackDistance = XTODD
                        Dim tNavFix As New NavFix With {
                            .Type = NavFixType.UserDefined,
                            .MagVar = TODDescendToWpt.MagVar,
                            .Position = loc,
                            .Identifier = FP_WaypointList_Waypoint_InvisibleName
                        }
                        TODWaypoint =
                            New FPWpt(tNavFix) _
                            With {.Type = FPWaypointType.TOD,
                                .TargetSpeed = CInt(PlanGrndSpeed),
                                .TargetSpeedCalculated = True,
                                .OwnerType = FPWptOwnerType.Temporary,
                                .Position = loc,
                                .TrackDistance = XTODT,
                                .Track = TODDescendToWpt.Track,
                                .Name = "@TOD",
                                .Identifier = FP_WaypointList_Waypoint_InvisibleName,
                                .TargetAltitude = CruiseAltitude,
                                .TargetAltitudeCalculated = True
                            }
                        ' Inserting at the descend-to index places the TOD just before it in the
                        ' route.
                        Dim l As Integer = Route.IndexOf(TODDescendToWpt)
                        InsertWaypoint(l, TODWaypoint)
                        Exit Sub
                    End If
                End If

            End If
            ' compute distance from end of SID to descend-to waypoint
            For RIdx As Integer = StarIndex + 1 To DescToWptIdx
                ' Sums leg lengths from the leg after the SID end through the leg ending at the
                ' descend-to waypoint.
                TodD += Route(RIdx).TrackDistance
            Next RIdx

            If TodD > 0 Then
                ' DT2F is minutes available; TOD here is the required vertical speed. For example,
                ' 100 at 300 is 20 min, so 32000 ft needs 1600 ft/min.
                Dim DT2F As Single = TodD / PlanGrndSpeed * 60.0F
                TOD = D / DT2F
                If DescentRate < TOD Then
                    ' The required rate is rounded to hundreds and 100 is added for the message,
                    ' e.g. 1600 becomes 1700.
                    TOD = (Math.Round(TOD / 100, 0) * 100 + 100)
                    Dim TopMostForm As New System.Windows.Forms.Form
                    TopMostForm.TopMost = True
                    MessageBox.Show(TopMostForm, "Your aircraft will not be able to reach xxxxx feet with" & vbCrLf & _
                                         " a nominal descent rate. " & vbCrLf & _
                                         " Nominal Descent rate is " & CStr(TOD) & " ft/min." & vbCrLf & _
                                         " Adjust descent rate in flight plan", _
                                 "Aircraft Performance", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The hidden top-most form only parents the message box so it shows above
                    ' other windows; it is disposed right after.
                    TopMostForm.Dispose()
                    ' On this path no TOD waypoint is inserted.
                    TODWaypoint = Nothing
                    Exit Sub
                End If
            End If

            Dim DIdx As Integer = 0
            ' Legs are walked backward from the descend-to waypoint. Each leg is flown at the
            ' speed of the waypoint that starts it, or at plan ground speed if that is zero.
            For R As Integer = DescToWptIdx To StarIndex + 1 Step -1
                Dim RS As Integer = Route(R - 1).TargetSpeed
                If RS = 0 Then RS = PlanGrndSpeed
                If RS > 0 Then
                    ' DIdx holds the altitude already lost on later legs, so only the remaining
                    ' height has to fit on this leg.
                    Dim XTODD As Double = Math.Round((CruiseAltitude - TODTargetAltitude - DIdx) / DescentRate * (RS / 60), 1)
                    If XTODD > Route(R).TrackDistance Then
                        ' The whole leg is descending, so its altitude loss is its minutes times
                        ' DescentRate. For example, 30 at 240 is 7.5 min, times 2000 gives 15000
                        ' ft.
                        DIdx += Route(R).TrackDistance / RS * 60.0F * DescentRate
                        Continue For
                    Else
                        Dim XTODT As Double = XTODD
                        Dim XTODTM As Double = Route(R).MagVar
                        ' XTODT is the distance from the TOD to Route(R) and XTODL is the distance
                        ' from Route(R-1) to the TOD. The point is interpolated at XTODL over the
                        ' leg length from Route(R-1).
                        Dim XTODL As Double = Route(R).TrackDistance - XTODT
                        Dim loc As GeoPoint = Geo.GetIntermediatePoint(Route(R - 1).Position, Route(R).Position, _
                                                                       XTODL / Route(R).TrackDistance)
                        Route(R).TrackDistance = XTODT
                        Dim tNavFix As New NavFix With {
                            .Type = NavFixType.UserDefined,
                            .MagVar = XTODTM,
                            .Position = loc,
                            .Identifier = FP_WaypointList_Waypoint_InvisibleName
                        }
                        ' The TOD inherits the preceding waypoint's altitude, but cruise is used
                        ' when that waypoint is the origin or part of the active SID.
                        Dim altidx = Route(R - 1).TargetAltitude
                        If R = 1 OrElse
                            (Not ActiveSIDPlan Is Nothing AndAlso _
                            ActiveSIDPlan.ActiveWaypoints.Contains(Route(R - 1))) Then
                            altidx = CruiseAltitude
                        End If
                        ' Create waypoint
                        TODWaypoint =
                            New FPWpt(tNavFix) _
                            With {.Type = FPWaypointType.TOD,
                                .TargetSpeed =
                                    IIf(Route(R - 1).TargetSpeed = 0, PlanGrndSpeed, Route(R - 1).TargetSpeed),
                                .TargetSpeedCalculated = Route(R - 1).TargetSpeedCalculated,
                                .OwnerType = FPWptOwnerType.Temporary,
                                .Position = loc,
                                .TrackDistance = XTODL,
                                .Track = Route(R).Track,
                                .Name = "@TOD",
                                .Identifier = FP_WaypointList_Waypoint_InvisibleName,
                                .TargetAltitude = altidx,
                                .TargetAltitudeCalculated = True
                            }
                        ' Inserting at R places the TOD between Route(R-1) and Route(R). If no leg
                        ' is long enough, the loop ends without a TOD.
                        InsertWaypoint(R, TODWaypoint)
                        Exit For
                    End If
                End If
            Next R

        Catch ex As Exception
            MessageBox.Show("Error: " & vbCrLf & ex.ToString, "Plan class", MessageBoxButtons.OK,
                            MessageBoxIcon.Information,
                            MessageBoxDefaultButton.Button1)
            Trace.WriteLine("Error in plan class:")
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Route set once the SID is complete"
#Region "SID Access"
    ''' <summary>
    ''' A Nothing argument leaves the current SID unchanged.
    ''' </summary>
    Public Sub AddSID(tSIDPlan As SIDPlan)
        If tSIDPlan Is Nothing Then Exit Sub

        ActiveSIDPlan = tSIDPlan

    End Sub
#End Region

#Region "STAR Access"
    ''' <summary>
    ''' Clears whichever SID is active; the argument is checked only for Nothing.
    ''' </summary>
    Public Sub RemoveSID(tSIDPlan As SIDPlan)
        If tSIDPlan Is Nothing Then Exit Sub
        ActiveSIDPlan = Nothing
    End Sub

    Private Sub SetupSID()
        If Route Is Nothing Then Exit Sub
        If Route.Count < 2 Then Exit Sub

        If ActiveSIDPlan IsNot Nothing Then
            ' The SID start is matched by the waypoint's Tag reference, not by its identifier.
            Dim w As FPWpt =
                Route.Where(Function(x) x.Tag Is ActiveSIDPlan.ActiveWaypoints.First).FirstOrDefault
            If w IsNot Nothing Then
                ' fix the problem adjust the route
                Dim idx As Integer = Route.IndexOf(w)
                ' Removes the matched waypoint and everything before it, walking down to index 0.
                While idx >= 0
                    Route.RemoveAt(idx)
                    idx -= 1
                End While

                ' The departure airport becomes the new origin, so the route starts at the airport
                ' and continues after the SID's first waypoint.
                Route.Insert(0,
                             New FPWpt _
                             With {.Identifier = DepartureAirportICAOCode,
                                 .Position = DepartureAirport.Position,
                                 .Type = FPWaypointType.Airport,
                                 .TargetAltitude = CInt(DepartureAirport.ElevationFt),
                                 .MagVar = DepartureAirport.MagVar.Value,
                                 .Tag = DepartureAirport
                             })
                If Route.Count > 1 Then
                    ' The first leg's length is recomputed from the new origin through FPWpt's
                    ' default indexer.
                    Route(1).TrackDistance = Route(0)(Route(1).Position)
                End If
            End If
        End If ' non null FltPlan SID
    End Sub
#End Region

#Region "STAR Access"
    Private Sub SetSTAR(ByVal tSTARplan As STARPlan)
        If tSTARplan Is Nothing Then Exit Sub
        ' A Nothing argument leaves the current STAR unchanged.
        ActiveSTARPlan = tSTARplan
    End Sub

    Public Sub RemoveSTAR(ByVal tSTARplan As STARPlan)
        If tSTARplan Is Nothing Then Exit Sub
        ' Clears whichever STAR is active; the argument is checked only for Nothing.
        ActiveSTARPlan = Nothing
    End Sub
#End Region

#Region "STAR and SID Access"
    Private Sub SetupSTAR(ByVal tStar As STARPlan)

        ' Without STAR waypoints, the route is left untouched.
        If tStar.ActiveWaypoints.Count = 0 Then Exit Sub

        ' first locate star entry point in route table
        Dim s As IEnumerable(Of FPWpt) = Route.Where(Function(x) x.Identifier = tStar.ActiveWaypoints.First.Identifier)
        ' Only the first route waypoint whose identifier matches the STAR entry is used.
        Dim w As FPWpt = s.FirstOrDefault ' entry waypoint appearing in route

        ' If the STAR entry is not in the route, nothing is trimmed.
        If w IsNot Nothing Then
            Dim StarIndex As Integer = Route.IndexOf(w)
            ' check via for direct flight
            If String.IsNullOrEmpty(w.Via) OrElse (w.Via <> FP_STAR_DirectFlightCode OrElse _
                (ActiveSIDPlan IsNot Nothing AndAlso ActiveSIDPlan.ActiveWaypoints IsNot Nothing AndAlso _
                 ActiveSIDPlan.ActiveWaypoints.Count > 0 AndAlso _
                 ActiveSTARPlan.ActiveWaypoints.First.Identifier = ActiveSIDPlan.ActiveWaypoints.Last.Identifier)) Then
                ' not a direct flight to first STAR waypoint or
                ' a direct flight to first star waypoint, AND
                ' that first waypoint doesn't prolongate a SID waypoint
                ' so keep the first STAR waypoint 
                StarIndex += 1
            End If
            ' Removes every waypoint from StarIndex up to, but not including, the last one. For
            ' example, with 10 waypoints and the entry at 4 kept, indexes 8 down to 5 go, leaving
            ' 0..4 plus the destination. The entry itself is removed only when reached by the
            ' direct code and it is not the SID's last waypoint.
            For i As Integer = Route.Count - 2 To StarIndex Step -1
                Route.RemoveAt(i)
            Next

        End If

    End Sub
#End Region
#End Region
End Class
