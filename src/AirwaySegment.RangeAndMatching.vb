''' <summary>What the airway look-ups read from a segment and an airway.</summary>
Partial Public Class AirwaySegment
    Public ReadOnly Property AirwayType As AirwayType?
        Get
            Return Type
        End Get
    End Property

    ''' <summary>True when either end, or the nearest point of the segment, is within RangeNM of Pos.</summary>
    Public Function IsPartiallyWithinRange(Pos As GeoPoint, RangeNM As Integer) As Boolean
        If Pos Is Nothing OrElse Pos.IsEmpty Then Return False
        Dim p1 = Fix1_Position, p2 = Fix2_Position
        If p1 Is Nothing OrElse p2 Is Nothing OrElse p1.IsEmpty OrElse p2.IsEmpty Then Return False
        If Geo.GetDistanceNM(p1, Pos) <= RangeNM OrElse Geo.GetDistanceNM(p2, Pos) <= RangeNM Then Return True
        Dim along = Geo.GetDistanceAlongTrackNM(p1.Latitude, p1.Longitude, p2.Latitude, p2.Longitude, Pos.Latitude, Pos.Longitude)
        If along < 0 OrElse along > Geo.GetDistanceNM(p1, p2) Then Return False
        Return Math.Abs(Geo.GetDistanceOffCourseNM(p1, p2, Pos)) <= RangeNM
    End Function

    ''' <summary>True when the segment belongs to the named airway and starts or ends at Fix.</summary>
    Public Function MatchesAirwayAndFixes(AwyName As String, Fix As NavFix) As Boolean
        If Fix Is Nothing OrElse Airway Is Nothing OrElse Airway.Identifier <> AwyName Then Return False
        If NavFix1_Id.HasValue AndAlso NavFix1_Id = Fix.Id OrElse NavFix2_Id.HasValue AndAlso NavFix2_Id = Fix.Id Then Return True
        Return Fix1Identifier = Fix.Identifier OrElse Fix2Identifier = Fix.Identifier
    End Function
End Class

Partial Public Class Airway
    ''' <summary>The type of the airway's segments (the first segment's).</summary>
    Public ReadOnly Property AirwayType As AirwayType?
        Get
            If AirwaySegments Is Nothing Then Return Nothing
            Return AirwaySegments.Select(Function(s) s.Type).FirstOrDefault
        End Get
    End Property
End Class
