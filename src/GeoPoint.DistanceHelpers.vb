Imports System.Xml.Serialization

''' <summary>
''' More members of GeoPoint: the short names Lat/Long (they read and write Latitude/Longitude,
''' which alone are stored) and the distance helpers under the names callers use. All distances
''' are in nautical miles, worked out by Geo.GetDistanceNM.
''' </summary>
Partial Public Class GeoPoint

    ''' <summary>
    ''' Copy of another point (a missing point gives an empty one).
    ''' </summary>
    Public Sub New(ByVal Pt As GeoPoint)
        If Pt Is Nothing Then Exit Sub
        Latitude = Pt.Latitude
        Longitude = Pt.Longitude
        Altitude = Pt.Altitude
    End Sub

    <XmlIgnore>
    Public Property Lat As Single?
        Get
            Return Latitude
        End Get
        Set(value As Single?)
            Latitude = value
        End Set
    End Property

    <XmlIgnore>
    Public Property [Long] As Single?
        Get
            Return Longitude
        End Get
        Set(value As Single?)
            Longitude = value
        End Set
    End Property

    ''' <summary>
    ''' Height of the point in feet where it is known (0 otherwise). Not saved.
    ''' </summary>
    <XmlIgnore>
    Public Property Altitude As Single

    ''' <summary>
    ''' Distance in NM to Pos; Single.MaxValue when Pos is missing or empty (as DistanceTo).
    ''' </summary>
    Public ReadOnly Property Item(ByVal Pos As GeoPoint) As Single
        Get
            Return DistanceTo(Pos)
        End Get
    End Property

    Public Function Distance(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    ''' <summary>
    ''' Distance in NM to a nav fix (Single.MaxValue when it has no position).
    ''' </summary>
    Public Function Distance(ByVal Fix As NavFix) As Single
        If Fix Is Nothing Then Return Single.MaxValue
        Return DistanceTo(Fix.Position)
    End Function

    ''' <summary>
    ''' Distance in NM to a waypoint, as point(wpt).
    ''' </summary>
    Default Public ReadOnly Property DistanceTo(ByVal Wpt As FPWpt) As Single
        Get
            If Wpt Is Nothing Then Return Single.MaxValue
            Return DistanceTo(Wpt.Position)
        End Get
    End Property
    Public Function DistanceNM(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    Public Function DistanceFrom(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    Public Function DistanceFromNM(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    Public Function DistanceFromInNM(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    Public Function GetDistance(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    Public Function GetDistanceNM(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    Public Function GetDistanceTo(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    Public Function GetDistanceFrom(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function
    ''' <summary>
    ''' The point as a PointF in map order, the longitude in X and the latitude in Y (as the map's
    ''' view rectangles are built); 0,0 for a missing coordinate.
    ''' </summary>
    Public Function ToPointF() As PointF
        Return New PointF(Longitude.GetValueOrDefault(0), Latitude.GetValueOrDefault(0))
    End Function

    Public Function DistanceBetweenNM(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function

    ''' <summary>
    ''' Distance in NM to Pos on the WGS-84 ellipsoid (Vincenty's inverse formula); falls back to
    ''' the great-circle distance when the iteration does not settle (nearly opposite points).
    ''' Single.MaxValue when a point is missing.
    ''' </summary>
    Public Function Vincenty(ByVal Pos As GeoPoint) As Single
        If Pos Is Nothing OrElse Pos.IsEmpty OrElse IsEmpty Then Return Single.MaxValue
        Const a As Double = 6378137.0, f As Double = 1 / 298.257223563
        Dim b As Double = a * (1 - f)
        Dim L = Geo.Deg2Rad(Pos.Longitude.Value - Longitude.Value)
        Dim U1 = Math.Atan((1 - f) * Math.Tan(Geo.Deg2Rad(Latitude.Value)))
        Dim U2 = Math.Atan((1 - f) * Math.Tan(Geo.Deg2Rad(Pos.Latitude.Value)))
        Dim sinU1 = Math.Sin(U1), cosU1 = Math.Cos(U1), sinU2 = Math.Sin(U2), cosU2 = Math.Cos(U2)
        Dim lambda = L, lambdaP As Double
        Dim sinSigma, cosSigma, sigma, cosSqAlpha, cos2SigmaM As Double
        Dim iter As Integer = 0
        Do
            Dim sinLambda = Math.Sin(lambda), cosLambda = Math.Cos(lambda)
            sinSigma = Math.Sqrt((cosU2 * sinLambda) ^ 2 + (cosU1 * sinU2 - sinU1 * cosU2 * cosLambda) ^ 2)
            If sinSigma = 0 Then Return 0
            cosSigma = sinU1 * sinU2 + cosU1 * cosU2 * cosLambda
            sigma = Math.Atan2(sinSigma, cosSigma)
            Dim sinAlpha = cosU1 * cosU2 * sinLambda / sinSigma
            cosSqAlpha = 1 - sinAlpha ^ 2
            cos2SigmaM = If(cosSqAlpha <> 0, cosSigma - 2 * sinU1 * sinU2 / cosSqAlpha, 0)
            Dim C = f / 16 * cosSqAlpha * (4 + f * (4 - 3 * cosSqAlpha))
            lambdaP = lambda
            lambda = L + (1 - C) * f * sinAlpha * (sigma + C * sinSigma * (cos2SigmaM + C * cosSigma * (-1 + 2 * cos2SigmaM ^ 2)))
            iter += 1
        Loop While Math.Abs(lambda - lambdaP) > 0.000000000001 AndAlso iter < 200
        If iter >= 200 Then Return DistanceTo(Pos)
        Dim uSq = cosSqAlpha * (a * a - b * b) / (b * b)
        Dim AA = 1 + uSq / 16384 * (4096 + uSq * (-768 + uSq * (320 - 175 * uSq)))
        Dim BB = uSq / 1024 * (256 + uSq * (-128 + uSq * (74 - 47 * uSq)))
        Dim deltaSigma = BB * sinSigma * (cos2SigmaM + BB / 4 * (cosSigma * (-1 + 2 * cos2SigmaM ^ 2) -
                         BB / 6 * cos2SigmaM * (-3 + 4 * sinSigma ^ 2) * (-3 + 4 * cos2SigmaM ^ 2)))
        Dim metres = b * AA * (sigma - deltaSigma)
        Return CSng(metres / 1852.0)
    End Function

    Public Function GetDistanceBetweenPoints(ByVal Pos As GeoPoint) As Single
        Return DistanceTo(Pos)
    End Function

    ''' <summary>
    ''' Great-circle (haversine) range in NM from this point to Pos.
    ''' </summary>
    Public Function HSphereRangeBetween(ByVal Pos As GeoPoint) As Double
        Return HSphereRangeBetween(Me, Pos)
    End Function

    ''' <summary>
    ''' Great-circle (haversine) range in NM between two points; Double.MaxValue when either is
    ''' missing or empty.
    ''' </summary>
    Public Function HSphereRangeBetween(ByVal FromPos As GeoPoint, ByVal ToPos As GeoPoint) As Double
        If FromPos Is Nothing OrElse ToPos Is Nothing OrElse FromPos.IsEmpty OrElse ToPos.IsEmpty Then Return Double.MaxValue
        Dim lat1 = Geo.Deg2Rad(FromPos.Latitude.Value), lat2 = Geo.Deg2Rad(ToPos.Latitude.Value)
        Dim dLat = lat2 - lat1
        Dim dLon = Geo.Deg2Rad(ToPos.Longitude.Value - FromPos.Longitude.Value)
        Dim h = Math.Sin(dLat / 2) ^ 2 + Math.Cos(lat1) * Math.Cos(lat2) * Math.Sin(dLon / 2) ^ 2
        ' Mean earth radius 3440.065 NM.
        Return 2 * 3440.065 * Math.Asin(Math.Min(1.0, Math.Sqrt(h)))
    End Function

    ''' <summary>
    ''' Marks an intermediate point of a DME arc (set by Geo.GetDMEArcRoute). Not saved.
    ''' </summary>
    <XmlIgnore>
    Public Property IsArc As Boolean

    ''' <summary>
    ''' Two points are equal when both are missing, or both have the same coordinates.
    ''' </summary>
    Public Shared Operator =(ByVal A As GeoPoint, ByVal B As GeoPoint) As Boolean
        If A Is Nothing OrElse B Is Nothing Then Return A Is B
        Return Nullable.Equals(A.Latitude, B.Latitude) AndAlso Nullable.Equals(A.Longitude, B.Longitude)
    End Operator

    Public Shared Operator <>(ByVal A As GeoPoint, ByVal B As GeoPoint) As Boolean
        Return Not (A = B)
    End Operator

End Class
