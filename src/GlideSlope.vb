''' <summary>
''' Holds a glide slope's elevation, range, pitch and link to its ILS, plus a position kept both as
''' a GeoPoint and as a lazily built GMap PointLatLng. Position_Latitude and Position_Longitude read
''' zero for a missing coordinate and write through to both forms.
''' </summary>
Public Class GlideSlope
    Property Id As Integer
    Property Elevation As Single?
    Property Range As Single?
    Property Pitch As Single?
    Property UserModified As Boolean?
    Property ILS_Id As Integer?
    Public Property Position As New GeoPoint

    Public Overridable Property ILS As ILS

    ''' <summary>
    ''' Untyped cache of the map point; it stays Nothing until PositionLatLon or a coordinate setter
    ''' first builds it.
    ''' </summary>
    Private _PositionLatLon
    Public ReadOnly Property PositionLatLon As GMap.NET.PointLatLng
        Get
            If _PositionLatLon Is Nothing Then
                ' Without a position, an empty point is returned and nothing is cached, so a later
                ' call can still build the cache.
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
            If _PositionLatLon Is Nothing Then _PositionLatLon = New GMap.NET.PointLatLng(Position_Latitude, Position_Longitude)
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
            If _PositionLatLon Is Nothing Then _PositionLatLon = New GMap.NET.PointLatLng(Position_Latitude, Position_Longitude)
            If _PositionLatLon IsNot Nothing Then _PositionLatLon.Lat = value
        End Set
    End Property

End Class
