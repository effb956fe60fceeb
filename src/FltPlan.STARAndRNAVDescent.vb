' Fills in target altitudes of unrestricted waypoints so the descent is spread evenly between
' restricted ones, for the active STAR and for the final part of an active GPS or RNAV approach.
' Both routines overwrite TargetAltitude in the plan's ActiveWaypoints in place. The STAR pass
' shares each altitude drop by distance flown, and the approach pass shares it by time flown.
Imports System.ServiceModel
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class FltPlan

#Region "CALCULATIONS"


    ''' <summary>
    ''' Each segment runs from an entry-point or anywhere waypoint to the next restricted waypoint
    ''' or the end of the list; segments that climb or stay level are left unchanged.
    ''' </summary>
    Private Sub CalcSTARDescent()
        If ActiveSTARPlan IsNot Nothing Then
            Dim allSTARwyt As List(Of FPWpt) = ActiveSTARPlan.ActiveWaypoints
            Dim entrypoundany As Integer = allSTARwyt.FindIndex(Function(w As FPWpt) w.WptType = FPWpt.enuWptType.entrypoint OrElse w.WptType = FPWpt.enuWptType.anywhere)
            If entrypoundany > -1 Then
                Dim curEntryPoundIdx As Integer = entrypoundany
                While curEntryPoundIdx > -1 AndAlso curEntryPoundIdx < allSTARwyt.Count
                    ' The segment starts from the altitude of the waypoint before the entry, or
                    ' from the entry's own altitude when it is at index 0.
                    Dim prevAlt As Integer = 0
                    Dim curTrkD As Single = allSTARwyt(curEntryPoundIdx).TrackDistance
                    If curEntryPoundIdx > 0 Then
                        prevAlt = allSTARwyt(curEntryPoundIdx - 1).TargetAltitude
                    Else
                        prevAlt = allSTARwyt(curEntryPoundIdx).TargetAltitude
                    End If
                    Dim nextRestriction As Integer = curEntryPoundIdx
                    ' Stops at the first restricted waypoint, which may be the entry itself, or at
                    ' the last waypoint; curTrkD then spans from before the entry to that stop.
                    While nextRestriction < allSTARwyt.Count - 1 AndAlso
                       {AltitudeConstraint.NoRestriction, AltitudeConstraint.UserSet_NoRest}.Contains(allSTARwyt(nextRestriction).AltitudeConstraint)
                        nextRestriction += 1
                        curTrkD += allSTARwyt(nextRestriction).TrackDistance
                    End While
                    Dim nextAlt As Integer = allSTARwyt(nextRestriction).TargetAltitude
                    Dim deltaAlt As Integer = prevAlt - nextAlt

                    If deltaAlt > 0 Then
                        ' Example: 10000 down to 6000 over 40 gives 100 per unit, so a waypoint
                        ' with TrackDistance 12 after one at 10000 gets 8800. Rounding carries
                        ' forward because each step uses the previous result.
                        Dim rate As Single = deltaAlt / curTrkD
                        For iwpt As Integer = Math.Max(1, curEntryPoundIdx) To nextRestriction - 1
                            allSTARwyt(iwpt).TargetAltitude = CInt(Math.Round((allSTARwyt(iwpt - 1).TargetAltitude - rate * allSTARwyt(iwpt).TrackDistance) / 100, 0) * 100)
                        Next
                    End If
                    entrypoundany = allSTARwyt.FindIndex(Math.Max(nextRestriction, curEntryPoundIdx + 1), Function(w As FPWpt) w.WptType = FPWpt.enuWptType.entrypoint OrElse w.WptType = FPWpt.enuWptType.anywhere) 'careful as this is the end of the area we've just processed, so we must not miss first points in second loop (solved by setting the startIndex)
                    curEntryPoundIdx = entrypoundany
                End While
            End If

        End If
    End Sub

    ''' <summary>
    ''' Calc descent according to fpa if FAS - this could be improved but if rnav plan is active it's better not to bother
    ''' </summary>
    Public Sub CalcRNAVApproachDescent()
        If ActiveApproachPlan IsNot Nothing AndAlso
           {ApproachType.GPS, ApproachType.RNAV}.Contains(ActiveApproachPlan.Type) Then 'only for RNAV
            Dim allapproachwyt As List(Of FPWpt) = ActiveApproachPlan.ActiveWaypoints
            Dim firstFAwp As FPWpt = ActiveApproachPlan.FinalApproachRoute.FirstOrDefault
            ' If the first waypoint of the final approach route is not in the active list, nothing
            ' changes.
            Dim lastFAwptIdx As Integer = If(firstFAwp Is Nothing, -1, allapproachwyt.LastIndexOf(firstFAwp))
            If lastFAwptIdx > -1 Then
                Dim curWptIdx As Integer = allapproachwyt.Count - 2
                Dim dist As Single = allapproachwyt.Last.TrackDistance
                Dim ete As TimeSpan = allapproachwyt.Last.TrackETE
                ' Walks back from the second-last waypoint over unrestricted ones. The waypoint
                ' where it stops is the anchor, and ete sums the legs after it.
                While curWptIdx > lastFAwptIdx AndAlso {AltitudeConstraint.NoRestriction, AltitudeConstraint.UserSet_NoRest}.Contains(allapproachwyt(curWptIdx).AltitudeConstraint)
                    If allapproachwyt(curWptIdx).TrackDistance = Single.MaxValue OrElse Single.IsInfinity(allapproachwyt(curWptIdx).TrackDistance) Then
                        allapproachwyt(curWptIdx).TrackDistance = allapproachwyt(curWptIdx - 1).Position(allapproachwyt(curWptIdx).Position)
                    End If
                    ' Distance over TargetSpeed gives hours, so 5 at 150 gives 120 seconds.
                    allapproachwyt(curWptIdx).TrackETE = New TimeSpan(0, 0, CInt(allapproachwyt(curWptIdx).TrackDistance / allapproachwyt(curWptIdx).TargetSpeed * 3600))
                    dist += allapproachwyt(curWptIdx).TrackDistance
                    ete += allapproachwyt(curWptIdx).TrackETE
                    curWptIdx -= 1
                End While
                ' Example: an anchor at 3000 ft, a last waypoint at 1000 ft and 4 minutes in total
                ' give 500 ft per minute.
                Dim fpa As Double = (allapproachwyt(curWptIdx).TargetAltitude - allapproachwyt.Last.TargetAltitude) / ete.TotalMinutes 'we change here from Feet/nm to feet/min
                For iwpt As Integer = curWptIdx + 1 To allapproachwyt.Count - 2
                    Dim delta As Double = fpa * allapproachwyt(iwpt).TrackETE.TotalMinutes
                    ' A 2-minute leg after a waypoint at 3000 gives 2000, rounded to 50 ft.
                    allapproachwyt(iwpt).TargetAltitude = CInt(Math.Round((allapproachwyt(iwpt - 1).TargetAltitude - delta) / 50, 0) * 50)
                Next
            End If
        End If
    End Sub

#End Region

End Class
