' Keeps the module's ground and airborne AI traffic lists in step with the aircraft reported by
' FSUIPC's AI traffic services. Each call refreshes FSUIPC's traffic data, then for each list
' finds entries no longer reported, prunes inactive ones and raises a removed event, then appends
' reported aircraft with no match and raises an added event. Ground traffic is tracked only below
' 2500 ft AGL; higher up the ground list is emptied. gAITrafficRefreshInProgress is True while the
' work runs, and Finally resets it on every exit path.
Imports FSUIPC
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports VB = Microsoft.VisualBasic

Partial Public Module modSimGlobal

#Region "------------------------- AI TRAFFIC MANAGEMENT --------------------------------------------------------------------------------------"

    Public Sub RefreshAITrafficXP()
        ' Runs only when monitoring is on or a refresh is forced; the same condition is checked
        ' again before each event is raised.
        If Not (gSim.MonitorAITraffic OrElse ForceAITrafficRefresh) Then Exit Sub

        Try
            ' With no AI traffic service object there is nothing to read, so the sub leaves before
            ' setting the in-progress flag.
            If FSUIPC.FSUIPCConnection.AITrafficServices Is Nothing Then Exit Sub
            '---------------- IN-RANGE ITEMS ----------------------------------------------------------------------
            gAITrafficRefreshInProgress = True
            ' The 2500 ft AGL threshold is the same one that decides below whether ground traffic
            ' is kept or cleared.
            If gAcft.AGLAltitude < 2500 Then
                FSUIPCConnection.AITrafficServices.RefreshAITrafficInformation()
            Else
                FSUIPCConnection.AITrafficServices.RefreshAITrafficInformation(False, True)
            End If

            '--------------------Simconnect AI Scan---------------------------------------------------------------------------
            Dim AITrafficFromFSUIPC As List(Of FSUIPC.AIPlaneInfo)
            Dim AIAirborneTrafficFromFSUIPC As List(Of FSUIPC.AIPlaneInfo)
            Dim AITrafficFromSIMCONNECT As List(Of FSUIPC.AIPlaneInfo)
            Dim AIAirborneRemoved As IEnumerable(Of FSUIPC.AIPlaneInfo)
            AITrafficFromFSUIPC = New List(Of FSUIPC.AIPlaneInfo)
            '----------------------------------------------------------------------------------------------------
            If gAcft.AGLAltitude < 2500 Then
                Dim AIGroundFromSIMCONNECT As IEnumerable(Of FSUIPC.AIPlaneInfo)
                Dim AIGroundRemoved As IEnumerable(Of FSUIPC.AIPlaneInfo)
                ' Entries whose Pointer is Nothing are skipped, and a new AIPlaneInfo is built
                ' from each remaining Pointer.
                AITrafficFromFSUIPC = CType(FSUIPCConnection.AITrafficServices.AllTraffic, IEnumerable(Of AIPlaneInfo)).Where(Function(x) x.Pointer IsNot Nothing).Select(Function(x) New AIPlaneInfo(x.Pointer)).ToList
                '-------------------traffic from SimConnect -------------------------------------------------------------------------------------------
                AIGroundFromSIMCONNECT = gTrafficGround.Select(Function(a) a.Acft)
                ' An aircraft counts as removed when no FSUIPC entry shares both its ObjectID and
                ' its SimulatedObjectTypeCode; the title plays no part here.
                AIGroundRemoved = From a In AIGroundFromSIMCONNECT Where AITrafficFromFSUIPC.Where(Function(b) b.ObjectID = a.ObjectID AndAlso b.SimulatedObjectTypeCode = a.SimulatedObjectTypeCode).Count = 0 Select a
                ' AIGroundRemoved is a deferred query over gTrafficGround, so ToList here fixes the
                ' removed set before that list is pruned below.
                gRemovedGroundTraffic = (From a In gTrafficGround Where AIGroundRemoved.Contains(a.Acft) Select a).ToList
                If gRemovedGroundTraffic.Count > 0 Then
                    ' Pruning removes entries with IsActive = False rather than the entries in the
                    ' removed set, and it only runs when at least one removal was found.
                    gTrafficGround.RemoveAll(Function(x) x.IsActive = False)
                    If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                        RaiseEvent gAIGroundTrafficRemoved()
                    End If
                End If

                ' Projected again after pruning, so the added check compares against the current
                ' list.
                AIGroundFromSIMCONNECT = gTrafficGround.Select(Function(a) a.Acft)
                ' Here the AircraftTitle must match as well. An entry with the same ObjectID and
                ' type code but a different title therefore counts as new, while the old entry was
                ' not counted as removed, so both end up in the list.
                Dim AIGroundAdded = From a In AITrafficFromFSUIPC Where AIGroundFromSIMCONNECT.Where(Function(b) b.ObjectID = a.ObjectID AndAlso b.SimulatedObjectTypeCode = a.SimulatedObjectTypeCode AndAlso b.AircraftTitle.CompareTo(a.AircraftTitle) = 0).Count = 0 Select a
                ' ToList fixes the new set before AddRange changes gTrafficGround, which the
                ' deferred query reads through AIGroundFromSIMCONNECT.
                gNewGroundTraffic = AIGroundAdded.Select(Function(a) New simAIAcft(a.Pointer)).ToList

                If gNewGroundTraffic.Count > 0 Then
                    gTrafficGround.AddRange(gNewGroundTraffic)
                    If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                        RaiseEvent gAIGroundTrafficAdded()
                    End If
                End If
                AITrafficFromFSUIPC.Clear()
            Else
                ' Above the threshold the ground list is emptied without raising
                ' gAIGroundTrafficRemoved.
                gTrafficGround.Clear()
            End If


            '-------------------Airborne Traffic--------------------------------------------------------------------------------------------
            AIAirborneTrafficFromFSUIPC = CType(FSUIPCConnection.AITrafficServices.AllTraffic, IEnumerable(Of AIPlaneInfo)).Where(Function(x) x.Pointer IsNot Nothing).Select(Function(x) New AIPlaneInfo(x.Pointer.ToInt64())).ToList

            ' The airborne pass reads the same AllTraffic collection as the ground pass, filtered
            ' only by a non-null Pointer. ToList takes a fixed snapshot of the current airborne
            ' entries.
            AITrafficFromSIMCONNECT = gTrafficAirborne.Select(Function(a) a.Acft).ToList
            AIAirborneRemoved = From a In AITrafficFromSIMCONNECT Where AIAirborneTrafficFromFSUIPC.Where(Function(b) b.ObjectID = a.ObjectID AndAlso b.SimulatedObjectTypeCode = a.SimulatedObjectTypeCode).Count = 0 Select a
            '------------------- Process removed traffic --------------------------------------------------------------------------------------------
            gRemovedAirborneTraffic = (From a In gTrafficAirborne Where AIAirborneRemoved.Contains(a.Acft) Select a).ToList
            If gRemovedAirborneTraffic.Count > 0 Then
                Dim nr As Integer = gTrafficAirborne.RemoveAll(Function(x) x.IsActive = False)
                If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                    RaiseEvent gAIAirborneTrafficRemoved()
                End If
            End If

            '-------------------traffic from SimConnect -------------------------------------------------------------------------------------------
            AITrafficFromSIMCONNECT = gTrafficAirborne.Select(Function(a) a.Acft).ToList

            '------------------- Process new traffic --------------------------------------------------------------------------------------
            Dim AIAirboneACFsAdded = From a In AIAirborneTrafficFromFSUIPC Where AITrafficFromSIMCONNECT.Where(Function(b) b.ObjectID = a.ObjectID AndAlso b.SimulatedObjectTypeCode = a.SimulatedObjectTypeCode AndAlso b.AircraftTitle.CompareTo(a.AircraftTitle) = 0).Count = 0 Select a
            ' As in the ground pass, ToList fixes the added set before gTrafficAirborne is
            ' extended.
            gNewAirborneTraffic = AIAirboneACFsAdded.Select(Function(a) New simAIAcft(a.Pointer)).ToList

            If gNewAirborneTraffic.Count > 0 Then
                gTrafficAirborne.AddRange(gNewAirborneTraffic)
                If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                    RaiseEvent gAIAirborneTrafficAdded()
                End If
            End If
            AIAirborneTrafficFromFSUIPC.Clear()
            gAITrafficRefreshInProgress = False
        Catch ex As Exception
            ' An exception is caught and goes no further. Anything already removed or added stays
            ' in place, and no later events are raised.
            Dim msg As String = ex.ToString
        Finally
            ' Clearing the flag here also covers the exception path and the early exit.
            gAITrafficRefreshInProgress = False
        End Try
    End Sub

#End Region

End Module
