''' <summary>
''' Describes a fuel point belonging to an airport, holding a GeoPoint position and its set of Fuel
''' entries. The position is also exposed as a GMap.NET PointLatLng cached in coord. The cache is
''' built on the first read or the first coordinate set. After that, the setters write to Position
''' and then patch the cache.
''' </summary>
Public Class FuelPoint

    'Identification
    Public Property Id As Integer

    'Main attributes
    Public Property UserModified As Boolean?

    'Relations
    Public Property Airport_Id As Integer
    Public Property Position As New GeoPoint
    Public Overridable Property Fuels As ICollection(Of Fuel) = New HashSet(Of Fuel)
    Public Overridable Property Airport As Airport

    'Derived properties
    Private coord As Object

    Public ReadOnly Property PositionLatLon As GMap.NET.PointLatLng
        Get
            ' Once coord is cached, later direct edits to Position are not reflected here.
            If coord Is Nothing Then
                If Position Is Nothing Then Return Nothing
                With Position
                    coord = New GMap.NET.PointLatLng(.Latitude.Value, .Longitude.Value)
                End With
            End If
            Return coord
        End Get
    End Property

    Public Property Position_Longitude As Double
        Get
            If Position Is Nothing OrElse Not Position.Longitude.HasValue Then
                Return 0
            End If
            Return Position.Longitude.Value
        End Get
        Set(ByVal value As Double)
            ' CSng narrows the value, so the getter may return a slightly rounded number while
            ' coord keeps the full Double.
            Position.Longitude = CSng(value)
            ' A coord created here is never rebuilt from Position; its latitude is taken from
            ' Position, or 0 until set.
            If coord Is Nothing Then coord = New GMap.NET.PointLatLng(If(Position.Latitude.HasValue, CDbl(Position.Latitude.Value), 0.0), value)
            If coord IsNot Nothing Then coord.Lng = value
        End Set
    End Property

    Public Property Position_Latitude As Double
        Get
            If Position Is Nothing OrElse Not Position.Latitude.HasValue Then
                Return 0
            End If
            Return Position.Latitude.Value
        End Get
        Set(ByVal value As Double)
            Position.Latitude = CSng(value)
            ' Setting latitude 48.5 before any longitude caches (48.5, 0), because
            ' Position_Longitude yields 0 when unset.
            If coord Is Nothing Then coord = New GMap.NET.PointLatLng(value, Position_Longitude)
            If coord IsNot Nothing Then coord.Lat = value
        End Set
    End Property

End Class
