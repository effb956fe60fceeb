' Holds one leg record with nullable stored fields and nullable ids pointing at an APPRTransition,
' STAR, FINALApproach or SID. Properties marked XmlIgnore hold values worked out at run time and
' are skipped by XML serialization. Position builds a GeoPoint from Latitude and Longitude and
' caches it. DistanceTo, WithinRange, PositionLatLon and Equals all read through Position, so they
' share that cached point.
Imports System.ComponentModel
Imports System.Xml.Serialization


Public Class TERP_Leg
    ''' <summary>
    ''' Entity class
    ''' </summary>
    Property Id As Integer
    Property Type As Integer?
    Property Identifier As String
    Property Latitude As Double?
    Property Longitude As Double?
    Property NavaidIdentifier As String
    Property WPtBearing As Double?
    Property WPDistance As Double?
    Property AltitudeConstraint As Integer?
    Property FirstAltitude As Integer?
    Property SecondAltitude As Integer?
    Property SpeedConstraint As Integer?
    Property FirstSpeed As Integer?
    Property SecondSpeed As Integer?
    Property SpecialWaypoint As Integer?
    Property OverFlyWaypoint As Boolean?
    Property MissedApprFix As Boolean?
    Property TurnDirection As Integer?
    Property MagCourse As Double?
    Property DistanceNM As Double?
    Property SweepAngle As Double?
    Property DMEDistanceNM As Double?
    Property StartRadial As Integer?
    Property ArcCenterFix_Id As Integer?
    Property Radius As Double?
    Property LegDistanceType As Integer?
    Property APPRTransition_Id As Integer?
    Property STAR_Id As Integer?
    Property FINALApproach_Id As Integer?
    Property SID_Id As Integer?
    Property NavaidNavFix_Id As Integer?
    Property NavaidType As Integer?
    Property NavFix_Id As Integer?
    ''' <summary>
    ''' Foreign key
    ''' </summary>
    Overridable Property APPRTransition As APPRTransition
    Overridable Property FINALApproach As FINALApproach
    Overridable Property SID As SID
    Overridable Property STAR As STAR

    ''' <summary>
    ''' Not in DB, but useful after flightplan creation
    ''' </summary>
    <XmlIgnore> Property TrackDistance As Single
    <XmlIgnore> Property Track As Integer
    <XmlIgnore> Property TrackETE As TimeSpan
    <XmlIgnore> Property Altitude As Integer
    <XmlIgnore> Property Fix As Object 'could be NAvaid or NavFix
    <XmlIgnore> Property CountryCode As String

    ''' <summary>
    ''' 2014 02 25 PATCH  set to true by AltitudeSpeedConstraintsTERP_Forms::OnLegListToGridEvent 
    '''   for SID_STAR Leg not in Cycle
    ''' </summary>
    <XmlIgnore> Property FirstAltitudeCalculated As Boolean

    <XmlIgnore>
    Public Property Position() As GeoPoint
        Get
            ' The point is built only when both Latitude and Longitude have values. Once cached,
            ' it is returned as is, so later writes to Latitude or Longitude do not change it;
            ' only the Position setter keeps the point and the coordinates in step.
            If Me._GeoPosition Is Nothing Then
                If Latitude.HasValue Then
                    If Longitude.HasValue Then
                        ' CSng narrows the Double coordinates to Single, which keeps only about
                        ' seven significant digits.
                        Me._GeoPosition = New GeoPoint(CSng(Latitude.Value), CSng(Longitude.Value))
                    End If
                End If
            End If
            Return Me._GeoPosition
        End Get
        Set(ByVal value As GeoPoint)
            ' The value must not be Nothing, because its Latitude and Longitude are read back into
            ' the stored fields.
            Me._GeoPosition = value
            Latitude = value.Latitude
            Longitude = value.Longitude
        End Set
    End Property
    ''' <summary>
    ''' Cache behind Position; it stays Nothing until both coordinates exist or the setter assigns
    ''' it.
    ''' </summary>
    Dim _GeoPosition As GeoPoint

    ''' <summary>
    ''' As the Default property, leg(pos) returns the distance in NM. Any missing point or
    ''' coordinate on either side returns Single.MaxValue, so that leg lands at the end of an
    ''' ascending sort and fails WithinRange for any smaller range.
    ''' </summary>
    Default Public ReadOnly Property DistanceTo(ByVal Pos As GeoPoint) As Single
        Get
            If Me.Position Is Nothing Then Return Single.MaxValue
            If Not Me.Position.Latitude.HasValue Then Return Single.MaxValue
            If Not Me.Position.Longitude.HasValue Then Return Single.MaxValue
            If Pos Is Nothing Then Return Single.MaxValue
            If Not Pos.Latitude.HasValue Then Return Single.MaxValue
            If Not Pos.Longitude.HasValue Then Return Single.MaxValue

            Return CSng(Geo.GetDistanceNM(Me.Position, Pos))
        End Get
    End Property

    ''' <summary>
    ''' The comparison is inclusive. A leg 12.5 NM away gives False for Range 10, and True for Range
    ''' 12.5.
    ''' </summary>
    Public ReadOnly Property WithinRange(ByVal pos As GeoPoint, ByVal Range As Single) As Boolean
        Get
            Return Me.DistanceTo(pos) <= Range
        End Get
    End Property

    Public ReadOnly Property NavFix As NavFix
        Get
            If Not Me.NavFix_Id.HasValue Then
                Return Nothing
            Else
                ' FlightData.GetNavFix runs on every read, because the result is not cached.
                Return FlightData.GetNavFix(Me.NavFix_Id.Value)
            End If
        End Get
    End Property

    ''' <summary>
    ''' When Position is Nothing the getter reaches End Get without a Return, so it yields a default
    ''' PointLatLng.
    ''' </summary>
    Public ReadOnly Property PositionLatLon As GMap.NET.PointLatLng
        Get
            If Not Me.Position Is Nothing Then
                Return Me.Position.GMapPoint
            End If
        End Get
    End Property

    <Bindable(True)>
    <XmlIgnore>
    Public Property AltitudeConstraintString As String
        Get
            If Not Me.AltitudeConstraint.HasValue Then Return ""
            ' For example, AtAltitude1 with FirstAltitude 5000 gives "@5000ft". Between with 3000
            ' and 6000 gives "3000-6000ft". Without SecondAltitude it falls back to "a3000ft". Any
            ' other constraint value gives "".
            Select Case CType(Me.AltitudeConstraint.Value, P2A2021.AltitudeConstraint)
                Case P2A2021.AltitudeConstraint.AboveAltitude1, P2A2021.AltitudeConstraint.ATC_AboveAltitude
                    Return "a" & FirstAltitude & "ft"
                Case P2A2021.AltitudeConstraint.AtAltitude1, P2A2021.AltitudeConstraint.ATC_AtAltitude
                    Return "@" & FirstAltitude & "ft"
                Case P2A2021.AltitudeConstraint.BelowAltitude1, P2A2021.AltitudeConstraint.ATC_BelowAltitude
                    Return "b" & FirstAltitude & "ft"
                Case P2A2021.AltitudeConstraint.BetweenAlt1AndAlt2, P2A2021.AltitudeConstraint.ATC_BetweenAlt1AndAlt2
                    If Me.SecondAltitude.HasValue Then
                        Return FirstAltitude & "-" & SecondAltitude & "ft"
                    End If
                    Return "a" & FirstAltitude & "ft"
                Case Else : Return ""
            End Select
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    ''' <summary>
    ''' Two legs count as equal when their Identifiers match and their Positions are equal by
    ''' GeoPoint.Equals. A leg whose Identifier or Position is Nothing never equals anything.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf (obj) Is TERP_Leg Then Return False
        ' obj is typed Object, so Identifier and Position are resolved by late binding at run
        ' time.
        If obj.Identifier Is Nothing Then Return False
        If obj.Position Is Nothing Then Return False

        Return obj.Identifier = Me.Identifier AndAlso obj.Position.Equals(Me.Position)
    End Function

End Class
