''' <summary>
''' Describes an airport's helipad: surface, size and heading, plus a position held as a GeoPoint
''' with a cached GMap PointLatLng. The coordinate setters update the GeoPoint and the cache
''' together. DistanceTo, the default property, measures from this position to another point, and
''' WithinRange compares that distance with a limit.
''' </summary>
Public Class Helipad
    Property Id As Integer
    Property SurfaceType As SurfaceType?
    Property Elevation As Single?
    Property Length As Single?
    Property WIdth As Single?
    Property Heading As Single?
    Property UserModified As Boolean?
    Property Airport_Id As Integer
    Public Property Position As New GeoPoint
    Public Overridable Property Airport As Airport

    Private _PositionLatLon
    Public ReadOnly Property PositionLatLon As GMap.NET.PointLatLng
        Get
            If _PositionLatLon Is Nothing Then
                If Position Is Nothing Then Return New GMap.NET.PointLatLng
                _PositionLatLon = New GMap.NET.PointLatLng(Position.Latitude, Position.Longitude)
            End If
            Return _PositionLatLon
        End Get
    End Property

    Public Property Position_Longitude As Double
        Get
            If Position Is Nothing Then Return 0
            If Position.Longitude Is Nothing Then Return 0
            Return Position.Longitude
        End Get
        Set(value As Double)
            Position.Longitude = value
            ' When no cache exists yet, it is built from the current latitude and the new
            ' longitude, and the next line then sets the longitude on it.
            If _PositionLatLon Is Nothing Then _PositionLatLon = New GMap.NET.PointLatLng(Position_Latitude, value)
            If _PositionLatLon IsNot Nothing Then _PositionLatLon.Lng = value
        End Set
    End Property

    Public Property Position_Latitude As Double
        Get
            If Position Is Nothing Then Return 0
            If Position.Latitude Is Nothing Then Return 0
            Return Position.Latitude
        End Get
        Set(value As Double)
            Position.Latitude = value
            If _PositionLatLon Is Nothing Then _PositionLatLon = New GMap.NET.PointLatLng(value, Position_Longitude)
            If _PositionLatLon IsNot Nothing Then _PositionLatLon.Lat = value
        End Set
    End Property

    Default Public ReadOnly Property DistanceTo(ByVal Pos As P2A2021.GeoPoint) As Single
        Get
            ' A missing coordinate on either point yields Single.MaxValue instead of a distance,
            ' so such pairs sort after every measured one.
            If Position Is Nothing OrElse Position.Latitude Is Nothing OrElse Position.Longitude Is Nothing OrElse Pos Is Nothing OrElse Pos.Latitude Is Nothing OrElse Pos.Longitude Is Nothing Then DistanceTo = Single.MaxValue : Exit Property
            DistanceTo = Geo.GetDistanceNM(Position, Pos)
        End Get
    End Property
    ReadOnly Property WithinRange(pos As GeoPoint, Range As Single) As Boolean
        Get
            ' With a missing coordinate the distance is Single.MaxValue, so this is False for any
            ' Range below that value.
            Return Me.DistanceTo(pos) <= Range
        End Get

    End Property

End Class
