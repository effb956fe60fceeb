' Runway-based lookups over the airport's taxi points and its SID and STAR lists, mostly by
' substring matching of runway names. GetHoldPts turns matching taxi points into TaxiHoldPoint
' records for one runway and calls Init(True) first if no taxi points are loaded. The SID and STAR
' properties filter by the runway name, and some fall back to entries marked "ALL RWYS" or "SEE
' NOTES".
Imports System.Math
Partial Public Class Airport

    Public Function GetHoldPts(Rwy As Runway) As List(Of TaxiHoldPoint)
        ' Lazy load: the query below reads TaxiPoints directly, so an empty list is filled first.
        If TaxiPoints.Count = 0 Then Init(True)
        Dim ret As New List(Of TaxiHoldPoint)
        ' A point qualifies on its left or right side: Runways must contain "-LH " and Name must
        ' contain e.g. "09-LH" but not "09-LHDEP" (same for RH). Points without taxi paths are
        ' dropped.
        Dim tPts = (From X In TaxiPoints Where X.Runways IsNot Nothing AndAlso Not String.IsNullOrEmpty(X.Runways) _
                    AndAlso (X.Runways.Contains("-LH ") AndAlso (X.Name.Contains(Rwy.Name & "-LH") AndAlso Not X.Name.Contains(Rwy.Name & "-LHDEP")) OrElse _
                    X.Runways.Contains("-RH ") AndAlso (X.Name.Contains(Rwy.Name & "-RH") AndAlso Not X.Name.Contains(Rwy.Name & "-RHDEP"))) AndAlso X.TaxiPaths.Any()).Select(Function(x) x)
        For Each Pt In tPts
            Dim NewHPt As New TaxiHoldPoint With {.TaxiPt = Pt, .Position = Pt.Position, .Runway = Rwy, .RunwayName = Rwy.Name}
            ' Only the first path whose name contains "HLDPATH" is recorded. If there is none,
            ' TaxiPathName is left unset but the hold point is still added.
            Dim tP = Pt.TaxiPaths.Where(Function(tx) tx.Name.Contains("HLDPATH")).Select(Function(y) y).FirstOrDefault
            If tP IsNot Nothing Then
                NewHPt.TaxiPathName = tP.Name
            End If
            ret.Add(NewHPt)
        Next
        Return ret
    End Function

    Public ReadOnly Property PossibleSIDs(Rwy As Runway) As List(Of SID)
        Get
            Dim sLst = (From X As SID In SIDs Where X.RwyNames.Contains(Rwy.Name) AndAlso X.Active).Select(Function(x) x.Name).ToList
            Return (From Y In SIDs Where sLst.Contains(Y.Name)).Select(Function(z) z).ToList
        End Get
    End Property

    Public ReadOnly Property SIDWaypoints(tSID As SID, RwyName As String) As List(Of TERP_Leg)
        Get
            ' Returns Nothing when no FullSID entry's Name equals RwyName exactly.
            Return (From X In tSID.FullSID Where X.Name = RwyName).FirstOrDefault
        End Get
    End Property

    Public ReadOnly Property PossibleSTARs(Rwy As Runway) As List(Of STAR)
        Get
            ' Same two-step name match as PossibleSIDs. Inactive STARs whose name matches an
            ' active one serving the runway are included.
            Dim llst = (From X As STAR In STARs Where X.RunwaysServed.Contains(Rwy.Name) AndAlso X.Active).Select(Function(x) x.Name).ToList
            Return (From Y In STARs Where llst.Contains(Y.Name)).Select(Function(z) z).ToList
        End Get
    End Property

    Public ReadOnly Property STARWaypoints(tSTAR As STAR) As List(Of TERP_Leg)
        Get
            Return tSTAR.FullSTARTERP_Legs
        End Get
    End Property

    Public ReadOnly Property STARNames(RwyName As String) As List(Of String)
        Get
            ' Unlike PossibleSTARs, there is no Active filter here.
            Return (From X In STARs Where X.RunwaysServed.Contains(RwyName)).Select(Function(x) x.Name).Distinct.ToList
        End Get
    End Property

    Public ReadOnly Property RwySTARs(RwyName As String, Optional CruiseAlt As Integer = 0) As List(Of STAR)
        Get
            Dim ret = (From X In STARs Where X.RunwaysServed.Contains(RwyName)).Select(Function(x) x).Distinct.ToList
            If CruiseAlt > 0 Then
                ' These STARs are the ones removed. With CruiseAlt 10000, a STAR with MAXAlt 8000
                ' is dropped and one with 12000 is kept. CruiseAlt 0 or below skips the filter.
                Dim tLst = (From Y In ret Where Y.MAXAlt <= CruiseAlt).Select(Function(z) z).ToList
                ' Except also removes duplicates from what remains.
                If tLst.Count > 0 Then ret = ret.Except(tLst).ToList
            End If
            Return ret
        End Get

    End Property

    Public ReadOnly Property SIDTransitions(RwyName As String) As List(Of SID)
        Get
            Dim SLst = (From X In SIDs Where X.Active AndAlso X.RunwaysServed.Contains(RwyName)).Select(Function(x) x.Name).Distinct.ToList
            Dim ret = (From Y In SIDs Where SLst.Contains(Y.Name) AndAlso Y.RunwaysServed.Contains(RwyName)).Select(Function(z) z).ToList
            If ret.Count = 0 Then ret = (From Y In SIDs Where SLst.Contains(Y.Name) AndAlso Y.RunwaysServed.Contains("ALL RWYS")).Select(Function(z) z).ToList
            If ret.Count = 0 Then ret = (From Y In SIDs Where SLst.Contains(Y.Name) AndAlso Y.RunwaysServed.Contains("SEE NOTES")).Select(Function(z) z).ToList
            Return ret
        End Get
    End Property

    Public ReadOnly Property SIDTransitionNames(ByVal RwyName As String) As List(Of String)
        Get
            ' Names come only from active SIDs whose RunwaysServed contains RwyName. SubNames are
            ' then collected from all SIDs with those names.
            Dim SLst = (From X In SIDs Where X.Active AndAlso X.RunwaysServed.Contains(RwyName)).Select(Function(x) x.Name).Distinct.ToList
            Dim ret = (From Y In SIDs Where SLst.Contains(Y.Name) AndAlso Y.RunwaysServed.Contains(RwyName)).Select(Function(z) z.SubName).Distinct.ToList
            If ret.Count = 0 Then ret = (From Y In SIDs Where SLst.Contains(Y.Name) AndAlso Y.RunwaysServed.Contains("ALL RWYS")).Select(Function(z) z.SubName).Distinct.ToList
            If ret.Count = 0 Then ret = (From Y In SIDs Where SLst.Contains(Y.Name) AndAlso Y.RunwaysServed.Contains("SEE NOTES")).Select(Function(z) z.SubName).Distinct.ToList
            Return ret
        End Get
    End Property
    Public ReadOnly Property SIDTransitionNames(ByVal SIDName As String, RwyName As String) As List(Of String)
        Get
            ' Looks up by SID name without any Active filter. If no entry names the runway,
            ' entries marked "ALL RWYS" are tried, then "SEE NOTES".
            Dim ret = (From Y In SIDs Where Y.Name = SIDName AndAlso Y.RunwaysServed.Contains(RwyName)).Select(Function(z) z.SubName).Distinct.ToList
            If ret.Count = 0 Then ret = (From Y In SIDs Where Y.Name = SIDName AndAlso Y.RunwaysServed.Contains("ALL RWYS")).Select(Function(z) z.SubName).Distinct.ToList
            If ret.Count = 0 Then ret = (From Y In SIDs Where Y.Name = SIDName AndAlso Y.RunwaysServed.Contains("SEE NOTES")).Select(Function(z) z.SubName).Distinct.ToList
            Return ret
        End Get
    End Property

    Public ReadOnly Property STARTransitionTERP_Legs(STARName As String, RwyName As String) As List(Of TERP_Leg)
        Get
            ' Runway-specific transition leg lists are collected.
            Dim ret = (From X In STARs Where X.RunwaysServed.Contains(RwyName) AndAlso X.Name = STARName).Select(Function(x) x.Transition_TERP_Legs).Distinct.ToList
            Dim tLst = (From Y In STARs Where Y.RunwaysServed.Contains("ALL RWYS") AndAlso Y.Name = STARName).Select(Function(z) z.Transition_TERP_Legs).Distinct.ToList
            ' Unlike the SID lookups, "ALL RWYS" entries are added alongside the runway-specific
            ' ones rather than used only as a fallback.
            ret.AddRange(tLst)
            ' "SEE NOTES" entries are used only when both earlier queries found nothing.
            If ret.Count = 0 Then ret = (From Y In STARs Where Y.RunwaysServed.Contains("SEE NOTES") AndAlso Y.Name = STARName).Select(Function(z) z.Transition_TERP_Legs).Distinct.ToList
            Return ret.Distinct.ToList
        End Get
    End Property

End Class
