''' <summary>
''' More of Geo: range tests and distances in other units, the signed turn between two courses,
''' and the nearest leg of a list.
''' </summary>
Partial Public Class Geo

    ''' <summary>
    ''' True when Pos lies within RangeNM of Center (inclusive).
    ''' </summary>
    Public Shared Function IsPointWithin(ByVal Pos As GeoPoint, ByVal Center As GeoPoint, ByVal RangeNM As Double) As Boolean
        If Pos Is Nothing OrElse Center Is Nothing OrElse Pos.IsEmpty OrElse Center.IsEmpty Then Return False
        Return GetDistanceNM(Pos, Center) <= RangeNM
    End Function

    ''' <summary>
    ''' Distance in metres (Double.MaxValue when a point is missing).
    ''' </summary>
    Public Shared Function GeoDistanceMeters(ByVal FromPt As GeoPoint, ByVal ToPt As GeoPoint) As Double
        Dim nm = GetDistanceNM(FromPt, ToPt)
        If nm = Double.MaxValue Then Return Double.MaxValue
        Return nm * 1852.0
    End Function

    ''' <summary>
    ''' Distance in feet (Double.MaxValue when a point is missing).
    ''' </summary>
    Public Shared Function DistanceFeet(ByVal FromPt As GeoPoint, ByVal ToPt As GeoPoint) As Double
        Dim nm = GetDistanceNM(FromPt, ToPt)
        If nm = Double.MaxValue Then Return Double.MaxValue
        Return nm * 6076.12
    End Function

    ''' <summary>
    ''' Turn from course FromDeg to course ToDeg, -180 to +180 (positive to the right).
    ''' </summary>
    Public Shared Function GetTurnDeltaDegrees(ByVal FromDeg As Double, ByVal ToDeg As Double) As Double
        Dim d = (ToDeg - FromDeg) Mod 360
        If d > 180 Then d -= 360
        If d < -180 Then d += 360
        Return d
    End Function

    ''' <summary>
    ''' Position of the leg of Legs nearest to Pos (Nothing when none has a position).
    ''' </summary>
    Public Shared Function FindNearest(ByVal Pos As GeoPoint, ByVal Legs As IEnumerable(Of TERP_Leg)) As GeoPoint
        If Pos Is Nothing OrElse Legs Is Nothing Then Return Nothing
        Dim nearest = Legs.Where(Function(l) l.Position IsNot Nothing AndAlso Not l.Position.IsEmpty).
            OrderBy(Function(l) GetDistanceNM(Pos, l.Position)).FirstOrDefault
        If nearest Is Nothing Then Return Nothing
        Return nearest.Position
    End Function

End Class
