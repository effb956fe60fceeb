Imports System.Xml.Serialization

''' <summary>
''' More of the approach plan: other names of its type, airport and length, the length still to
''' fly from the aircraft, and the check that skips approach fixes the aircraft is already past.
''' </summary>
Partial Public Class ApproachPlan

    <XmlIgnore>
    Public ReadOnly Property ApproachType As ApproachType
        Get
            Return Type
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property ArrivalAirport As Airport
        Get
            Return Airport
        End Get
    End Property

    ''' <summary>
    ''' Length of the approach in NM.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property Distance As Single
        Get
            Return TotalDistance
        End Get
    End Property

    ''' <summary>
    ''' NM from the aircraft to the first approach fix plus the approach's length (the approach's
    ''' length alone without an aircraft position).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property PlanLenFromAcftToRW As Single
        Get
            Dim len As Single = TotalDistance
            If gAcft IsNot Nothing AndAlso gAcft.Position IsNot Nothing AndAlso Not gAcft.Position.IsEmpty AndAlso
               ActiveWaypoints IsNot Nothing AndAlso ActiveWaypoints.Count > 0 AndAlso ActiveWaypoints(0).Position IsNot Nothing Then
                len += gAcft.Position.DistanceTo(ActiveWaypoints(0).Position)
            End If
            Return len
        End Get
    End Property

    ''' <summary>
    ''' When the aircraft joins the approach part way (nearer the runway than some fixes, as when it
    ''' is vectored to intercept the final course), the fixes farther from the runway than the
    ''' aircraft are marked passed so guidance starts at the next fix ahead.
    ''' </summary>
    Public Sub CheckForInterceptCourseSegment(ByVal Acft As Object)
        If Acft Is Nothing OrElse ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count < 2 Then Exit Sub
        Dim acftPos As GeoPoint = TryCast(Acft.Position, GeoPoint)
        If acftPos Is Nothing OrElse acftPos.IsEmpty Then Exit Sub
        Dim rwyPos As GeoPoint = ActiveWaypoints.Last.Position
        If rwyPos Is Nothing OrElse rwyPos.IsEmpty Then Exit Sub
        Dim acftToRwy As Single = acftPos.DistanceTo(rwyPos)
        ' Half a mile of margin so a fix the aircraft is just reaching stays ahead.
        For i As Integer = 0 To ActiveWaypoints.Count - 2
            Dim w = ActiveWaypoints(i)
            If w.Position Is Nothing OrElse w.Position.IsEmpty Then Continue For
            If w.Position.DistanceTo(rwyPos) > acftToRwy + 0.5 Then w.Passed = True
        Next
    End Sub

End Class

''' <summary>
''' The approach's intercept angles (a second piece, kept apart from the members above).
''' </summary>
Partial Public Class ApproachPlan

    ''' <summary>
    ''' Turn in degrees (-180 to +180) from the course Pos to the first approach fix onto the
    ''' approach's first leg; 0 when the approach has fewer than two positioned fixes. This is
    ''' the default property: plan(pos).
    ''' </summary>
    <XmlIgnore>
    Default Public ReadOnly Property InterceptAngle(ByVal Pos As GeoPoint) As Single
        Get
            If Pos Is Nothing OrElse Pos.IsEmpty OrElse ActiveWaypoints Is Nothing Then Return 0
            Dim fixes = ActiveWaypoints.Where(Function(w) w.Position IsNot Nothing AndAlso Not w.Position.IsEmpty).ToList
            If fixes.Count < 2 Then Return 0
            Dim inbound = Geo.GetTrueCourseDegrees(Pos, fixes(0).Position)
            Dim firstLeg = Geo.GetTrueCourseDegrees(fixes(0).Position, fixes(1).Position)
            Return CSng(Geo.GetTurnDeltaDegrees(inbound, firstLeg))
        End Get
    End Property

    ''' <summary>
    ''' The intercept angle (see above) from the plan's last en-route waypoint.
    ''' </summary>
    <XmlIgnore>
    Default Public ReadOnly Property InterceptAngle(ByVal FP As FltPlan) As Single
        Get
            If FP Is Nothing OrElse FP.ActiveRouteWpts Is Nothing OrElse FP.ActiveRouteWpts.Count = 0 Then Return 0
            Return InterceptAngle(FP.ActiveRouteWpts.Last.Position)
        End Get
    End Property

End Class
