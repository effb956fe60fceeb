' Defines a taxiway point model and a flat copy of it used for XML serialization.
' SerializableTaxiPt.Init copies a TaxiPoint's values and its airport's ICAO code into plain
' properties, and the TaxiPoint constructor taking a SerializableTaxiPt copies them back, without
' the Id, airport link or paths. TaxiPoint keeps its coordinates in Position and mirrors them in a
' cached map point, which the latitude and longitude setters keep in step while raising
' PropertyChanged. Points are compared by exact coordinates through Matches, and by Id through
' Equals.
Imports P2A2021
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

''' <summary>
''' Carries the point's values without the Airport and TaxiPaths links, storing the airport's ICAO
''' code as a string instead.
''' </summary>
Public Class SerializableTaxiPt
    ''' <summary>
    ''' Copies each value across by plain assignment, so any field not listed here is lost in
    ''' serialization.
    ''' </summary>
    Public Sub Init(Pt As TaxiPoint)
        Try
            Type = Pt.Type
            Reverse = Pt.Reverse
            Name = Pt.Name
            Radius = Pt.Radius
            Heading = Pt.Heading
            PushbackType = Pt.PushbackType
            ParkType = Pt.ParkType
            UserModified = Pt.UserModified
            Airport_Id = Pt.Airport_Id
            Position = Pt.Position
            ' If Airport is not loaded, Airport_ICAO keeps its default.
            If Pt.Airport IsNot Nothing Then Airport_ICAO = Pt.Airport.ICAO_Code
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Property Type As TaxiPointType?
    Public Property Reverse As Boolean?
    Public Property Name As String
    Public Property Radius As Single?
    Public Property Heading As Single?
    Public Property PushbackType As PushbackType?
    Public Property ParkType As ParkingAreaType?
    Public Property UserModified As Boolean?
    Public Property Airport_Id As Integer
    Public Property Airport_ICAO As String
    Public Property Position As New GeoPoint
End Class


Public Class TaxiPoint
    Public Sub New()
        TaxiPaths = New HashSet(Of TaxiPath)()
    End Sub

    ''' <summary>
    ''' Id, Airport, TaxiPaths and Airport_ICAO are not restored, so the new point has Id 0 and
    ''' Equals matches it only to itself until an Id is assigned.
    ''' </summary>
    Public Sub New(Pt As SerializableTaxiPt)
        TaxiPaths = New HashSet(Of TaxiPath)()

        Type = Pt.Type
        Reverse = Pt.Reverse
        Name = Pt.Name
        Radius = Pt.Radius
        Heading = Pt.Heading
        PushbackType = Pt.PushbackType
        ParkType = Pt.ParkType
        UserModified = Pt.UserModified
        Airport_Id = Pt.Airport_Id
        Position = Pt.Position
    End Sub

    Public Property Id As Integer
    Public Property Type As TaxiPointType?
    Public Property Reverse As Boolean?
    Public Property Name As String
    Public Property Radius As Single?
    Public Property Heading As Single?
    Public Property PushbackType As PushbackType?
    Public Property ParkType As ParkingAreaType?
    Public Property UserModified As Boolean?
    Public Property Airport_Id As Integer

    Public Property Position As New GeoPoint

    Public Overridable Property TaxiPaths As ICollection(Of TaxiPath)
    Public Overridable Property Airport As Airport

    Public Event PropertyChanged(ByVal sender As Object,
                                 ByVal e As System.ComponentModel.PropertyChangedEventArgs)

    ''' <summary>
    ''' These working values are marked XmlIgnore and are excluded from XML output.
    ''' </summary>
    <XmlIgnore()>
    Public Property TempID As Integer
    <XmlIgnore()>
    Public Property TempName As String
    <XmlIgnore()>
    Public Property RoutingScore As Double

    <XmlIgnore()>
    Public Property PositionLatLon As GMap.NET.PointLatLng?
        Get
            ' Builds the cached map point from Position on first read and reuses it on later reads
            ' until a setter changes it.
            If _PositionLatLon.IsEmpty Then
                If Position Is Nothing Then Return Nothing
                _PositionLatLon = New GMap.NET.PointLatLng(Position.Latitude, Position.Longitude)
            End If
            Return _PositionLatLon
        End Get
        Set(value As GMap.NET.PointLatLng?)
            ' Routes the coordinates through the two setters below, so Position is updated and
            ' PropertyChanged is raised once for each axis.
            _PositionLatLon = value
            Position_Latitude = _PositionLatLon.Lat
            Position_Longitude = _PositionLatLon.Lng
        End Set
    End Property
    Dim _PositionLatLon As GMap.NET.PointLatLng
    ''' <summary>
    ''' Position holds the stored value; the cached map point is patched only if it has already been
    ''' built, otherwise the next read rebuilds it.
    ''' </summary>
    Public Property Position_Latitude As Single
        Set(value As Single)
            Position.Latitude = value
            If Not _PositionLatLon.IsEmpty Then _PositionLatLon.Lat = value
            ' Raises the event under the name "PositionLatLon", so listeners refresh the map point
            ' rather than this property.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PositionLatLon"))
        End Set
        Get
            Return Position.Latitude
        End Get
    End Property

    Public Property Position_Longitude As Single
        Set(value As Single)
            Position.Longitude = value
            If Not _PositionLatLon.IsEmpty Then _PositionLatLon.Lng = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PositionLatLon"))
        End Set
        Get
            Return Position.Longitude
        End Get
    End Property

    ''' <summary>
    ''' Compares the two coordinate pairs for exact equality with no tolerance, so points a tiny
    ''' distance apart do not match.
    ''' </summary>
    Public Function Matches(Pt As GeoPoint)
        Return ((Pt.Latitude = Position.Latitude) = True) And ((Pt.Longitude = Position.Longitude) = True)
    End Function

    Public Function Matches(Pt As GMap.NET.PointLatLng) As Boolean
        Return ((Pt.Lat = Position.Latitude) = True) And ((Pt.Lng = Position.Longitude) = True)
    End Function

    ''' <summary>
    ''' Compares positions only, so two distinct points placed at the same spot match even when
    ''' their Ids differ.
    ''' </summary>
    Public Function Matches(Pt As TaxiPoint) As Boolean
        Return ((Pt.Position.Latitude = Position.Latitude) = True) And ((Pt.Position.Longitude = Position.Longitude) = True)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf (obj) Is TaxiPoint Then
            ' Equality uses Id; a point not yet given an Id (0) equals only itself.
            If Id = 0 Then Return ReferenceEquals(obj, Me)
            If obj.Id = Id Then Return True
        End If
        Return False
    End Function

End Class

