Partial Public Class Airport

    Public Function GetPreferredFINALAppr(ByVal RWName As String,
                                          Optional ByVal LastWpt As FPWpt = Nothing) As FINALApproach

        Dim pPref_FINALAppr As FINALApproach = Nothing

        ' The preferred type is computed only while it is empty; once set, later calls for other
        ' runways reuse it unchanged.
        If String.IsNullOrEmpty(PreferredApprType) Then _
            SetPreferredApprType(RWName)

        ' VFR and disabled approaches are excluded, so an empty list falls through to the visual
        ' straight-in approach below.
        Dim Candidates = (From FA In FINALApproaches
                          Where FA.RwyName = RWName And
                                FA.IsVFR = False And
                                FA.Disabled = False
                          Select FA).ToList

        If Candidates.Count > 1 Then            ' Several approaches possible: selection depends...

            ' A matching type outranks distance to the last waypoint, even when a flight plan is
            ' active.
            If Candidates.Any(Function(FA) FA.ApprType = PreferredApprType) Then    ' Do we have a preferred approach type


                '------------ NO active flight plan, or NO active approach or enroute active transition -----------
                '          In this case, we select a preferred approach based on App Type

                pPref_FINALAppr = (From FA In Candidates
                                   Where FA.ApprType = PreferredApprType
                                   Select FA).FirstOrDefault


            ElseIf LastWpt IsNot Nothing AndAlso LastWpt.Position IsNot Nothing Then

                '--------------- Active flight plan, but NO active approach -----------------
                '               In this case, we select the approach that is closest to the last waypoint of the active route

                pPref_FINALAppr = (From FA In Candidates
                                   Order By LastWpt.Position.GetDistanceTo(FA.InitialFixPos)
                                   Select FA).FirstOrDefault

                '---------- Neither ACTIVE flight plan, Approach or SID: Should never happen -------------
            Else
                '               We just take the first 
                pPref_FINALAppr = Candidates.First
            End If

        ElseIf Candidates.Count = 1 Then                                           ' only one approach: select this one

            pPref_FINALAppr = Candidates.First

        End If

        '-------------- VFR approach if nothing else worked -----------

        If pPref_FINALAppr Is Nothing Then
            ' Reached when no enabled instrument approach exists for this runway name.
            Dim pRwy As Runway = GetRunway(RWName)
            If LastWpt IsNot Nothing Then
                pPref_FINALAppr = CreateVFRApproach(LastWpt.Position, pRwy, ApproachType.VisualStraightIn)
            Else
                pPref_FINALAppr = CreateVFRApproach(Nothing, pRwy, ApproachType.VisualStraightIn)
            End If
        End If

        Return pPref_FINALAppr

    End Function

    ''' <summary>
    ''' Find equivalent approach. 
    ''' </summary>
    ''' <param name="Rwy">New runway</param>
    ''' <param name="OldAppr">Old approach (on former runway)</param>
    ''' <remarks>If equivalent approach not found then default approach as returned by "GetPreferredFINALAppr"</remarks>
    Public Function GetEquivalentApproachPlan(ByVal Rwy As Runway,
                                              ByVal OldAppr As ApproachPlan,
                                              ByVal LastRteWpt As FPWpt) As ApproachPlan

        ' Matched on approach type among the enabled approaches; the first in list order wins.
        Dim pFirstGuess = (From fa In Rwy.FINALApproaches
                           Where fa.ApprType = OldAppr.ApproachType And
                                 fa.Disabled = False
                           Select fa).FirstOrDefault

        If pFirstGuess Is Nothing Then
            pFirstGuess = GetPreferredFINALAppr(Rwy.Name, LastRteWpt)
        End If

        If pFirstGuess Is Nothing Then
            Return Nothing
        End If

        If pFirstGuess.InitialFix Is Nothing Then pFirstGuess.SetActiveApproachRoute(DirectCast(Nothing, APPRTransition))

        ' Try to find a transition on the new approach equivalent of the former one
        Dim pTrans As APPRTransition = Nothing

        ' 1rst try:  We select the approach transition whose exit fix is the last enroute point
        If LastRteWpt IsNot Nothing Then
            ' The exit fix is compared with the last enroute waypoint's ICAO identifier.
            pTrans = (From T In pFirstGuess.Transitions
                      Where T.ExitFix = LastRteWpt.Pt.ICAO
                      Select T).FirstOrDefault
        ElseIf OldAppr.ApproachTransition IsNot Nothing Then       ' No last route point: we copy the old approach style
            ' The old transition is matched by name only when there is no last route waypoint.
            pTrans = (From T In pFirstGuess.Transitions
                      Where T.Name = OldAppr.ApproachTransition.Name
                      Select T).FirstOrDefault
        End If

        If pTrans IsNot Nothing Then                                    ' We found an ideal transition 
            pFirstGuess.ActiveAPPRTransition = pTrans
        Else
            ' When no equivalent found, then default transition
            If LastRteWpt Is Nothing Then
                ' The last enroute waypoint comes from the global ATC flight plan, so the default
                ' transition still has a reference point.
                LastRteWpt = GetLastRouteEnrouteWpt(modP2ADataGlobal.gATCFlightPlan, True)
            End If
            AddRecommendedApprTransition(pFirstGuess, LastRteWpt)
        End If

        Return New ApproachPlan(pFirstGuess)

    End Function

    Public Function GetRecommendedApproachPlan(ByVal FP As FltPlan,
                                               ByVal RWYName As String,
                                               ByVal UseRecommendedSTAR As Boolean) As ApproachPlan

        ' Unlike GetPreferredFINALAppr, this always recomputes the preferred type for this runway
        ' and overwrites the value cached in PreferredApprType.
        Call SetPreferredApprType(RWYName)

        If Not String.IsNullOrEmpty(PreferredApprType) Then
            Return GetRecommendedApproachPlan(RWYName, PreferredApprType, FP, UseRecommendedSTAR)
        End If

        ' Nothing when no preferred approach type could be set for the runway.
        Return Nothing

    End Function

End Class
