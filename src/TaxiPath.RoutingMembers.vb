Imports System.Xml.Serialization

''' <summary>
''' Members the airport's taxi routing reads. None of them is stored: they are worked out from the
''' path's points, type and name, so the database model is unchanged.
''' </summary>
Partial Public Class TaxiPath

    ''' <summary>
    ''' A hold path: the airport's hold paths carry "HLDPATH" in their name (see Airport.GetHoldPts).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property HoldShort As Boolean
        Get
            Return Not String.IsNullOrEmpty(Name) AndAlso Name.ToUpper.Contains("HLDPATH")
        End Get
    End Property

    ''' <summary>
    ''' A path that is not itself a runway but shares a point with a runway path.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property IsRunwayExit As Boolean
        Get
            If Type = TaxiPathType.Runway OrElse TaxiPoints Is Nothing Then Return False
            Return TaxiPoints.Any(Function(pt) pt.TaxiPaths IsNot Nothing AndAlso
                                      pt.TaxiPaths.Any(Function(op) op IsNot Me AndAlso op.Type = TaxiPathType.Runway))
        End Get
    End Property

    ''' <summary>
    ''' Length in nautical miles along the path's points, in their order.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property Length As Single
        Get
            If TaxiPoints Is Nothing OrElse TaxiPoints.Count < 2 Then Return 0
            Dim pts As List(Of TaxiPoint) = TaxiPoints.ToList
            Dim total As Single = 0
            For i As Integer = 1 To pts.Count - 1
                total += pts(i - 1).Position.GetDistance(pts(i).Position)
            Next
            Return total
        End Get
    End Property

    ''' <summary>
    ''' Where the path lies, for distance ordering: its mid point.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property Position As GeoPoint
        Get
            If TaxiPoints Is Nothing OrElse TaxiPoints.Count = 0 Then Return New GeoPoint
            Return MidPoint
        End Get
    End Property

End Class
