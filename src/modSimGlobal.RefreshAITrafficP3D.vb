Option Strict Off
Option Explicit On

Imports P2A2021
Imports FSUIPC

Partial Public Module modSimGlobal
    Public Sub RefreshAITrafficP3D()
        Dim TrafficList As List(Of FSUIPC.AIPlaneInfo)
        Dim AirborneTrafficList As List(Of FSUIPC.AIPlaneInfo)
        Dim AirborneTrafficInfo As List(Of FSUIPC.AIPlaneInfo)
        Dim RemovedAirborneInfo As IEnumerable(Of FSUIPC.AIPlaneInfo)

        ' Refresh runs only while monitoring is on or a refresh is forced. Each event below checks
        ' the same condition again before it is raised.
        If Not gSim.MonitorAITraffic AndAlso Not ForceAITrafficRefresh Then Exit Sub

        Try
            If FSUIPCConnection.AITrafficServices Is Nothing Then Exit Sub

            ' This flag is set only once the traffic services exist. The Finally block clears it,
            ' even if an exception is thrown.
            gAITrafficRefreshInProgress = True

            'Only refresh ground traffic when below the specified altitude
            If gAcft.AGLAltitude >= 2500 Then
                ' The same 2500 ft limit is tested again below. Both tests must agree, or ground
                ' traffic is read without being refreshed. At exactly 2500 ft AGL, ground traffic
                ' is skipped.
                FSUIPCConnection.AITrafficServices.RefreshAITrafficInformation(False, True) 'Only refresh airborne
            Else
                FSUIPCConnection.AITrafficServices.RefreshAITrafficInformation() 'Read All
            End If


            'Get updated traffic list
            TrafficList = New List(Of FSUIPC.AIPlaneInfo)

            'Only load ground traffic if below 2500 ft AGL
            If gAcft.AGLAltitude < 2500 Then
                'Fill traffic list with all ground traffic
                With FSUIPCConnection.AITrafficServices.GroundTraffic
                    TrafficList = .Select(Function(x) x).ToList
                End With


                'record removed and added ground traffic
                Dim GroundTrafficInfo As List(Of FSUIPC.AIPlaneInfo)
                Dim RemovedGroundInfo As IEnumerable(Of FSUIPC.AIPlaneInfo)

                'Check for removed traffic
                GroundTrafficInfo = gTrafficGround.Where(Function(x) x.AIPlaneInfo IsNot Nothing) _
                .Select(Function(x) x.AIPlaneInfo).ToList

                RemovedGroundInfo = GroundTrafficInfo.Where(Function(x) Not TrafficList.Any(Function(y) x.ID = y.ID)) _
                .Select(Function(z) z)

                ' ToList builds the removed list before RemoveAll changes gTrafficGround.
                ' Removed entries are matched by ObjectID against the simulator's plane ID.
                gRemovedGroundTraffic = gTrafficGround.Where(Function(x) RemovedGroundInfo.Any(Function(y) x.ObjectID = y.ID)) _
                .Select(Function(z) z).ToList

                'Remove aircraft from list
                If gRemovedGroundTraffic.Count > 0 Then
                    gTrafficGround.RemoveAll(Function(x) gRemovedGroundTraffic.Any(Function(y) y.ObjectID = x.ObjectID))

                    'Fire Event
                    If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                        RaiseEvent gAIGroundTrafficRemoved()
                    End If
                End If

                'Check for added traffic
                GroundTrafficInfo = gTrafficGround.Where(Function(x) x.AIPlaneInfo IsNot Nothing) _
                .Select(Function(x) x.AIPlaneInfo).ToList

                ' The stored IDs are rebuilt after removal. Any ID not yet held becomes a new
                ' simAIAcft.
                gNewGroundTraffic = TrafficList.Where(Function(x) Not GroundTrafficInfo.Any(Function(y) x.ID = y.ID)) _
                .Select(Function(z) z) _
                .Select(Function(x) New simAIAcft(x)).ToList

                'Add new traffic
                If gNewGroundTraffic.Count > 0 Then
                    gTrafficGround.AddRange(gNewGroundTraffic)

                    'Fire event
                    If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                        RaiseEvent gAIGroundTrafficAdded()
                    End If
                End If

                'Clear list
                TrafficList.Clear()

            Else  'Empty traffic list when aircraft altitude is >= maxAGL
                ' Ground entries are dropped here without raising gAIGroundTrafficRemoved.
                gTrafficGround.Clear()

            End If
            'Get airborne traffic list
            With FSUIPCConnection.AITrafficServices.AirborneTraffic
                AirborneTrafficList = .Select(Function(x) x).ToList
            End With


            'record removed and added Airborne traffic
            AirborneTrafficInfo = gTrafficAirborne.Select(Function(x) x.AIPlaneInfo).ToList

            RemovedAirborneInfo = AirborneTrafficInfo.Where(Function(x) Not AirborneTrafficList.Any(Function(y) x.ID = y.ID)) _
            .Select(Function(z) z)

            ' ToList builds the removed list before gTrafficAirborne is changed.
            gRemovedAirborneTraffic = gTrafficAirborne.Where(Function(x) RemovedAirborneInfo.Any(Function(y) x.ObjectID = y.ID)) _
            .Select(Function(z) z).ToList

            'Remove aircraft from list
            If gRemovedAirborneTraffic.Count > 0 Then
                gTrafficAirborne.RemoveAll(Function(x) gRemovedAirborneTraffic.Any(Function(y) y.ObjectID = x.ObjectID))

                'Fire event
                If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                    RaiseEvent gAIAirborneTrafficRemoved()
                End If
            End If


            'Check for added traffic
            AirborneTrafficInfo = gTrafficAirborne.Where(Function(x) x.AIPlaneInfo IsNot Nothing) _
            .Select(Function(x) x.AIPlaneInfo).ToList

            ' Each airborne plane whose ID is not already held is wrapped in a new simAIAcft.
            gNewAirborneTraffic = AirborneTrafficList.Where(Function(x) Not AirborneTrafficInfo.Any(Function(y) x.ID = y.ID)) _
            .Select(Function(z) z) _
            .Select(Function(x) New simAIAcft(x)).ToList

            'Add new traffic
            If gNewAirborneTraffic.Count > 0 Then
                gTrafficAirborne.AddRange(gNewAirborneTraffic)

                'Fire event
                If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                    RaiseEvent gAIAirborneTrafficAdded()
                End If
            End If

            'Clear list
            AirborneTrafficList.Clear()

            gAITrafficRefreshInProgress = False
        Catch ex As Exception
            ' The exception is not rethrown. A failure partway through can leave one list updated
            ' and the other not.
            Dim s As String = ex.ToString
        Finally
            gAITrafficRefreshInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' This flag lets refresh and events run while monitoring is off. Nothing in this module resets
    ''' it.
    ''' </summary>
    Public ForceAITrafficRefresh As Boolean

End Module
