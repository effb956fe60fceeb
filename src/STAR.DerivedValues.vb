Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' Values of a STAR segment worked out from its legs and its sibling segments (the segments of
''' the airport with the same STAR name). None is stored.
''' </summary>
Partial Public Class STAR

    <NotMapped>
    Public ReadOnly Property STARName As String
        Get
            Return Name
        End Get
    End Property

    ''' <summary>
    ''' A segment without legs can't be flown.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property Active As Boolean
        Get
            Return TERP_Legs IsNot Nothing AndAlso TERP_Legs.Count > 0
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property ActiveWaypoints As List(Of FPWpt)
        Get
            Return ActiveSTARRoute
        End Get
    End Property

    ''' <summary>
    ''' The segments of this STAR in flying order: en-route transitions, common routes, runway
    ''' transitions.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property Transitions As List(Of ProcedureTransition)
        Get
            Dim segs As New List(Of STAR)
            If Airport IsNot Nothing AndAlso Airport.STARs IsNot Nothing Then
                Dim sibs = Airport.STARs.Where(Function(s) s.Name = Name AndAlso s.STARSegmentType.HasValue).ToList
                segs.AddRange(sibs.Where(Function(s) {P2A2021.STARSegmentType.EnrouteTransition, P2A2021.STARSegmentType.RNAVEnrouteTransition}.Contains(s.STARSegmentType.Value)))
                segs.AddRange(sibs.Where(Function(s) {P2A2021.STARSegmentType.CommonRoute, P2A2021.STARSegmentType.RNAVCommonRoute}.Contains(s.STARSegmentType.Value)))
                segs.AddRange(sibs.Where(Function(s) {P2A2021.STARSegmentType.RunwayTransition, P2A2021.STARSegmentType.RNAVRunwayTransition}.Contains(s.STARSegmentType.Value)))
            End If
            If segs.Count = 0 Then segs.Add(Me)
            Return segs.Select(Function(s) New ProcedureTransition With {
                .Name = s.TransitionName,
                .Legs = If(s.TERP_Legs Is Nothing, New List(Of TERP_Leg), s.TERP_Legs.OrderBy(Function(l) l.Id).ToList)}).ToList
        End Get
    End Property

    ''' <summary>
    ''' Runways this STAR serves: the names of its runway transitions ("ALL RWYS" when it has a
    ''' common route for every runway), with and without the "RW" prefix.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property RunwaysServed As List(Of String)
        Get
            Dim ret As New List(Of String)
            If Airport Is Nothing OrElse Airport.STARs Is Nothing Then Return ret
            For Each s In Airport.STARs.Where(Function(x) x.Name = Name AndAlso x.STARSegmentType.HasValue)
                Select Case s.STARSegmentType.Value
                    Case P2A2021.STARSegmentType.RunwayTransition, P2A2021.STARSegmentType.RNAVRunwayTransition
                        If Not String.IsNullOrEmpty(s.TransitionName) Then
                            ret.Add(s.TransitionName)
                            If s.TransitionName.StartsWith("RW") Then ret.Add(s.TransitionName.Substring(2))
                        End If
                    Case P2A2021.STARSegmentType.CommonRoute, P2A2021.STARSegmentType.RNAVCommonRoute
                        If String.IsNullOrEmpty(s.TransitionName) OrElse s.TransitionName = "ALL" Then ret.Add("ALL RWYS")
                End Select
            Next
            ' A STAR with no runway transitions serves every runway of the airport by name too, so
            ' the per-runway lists (Airport.STARNames, RwySTARs) find it.
            If ret.Count = 1 AndAlso ret(0) = "ALL RWYS" AndAlso Airport.Runways IsNot Nothing Then ret.AddRange(Airport.Runways.Select(Function(r) r.Name))
            Return ret.Distinct.ToList
        End Get
    End Property

    ''' <summary>
    ''' The first leg of this segment (where the transition starts).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property Transition_TERP_Legs As TERP_Leg
        Get
            Return TransitionWaypoint
        End Get
    End Property

    ''' <summary>
    ''' Identifiers of every fix of the full STAR (all its segments).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property STARIntersectionNames As List(Of String)
        Get
            Return Transitions.SelectMany(Function(t) t.Legs).Where(Function(l) Not String.IsNullOrEmpty(l.Identifier)).
                Select(Function(l) l.Identifier).Distinct.ToList
        End Get
    End Property

    ''' <summary>
    ''' The fix where this segment ends.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property ExitFIXName As String
        Get
            If ApproachWaypoint Is Nothing Then Return ""
            Return ApproachWaypoint.Identifier
        End Get
    End Property

    ''' <summary>
    ''' Rank of the STAR among those through the same fix: its length in NM (shortest first).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property FlybyPosition As Single
        Get
            Return TotalDistance
        End Get
    End Property

    ''' <summary>
    ''' Magnetic course of the first leg: the leg's published course, else the course from the
    ''' first fix to the second.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property FirstAzimuthAngle As Single
        Get
            If TERP_Legs Is Nothing OrElse TERP_Legs.Count = 0 Then Return 0
            Dim legs = TERP_Legs.OrderBy(Function(l) l.Id).ToList
            If legs(0).MagCourse.HasValue Then Return CSng(legs(0).MagCourse.Value)
            Dim withPos = legs.Where(Function(l) l.Position IsNot Nothing).ToList
            If withPos.Count < 2 Then Return 0
            Dim mv As Single = 0
            If Airport IsNot Nothing AndAlso Airport.MagVar.HasValue Then mv = Airport.MagVar.Value
            Return CSng(Geo.GetMagneticCourseDegrees(withPos(0).Position, withPos(1).Position, mv))
        End Get
    End Property

    ''' <summary>
    ''' Highest altitude limit on the STAR's legs (0 when it has none).
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property HighAltitude As Integer
        Get
            If TERP_Legs Is Nothing Then Return 0
            Dim alts = TERP_Legs.Where(Function(l) l.AltitudeConstraint.HasValue AndAlso l.AltitudeConstraint.Value > 0 AndAlso l.FirstAltitude.HasValue).
                Select(Function(l) Math.Max(l.FirstAltitude.Value, If(l.SecondAltitude, 0))).ToList
            If alts.Count = 0 Then Return 0
            Return alts.Max
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property MAXAlt As Integer
        Get
            Return HighAltitude
        End Get
    End Property

    ''' <summary>
    ''' At-or-above (and at) altitude limits on the legs, as STARPlan gives them.
    ''' </summary>
    <NotMapped>
    Public ReadOnly Property AtOrAboveAltitudeConstraints As List(Of Integer)
        Get
            Dim lst As New List(Of Integer)
            If TERP_Legs IsNot Nothing Then
                lst = TERP_Legs.Where(Function(l) l.AltitudeConstraint.HasValue AndAlso l.FirstAltitude.HasValue AndAlso
                    {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude}.Contains(CType(l.AltitudeConstraint.Value, AltitudeConstraint))).
                    Select(Function(l) l.FirstAltitude.Value).ToList
            End If
            Return lst
        End Get
    End Property

    <NotMapped>
    Public ReadOnly Property RecommendedSIDSTARname As String
        Get
            Return Name
        End Get
    End Property

    ''' <summary>
    ''' True when Ident is one of the fixes of this STAR.
    ''' </summary>
    Public Function IsTransitionIntersectionAInAirlineStarNameB(ByVal Ident As String) As Boolean
        If String.IsNullOrEmpty(Ident) Then Return False
        Return STARIntersectionNames.Contains(Ident)
    End Function

    ''' <summary>
    ''' True when the STAR leads into the approach: its last fix is one of the approach's fixes.
    ''' </summary>
    Public Function IsSTARTheNewRunway(ByVal Appr As FlightProcedure) As Boolean
        If Appr Is Nothing OrElse Appr.TERP_Legs Is Nothing OrElse String.IsNullOrEmpty(ExitFIXName) Then Return False
        Return Appr.TERP_Legs.Any(Function(l) l.Identifier = ExitFIXName)
    End Function

End Class
