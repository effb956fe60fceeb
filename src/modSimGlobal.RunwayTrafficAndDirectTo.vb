' Keeps shared lists of AI traffic near a runway, reads the foreground window's title, and builds
' a direct-to flight plan. Each runway update locks its list, forces one AI traffic refresh, then
' refills the list by filtering the airborne or ground traffic collections; a Nothing runway only
' empties it. CreateDirectToFPL edits a clone of the plan: it drops the waypoints skipped by the
' direct leg and, when airborne, adds a current-position waypoint. It then hands the clone back
' through the ByRef argument, validates it and records the target in gDirectToWpt.
Imports P2A2021.modP2ADataGlobal
Imports Equin.ApplicationFramework
Imports System.Data.OleDb
Imports BeatlesBlog.SimConnect.Enums
Imports System.Text
Imports GeoUtility.GeoSpatial
Imports GeoUtility.GeoSpatial.Distance
Imports NAudio.Wave

Partial Public Module modSimGlobal


    Public Sub UpdateAITrafficOnTakeoffLeg(Rwy As Runway)
        ' The list is its own lock, so the clear and refill below happen as one step for any code
        ' that locks the same list.
        SyncLock gAITrafficOnTakeoff
            If Rwy Is Nothing Then
                gAITrafficOnTakeoff.Clear()
            Else
                ' The flag is raised for this one RefreshAITraffic call only and lowered straight
                ' after it.
                ForceAITrafficRefresh = True
                RefreshAITraffic()
                ForceAITrafficRefresh = False

                ' Clearing before the refill drops aircraft that have left the leg; only airborne
                ' traffic is tested against it.
                gAITrafficOnTakeoff.Clear()
                gAITrafficOnTakeoff.AddRange(From ac As simAIAcft In gTrafficAirborne
                                             Where ac.OnTakeoffLeg(Rwy))
                If gAITrafficOnTakeoff.Count > 0 Then
                    Dim s = From ac As simAIAcft In gAITrafficOnTakeoff Order By ac.DistanceFrom(gAcft)
                End If
            End If
        End SyncLock
    End Sub

    Public Sub UpdateAITrafficOverRunway(rwy As Runway)
        SyncLock gAITrafficOnOrOverRunway
            If rwy Is Nothing Then
                gAITrafficOnOrOverRunway.Clear()
            Else
                ForceAITrafficRefresh = True
                RefreshAITraffic()
                ForceAITrafficRefresh = False

                ' Only airborne traffic is tested here; ground traffic on the runway is gathered
                ' by UpdateAITrafficOnRunway.
                gAITrafficOnOrOverRunway.Clear()
                gAITrafficOnOrOverRunway.AddRange(From ac As simAIAcft In gTrafficAirborne
                                                  Where ac.OverRunway(rwy))
                If gAITrafficOnOrOverRunway.Count > 0 Then
                    Dim s1 = From ac As simAIAcft In gAITrafficOnOrOverRunway Order By ac.DistanceFrom(gAcft)
                End If
            End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' A Nothing runway empties both the on-runway list and the over-runway list.
    ''' </summary>
    Public Sub UpdateAITrafficOnRunway(rwy As Runway)
        SyncLock gAITrafficOnRunway
            If rwy Is Nothing Then
                gAITrafficOnRunway.Clear()
                gAITrafficOnOrOverRunway.Clear()
            Else
                ForceAITrafficRefresh = True
                RefreshAITraffic()
                ForceAITrafficRefresh = False

                gAITrafficOnRunway.Clear()
                gAITrafficOnRunway.AddRange(From ac As simAIAcft In gTrafficGround
                                            Where ac.OnRunway(rwy))

                ' The combined list is rebuilt from scratch: airborne aircraft over the runway
                ' first, then the ground list filled just above.
                gAITrafficOnOrOverRunway.Clear()
                gAITrafficOnOrOverRunway.AddRange(From ac As simAIAcft In gTrafficAirborne
                                                  Where ac.OverRunway(rwy))

                ' This must follow the refill of gAITrafficOnRunway, since it copies that list as
                ' it stands now.
                gAITrafficOnOrOverRunway.AddRange(gAITrafficOnRunway)

                If gAITrafficOnRunway.Count > 0 Then
                    Dim s = From ac As simAIAcft In gAITrafficOnRunway Order By ac.DistanceFrom(gAcft)
                End If
                If gAITrafficOnOrOverRunway.Count > 0 Then
                    Dim s1 = From ac As simAIAcft In gAITrafficOnOrOverRunway Order By ac.DistanceFrom(gAcft)
                End If
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the foreground window's title through user32, or an empty string when the window has
    ''' no title.
    ''' </summary>
    Public Function GetActiveWindowName() As String
        Dim strTitle As String = String.Empty
        ' Get the handle of the foreground window.

        Dim intHandle As IntPtr
        Try
            intHandle = GetForegroundWindow()
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            ' No user32 (mono on Linux): hotkeys are seen only while this program has focus, so the
            ' foreground window is its active form.
            Return If(Form.ActiveForm Is Nothing, strTitle, Form.ActiveForm.Text)
        End Try
        ' Obtain the length of the text in the window.

        Dim intLength As Integer = GetWindowTextLength(intHandle) + 1
        ' If the window has a title bar...

        Dim stringBuilder As StringBuilder = New StringBuilder(intLength)

        ' GetWindowText returns the number of characters copied, so zero leaves strTitle empty.
        If GetWindowText(intHandle, stringBuilder, intLength) > 0 Then
            ' Then return its text.

            strTitle = stringBuilder.ToString
        End If

        Return strTitle

    End Function


    ''' <summary>
    ''' Returns InvalidInput (clearing gDirectToWpt) when the plan, position or target is missing.
    ''' It returns Disapproved when both the target and the next waypoint lie in the active
    ''' approach, and NewTODAndDescentRate when the top-of-descent point falls before the new leg.
    ''' Otherwise it returns NoTODPositionChange.
    ''' </summary>
    Public Function CreateDirectToFPL(ByRef CurFPL As FltPlan, CurPos As GeoPoint, NextWpt As FPWpt, DirectToWpt As FPWpt, Optional IgnoreTODPosition As Boolean = False) As DirectToResult
        Dim OutputResult As DirectToResult = DirectToResult.NoTODPositionChange
        If CurFPL Is Nothing OrElse CurPos Is Nothing OrElse DirectToWpt Is Nothing Then
            gDirectToWpt = Nothing
            Return DirectToResult.InvalidInput
        End If

        ' This edits the caller's route in place, so the NavAid removal stays even when the method
        ' later returns Disapproved.
        CurFPL.Route.RemoveAll(Function(x) x.Type = FPWaypointType.NavAid)
        Dim FL As Integer = 0
        If gAcft IsNot Nothing Then
            If Not gAcft.OnGround Then
                ' Assigning to an Integer rounds: 4,560 ft gives 45.6, stored as 46, then 4,600 ft
                ' after the multiply.
                FL = gAcft.IndicatedAltitudeMSL / 100
                FL = 100 * Math.Round(FL, 0)
            End If
        End If
        ' FL stays 0 on the ground or when gAcft is Nothing; the plan's cruise altitude is used
        ' first, else ground elevation plus gMinEnrouteAGL.
        If FL = 0 Then
            If CurFPL.CruiseAltitude > 0 Then
                FL = CurFPL.CruiseAltitude
            Else
                FL = gAcft.GroundElevation + gMinEnrouteAGL
            End If
        End If

        Dim DirectToPos As New FPWpt With {.Position = CurPos, .Name = Literal.MAN_DIRECTION,
                                           .Identifier = Literal.Direct_____, .TargetAltitude = FL,
                                           .Type = FPWaypointType.Named, .OwnerType = FPWptOwnerType.Route}

        ' The top-of-descent index is taken from the caller's plan before any waypoint is removed.
        Dim IndexOfTODWpt As Integer = CurFPL.Route.IndexOf(CurFPL.TODWaypoint)
        ' A next waypoint that is itself a direct-to marker is stepped past; a top of descent
        ' before its successor is already behind the new leg.
        If NextWpt IsNot Nothing AndAlso NextWpt.Identifier = Literal.Direct_____ Then
            NextWpt = NextWpt.SubsequentWaypoint
            Dim NexWpt_IDX As Integer = CurFPL.Route.IndexOf(NextWpt)
            If IndexOfTODWpt > -1 AndAlso IndexOfTODWpt < NexWpt_IDX AndAlso Not IgnoreTODPosition Then OutputResult = DirectToResult.NewTODAndDescentRate
        End If

        Dim LastWptIndex As Integer = CurFPL.Route.FindLastIndex(Function(x) x.Type >= FPWaypointType.NamedUserWpt AndAlso x.Type <= FPWaypointType.NamedNavAidVorVdme)
        ' All further route changes go to this copy, so the Disapproved return leaves the caller's
        ' plan as it was after the NavAid removal.
        Dim TempFPL As FltPlan = CurFPL.Clone(False)
        Dim WptRemovedCount As Integer = TempFPL.Route.RemoveAll(Function(x) x.Type = FPWaypointType.NavAid)

        If TempFPL.ActiveApproachPlan IsNot Nothing Then
            ' The approach route is reloaded from the approach plan's active waypoints and
            ' stripped of NavAids, so the Contains tests below match route entries.
            TempFPL.ActiveApproachRoute = TempFPL.ActiveApproachPlan.ActiveWaypoints
            Dim NumRem As Integer = TempFPL.ActiveApproachRoute.RemoveAll(Function(x) x.Type = FPWaypointType.NavAid)
        End If
        Dim DirectWptIndex As Integer = -1
        Dim TmpWpts As New List(Of FPWpt)
        ' This picks the direct-to target where the route holds it (the first non-NavAid route
        ' waypoint of that identifier at least 0.02 NM away); the branches below, which keep it as
        ' the direct waypoint, need the target here, not merely the first waypoint ahead.
        Dim DirectWpt As FPWpt = (From wpt As FPWpt In TempFPL.Route
                                  Where wpt.Type <> FPWaypointType.NavAid AndAlso wpt.Identifier = DirectToWpt.Identifier AndAlso wpt.Position.HSphereRangeBetween(gAcft.Position, wpt.Position) >= 0.02
                                  Select wpt).FirstOrDefault
        ' The target is not a route waypoint, so it has to be added.
        If DirectWpt Is Nothing Then
            If DirectToWpt.Type = FPWaypointType.Airport Then
                ' An airport target gets a fresh plan at the plan's ground speed and the direct-to
                ' altitude, departing from the nearest airport (a route is built only between two
                ' airports); airborne it goes on from the current position. Its route is built
                ' here, as Validate below does not build it.
                TempFPL = New FltPlan With {.Name = $"DIRECT {DirectToWpt.Identifier}", .Type = CurFPL.Type, .PlanGrndSpeed = CurFPL.PlanGrndSpeed, .CruiseAltitude = FL}
                DirectWpt = DirectToWpt
                If gAcft.OnGround Then
                    TempFPL.DepartureAirport = gAcft.NearestLandAirport
                Else
                    TempFPL.DepartureAirport = gAcft.NearestLandAirport
                    TempFPL.ActiveRouteWpts.Add(DirectToPos)
                End If
                TempFPL.DestinationAirport = FlightData.GetAirport(DirectToWpt.Identifier, True, True)
                TempFPL.BuildFPRoute(False)
            Else
                ' Picks the farthest route waypoint no farther away than the target. With the
                ' target at 40 NM and waypoints at 10, 25 and 55 NM, it takes the one at 25.
                Dim rng As Double = gAcft.Position.HSphereRangeBetween(DirectToWpt.Position)

                DirectWpt = (From wpt As FPWpt In TempFPL.Route
                             Let XRng = gAcft.Position.HSphereRangeBetween(wpt.Position)
                             Where XRng >= 0.02 AndAlso XRng <= rng
                             Order By XRng
                             Select wpt).LastOrDefault

                If DirectWpt IsNot Nothing Then
                    DirectWptIndex = TempFPL.Route.IndexOf(DirectWpt)
                    If DirectWptIndex > -1 Then
                        If NextWpt IsNot Nothing AndAlso TempFPL.Route.IndexOf(NextWpt) > -1 AndAlso TempFPL.Route.IndexOf(NextWpt) < DirectWptIndex Then
                            ' Removes the waypoints from the next waypoint through the chosen one,
                            ' both included; if the next waypoint is missing or lies later,
                            ' indices 1 through the chosen one go instead (index 4 removes 1 to
                            ' 4).
                            TmpWpts = TempFPL.Route.GetRange(TempFPL.Route.IndexOf(NextWpt), DirectWptIndex - TempFPL.Route.IndexOf(NextWpt) + 1)
                        Else
                            TmpWpts = TempFPL.Route.GetRange(1, DirectWptIndex)
                        End If
                        TempFPL.RemoveWaypoints(TmpWpts)
                    End If
                    DirectWpt = DirectToWpt
                    ' Index 0 is left in place, so the target becomes the first waypoint after it.
                    TempFPL.InsertWaypoint(1, DirectWpt)
                End If
            End If
        Else
            Dim ApproachContainsDirectWpt As Boolean = False
            Dim ApproachContainsDirectNextWpt As Boolean = False
            If TempFPL.ActiveApproachPlan IsNot Nothing Then
                ApproachContainsDirectWpt = TempFPL.ActiveApproachRoute.Contains(DirectWpt)
                ApproachContainsDirectNextWpt = TempFPL.ActiveApproachRoute.Contains(NextWpt)
                If ApproachContainsDirectWpt AndAlso ApproachContainsDirectNextWpt Then
                    ' Both points already lie on the approach, so no direct leg is built and the
                    ' plan is left unchanged.
                    Return DirectToResult.Disapproved
                End If
            End If

            DirectWptIndex = TempFPL.Route.IndexOf(DirectWpt)

            If ApproachContainsDirectWpt Then
                If TempFPL.ActiveSTARPlan IsNot Nothing Then
                    ' A next waypoint taken from the STAR is replaced by the first approach
                    ' waypoint before the STAR is dropped.
                    If NextWpt.Via.StartsWith(Literal.STAR) Then NextWpt = TempFPL.ActiveApproachRoute.First
                    TempFPL.ActiveSTARPlan = Nothing
                End If
            End If

            If NextWpt IsNot Nothing Then
                Dim NP_Idx As Integer = TempFPL.Route.IndexOf(NextWpt)
                If NP_Idx > -1 AndAlso NP_Idx < DirectWptIndex Then
                    ' The target itself stays: with the next waypoint at 2 and the target at 5,
                    ' indices 2, 3 and 4 are removed.
                    TmpWpts = TempFPL.Route.GetRange(NP_Idx, DirectWptIndex - NP_Idx)
                ElseIf DirectWptIndex > 1 Then
                    ' With the target at 4, indices 1 to 3 are removed, so the target moves to
                    ' index 1.
                    TmpWpts = TempFPL.Route.GetRange(1, DirectWptIndex - 1)
                    DirectWptIndex = 1
                End If
            ElseIf DirectWptIndex > 1 Then
                TmpWpts = TempFPL.Route.GetRange(1, DirectWptIndex - 1)
                DirectWptIndex = 1
            End If
        End If
        Dim tmpiDX As Integer = 0
        If TmpWpts IsNot Nothing AndAlso TmpWpts.Count > 0 Then
            TempFPL.RemoveWaypoints(TmpWpts)
        End If

        ' Airborne, the present-position waypoint goes just before the target. If DirectWpt is
        ' Nothing, tmpiDX stays 0; a target not found gives -1 and nothing is inserted.
        If Not gAcft.OnGround AndAlso Not TempFPL.Route.Contains(DirectToPos) Then
            If DirectWpt IsNot Nothing Then tmpiDX = TempFPL.Route.IndexOf(DirectWpt)
            If tmpiDX > -1 Then TempFPL.InsertWaypoint(tmpiDX, DirectToPos)
        End If

        Dim IndexOfSTODWpt As Integer = TempFPL.Route.IndexOf(TempFPL.TODWaypoint)
        ' A top of descent before the inserted position waypoint is behind the aircraft, so the
        ' descent has to be recomputed.
        If OutputResult <> DirectToResult.NewTODAndDescentRate AndAlso IndexOfSTODWpt > -1 AndAlso IndexOfSTODWpt < tmpiDX AndAlso Not IgnoreTODPosition Then OutputResult = DirectToResult.NewTODAndDescentRate

        ' The caller's plan is replaced by the edited copy and validated at the current ground
        ' speed; gDirectToWpt is set only on this path and on the InvalidInput path, which clears
        ' it.
        CurFPL = TempFPL
        CurFPL.Validate(True, gAcft.GSKts, True)
        gDirectToWpt = DirectToWpt

        Return OutputResult

    End Function
End Module
