''' <summary>
''' Flattens a Gate into plain properties, including its airport's ICAO code and its position, for
''' serialization. GeoPoint, defined alongside, stores a nullable latitude and longitude, converts
''' to and from GMap points, and measures distance and bearing through Geo. Init copies the gate's
''' fields, and GeoPoint's default DistanceTo property underlies Near and WithinRange.
''' </summary>
Public Class SerializableGate
    Public Sub New()

    End Sub

    Public Sub New(Gte As Gate)
        Init(Gte)
    End Sub

    Public Property Id As Integer
    Public Property Name As String

    Public Property Type As ParkingAreaType
    Public Property Airport_Id As Integer
    Public Property Airport_ICAO As String
    Public Property Position As New GeoPoint

    ''' <summary>
    ''' Reads Gte.Airport, so the gate's airport must be set; type values above 11 are stored as
    ''' Ramp_GA, and lower ones are copied as they are.
    ''' </summary>
    Public Sub Init(Gte As Gate)
        Id = Gte.Id
        Airport_Id = Gte.Airport_Id
        Airport_ICAO = Gte.Airport.ICAO_Code
        If Gte.Type > 11 Then
            Type = ParkingAreaType.Ramp_GA
        Else
            Type = Gte.Type
        End If
        Name = Gte.Name
        Position = Gte.Position
    End Sub


End Class
<Serializable>
Public Class GeoPoint
    ''' <summary>
    ''' Excluded from XML, so only Latitude and Longitude are written.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Property GMapPoint As GMap.NET.PointLatLng
        Get
            ' Refreshes the cached point from the nullable fields on each read, with a missing
            ' coordinate read as 0.
            If _Latitude Is Nothing Then _PositionLatLon.Lat = 0 Else _PositionLatLon.Lat = _Latitude
            If _Longitude Is Nothing Then _PositionLatLon.Lng = 0 Else _PositionLatLon.Lng = _Longitude
            Return _PositionLatLon
        End Get
        Set(value As GMap.NET.PointLatLng)
            _PositionLatLon = value
            _Latitude = value.Lat
            _Longitude = value.Lng
        End Set
    End Property
    Private _PositionLatLon As New GMap.NET.PointLatLng()
    Public Sub New()

    End Sub

    Public Sub New(ByVal Lat As Single, ByVal Lon As Single)
        Latitude = Lat
        Longitude = Lon
    End Sub
    Public Property Latitude As Single?
    Public Property Longitude As Single?
    Public Function Matches(ByVal obj) As Object
        Try
            If TypeOf obj Is GeoPoint Then
                Return ((Latitude = obj.Latitude) AndAlso (Longitude = obj.Longitude))
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Matches(ByVal obj As Object, ByVal rounding As Integer) As Object
        Try
            If TypeOf obj Is GeoPoint Then
                Return Math.Round(Latitude.Value, rounding) = Math.Round(CType(obj.Latitude, Single), rounding) AndAlso Math.Round(Longitude.Value, rounding) = Math.Round(CType(obj.Longitude, Single), rounding)
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function Near(ByVal Pt As GeoPoint)
        ' Uses the default DistanceTo property; a Nothing or empty Pt gives Single.MaxValue, so it
        ' is never near.
        Return Me(Pt) < 0.1
    End Function
    Public ReadOnly Property IsEmpty As Boolean
        Get
            ' A point that lacks either coordinate, has a NaN coordinate or has a latitude of
            ' exactly 0 counts as empty, whatever its longitude.
            Return ((Latitude Is Nothing Or Longitude Is Nothing) OrElse
                    (Single.IsNaN(Latitude)) OrElse (Single.IsNaN(Longitude)) OrElse
                    (Latitude = 0))
        End Get
    End Property
    Public Sub SetFromGMAPPointLatLon(ByVal PLL As GMap.NET.PointLatLng)
        Latitude = PLL.Lat
        Longitude = PLL.Lng
    End Sub
    Public Function BearingToTrue(ByVal Pt As GeoPoint) As Single
        Return Geo.GetTrueCourseDegrees(Me, Pt)
    End Function
    Public Function BearingToMag(ByVal Pt As GeoPoint, ByVal MagVar As Single)
        Return Geo.GetMagneticCourseDegrees(Me, Pt, MagVar)
    End Function
    Public Function ToDecimalDegreesLat(ShowSign As Boolean) As String
        ' Needs Latitude to have a value. For example, -33.8688 rounds to 33.8688 and, with
        ' ShowSign, becomes S33.8688; zero and positive latitudes get N.
        Dim tAbsLat = Math.Abs(_Latitude.Value)
        ToDecimalDegreesLat = Math.Round(tAbsLat, 5)
        If ShowSign Then
            If _Latitude < 0 Then
                ToDecimalDegreesLat = "S" + ToDecimalDegreesLat
            Else
                ToDecimalDegreesLat = "N" + ToDecimalDegreesLat
            End If
        End If
    End Function
    Default Public ReadOnly Property DistanceTo(ByVal Pos As P2A2021.GeoPoint) As Single
        Get
            If Pos Is Nothing Then DistanceTo = Single.MaxValue : Exit Property
            ' An empty target, as IsEmpty defines it, also gives Single.MaxValue, so a target on
            ' latitude 0 is never measured.
            If Pos.IsEmpty Then DistanceTo = Single.MaxValue : Exit Property
            DistanceTo = Geo.GetDistanceNM(Me, Pos)
        End Get
    End Property
    ReadOnly Property WithinRange(pos As GeoPoint, Range As Single) As Boolean
        Get
            Return Me.DistanceTo(pos) <= Range
        End Get

    End Property

End Class
