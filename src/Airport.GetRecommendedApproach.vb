Partial Public Class Airport
    ''' <summary>
    ''' Returns Nothing both when no approach matches and when anything inside the Try throws, so
    ''' callers cannot tell the two apart.
    ''' </summary>
    Public Function GetRecommendedApproach(ByVal RWYName As String, ByVal Type As String, ByVal LastRouteWpt As FPWpt, Optional ByVal TransName As String = "") As FINALApproach
        If String.IsNullOrEmpty(RWYName) Then
            'Here, set the First Active Runway (Set as active by user or runway with less traffic)
            Me.SetIFRArrivalRunway(Nothing, False)
        Else
            'Here, set the User selected active runway
            Dim WantedArrRWY As Runway = Me.GetRunway(RWYName)
            Me.SetIFRArrivalRunway(WantedArrRWY, True)
        End If

        Dim MatchingApproaches As New List(Of FINALApproach)
        Try
            Dim AssignedApproach As FINALApproach
            Dim FullApproaches As List(Of FINALApproach)
            If Not String.IsNullOrEmpty(RWYName) Then
                FullApproaches = Me.FINALApproaches.Where(Function(a) a.ThrNumber = RWYName).Select(Function(a) a).ToList
            Else
                FullApproaches = Me.FINALApproaches.Where(Function(a) a IsNot Nothing).Select(Function(a) a).ToList
            End If
            ' Type must not be Nothing, since Trim would throw and the result would be Nothing.
            ' Matching is exact and case-sensitive, and an unlisted type leaves the list empty.
            Select Case Type.Trim
                Case "RNP"
                    'Return only RNP Approaches
                    MatchingApproaches = FullApproaches.Where(Function(a) a.ApprType = ApproachType.RNP).Select(Function(a) a).ToList
                Case "ILS"
                    'Return only ILS Approaches
                    MatchingApproaches = FullApproaches.Where(Function(a) a.ApprType = ApproachType.ILS).Select(Function(a) a).ToList
                Case "VOR"
                    'Return only VOR Approaches
                    MatchingApproaches = FullApproaches.Where(Function(a) a.ApprType = ApproachType.VOR).Select(Function(a) a).ToList
                Case "VOR/DME"
                    'Return only VOR/DME Approaches
                    MatchingApproaches = FullApproaches.Where(Function(a) a.ApprType = ApproachType.VORDME).Select(Function(a) a).ToList
                Case "NDB"
                    MatchingApproaches = FullApproaches.Where(Function(a) a.ApprType = ApproachType.NDB).Select(Function(a) a).ToList
                Case "TACAN"
                    MatchingApproaches = FullApproaches.Where(Function(a) a.ApprType = ApproachType.TACAN).Select(Function(a) a).ToList
                Case "NDB/DME"
                    MatchingApproaches = FullApproaches.Where(Function(a) a.ApprType = ApproachType.NDBDME).Select(Function(a) a).ToList
                Case "VFR"
                    ' VFR always yields exactly one approach, so it skips the ranking below.
                    ' LastRouteWpt must be set here, or the call throws and the result is Nothing.
                    Dim VFRapproach As FINALApproach = CreateVFRApproach(LastRouteWpt.Position, Me.ActiveArrivalRunway, ApproachType.VisualStraightIn)
                    MatchingApproaches.Add(VFRapproach)
            End Select

            If MatchingApproaches Is Nothing OrElse MatchingApproaches.Count = 0 Then
                'No Approach Found
                Return Nothing
            ElseIf MatchingApproaches.Count > 1 Then
                'Sorting logic goes Here
                'If More than one approach matches criteria, try to select the most suitable.
                'Example: if a VOR runway and an RNP runway have a VOR approach the RNP is better because is more accurate.
                'first priority selection only in arrivals with a choosen runway.
                'It is to try to use the WanteRWY ILSApproach.
                Dim ListOfRecommendedApproach As List(Of FINALApproach) = MatchingApproaches.Where(Function(aprx) aprx.ThrHeading = IFRArrivalRunway.Heading).Select(Function(aprx) aprx).ToList

                ' Approaches on the runway set at the top win first, and among them the lowest
                ' ApprType value is taken.
                If ListOfRecommendedApproach.Count > 0 Then
                    'Found in selected RWY
                    AssignedApproach = ListOfRecommendedApproach.OrderBy(Function(appr) appr.ApprType).First
                Else
                    'Sorting finding a transition asociated to last waypoint in Flight Plan
                    If LastRouteWpt IsNot Nothing Then
                        ' A waypoint match uses FixID against SEEID, and the first match in list
                        ' order is kept.
                        ListOfRecommendedApproach = (From appr In MatchingApproaches.ToList Where appr.Transitions.Any(Function(trs) trs.TransitionFixes.Any(Function(g) g.FixID = LastRouteWpt.SEEID))).ToList
                        If ListOfRecommendedApproach.Count > 0 Then
                            'Returns the approach that has the transitions whose associated waypoint is with the last waypoint of the route.
                            AssignedApproach = ListOfRecommendedApproach.FirstOrDefault
                        Else
                            ' Sorting ascending and taking the last picks the highest ApprChar.
                            ListOfRecommendedApproach = (From appr In MatchingApproaches.ToList Order By appr.ApprChar).ToList
                            AssignedApproach = ListOfRecommendedApproach.LastOrDefault
                        End If
                    Else
                        ListOfRecommendedApproach = (From appr In MatchingApproaches.ToList Order By appr.ApprChar).ToList
                        AssignedApproach = ListOfRecommendedApproach.LastOrDefault
                    End If
                    If AssignedApproach Is Nothing Then
                        ListOfRecommendedApproach = (From appr In MatchingApproaches.ToList Order By appr.ApprChar).ToList
                        AssignedApproach = ListOfRecommendedApproach.LastOrDefault
                    End If
                End If
            Else
                ' Exactly one candidate is left here.
                AssignedApproach = MatchingApproaches.FirstOrDefault
            End If

            If AssignedApproach IsNot Nothing Then
                ' Visual approaches keep their transition state as built; all others have it
                ' cleared and chosen again.
                If AssignedApproach.ApprType <> ApproachType.VisualStraightIn Then
                    'Need to decide which transition is assigned according to the lastrouteWpt.
                    AssignedApproach.ActiveAPPRTransition = Nothing
                    If AssignedApproach.InitialFix Is Nothing Then
                        AssignedApproach.SetActiveApproachRoute(DirectCast(Nothing, APPRTransition))
                    End If

                    ' An explicit transition name takes precedence over the waypoint. If the name
                    ' is not found, no transition stays active and no recommended one is added.
                    If Not String.IsNullOrEmpty(TransName) Then
                        Dim TransitionSearched As APPRTransition = (From trans In AssignedApproach.Transitions Where trans.Ident = TransName Select trans).FirstOrDefault
                        If TransitionSearched IsNot Nothing Then
                            AssignedApproach.ActiveAPPRTransition = TransitionSearched
                        Else
                            AssignedApproach.ActiveAPPRTransition = Nothing
                        End If
                    Else
                        ' A recommended transition is added only when no name was given and a last
                        ' waypoint is known.
                        If LastRouteWpt IsNot Nothing Then
                            'no Active Transition -> add a recommeded one.
                            If AssignedApproach.ActiveAPPRTransition Is Nothing Then
                                If AssignedApproach.ApprType <> ApproachType.VisualStraightIn Then
                                    Me.AddRecommendedApprTransition(AssignedApproach, LastRouteWpt)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return AssignedApproach
        Catch ex As Exception
            ' A null Type, a missing waypoint for VFR or a lookup failure all end here.
            Return Nothing
        End Try
    End Function

End Class
