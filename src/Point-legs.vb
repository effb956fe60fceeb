' Plain data classes for air traffic controllers, airspace boundary points and DME stations, whose
' nullable coordinate columns are turned into point objects on demand. BoundaryPoint builds and
' caches a GeoPoint from its latitude and longitude columns, and DistanceTo uses it to measure
' nautical miles to another point. DME holds a GeoPoint plus a lazily built map point, and its
' Double latitude and longitude setters write to both.
Imports GlobalMapperControl

Public Class SerializableATCController
    Public Property Id As Integer
    Public Property Airport_Id As Integer?
    Public Property Frequency As Single?
    Public Property Name As String
    Public Property Type As ATCControllerType
    Public Property Position As GeoPoint
End Class

' ####################################################################################################
' Boundary point and legs
' ####################################################################################################
Public Class BoundaryPoint
    Public Property Id As Integer
    Public Property Position_Latitude As Single?
    Public Property Position_Longitude As Single?
    Public Property BoundaryVia As Integer?
    Public Property CenterPosition_Latitude As Single?
    Public Property CenterPosition_Longitude As Single?
    Public Property ArcDistance As Single?
    Public Property ArcBearing As Single?

    Public Property AirspaceId As Integer?
    Public Property UserModified As Boolean?

    Public Overridable Property Airspace As Airspace
    Public ReadOnly Property Position As GeoPoint
        Get
            ' The cache is rebuilt only when it is missing or empty, so column changes made after
            ' the first read are not seen while a non-empty point is cached.
            If _pos Is Nothing OrElse _pos.IsEmpty Then
                If Me.Position_Latitude.HasValue AndAlso Me.Position_Longitude.HasValue Then
                    _pos = New GeoPoint(Me.Position_Latitude.Value, Me.Position_Longitude.Value)
                Else
                    ' If either coordinate is missing, Position is Nothing, so callers must check
                    ' for it, as DistanceTo does.
                    _pos = Nothing
                End If
                Return _pos
            End If
            Return _pos

        End Get
    End Property
    Private _pos As GeoPoint

    Public ReadOnly Property DistanceTo(Pos As GeoPoint) As Single
        Get
            ' Missing positions give Single.MaxValue, which compares as farther than any real
            ' distance.
            If Position Is Nothing OrElse Pos Is Nothing OrElse Pos.IsEmpty Then Return Single.MaxValue
            Return Geo.GetDistanceNM(Position, Pos)
        End Get
    End Property

End Class

Public Class DME
    Public Property Id As Integer
    Public Property Elevation As Single?
    Public Property Range As Single?
    Public Property UserModified As Boolean?
    Public Property ILS_Id As Integer?
    Public Property VOR_Id As Integer?
    Public Property Frequency As Single?
    ''' <summary>
    ''' Created up front so the setters below can write into it without a null check.
    ''' </summary>
    Public Property Position As New GeoPoint
    Public Overridable Property ILS As ILS
    Public Overridable Property VOR As VOR

    ' caller used for Map DME display
    Public ReadOnly Property PositionLatLon As GMap.NET.PointLatLng
        Get
            ' Once built, the map point is not rebuilt from Position; only the setters below
            ' change it.
            If _pll Is Nothing Then
                If Position Is Nothing Then Return Nothing
                _pll = New GMap.NET.PointLatLng(Position.Latitude.Value, Position.Longitude.Value)
            End If
            Return CType(_pll, GMap.NET.PointLatLng)
        End Get
    End Property
    Private _pll As Object

    ' Setter for working with Context that do not suppotr user type as value set
    Public Property Position_Longitude As Double
        Get
            If Position Is Nothing OrElse Not Position.Longitude.HasValue Then
                ' Nothing in a Double property becomes 0.0, so a missing longitude reads as 0.
                Return Nothing
            Else
                Return Position.Longitude
            End If
        End Get
        Set(value As Double)
            Position.Longitude = CType(value, Single)
            ' When the map point is first built here, the latitude comes from its getter, which
            ' gives 0 if it is unset.
            If _pll Is Nothing Then _pll = New GMap.NET.PointLatLng(Position_Latitude, value)
            _pll.Lng = value
        End Set
    End Property
    Public Property Position_Latitude As Double
        Get
            If Position Is Nothing OrElse Not Position.Latitude.HasValue Then
                Return Nothing
            Else
                Return Position.Latitude
            End If
        End Get
        Set(value As Double)
            Position.Latitude = CType(value, Single)
            If _pll Is Nothing Then _pll = New GMap.NET.PointLatLng(value, Position_Longitude)
            _pll.Lat = value
        End Set
    End Property
End Class
