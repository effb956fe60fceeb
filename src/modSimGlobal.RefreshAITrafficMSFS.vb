' Brings the module's ground and airborne AI traffic lists into line with what the FSUIPC AI
' traffic service reports, and raises an event for each batch of aircraft that left or joined a
' list. It only runs when monitoring is on or a forced refresh is requested, and it sets
' gAITrafficRefreshInProgress while it works. Below 2500 ft AGL both lists are updated; at or
' above that height the ground list is simply emptied. Each batch of removed and new aircraft is
' kept in module globals, so event handlers can read it.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports FSUIPC
Imports System.Threading.Thread

Partial Public Module modSimGlobal

    Public Sub RefreshAITrafficMSFS()

        If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
            Try
                If FSUIPCConnection.AITrafficServices IsNot Nothing Then
                    gAITrafficRefreshInProgress = True
                    ' The same 2500 ft AGL threshold decides below whether the ground list is
                    ' updated or cleared; at or above it the service is refreshed with the False,
                    ' True overload.
                    If gAcft.AGLAltitude < 2500 Then
                        FSUIPCConnection.AITrafficServices.RefreshAITrafficInformation()
                    Else
                        FSUIPCConnection.AITrafficServices.RefreshAITrafficInformation(False, True)
                    End If

                    Dim AITraffic As New List(Of FSUIPC.AIPlaneInfo)

                    If gAcft.AGLAltitude < 2500 Then
                        'Ground
                        AITraffic = (From t In FSUIPCConnection.AITrafficServices.AllTraffic
                                     Where t.IsOnGround
                                     Select t).ToList

                        'remove aircraft no longer visible to the sim (left the scene)
                        Dim GroundKnown = From t In gTrafficGround
                                          Select CType(t, FSUIPC.AIPlaneInfo)
                        ' GroundOut is lazy and reads gTrafficGround again each time it is
                        ' enumerated, which is why the removed set is materialised before the list
                        ' changes.
                        Dim GroundOut = From t In GroundKnown
                                        Where AITraffic.Contains(t) = False
                                        Select t
                        ' The removed set is materialised with ToList before RemoveAll changes
                        ' gTrafficGround, because the queries above read that list lazily.
                        gRemovedGroundTraffic = (From m In gTrafficGround
                                                 Where GroundOut.Contains(CType(m, FSUIPC.AIPlaneInfo))
                                                 Select m).ToList
                        If gRemovedGroundTraffic.Count > 0 Then
                            ' Example: if the list holds A and B and the sim now reports B and C
                            ' on the ground, A is removed here and one removed event fires.
                            gTrafficGround.RemoveAll(Function(k) gRemovedGroundTraffic.Contains(k))
                            If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                                RaiseEvent gAIGroundTrafficRemoved()
                            End If
                        End If

                        ' GroundKnown is rebuilt after the removal, so the new-aircraft test
                        ' compares against the pruned list; continuing the example, only C counts
                        ' as new.
                        GroundKnown = From t In gTrafficGround
                                      Select CType(t, FSUIPC.AIPlaneInfo)
                        ' Contains relies on AIPlaneInfo equality, and each new entry is converted
                        ' with CType before it is stored.
                        gNewGroundTraffic = (From n In AITraffic
                                             Where GroundKnown.Contains(n) = False
                                             Select n
                                             Select CType(n, simAIAcft)).ToList

                        If gNewGroundTraffic.Count > 0 Then
                            gTrafficGround.AddRange(gNewGroundTraffic)
                            If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                                RaiseEvent gAIGroundTrafficAdded()
                            End If
                        End If
                        AITraffic.Clear()

                    Else
                        ' The ground list is emptied without filling gRemovedGroundTraffic or
                        ' raising the removed event.
                        gTrafficGround.Clear()
                    End If


                    'Airborne
                    Dim AAIT = (From t In FSUIPCConnection.AITrafficServices.AllTraffic
                                Where t.IsOnGround = False
                                Select t).ToList

                    'remove aircraft no longer visible to the sim (left the scene)
                    Dim AirborneKnown = (From t In gTrafficAirborne
                                         Select CType(t, FSUIPC.AIPlaneInfo)).ToList
                    ' AirborneKnown is a materialised copy, so AirborneOut does not change when
                    ' gTrafficAirborne changes.
                    Dim AirborneOut = From t In AirborneKnown
                                      Where AAIT.Contains(t) = False
                                      Select t
                    gRemovedAirborneTraffic = (From m In gTrafficAirborne
                                               Where AirborneOut.Contains(CType(m, FSUIPC.AIPlaneInfo))
                                               Select m).ToList
                    If gRemovedAirborneTraffic.Count > 0 Then
                        gTrafficAirborne.RemoveAll(Function(k) gRemovedAirborneTraffic.Contains(k))
                        If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                            RaiseEvent gAIAirborneTrafficRemoved()
                        End If
                    End If

                    AirborneKnown = (From t In gTrafficAirborne
                                     Select CType(t, FSUIPC.AIPlaneInfo)).ToList
                    ' Aircraft reported airborne but not yet in the pruned list are added once,
                    ' and a single added event covers the whole batch.
                    gNewAirborneTraffic = (From n In AAIT
                                           Where AirborneKnown.Contains(n) = False
                                           Select n
                                           Select CType(n, simAIAcft)).ToList
                    If gNewAirborneTraffic.Count > 0 Then
                        gTrafficAirborne.AddRange(gNewAirborneTraffic)
                        If gSim.MonitorAITraffic OrElse ForceAITrafficRefresh Then
                            RaiseEvent gAIAirborneTrafficAdded()
                        End If
                    End If
                    AAIT.Clear()

                    gAITrafficRefreshInProgress = False

                End If
            Catch ex As Exception
                ' An exception ends the refresh where it happened, so the lists can be left partly
                ' updated.
                ex.ToString()
            Finally
                ' Clearing the flag here as well keeps it from staying True after an exception.
                gAITrafficRefreshInProgress = False
            End Try
        End If

    End Sub


End Module
