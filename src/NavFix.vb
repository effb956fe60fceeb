' Holds a navigation fix whose constructor creates its GeoPoint and two empty airway segment
' collections. Flat latitude and longitude properties read through to that point and fall back to
' 0 when a coordinate is missing. Distance and range checks return Single.MaxValue when either
' point lacks a coordinate, as in the ILS class.
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class NavFix
    Public Sub New()
        Me.Position = New GeoPoint
        Me.AirwaySegments1 = New HashSet(Of AirwaySegment)
        Me.AirwaySegments2 = New HashSet(Of AirwaySegment)
    End Sub

    Public Property Id As Integer
    Public Property Identifier As String
    Public Property MagVar As Single?
    Public Property Type As NavFixType?
    Public Property UserModified As Boolean?
    Public Property CountryCode As String
    Public Property Position As GeoPoint

    Public Overridable Property AirwaySegments1 As ICollection(Of AirwaySegment)
    Public Overridable Property AirwaySegments2 As ICollection(Of AirwaySegment)

    ''' <summary>
    ''' XmlSerializer skips this value, so a score set during routing is neither written out nor
    ''' read back.
    ''' </summary>
    <XmlIgnore>
    Public Property RoutingScore As Double

    Public Property Position_Longitude As Double
        Get
            If Me.Position Is Nothing OrElse Me.Position.Longitude Is Nothing Then
                Return 0
            End If
            Return Me.Position.Longitude.Value
        End Get
        Set
            ' Unlike the ILS counterpart, setting a coordinate raises no change notification; it
            ' writes into the existing GeoPoint.
            Me.Position.Longitude = Value
        End Set
    End Property

    Public Property Position_Latitude As Double
        Get
            If Me.Position Is Nothing OrElse Me.Position.Latitude Is Nothing Then
                Return 0
            End If
            Return Me.Position.Latitude.Value
        End Get
        Set
            Me.Position.Latitude = Value
        End Set
    End Property

    Default Public ReadOnly Property DistanceTo(Pos As GeoPoint) As Single
        Get
            If Me.Position Is Nothing OrElse Me.Position.Latitude Is Nothing OrElse Me.Position.Longitude Is Nothing OrElse Pos Is Nothing OrElse Pos.Latitude Is Nothing OrElse Pos.Longitude Is Nothing Then Return Single.MaxValue
            Return Geo.GetDistanceNM(Me.Position, Pos)
        End Get
    End Property
    Public ReadOnly Property WithinRange(pos As GeoPoint, Range As Single) As Boolean
        Get
            ' Missing coordinates make DistanceTo return Single.MaxValue, so this check fails for
            ' any range below that value.
            Return Me.DistanceTo(pos) <= Range
        End Get
    End Property
End Class
