''' <summary>
''' One end of an airport runway (one row per landing direction). Position is the threshold of
''' this end, Heading its magnetic heading (true = magnetic + Airport.MagVar), Length, Width,
''' Elevation and PatternAltitude (above the runway) are in feet. The stored members are the
''' navigation database's columns; the rest is worked out from them.
''' </summary>
Partial Public Class Runway
    Public Sub New()
        Me.Position = New GeoPoint
        Me.ILSs = New HashSet(Of ILS)
        Me.FINALApproaches = New HashSet(Of FINALApproach)
    End Sub

#Region "Stored"
    Public Property Id As Integer
    Public Property Name As String
    Public Property Heading As Single?
    Public Property Length As Single?
    Public Property Width As Single?
    Public Property Elevation As Single?
    Public Property SurfaceType As SurfaceType?
    Public Property Type As RunwayType?
    Public Property Landing As Boolean?
    Public Property Takeoff As Boolean?
    Public Property PreferredRunwayNoWind As Boolean?
    Public Property UserModified As Boolean?
    ''' <summary>"L" or "R", as TrafficPattern reads it.</summary>
    Public Property PatternDirection As String
    Public Property PatternAltitude As Single?
    Public Property Airport_Id As Integer
    Public Property Position As GeoPoint

    Public Overridable Property Airport As Airport
    Public Overridable Property ILSs As ICollection(Of ILS)
    Public Overridable Property FINALApproaches As ICollection(Of FINALApproach)
#End Region

#Region "Position wrappers"
    Public Property Position_Latitude As Double
        Get
            If Position Is Nothing OrElse Position.Latitude Is Nothing Then Return 0
            Return Position.Latitude.Value
        End Get
        Set(value As Double)
            If Position Is Nothing Then Position = New GeoPoint
            Position.Latitude = CSng(value)
        End Set
    End Property

    Public Property Position_Longitude As Double
        Get
            If Position Is Nothing OrElse Position.Longitude Is Nothing Then Return 0
            Return Position.Longitude.Value
        End Get
        Set(value As Double)
            If Position Is Nothing Then Position = New GeoPoint
            Position.Longitude = CSng(value)
        End Set
    End Property

    Public ReadOnly Property PositionLatLon As GMap.NET.PointLatLng
        Get
            Return New GMap.NET.PointLatLng(Position_Latitude, Position_Longitude)
        End Get
    End Property
#End Region

#Region "Names"
    ''' <summary>The designation without an "RW" prefix, e.g. "28L".</summary>
    Public ReadOnly Property Designation As String
        Get
            If Name Is Nothing Then Return Nothing
            Dim n = Name.Trim.ToUpper
            If n.StartsWith("RW") Then n = n.Substring(2)
            Return n
        End Get
    End Property

    Public ReadOnly Property RwyName As String
        Get
            Return Designation
        End Get
    End Property

    ''' <summary>The threshold this runway end is used from, e.g. "28L".</summary>
    Public ReadOnly Property InUseThreshold As String
        Get
            Return Designation
        End Get
    End Property

    Public ReadOnly Property FullName As String
        Get
            If Name Is Nothing Then Return Nothing
            Return "Runway " & Designation
        End Get
    End Property

    ''' <summary>The number part of the designation as written, e.g. "09" for 09L.</summary>
    Public ReadOnly Property RwyNumber As String
        Get
            Dim d = Designation
            If d Is Nothing Then Return ""
            Return New String(d.TakeWhile(Function(c) Char.IsDigit(c)).ToArray)
        End Get
    End Property

    ''' <summary>The runway number, e.g. 9 for 09L (0 when the name has none).</summary>
    Public ReadOnly Property RunwayNumber As Integer
        Get
            Dim n As Integer
            Integer.TryParse(RwyNumber, n)
            Return n
        End Get
    End Property

    ''' <summary>Ten times the runway number, e.g. 90 for 09L (the heading the number stands for).</summary>
    Public ReadOnly Property Number As Integer
        Get
            Return RunwayNumber * 10
        End Get
    End Property

    ''' <summary>The letter after the number: "L", "R", "C" or "".</summary>
    Public ReadOnly Property SubName As String
        Get
            Dim d = Designation
            If d Is Nothing Then Return ""
            Return d.Substring(RwyNumber.Length)
        End Get
    End Property

    ''' <summary>The letter as a word for flight-plan files: LEFT, RIGHT, CENTER or "".</summary>
    Public ReadOnly Property RwyDesignator As String
        Get
            Select Case SubName
                Case "L" : Return "LEFT"
                Case "R" : Return "RIGHT"
                Case "C" : Return "CENTER"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>E.g. "Two Eight Left".</summary>
    Public ReadOnly Property SpokenName As String
        Get
            Dim s = GeneratePhonetic(RwyNumber)
            Select Case SubName
                Case "L" : s &= " Left"
                Case "R" : s &= " Right"
                Case "C" : s &= " Center"
            End Select
            Return s
        End Get
    End Property

    Public Function GetSpokenName() As String
        Return SpokenName
    End Function
#End Region

#Region "Units"
    Public ReadOnly Property ElevationFt As Single
        Get
            Return Elevation.GetValueOrDefault
        End Get
    End Property

    Public Property LengthFt As Integer
        Get
            Return CInt(Length.GetValueOrDefault)
        End Get
        Set(value As Integer)
            Length = value
        End Set
    End Property

    Public ReadOnly Property Length_m As Single
        Get
            Return CSng(Length.GetValueOrDefault * 0.3048)
        End Get
    End Property

    Public ReadOnly Property RunwayWidth As Single
        Get
            Return Width.GetValueOrDefault
        End Get
    End Property

    ''' <summary>Pattern altitude above sea level: the runway's own, else the default height above it.</summary>
    Public ReadOnly Property PatternAltitudeFt As Integer
        Get
            If PatternAltitude.GetValueOrDefault > 0 Then Return CInt(ElevationFt + PatternAltitude.Value)
            Return CInt(ElevationFt + gVFRPatternAGL)
        End Get
    End Property

    ''' <summary>PatternAltitudeFt rounded to the nearest hundred feet.</summary>
    Public ReadOnly Property ConvertedPatternAltitude As Integer
        Get
            Return CInt(Math.Round(PatternAltitudeFt / 100.0) * 100)
        End Get
    End Property

    ''' <summary>"left" or "right", as spoken in pattern instructions.</summary>
    Public ReadOnly Property CurrentPatternDirection As String
        Get
            If Not String.IsNullOrEmpty(PatternDirection) AndAlso PatternDirection.Trim.ToUpper.StartsWith("R") Then Return "right"
            Return "left"
        End Get
    End Property
#End Region

#Region "Geometry"
    ''' <summary>The airport's magnetic variation, as the airport window's runway tab shows it.</summary>
    Public ReadOnly Property RunwayVariation As Single
        Get
            If Airport Is Nothing Then Return 0
            Return Airport.MagVar.GetValueOrDefault
        End Get
    End Property

    Private ReadOnly Property TrueHeading As Single
        Get
            Return CSng((Heading.GetValueOrDefault + RunwayVariation + 360) Mod 360)
        End Get
    End Property

    Private ReadOnly Property LengthNM As Single
        Get
            Return CSng(Length.GetValueOrDefault / 6076.12)
        End Get
    End Property

    ''' <summary>The runway end facing this one (same airport, heading about 180 degrees off, nearest).</summary>
    Public ReadOnly Property OppositeRunway As Runway
        Get
            If Airport Is Nothing OrElse Airport.Runways Is Nothing OrElse Not Heading.HasValue Then Return Nothing
            Return (From r In Airport.Runways
                    Where r IsNot Me AndAlso r.Heading.HasValue AndAlso
                          Math.Abs(Geo.TurnToBearingDegrees(r.Heading.Value, (Heading.Value + 180) Mod 360)) <= 10
                    Order By r.Position.DistanceFromNM(FarEndByLength)).FirstOrDefault
        End Get
    End Property

    ''' <summary>Magnetic heading of the other direction.</summary>
    Public ReadOnly Property OppositeRunwayHeading As Single?
        Get
            If Not Heading.HasValue Then Return Nothing
            Return (Heading.Value + 180) Mod 360
        End Get
    End Property

    Private ReadOnly Property FarEndByLength As GeoPoint
        Get
            Return Geo.GetLatLonOfRadialDistanceNM(Position, TrueHeading, LengthNM)
        End Get
    End Property

    ''' <summary>The far end of the runway: the opposite threshold, else projected by length.</summary>
    Private ReadOnly Property FarEnd As GeoPoint
        Get
            Dim o = OppositeRunway
            If o IsNot Nothing AndAlso o.Position IsNot Nothing AndAlso Not o.Position.IsEmpty Then Return o.Position
            Return FarEndByLength
        End Get
    End Property

    ''' <summary>This runway end as a path (from its threshold along its heading).</summary>
    Public ReadOnly Property RunwayPath As Runway
        Get
            Return Me
        End Get
    End Property

    ''' <summary>The other end as a path: the opposite runway, else an end made from this one.</summary>
    Public ReadOnly Property OppositeRunwayPath As Runway
        Get
            Dim o = OppositeRunway
            If o IsNot Nothing Then Return o
            Return New Runway With {.Name = Name, .Heading = OppositeRunwayHeading, .Length = Length, .Width = Width,
                                    .Elevation = Elevation, .Position = FarEndByLength, .Airport = Airport}
        End Get
    End Property

    Private _MidPosition As GeoPoint
    Public Property MidPosition As GeoPoint
        Get
            If _MidPosition Is Nothing OrElse _MidPosition.IsEmpty Then
                If Position Is Nothing OrElse Position.IsEmpty Then Return _MidPosition
                Dim f = FarEnd
                Return Geo.GetLatLonOfRadialDistanceNM(Position, Geo.GetTrueCourseDegrees(Position, f), CSng(Geo.GetDistanceNM(Position, f) / 2))
            End If
            Return _MidPosition
        End Get
        Set(value As GeoPoint)
            _MidPosition = value
        End Set
    End Property

    Public ReadOnly Property MidPos As GeoPoint
        Get
            Return MidPosition
        End Get
    End Property

    ''' <summary>Where the takeoff roll starts: the threshold.</summary>
    Public ReadOnly Property TakeoffPosition As GeoPoint
        Get
            Return Position
        End Get
    End Property

    ''' <summary>The touchdown aiming point, 1000 ft past the threshold.</summary>
    Public ReadOnly Property LandingPosition As GeoPoint
        Get
            Return Geo.GetLatLonOfRadialDistanceNM(Position, TrueHeading, CSng(Math.Min(1000, Length.GetValueOrDefault / 2) / 6076.12))
        End Get
    End Property

    ''' <summary>The threshold as a pattern point named as the runway.</summary>
    Public ReadOnly Property ThresholdPoint As PatternGeoPoint
        Get
            Return New PatternGeoPoint With {.GeoPt = Position, .MinAltitude = CInt(ElevationFt), .Name = Name}
        End Get
    End Property

    ''' <summary>Distance in NM from the threshold.</summary>
    Public ReadOnly Property DistanceTo(Pos As GeoPoint) As Single
        Get
            If Position Is Nothing OrElse Position.IsEmpty OrElse Pos Is Nothing OrElse Pos.IsEmpty Then Return Single.MaxValue
            Return CSng(Geo.GetDistanceNM(Position, Pos))
        End Get
    End Property

    ''' <summary>Distance in NM of Pos from the extended centerline.</summary>
    Public Function DistanceOffCenterlineNM(Pos As GeoPoint) As Double
        If Pos Is Nothing OrElse Pos.IsEmpty OrElse Position Is Nothing OrElse Position.IsEmpty Then Return Double.MaxValue
        Return Math.Abs(Geo.GetDistanceOffCourseNM(Position, FarEnd, Pos))
    End Function

    ''' <summary>Distance in feet of Pos along the centerline from the threshold (negative before it).</summary>
    Private Function DistanceAlongFt(Pos As GeoPoint) As Double
        Dim f = FarEnd
        Return Geo.GetDistanceAlongTrackNM(Position.Latitude, Position.Longitude, f.Latitude, f.Longitude, Pos.Latitude, Pos.Longitude) * 6076.12
    End Function

    ''' <summary>True when Pos lies alongside the runway between the threshold and AlongFt feet from it.</summary>
    Public Function IsOnCenterLine(Pos As GeoPoint, AlongFt As Double) As Boolean
        If Pos Is Nothing OrElse Pos.IsEmpty OrElse Position Is Nothing OrElse Position.IsEmpty Then Return False
        Dim a = DistanceAlongFt(Pos)
        Return a >= 0 AndAlso a <= AlongFt
    End Function

    ''' <summary>True when Pos is on the runway surface (half the width either side, threshold to far end).</summary>
    Public Function PositionOverRunway(Pos As GeoPoint) As Boolean
        If Pos Is Nothing OrElse Pos.IsEmpty OrElse Position Is Nothing OrElse Position.IsEmpty Then Return False
        Dim halfWidthNM = Math.Max(Width.GetValueOrDefault(150), 50) / 2 / 6076.12
        Return IsOnCenterLine(Pos, Length.GetValueOrDefault) AndAlso DistanceOffCenterlineNM(Pos) <= halfWidthNM
    End Function

    ''' <summary>True when Pos is within DistNM of the runway (either side or beyond either end).</summary>
    Public Function PositionNearRunway(Pos As GeoPoint, DistNM As Double) As Boolean
        If Pos Is Nothing OrElse Pos.IsEmpty OrElse Position Is Nothing OrElse Position.IsEmpty Then Return False
        Dim a = DistanceAlongFt(Pos) / 6076.12
        Return a >= -DistNM AndAlso a <= LengthNM + DistNM AndAlso DistanceOffCenterlineNM(Pos) <= DistNM
    End Function

    ''' <summary>True when Pos is on the runway within 0.1 NM of its far end.</summary>
    Public Function PositionNearRunwayEnd(Pos As GeoPoint) As Boolean
        If Pos Is Nothing OrElse Pos.IsEmpty Then Return False
        Return PositionNearRunway(Pos, 0.05) AndAlso Geo.GetDistanceNM(FarEnd, Pos) <= 0.1
    End Function

    ''' <summary>True when Pos is near the threshold, lined up for takeoff or at the holding point.</summary>
    Public Function NearTakoffPosition(Pos As GeoPoint) As Boolean
        If Pos Is Nothing OrElse Pos.IsEmpty OrElse Position Is Nothing OrElse Position.IsEmpty Then Return False
        Return Geo.GetDistanceNM(TakeoffPosition, Pos) <= 0.15
    End Function
#End Region

#Region "Equality"
    ''' <summary>The same runway: the same object, or the same designation at the same airport (as loaded from either database).</summary>
    Public Shared Operator =(a As Runway, b As Runway) As Boolean
        If a Is b Then Return True
        If a Is Nothing OrElse b Is Nothing Then Return False
        Dim sameAirport = If(a.Airport IsNot Nothing AndAlso b.Airport IsNot Nothing, a.Airport.ICAO_Code = b.Airport.ICAO_Code, a.Airport_Id = b.Airport_Id)
        Return sameAirport AndAlso String.Equals(a.Designation, b.Designation, StringComparison.OrdinalIgnoreCase)
    End Operator

    Public Shared Operator <>(a As Runway, b As Runway) As Boolean
        Return Not a = b
    End Operator
#End Region

#Region "Use and wind"
    ''' <summary>Closed when neither landing nor takeoff is allowed.</summary>
    Public ReadOnly Property IsClosed As Boolean
        Get
            Return Landing = False AndAlso Takeoff = False
        End Get
    End Property

    Public ReadOnly Property Active As Boolean
        Get
            Return Not IsClosed
        End Get
    End Property

    ''' <summary>Open and within the aircraft's crosswind and tailwind limits in the airport's current wind.</summary>
    Public ReadOnly Property ActiveRunway As Boolean
        Get
            Return Active AndAlso Not WindTooHigh
        End Get
    End Property

    ''' <summary>Set when the runway was chosen by hand and must not be replaced automatically.</summary>
    Public Property NoAutoSelect As Boolean

    Private ReadOnly Property WindDirection As Integer
        Get
            If Airport Is Nothing Then Return 0
            Return Airport.CurrentWindDirection
        End Get
    End Property

    Private ReadOnly Property WindSpeed As Integer
        Get
            If Airport Is Nothing Then Return 0
            Return Airport.CurrentWindSpeed
        End Get
    End Property

    ''' <summary>Crosswind component (kt) of the airport's current wind.</summary>
    Public ReadOnly Property CrosswindFactor As Single
        Get
            If WindSpeed = 0 OrElse Not Heading.HasValue Then Return 0
            Return CSng(Math.Abs(CDbl(Geo.GetCrosswind(WindDirection, WindSpeed, CInt(Heading.Value)))))
        End Get
    End Property

    ''' <summary>Tailwind component (kt) of the airport's current wind; 0 with a headwind.</summary>
    Public ReadOnly Property TailwindFactor As Single
        Get
            If WindSpeed = 0 OrElse Not Heading.HasValue Then Return 0
            Return CSng(Math.Max(0, Geo.GetHeadTailwind(If(WindDirection = 0, 360, WindDirection), WindSpeed, If(CInt(Heading.Value) = 0, 360, CInt(Heading.Value)))))
        End Get
    End Property

    Public ReadOnly Property WindTooHigh As Boolean
        Get
            Return CrosswindFactor > gAcftMaxCrosswind OrElse TailwindFactor > gAcftMaxTailwind
        End Get
    End Property

    Public ReadOnly Property WithinWindAndMinLengthLimits As Boolean
        Get
            Return Not WindTooHigh AndAlso LengthFt >= Math.Max(gAcftMinTakeoffRwyLength, gAcftMinLandingRwyLength)
        End Get
    End Property

    ''' <summary>Preference for choosing among runways: headwind, length and the no-wind preference.</summary>
    Public ReadOnly Property Weight As Double
        Get
            Dim headwind As Double = 0
            If WindSpeed > 0 AndAlso Heading.HasValue Then
                headwind = -Geo.GetHeadTailwind(If(WindDirection = 0, 360, WindDirection), WindSpeed, If(CInt(Heading.Value) = 0, 360, CInt(Heading.Value)))
            End If
            Return headwind + LengthFt / 1000.0 + If(PreferredRunwayNoWind = True, 5, 0)
        End Get
    End Property

    ''' <summary>True for a runway heading within 10 degrees of Rwy's (itself included); with no argument, whether this runway has parallels.</summary>
    Public Function IsParallel(Optional Rwy As Runway = Nothing) As Boolean
        If Rwy Is Nothing Then Return ParallelRunways.Count > 0
        If Not Heading.HasValue OrElse Not Rwy.Heading.HasValue Then Return False
        Return Math.Abs(Geo.TurnToBearingDegrees(Heading.Value, Rwy.Heading.Value)) <= 10
    End Function

    ''' <summary>The other runways of the airport used in the same direction.</summary>
    Public ReadOnly Property ParallelRunways As List(Of Runway)
        Get
            If Airport Is Nothing OrElse Airport.Runways Is Nothing OrElse Not Heading.HasValue Then Return New List(Of Runway)
            Return (From r In Airport.Runways Where r IsNot Me AndAlso r.Active AndAlso r.Heading.HasValue AndAlso
                                                   Math.Abs(Geo.TurnToBearingDegrees(Heading.Value, r.Heading.Value)) <= 10).ToList
        End Get
    End Property

    ''' <summary>The runway to use in this runway's place: the preferred one of its parallels, else itself.</summary>
    Public ReadOnly Property RunwayDivergentOrParallel As Runway
        Get
            Dim p = ParallelRunways.Where(Function(r) r.PreferredRunwayNoWind = True AndAlso r.ActiveRunway).FirstOrDefault
            If p IsNot Nothing AndAlso Me.PreferredRunwayNoWind <> True Then Return p
            Return Me
        End Get
    End Property

    ''' <summary>Distance (NM) from the runway within which arriving AI traffic is handed to the tower.</summary>
    Public Property AILandingApproachTransferDistance As Integer = 10
#End Region

#Region "Procedures and patterns"
    Public ReadOnly Property ILS As ILS
        Get
            If ILSs Is Nothing Then Return Nothing
            Return ILSs.FirstOrDefault
        End Get
    End Property

    ''' <summary>The airport's SIDs whose runway transition serves this runway (RWnnX, RWnnB for all parallels, ALL).</summary>
    Public ReadOnly Property SIDs As List(Of SID)
        Get
            If Airport Is Nothing OrElse Airport.SIDs Is Nothing Then Return New List(Of SID)
            Dim names = {Designation, "RW" & Designation, "RW" & RwyNumber & "B", "ALL"}
            Return (From s In Airport.SIDs Where s.TransitionName IsNot Nothing AndAlso names.Contains(s.TransitionName.Trim.ToUpper)).ToList
        End Get
    End Property

    Private ReadOnly Property PatternLetter As String
        Get
            Return If(CurrentPatternDirection = "right", "R", "L")
        End Get
    End Property

    Private _VFRPattern As TrafficPattern
    Public Sub SetVFRPattern(Pos As GeoPoint)
        _VFRPattern = New TrafficPattern(Me, "R", PatternLetter, Pos)
    End Sub

    ''' <summary>The regular traffic pattern, made for Pos when not set yet.</summary>
    Public ReadOnly Property VFRPattern(Pos As GeoPoint) As TrafficPattern
        Get
            If _VFRPattern Is Nothing Then SetVFRPattern(Pos)
            Return _VFRPattern
        End Get
    End Property

    Private _StraightInPattern As TrafficPattern
    Public ReadOnly Property StraightInPattern As TrafficPattern
        Get
            If _StraightInPattern Is Nothing Then _StraightInPattern = New TrafficPattern(Me, "S", PatternLetter, Nothing)
            Return _StraightInPattern
        End Get
    End Property

    Private _OverheadPattern As TrafficPattern
    Public Sub SetOverheadPattern(Pos As GeoPoint)
        _OverheadPattern = New TrafficPattern(Me, "O", PatternLetter, Pos)
    End Sub

    Public ReadOnly Property OverheadPattern As TrafficPattern
        Get
            Return _OverheadPattern
        End Get
    End Property
#End Region

End Class
