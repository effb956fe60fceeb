Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' One waypoint of a flight plan, SID, STAR or approach. The plan keeps the waypoints in order and
''' links each to its neighbours (PreviousWaypoint/SubsequentWaypoint); the leg values (Track,
''' TrackDistance, TrackETE) describe the leg that ends at this waypoint. When the plan has not
''' stored a leg value, it is worked out from the previous waypoint.
''' The class is saved with the plan by XmlSerializer: public read/write properties are written,
''' links and object references (Tag, Owner, Fix, neighbours) are XmlIgnore.
''' </summary>
<Serializable>
Public Class FPWpt

    ''' <summary>
    ''' Kind of STAR waypoint used when joining a STAR: an entry point or any point of the STAR.
    ''' </summary>
    Public Enum enuWptType As Integer
        normal = 0
        entrypoint = 1
        anywhere = 2
    End Enum

#Region "Constructors"

    ''' <summary>
    ''' Parameterless constructor needed by XML serialization.
    ''' </summary>
    Public Sub New()
        Position = New GeoPoint
    End Sub

    Public Sub New(ByVal Ident As String, ByVal Pos As GeoPoint, ByVal WptType As FPWaypointType)
        Identifier = Ident
        Name = Ident
        Position = Pos
        Type = WptType
    End Sub

    ''' <summary>
    ''' Copy of another waypoint: every value is copied, the links to the neighbours are not.
    ''' </summary>
    Public Sub New(ByVal Wpt As FPWpt)
        If Wpt Is Nothing Then Position = New GeoPoint : Exit Sub
        Identifier = Wpt.Identifier
        Name = Wpt.Name
        If Wpt.Position IsNot Nothing Then Position = New GeoPoint(Wpt.Position) Else Position = New GeoPoint
        Type = Wpt.Type
        OwnerType = Wpt.OwnerType
        Owner = Wpt.Owner
        Tag = Wpt.Tag
        Fix = Wpt.Fix
        Via = Wpt.Via
        MagVar = Wpt.MagVar
        Track = Wpt.Track
        TrackDistance = Wpt.TrackDistance
        TrackETE = Wpt.TrackETE
        AltitudeConstraint = Wpt.AltitudeConstraint
        FirstAltitude = Wpt.FirstAltitude
        SecondAltitude = Wpt.SecondAltitude
        SpeedConstraint = Wpt.SpeedConstraint
        FirstSpeed = Wpt.FirstSpeed
        SecondSpeed = Wpt.SecondSpeed
        TargetAltitude = Wpt.TargetAltitude
        TargetAltitudeCalculated = Wpt.TargetAltitudeCalculated
        TargetSpeed = Wpt.TargetSpeed
        TargetSpeedCalculated = Wpt.TargetSpeedCalculated
        MinSafeAltitude = Wpt.MinSafeAltitude
        ManualTermination = Wpt.ManualTermination
        IsOverflyWaypoint = Wpt.IsOverflyWaypoint
        Passed = Wpt.Passed
        Bypass = Wpt.Bypass
        NavFix_Id = Wpt.NavFix_Id
        CountryCode = Wpt.CountryCode
        WptType = Wpt.WptType
        ASDRestriction = Wpt.ASDRestriction
        TrueAirspeed = Wpt.TrueAirspeed
    End Sub

    Public Sub New(ByVal Apt As Airport)
        Me.New()
        If Apt Is Nothing Then Exit Sub
        Identifier = Apt.ICAO_Code
        Name = Apt.Name
        If Apt.Position IsNot Nothing Then Position = New GeoPoint(Apt.Position)
        Type = FPWaypointType.Airport
        Tag = Apt
        Fix = Apt
        If Apt.MagVar.HasValue Then MagVar = Apt.MagVar.Value
        CountryCode = Apt.CountryCode
        If Apt.Elevation.HasValue Then TargetAltitude = CInt(Apt.Elevation.Value)
    End Sub

    Public Sub New(ByVal Rwy As Runway)
        Me.New()
        If Rwy Is Nothing Then Exit Sub
        Identifier = Rwy.Name
        Name = Rwy.Name
        If Rwy.Airport IsNot Nothing Then
            If Rwy.Airport.MagVar.HasValue Then MagVar = Rwy.Airport.MagVar.Value
            CountryCode = Rwy.Airport.CountryCode
        End If
        If Rwy.Position IsNot Nothing Then Position = New GeoPoint(Rwy.Position)
        Type = FPWaypointType.Runway
        Tag = Rwy
        Fix = Rwy
        If Rwy.Elevation.HasValue Then TargetAltitude = CInt(Rwy.Elevation.Value)
    End Sub

    Public Sub New(ByVal Vor As VOR)
        Me.New()
        If Vor Is Nothing Then Exit Sub
        Identifier = Vor.Identifier
        Name = Vor.Name
        If Vor.Position IsNot Nothing Then Position = New GeoPoint(Vor.Position)
        Type = FPWaypointType.VOR
        Tag = Vor
        Fix = FlightData.GetNearestNavFix(Vor.Identifier, Position)
        If Fix IsNot Nothing Then NavFix_Id = Fix.Id
        If Vor.MagVar.HasValue Then MagVar = Vor.MagVar.Value
        CountryCode = Vor.CountryCode
    End Sub

    Public Sub New(ByVal Ndb As NDB)
        Me.New()
        If Ndb Is Nothing Then Exit Sub
        Identifier = Ndb.Identifier
        Name = Ndb.Name
        If Ndb.Position IsNot Nothing Then Position = New GeoPoint(Ndb.Position)
        Type = FPWaypointType.NDB
        Tag = Ndb
        Fix = FlightData.GetNearestNavFix(Ndb.Identifier, Position)
        If Fix IsNot Nothing Then NavFix_Id = Fix.Id
        If Ndb.MagVar.HasValue Then MagVar = Ndb.MagVar.Value
        CountryCode = Ndb.CountryCode
    End Sub

    Public Sub New(ByVal Nfx As NavFix)
        Me.New()
        If Nfx Is Nothing Then Exit Sub
        Identifier = Nfx.Identifier
        Name = Nfx.Identifier
        If Nfx.Position IsNot Nothing Then Position = New GeoPoint(Nfx.Position)
        ' The waypoint takes the fix's kind (NavFixType and FPWaypointType share values 1 to 10; a
        ' VOR-DME or VORTAC is a VOR, an NDB-DME an NDB). A VOR or NDB waypoint carries the
        ' station's record, as FlightData.GetWaypoint gives it (the FS9 export reads it); without
        ' one, and for airport, runway and the other kinds, the waypoint stays a NavFix.
        Type = FPWaypointType.NavFix
        Select Case If(Nfx.Type, 0)
            Case NavFixType.VOR, NavFixType.VORDME, NavFixType.VORTAC
                Tag = FlightData.GetVOR(Nfx.Identifier, Nfx.CountryCode)
                If Tag IsNot Nothing Then Type = FPWaypointType.VOR
            Case NavFixType.NDB, NavFixType.Terminal_NDB, NavFixType.NDB_DME
                Tag = FlightData.GetNDB(Nfx.Identifier, Nfx.CountryCode)
                If Tag IsNot Nothing Then Type = FPWaypointType.NDB
            Case NavFixType.UserDefined, NavFixType.Waypoint To NavFixType.UnNamed
                Type = CType(Nfx.Type.Value, FPWaypointType)
        End Select
        If Tag Is Nothing Then Tag = Nfx
        Fix = Nfx
        NavFix_Id = Nfx.Id
        If Nfx.MagVar.HasValue Then MagVar = Nfx.MagVar.Value
        CountryCode = Nfx.CountryCode
    End Sub

    ''' <summary>
    ''' The waypoint at ToFix reached along Airway from FromFix: Via is the airway and the leg
    ''' track and distance run from FromFix.
    ''' </summary>
    Public Sub New(ByVal FromFix As NavFix, ByVal ToFix As NavFix, ByVal Awy As Airway, ByVal Direction As AirwaySegmentDirection)
        Me.New(ToFix)
        Owner = Awy
        OwnerType = FPWptOwnerType.Route
        If Awy IsNot Nothing Then Via = Awy.Name
        If FromFix IsNot Nothing AndAlso FromFix.Position IsNot Nothing AndAlso Not Position.IsEmpty AndAlso Not FromFix.Position.IsEmpty Then
            Track = CInt(Geo.GetMagneticCourseDegrees(FromFix.Position, Position, MagVar))
            TrackDistance = CSng(Geo.GetDistanceNM(FromFix.Position, Position))
        End If
    End Sub

    Public Sub New(ByVal Leg As TERP_Leg)
        Me.New()
        If Leg Is Nothing Then Exit Sub
        Identifier = Leg.Identifier
        Name = Leg.Identifier
        If Leg.Position IsNot Nothing Then Position = New GeoPoint(Leg.Position)
        Type = FPWaypointType.TERP_Leg
        Tag = Leg
        Fix = Leg.Fix
        NavFix_Id = Leg.NavFix_Id
        CountryCode = Leg.CountryCode
        If Leg.AltitudeConstraint.HasValue Then AltitudeConstraint = CType(Leg.AltitudeConstraint.Value, AltitudeConstraint)
        FirstAltitude = Leg.FirstAltitude
        SecondAltitude = Leg.SecondAltitude
        If Leg.SpeedConstraint.HasValue Then SpeedConstraint = CType(Leg.SpeedConstraint.Value, SpeedConstraint)
        FirstSpeed = Leg.FirstSpeed
        SecondSpeed = Leg.SecondSpeed
        If Leg.MagCourse.HasValue Then Track = CInt(Leg.MagCourse.Value)
        If Leg.OverFlyWaypoint.HasValue Then IsOverflyWaypoint = Leg.OverFlyWaypoint.Value
        If Leg.Type.HasValue Then
            Select Case CType(Leg.Type.Value, WaypointType)
                Case WaypointType.FM_CourseFromFixToManualTermination, WaypointType.HM_HoldATFixToManualTermination,
                     WaypointType.VM_HeadingToManualTransition
                    ManualTermination = True
            End Select
        End If
    End Sub

    Public Sub New(ByVal PatternPt As PatternGeoPoint)
        Me.New()
        If PatternPt Is Nothing Then Exit Sub
        Identifier = PatternPt.Name
        Name = PatternPt.Name
        If PatternPt.GeoPt IsNot Nothing Then Position = New GeoPoint(PatternPt.GeoPt)
        Type = FPWaypointType.VFRPatternPoint
        Tag = PatternPt
        MinSafeAltitude = PatternPt.MinAltitude
        TargetAltitude = PatternPt.MinAltitude
        AltitudeConstraint = AltitudeConstraint.AtAltitude1
        FirstAltitude = PatternPt.MinAltitude
    End Sub

#End Region

#Region "Stored values"

    Public Property ID As Guid = Guid.NewGuid
    Public Property Identifier As String
    Private _Name As String
    ''' <summary>
    ''' Falls back to the identifier when no name was given.
    ''' </summary>
    Public Property Name As String
        Get
            If String.IsNullOrEmpty(_Name) Then Return Identifier
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property
    Public Property Position As GeoPoint
    Public Property Type As FPWaypointType = FPWaypointType.Unknown
    Public Property OwnerType As FPWptOwnerType = FPWptOwnerType.Route
    Public Property WptType As enuWptType = enuWptType.normal
    ' A waypoint not reached by an airway or a procedure is a direct leg (the exporters test "DCT").
    Public Property Via As String = FltPlan.DCT
    Public Property MagVar As Single
    Public Property CountryCode As String
    ' Saved as NavFixId: the plan loader (ScrubXMLString) turns "_" into spaces.
    <XmlElement("NavFixId")> Public Property NavFix_Id As Integer?

    Public Property AltitudeConstraint As AltitudeConstraint = AltitudeConstraint.NoRestriction
    Public Property FirstAltitude As Integer?
    Public Property SecondAltitude As Integer?
    Public Property SpeedConstraint As SpeedConstraint = SpeedConstraint.NoRestriction
    Public Property FirstSpeed As Integer?
    Public Property SecondSpeed As Integer?
    Public Property ASDRestriction As Integer
    Public Property MinSafeAltitude As Integer

    Public Property TargetAltitude As Integer
    Public Property TargetAltitudeCalculated As Boolean
    Public Property TargetSpeed As Integer
    Public Property TargetSpeedCalculated As Boolean
    Public Property TrueAirspeed As Integer

    Public Property ManualTermination As Boolean
    Public Property IsOverflyWaypoint As Boolean
    Public Property Passed As Boolean
    Public Property Bypass As Boolean

    ''' <summary>
    ''' The database object the waypoint was made from (Airport, Runway, VOR, NDB, NavFix,
    ''' TERP_Leg ...). Not saved: a loaded plan finds it again by identifier.
    ''' </summary>
    <XmlIgnore> Public Property Tag As Object
    ''' <summary>
    ''' The procedure or airway the waypoint belongs to (SIDPlan, STARPlan, ApproachPlan, Airway ...).
    ''' </summary>
    <XmlIgnore> Public Property Owner As Object
    ''' <summary>
    ''' The nav fix the airway look-ups take (for a VOR or NDB, the station's fix); an airport or
    ''' runway waypoint holds its airport or runway.
    ''' </summary>
    <XmlIgnore> Public Property Fix As Object
    <XmlIgnore> Public Property PreviousWaypoint As FPWpt
    <XmlIgnore> Public Property SubsequentWaypoint As FPWpt

#End Region

#Region "Leg values"

    Private _Track As Integer
    Private _TrackSet As Boolean
    ''' <summary>
    ''' Magnetic course of the leg ending here. Unless the plan stored one, it is the course from
    ''' the previous waypoint with this waypoint's variation.
    ''' </summary>
    Public Property Track As Integer
        Get
            If Not _TrackSet AndAlso HasLegFromPrevious Then
                Return CInt(Geo.GetMagneticCourseDegrees(PreviousWaypoint.Position, Position, MagVar))
            End If
            Return _Track
        End Get
        Set(value As Integer)
            _Track = value
            _TrackSet = True
        End Set
    End Property

    Private _TrackDistance As Single
    Private _TrackDistanceSet As Boolean
    ''' <summary>
    ''' Length in NM of the leg ending here; unless the plan stored one, the distance from the
    ''' previous waypoint.
    ''' </summary>
    Public Property TrackDistance As Single
        Get
            If Not _TrackDistanceSet AndAlso HasLegFromPrevious Then
                Return CSng(Geo.GetDistanceNM(PreviousWaypoint.Position, Position))
            End If
            Return _TrackDistance
        End Get
        Set(value As Single)
            _TrackDistance = value
            _TrackDistanceSet = True
        End Set
    End Property

    Private _TrackETE As TimeSpan
    Private _TrackETESet As Boolean
    ''' <summary>
    ''' Time en route on the leg ending here; unless the plan stored one, the leg distance at the
    ''' target speed (zero without a speed).
    ''' </summary>
    <XmlIgnore>
    Public Property TrackETE As TimeSpan
        Get
            If Not _TrackETESet Then
                If TargetSpeed > 0 Then Return TimeSpan.FromMinutes(TrackDistance / TargetSpeed * 60)
                Return TimeSpan.Zero
            End If
            Return _TrackETE
        End Get
        Set(value As TimeSpan)
            _TrackETE = value
            _TrackETESet = True
        End Set
    End Property

    ''' <summary>
    ''' TrackETE in seconds, so the leg time survives saving the plan.
    ''' </summary>
    Public Property TrackETESeconds As Double
        Get
            Return TrackETE.TotalSeconds
        End Get
        Set(value As Double)
            TrackETE = TimeSpan.FromSeconds(value)
        End Set
    End Property

    Private ReadOnly Property HasLegFromPrevious As Boolean
        Get
            Return PreviousWaypoint IsNot Nothing AndAlso PreviousWaypoint.Position IsNot Nothing AndAlso
                Position IsNot Nothing AndAlso Not PreviousWaypoint.Position.IsEmpty AndAlso Not Position.IsEmpty
        End Get
    End Property

    ''' <summary>
    ''' Leg time in minutes.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property ETE_Leg As Double
        Get
            Return TrackETE.TotalMinutes
        End Get
    End Property

    ''' <summary>
    ''' Distance in NM to the next waypoint of the plan, 0 for the last one.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property DistanceToNext As Single
        Get
            If SubsequentWaypoint Is Nothing OrElse SubsequentWaypoint.Position Is Nothing OrElse Position Is Nothing Then Return 0
            If Position.IsEmpty OrElse SubsequentWaypoint.Position.IsEmpty Then Return 0
            Return CSng(Geo.GetDistanceNM(Position, SubsequentWaypoint.Position))
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property NextWaypoint As FPWpt
        Get
            Return SubsequentWaypoint
        End Get
    End Property

#End Region

#Region "Derived values"

    ''' <summary>
    ''' Procedure kind derived from the owner type.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property ProcedureType As FPWaypointProcedureType
        Get
            Select Case OwnerType
                Case FPWptOwnerType.SID : Return FPWaypointProcedureType.SID
                Case FPWptOwnerType.STAR : Return FPWaypointProcedureType.STAR
                Case FPWptOwnerType.APPR : Return FPWaypointProcedureType.Approach
                Case Else : Return FPWaypointProcedureType.None
            End Select
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property SpeedConstraintType As FPWaypointSpeedConstraintType
        Get
            If SpeedConstraint = SpeedConstraint.NoRestriction OrElse Not FirstSpeed.HasValue Then Return FPWaypointSpeedConstraintType.NONE
            Return FPWaypointSpeedConstraintType.AtOrBelow
        End Get
    End Property

    ''' <summary>
    ''' Kind of point for route filtering: direct or airway leg, runway, or a point/bearing/distance
    ''' (user) point.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property PointType As FPWptType
        Get
            Dim pt As FPWptType = FPWptType.None
            If Type = FPWaypointType.Runway Then pt = pt Or FPWptType.Runway
            If Type = FPWaypointType.UserDefined Then pt = pt Or FPWptType.PBD
            If String.IsNullOrEmpty(Via) OrElse Via.ToUpper = "DCT" OrElse Via.ToUpper = "DIRECT" Then
                pt = pt Or FPWptType.DCT
            ElseIf OwnerType = FPWptOwnerType.Route Then
                pt = pt Or FPWptType.Airway
            End If
            Return pt
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property HasAltitudeConstraint As Boolean
        Get
            Return AltitudeConstraint <> AltitudeConstraint.NoRestriction AndAlso
                AltitudeConstraint <> AltitudeConstraint.UserSet_NoRest AndAlso FirstAltitude.HasValue
        End Get
    End Property

    ''' <summary>
    ''' Highest altitude the constraint asks for (the upper one of a window), else the target.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AAltitude As Integer
        Get
            If Not HasAltitudeConstraint Then Return TargetAltitude
            If SecondAltitude.HasValue Then Return Math.Max(FirstAltitude.Value, SecondAltitude.Value)
            Return FirstAltitude.Value
        End Get
    End Property

    ''' <summary>
    ''' Speed limit at this waypoint (0 = none).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property MaxSpeed As Integer
        Get
            If SpeedConstraint = SpeedConstraint.NoRestriction Then Return 0
            If FirstSpeed.HasValue Then Return FirstSpeed.Value
            If SecondSpeed.HasValue Then Return SecondSpeed.Value
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Constraint text like TERP_Leg's: "a5000ft", "@5000ft", "b5000ft", "5000-7000ft".
    ''' </summary>
    <XmlIgnore>
    Public Property AltitudeConstraintString As String
        Get
            If Not FirstAltitude.HasValue Then Return ""
            Select Case AltitudeConstraint
                Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.UserSet_AboveAlt
                    Return "a" & FirstAltitude & "ft"
                Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.UserSet_AtAlt
                    Return "@" & FirstAltitude & "ft"
                Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude, AltitudeConstraint.UserSet_BelowAlt
                    Return "b" & FirstAltitude & "ft"
                Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.UserSet_BetweenAlt1AndAlt2
                    If SecondAltitude.HasValue Then Return FirstAltitude & "-" & SecondAltitude & "ft"
                    Return "a" & FirstAltitude & "ft"
                Case Else : Return ""
            End Select
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' The plan grid's columns (ucFltPln): identifier, airway, magnetic track as "045°" (blank on
    ''' the first waypoint, which has no leg), target speed in knots and leg time as "h:mm:ss".
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property StringDisplayIdent As String
        Get
            Return Identifier
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property StringWptViaAirway As String
        Get
            Return Via
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property TrackString As String
        Get
            If Not _TrackSet AndAlso Not HasLegFromPrevious Then Return ""
            Return Track.ToString.PadLeft(3, "0"c) & Chr(176)
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property TargetSpeedString As String
        Get
            If TargetSpeed <= 0 Then Return ""
            Return TargetSpeed & "kt"
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property TrackETEString As String
        Get
            If TrackETE = TimeSpan.Zero Then Return ""
            Return TrackETE.ToString("h\:mm\:ss")
        End Get
    End Property

    ''' <summary>
    ''' Target altitude as text: a flight level above 18000 ft, feet below.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property TargetAltitudeString As String
        Get
            If TargetAltitude <= 0 Then Return ""
            If TargetAltitude >= 18000 Then Return "FL" & (TargetAltitude \ 100).ToString("000")
            Return TargetAltitude & "ft"
        End Get
    End Property

    ''' <summary>
    ''' Identifier shortened to the 5 characters a simple plan file takes.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property FltFactorShortIdentifier As String
        Get
            If String.IsNullOrEmpty(Identifier) Then Return ""
            Dim s = Identifier.Replace(" ", "")
            If s.Length > 5 Then s = s.Substring(0, 5)
            Return s.ToUpper
        End Get
    End Property

    ''' <summary>
    ''' The navaid identifier behind the waypoint (the waypoint's own identifier otherwise).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property Navaid As String
        Get
            If TypeOf Tag Is TERP_Leg AndAlso Not String.IsNullOrEmpty(CType(Tag, TERP_Leg).NavaidIdentifier) Then Return CType(Tag, TERP_Leg).NavaidIdentifier
            Return Identifier
        End Get
    End Property

    ''' <summary>
    ''' A plan point is a position the user entered with no name of its own.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property IsPlanPoint As Boolean
        Get
            Return Type = FPWaypointType.UserDefined OrElse Type = FPWaypointType.UnNamed
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property Wpt As FPWpt
        Get
            Return Me
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property Pt As FPWptPoint
        Get
            Return New FPWptPoint With {.ICAO = Identifier, .Position = Position}
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property SEEID As String
        Get
            Return Identifier
        End Get
    End Property

    ''' <summary>
    ''' Leg length in NM (the same as TrackDistance).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property LegDistance As Single
        Get
            Return TrackDistance
        End Get
    End Property

    ''' <summary>
    ''' Place of the waypoint in its plan: the number of waypoints linked before it.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property IndexInPlan As Integer
        Get
            Dim n As Integer = 0
            Dim w As FPWpt = PreviousWaypoint
            While w IsNot Nothing AndAlso n < 10000
                n += 1
                w = w.PreviousWaypoint
            End While
            Return n
        End Get
    End Property

    ''' <summary>
    ''' Sequence number the user or an imported plan gave the waypoint (0 = none).
    ''' </summary>
    Public Property Order As Integer

    ''' <summary>
    ''' False leaves the waypoint out of exported plans.
    ''' </summary>
    Public Property Include As Boolean = True

    ''' <summary>
    ''' Marks an approach waypoint that is only a candidate while the approach is vectored.
    ''' </summary>
    <XmlIgnore> Public Property IsCandidateWpt As Boolean

    ''' <summary>
    ''' Marks a waypoint past the top of descent that is below the descent path.
    ''' </summary>
    <XmlIgnore> Public Property TODBelow As Boolean

    <XmlIgnore>
    Public ReadOnly Property WptTypeN As WptNum
        Get
            Select Case OwnerType
                Case FPWptOwnerType.SID : Return WptNum.SIDWpt
                Case FPWptOwnerType.STAR, FPWptOwnerType.STAR_TRNS : Return WptNum.STARWpt
                Case FPWptOwnerType.APPR, FPWptOwnerType.FinalApproachSeg, FPWptOwnerType.MissedApproach : Return WptNum.APPRWpt
                Case Else : Return WptNum.RouteWpt
            End Select
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property Segment As HiLoSegment
        Get
            Select Case OwnerType
                Case FPWptOwnerType.SID, FPWptOwnerType.STAR, FPWptOwnerType.STAR_TRNS, FPWptOwnerType.DepartureAirport, FPWptOwnerType.DestinationAirport
                    Return HiLoSegment.Terminal
                Case FPWptOwnerType.APPR, FPWptOwnerType.FinalApproachSeg, FPWptOwnerType.MissedApproach
                    Return HiLoSegment.Approach
                Case Else
                    Return HiLoSegment.Enroute
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Kind of the object in Tag.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property TagType As FPWaypointType
        Get
            If TypeOf Tag Is TERP_Leg Then Return FPWaypointType.TERP_Leg
            If TypeOf Tag Is Airport Then Return FPWaypointType.Airport
            If TypeOf Tag Is Runway Then Return FPWaypointType.Runway
            If TypeOf Tag Is VOR Then Return FPWaypointType.VOR
            If TypeOf Tag Is NDB Then Return FPWaypointType.NDB
            If TypeOf Tag Is NavFix Then Return FPWaypointType.NavFix
            If TypeOf Tag Is PatternGeoPoint Then Return FPWaypointType.VFRPatternPoint
            Return FPWaypointType.Unknown
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property IsAirway As Boolean
        Get
            Return Not String.IsNullOrEmpty(Via) AndAlso Via.ToUpper <> "DCT" AndAlso Via.ToUpper <> "DIRECT" AndAlso
                (OwnerType = FPWptOwnerType.Route OrElse OwnerType = FPWptOwnerType.Airway)
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property IsDestinationAirport As Boolean
        Get
            If OwnerType = FPWptOwnerType.DestinationAirport Then Return True
            Return Type = FPWaypointType.Airport AndAlso SubsequentWaypoint Is Nothing AndAlso PreviousWaypoint IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' A waypoint at a named fix of the navigation data (not a heading or altitude leg end).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property IsEnrouteFix As Boolean
        Get
            If String.IsNullOrEmpty(Identifier) Then Return False
            Return Fix IsNot Nothing OrElse NavFix_Id.HasValue OrElse
                {FPWaypointType.NavFix, FPWaypointType.VOR, FPWaypointType.NDB, FPWaypointType.Waypoint,
                 FPWaypointType.Terminal_Waypoint, FPWaypointType.Named}.Contains(Type)
        End Get
    End Property

    ''' <summary>
    ''' The final approach fix of an approach (marked so in the procedure's leg).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property IsFinalApproachFix As Boolean
        Get
            If TypeOf Tag Is TERP_Leg Then
                Dim Leg = CType(Tag, TERP_Leg)
                If Leg.SpecialWaypoint.HasValue AndAlso Leg.SpecialWaypoint.Value = SpecialWaypointType.FinalApproach_FAF Then Return True
            End If
            Return Identifier = "FinalApprFix" OrElse Identifier = "FAF"
        End Get
    End Property

    ''' <summary>
    ''' A waypoint reached along an airway.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property IsAirwayWpt As Boolean
        Get
            Return IsAirway
        End Get
    End Property

    ''' <summary>
    ''' The next waypoint belongs to another part of the plan (route, SID, STAR, approach).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property NextIsNewProcedure As Boolean
        Get
            Return SubsequentWaypoint IsNot Nothing AndAlso SubsequentWaypoint.OwnerType <> OwnerType
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Sets the leg time from the leg distance and the target speed (zero without a speed).
    ''' </summary>
    Public Sub CalcETE()
        If TargetSpeed > 0 Then
            TrackETE = TimeSpan.FromMinutes(TrackDistance / TargetSpeed * 60)
        Else
            TrackETE = TimeSpan.Zero
        End If
    End Sub

    ''' <summary>
    ''' Brings the target altitude within the waypoint's altitude limits and not above the cruise
    ''' altitude, and raises the minimum safe altitude to the lowest altitude the limits allow.
    ''' </summary>
    Public Sub Validate(ByVal CruiseAltitude As Integer)
        If HasAltitudeConstraint Then
            Dim a1 As Integer = FirstAltitude.Value
            Select Case AltitudeConstraint
                Case AltitudeConstraint.AtAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.UserSet_AtAlt
                    TargetAltitude = a1
                    MinSafeAltitude = Math.Max(MinSafeAltitude, a1)
                Case AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.UserSet_AboveAlt
                    TargetAltitude = Math.Max(TargetAltitude, a1)
                    MinSafeAltitude = Math.Max(MinSafeAltitude, a1)
                Case AltitudeConstraint.BelowAltitude1, AltitudeConstraint.ATC_BelowAltitude, AltitudeConstraint.UserSet_BelowAlt
                    TargetAltitude = Math.Min(TargetAltitude, a1)
                Case AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_BetweenAlt1AndAlt2, AltitudeConstraint.UserSet_BetweenAlt1AndAlt2
                    Dim a2 As Integer = If(SecondAltitude.HasValue, SecondAltitude.Value, a1)
                    Dim lo = Math.Min(a1, a2), hi = Math.Max(a1, a2)
                    TargetAltitude = Math.Min(Math.Max(TargetAltitude, lo), hi)
                    MinSafeAltitude = Math.Max(MinSafeAltitude, lo)
            End Select
        End If
        If CruiseAltitude > 0 AndAlso TargetAltitude > CruiseAltitude Then TargetAltitude = CruiseAltitude
    End Sub

    ''' <summary>
    ''' Distance in NM from this waypoint to Pos (Single.MaxValue when either is unknown); the
    ''' default property, so wpt(pos) is the distance.
    ''' </summary>
    Default Public ReadOnly Property DistanceTo(ByVal Pos As GeoPoint) As Single
        Get
            If Position Is Nothing OrElse Position.IsEmpty Then Return Single.MaxValue
            Return Position.DistanceTo(Pos)
        End Get
    End Property

    ''' <summary>
    ''' True when the waypoint lies at Pos (within 0.1 NM).
    ''' </summary>
    Public Function PosMatches(ByVal Pos As GeoPoint) As Boolean
        If Position Is Nothing OrElse Pos Is Nothing Then Return False
        If Position.IsEmpty OrElse Pos.IsEmpty Then Return False
        Return Position.DistanceTo(Pos) < 0.1
    End Function

    ''' <summary>
    ''' Distance in NM of Pos off the leg from the previous waypoint to this one; without a leg,
    ''' the distance to this waypoint.
    ''' </summary>
    Public Function CrossTrackErrorDistNM(ByVal Pos As GeoPoint) As Single
        If Pos Is Nothing OrElse Pos.IsEmpty Then Return Single.MaxValue
        If HasLegFromPrevious Then
            Dim along = Geo.GetShortDistanceAlongTrack(PreviousWaypoint.Position, Position, Pos)
            Dim legLen = Geo.GetDistanceNM(PreviousWaypoint.Position, Position)
            If along >= 0 AndAlso along <= legLen Then
                Return CSng(Math.Abs(Geo.GetDistanceOffCourseNM(PreviousWaypoint.Position, Position, Pos)))
            End If
        End If
        Return DistanceTo(Pos)
    End Function

    ''' <summary>
    ''' Predicate for List.FindIndex: the same waypoint id.
    ''' </summary>
    Public Function SameID(ByVal Other As FPWpt) As Boolean
        If Other Is Nothing Then Return False
        Return Other.ID = Me.ID
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse Not TypeOf obj Is FPWpt Then Return False
        If ReferenceEquals(obj, Me) Then Return True
        Dim o As FPWpt = CType(obj, FPWpt)
        If o.Identifier <> Me.Identifier Then Return False
        If o.Position Is Nothing OrElse Me.Position Is Nothing Then Return o.Position Is Me.Position
        Return o.Position.Matches(Me.Position, 4)
    End Function

    Public Overrides Function GetHashCode() As Integer
        If Identifier Is Nothing Then Return 0
        Return Identifier.GetHashCode
    End Function

    ''' <summary>
    ''' A nav fix used where a waypoint is expected becomes a waypoint at that fix.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal Nfx As NavFix) As FPWpt
        If Nfx Is Nothing Then Return Nothing
        Return New FPWpt(Nfx)
    End Operator

    ''' <summary>
    ''' A waypoint equals a nav fix when it has the fix's identifier and lies at the fix.
    ''' </summary>
    Public Shared Operator =(ByVal Wpt As FPWpt, ByVal Nfx As NavFix) As Boolean
        If Wpt Is Nothing OrElse Nfx Is Nothing Then Return Wpt Is Nothing AndAlso Nfx Is Nothing
        If Wpt.Identifier <> Nfx.Identifier Then Return False
        Return Wpt.PosMatches(Nfx.Position) OrElse Object.ReferenceEquals(Wpt.Fix, Nfx)
    End Operator

    Public Shared Operator <>(ByVal Wpt As FPWpt, ByVal Nfx As NavFix) As Boolean
        Return Not (Wpt = Nfx)
    End Operator

    Public Overrides Function ToString() As String
        Return Identifier
    End Function

#End Region

End Class

''' <summary>
''' Identifier and position of a waypoint as the arrival matching reads them.
''' </summary>
Public Class FPWptPoint
    Public Property ICAO As String
    Public Property Position As GeoPoint
End Class

''' <summary>
''' Which part of the plan a waypoint belongs to.
''' </summary>
Public Enum WptNum As Integer
    RouteWpt = 0
    SIDWpt = 1
    STARWpt = 2
    APPRWpt = 3
End Enum

''' <summary>
''' En-route, terminal (SID/STAR and airports) or approach part of a plan.
''' </summary>
Public Enum HiLoSegment As Integer
    Enroute = 0
    Terminal = 1
    Approach = 2
End Enum
