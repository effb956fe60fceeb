Option Strict Off
Option Explicit On

Imports GMap.NET
Imports P2A2021.Utility
Imports P2A2021.Geomagnetism
Imports P2A2021.P2A_XPLink

Partial Public Module modSimGlobal

    Public Sub RefreshAITrafficXP115()

        'This routine is called to gather XP11.5+ AITraffic info and update AllAITraffic list accordingly

        'Exit if not connected to XPLink
        If gSim Is Nothing OrElse gXPLink Is Nothing OrElse Not (gSim.MonitorAITraffic Or ForceAITrafficRefresh) Then
            gAITrafficRefreshInProgress = False
            Exit Sub
        End If

        'Don't refresh if AITraffic already being updated
        If gAITrafficRefreshInProgress Then Exit Sub

        ' The Finally block clears the in-progress flag on every exit from here, including the
        ' early exit on an empty report and any exception.
        Try

            'Indicate AITRaffic list refresh is in progress
            gAITrafficRefreshInProgress = True

            'Create a list containing previous XP AI traffic if any
            Dim OldAIInfoXP = (From A In AllAITraffic.Distinct()
                               Where A.AITrafficData Is Nothing OrElse (TypeOf A.AITrafficData Is AIInfoXP)
                               Select CType(A.AITrafficData, AIInfoXP)).ToList()

            'Refresh AITraffic data (where required)
            Dim NewAIInfoXP As List(Of AIInfoXP) = gXPLink.RefreshAITraffic()
            ' An empty report is treated as no change, so no aircraft are removed when the link
            ' returns nothing.
            If NewAIInfoXP.Count = 0 Then Exit Sub

            'First determine the IDs of previous aircraft that are no longer reported
            Dim OldAircraftIDs = (From oa In OldAIInfoXP
                                  Where Not (From na In NewAIInfoXP Select na.ID).ToList.Contains(oa.ID)
                                  Select oa.ID).ToList

            'Now create a list of AI aircraft that should not be in TrafficList
            Dim AcftToRemove = (From Acft In AllAITraffic
                                Where (Acft.AITrafficData Is Nothing OrElse (TypeOf Acft.AITrafficData Is AIInfoXP)) _
                                        AndAlso OldAircraftIDs.Contains(CType(Acft.AITrafficData, AIInfoXP).ID)
                                Select Acft).ToList

            If AcftToRemove.Count > 0 Then

                'Remove those to remove from AllAITraffic
                AllAITraffic.RemoveAll(Function(i) (i.AITrafficData Is Nothing OrElse (TypeOf i.AITrafficData Is AIInfoXP)) _
                                                   AndAlso OldAircraftIDs.Contains(CType(i.AITrafficData, AIInfoXP).ID))

                ' This is raised after AllAITraffic is updated, so handlers see the list without
                ' the departed aircraft.
                RaiseEvent gAITrafficRemoved()

                'Put the removed aircraft in the RemovedTraffic lists (in place of the last refresh's), take them out of the traffic lists and report them
                gRemovedAirborneTraffic = (From Acft In AcftToRemove Where Acft.OnGround = False Select Acft).ToList

                ' Aircraft are matched by reference against the whole removed list.
                If gRemovedAirborneTraffic.Count > 0 Then gTrafficAirborne.RemoveAll(Function(t) gRemovedAirborneTraffic.Contains(t))
                gRemovedGroundTraffic = (From Acft In AcftToRemove Where Acft.OnGround = True Select Acft).ToList

                If gRemovedGroundTraffic.Count > 0 Then gTrafficGround.RemoveAll(Function(t) gRemovedGroundTraffic.Contains(t))
                If gRemovedAirborneTraffic.Count > 0 Then RaiseEvent gAIAirborneTrafficRemoved()
                If gRemovedGroundTraffic.Count > 0 Then RaiseEvent gAIGroundTrafficRemoved()

            End If

            'Update any existing traffic aircraft with new data
            For Each Acft In AllAITraffic
                ' This runs after removals, so each remaining aircraft's ID is in the new report.
                ' It runs before additions, so new aircraft are not updated here.
                Acft.SetAIInfoXP(NewAIInfoXP.Find(Function(i) i.ID = CType(Acft.AITrafficData, AIInfoXP).ID))
            Next

            'Next add any missing (new) aircraft
            Dim AcftToAdd = (From nai In NewAIInfoXP
                             Where Not (From oa In OldAIInfoXP Select oa.ID).ToList.Contains(nai.ID)
                             Select nai).Select(Function(info) New simAIAcft(info)).ToList

            ' Ground/air reclassification below only happens when at least one new aircraft
            ' arrives.
            If AcftToAdd.Count > 0 Then

                AllAITraffic.AddRange(AcftToAdd)

                RaiseEvent gAITrafficAdded()

                'New airborne traffic includes ground traffic that is now airborne
                gNewAirborneTraffic = (From a In AcftToAdd Where a.OnGround = False Select a).ToList
                gNewAirborneTraffic.AddRange(From a In gTrafficGround Where a.OnGround = False Select a)

                'New ground traffic includes airborne traffic that is now on the ground
                gNewGroundTraffic = (From a In AcftToAdd Where a.OnGround = True Select a).ToList
                gNewGroundTraffic.AddRange(From a In gTrafficAirborne Where a.OnGround = True Select a)

                ' Moved aircraft are briefly in both lists. They are taken out of the old list by
                ' the OnGround filters that follow, so this order must be kept.
                gTrafficAirborne.AddRange(gNewAirborneTraffic)
                gTrafficGround.AddRange(gNewGroundTraffic)

                'Aircraft that moved between ground and air are removed from their previous list
                gRemovedAirborneTraffic = (From a In gTrafficAirborne Where a.OnGround = True Select a).ToList
                ' This also drops new ground arrivals that came from the airborne list, since they
                ' are already in gNewGroundTraffic.
                gTrafficAirborne.RemoveAll(Function(t) t.OnGround = True)

                gRemovedGroundTraffic = (From a In gTrafficGround Where a.OnGround = False Select a).ToList
                gTrafficGround.RemoveAll(Function(t) t.OnGround = False)

                'Finally bubble up the events
                If gRemovedAirborneTraffic.Count > 0 Then RaiseEvent gAIAirborneTrafficRemoved()
                If gRemovedGroundTraffic.Count > 0 Then RaiseEvent gAIGroundTrafficRemoved()
                If gNewAirborneTraffic.Count > 0 Then RaiseEvent gAIAirborneTrafficAdded()
                If gNewGroundTraffic.Count > 0 Then RaiseEvent gAIGroundTrafficAdded()

            End If

        Catch ex As Exception
            ' The exception is kept only in a local, so refresh failures are not reported to
            ' callers.
            Dim msg As String = ex.ToString
        Finally
            gAITrafficRefreshInProgress = False
        End Try

    End Sub

    Public Sub UpdateAITrafficOnOppositeFinal(ByVal Rwy As Runway)

        'This routine is called to update gAITrafficOnOppositeFinal with details of all aircraft on the opposite runway final

        'Ensure no other thread can access the approach lists while we are determining the list..
        SyncLock gAITrafficOnFinal

            If Rwy Is Nothing Then
                ' A missing runway empties the list, so readers can always enumerate it.
                gAITrafficOnOppositeFinal.Clear()
                Exit Sub
            End If

            'Ensure latest traffic data is available by forcing a refresh
            ForceAITrafficRefresh = True
            ' Forcing lets the refresh run even when MonitorAITraffic is off. Clearing it
            ' afterwards returns later refreshes to the monitor setting.
            RefreshAITraffic()
            ForceAITrafficRefresh = False

            'Now get traffic approaching this runway from the opposite end and sort it by distance from runway
            Dim tmpList = gTrafficAirborne.Where(Function(a) a.DistanceFromRwyOpp(Rwy) <= a.defaultAITransferDistanceNM).ToList

            ' Distance is rounded up before the comparison. For example, 4.2 NM counts as 5, so it
            ' passes a transfer distance of 5, but 5.1 NM counts as 6 and fails. Aircraft below
            ' MinVASpeed are left out, and the nearest aircraft comes first.
            gAITrafficOnOppositeFinal.Clear()
            gAITrafficOnOppositeFinal.AddRange(From ac In tmpList
                                               Where Math.Ceiling(ac.DistanceFromRwyOpp(Rwy)) <= Rwy.AILandingApproachTransferDistance AndAlso ac.IasKts >= ac.MinVASpeed
                                               Select ac Order By ac.DistanceFromRwyOpp(Rwy))

        End SyncLock

    End Sub

    Public Sub UpdateAITrafficOnFinal(ByVal Rwy As Runway)

        'This routine is called to update gAITrafficOnFinal with details of all aircraft on final

        'Ensure no other thread can access the approach lists while we are determining the list..
        SyncLock gAITrafficOnFinal

            If Rwy Is Nothing Then
                gAITrafficOnFinal.Clear()
                Exit Sub
            End If

            'Ensure latest traffic data is available by forcing a refresh
            ForceAITrafficRefresh = True
            RefreshAITraffic()
            ForceAITrafficRefresh = False

            'Now get traffic for this runway final and sort it by distance from runway
            Dim tmpList = gTrafficAirborne.Where(Function(a) a.DistanceFromRwy(Rwy) <= a.defaultAITransferDistanceNM).ToList

            ' The same rounding, speed filter and nearest-first order apply as for the opposite
            ' end.
            gAITrafficOnFinal.Clear()
            gAITrafficOnFinal.AddRange(From ac In tmpList
                                       Where Math.Ceiling(ac.DistanceFromRwy(Rwy)) <= Rwy.AILandingApproachTransferDistance AndAlso ac.IasKts >= ac.MinVASpeed
                                       Select ac Order By ac.DistanceFromRwy(Rwy))

        End SyncLock

    End Sub

End Module
