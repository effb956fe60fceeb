' Wraps one AI traffic aircraft from either an FSUIPC AIPlaneInfo or an AIInfoXP record behind a
' single set of properties, choosing the source by which field is set and testing _AIInfo first.
' Derived properties compare it with the user's aircraft in gAcft to give distance, bearing, clock
' position, vertical separation and a traffic alert. Other members test it against runways and the
' taxi paths of the nearest airport. Both constructors attach checkPositionChanged to the
' simulator's once-a-second timer when gSim exists. That handler raises position events and
' refreshes the on-ground state, and reading OnGround can itself raise AITrafficAirborneChanged,
' so any runway or taxiway test that reads OnGround may fire that event.
Imports System.Runtime.CompilerServices
Imports FSUIPC

Public Class simAIAcft
    ''' <summary>
    ''' The constructors set only one of the two source fields; every property tests _AIInfo first,
    ''' so it takes precedence if SetAIInfoXP later fills the other.
    ''' </summary>
    Private WithEvents _AIInfo As AIPlaneInfo = Nothing
    Private _AIInfoXP As AIInfoXP = Nothing
    Const XPGoundRange As Integer = 1026
    ''' <summary>
    ''' Cache for the Id property; a value below 1 means it is not yet resolved and is read again
    ''' from the source.
    ''' </summary>
    Private _Id As Integer

    Public NoJoy As Boolean ' true if acft was used to be detected but could not be recogniced - used to avid blinking
    Public AlertTimestamp As DateTime = Nothing 'datetstamp if alert was active

#Region "AIPlaneInfo->AIInfoXP conversiom"
    ''' <summary>
    ''' If gSim is Nothing when the object is built, no timer handler is attached and this instance
    ''' never gets position or airborne checks.
    ''' </summary>
    Sub New(XPPlaneInfo As AIInfoXP)
        _AIInfo = Nothing
        _AIInfoXP = XPPlaneInfo
        If gSim IsNot Nothing Then AddHandler gSimSecondTimerFired, AddressOf checkPositionChanged
    End Sub
    Sub New(PlaneInfo As AIPlaneInfo)
        _AIInfo = PlaneInfo
        _AIInfoXP = Nothing
        If gSim IsNot Nothing Then AddHandler gSimSecondTimerFired, AddressOf checkPositionChanged
    End Sub
#End Region

#Region "readonly developped properties"
    ''' <summary>
    ''' True only when a user aircraft exists, Distance is within gTrafficAlertProximity and the
    ''' altitude gap is within the converted vertical limit. For example, a target 1.50 NM away with
    ''' a proximity of 2 passes the first test; if the user is at 5000 and the target at 5600 with a
    ''' limit of 500, the 600 gap fails and the result is False.
    ''' </summary>
    ReadOnly Property TrafficAlert As Boolean
        Get

            If gAcft IsNot Nothing Then
                If Distance <= gTrafficAlertProximity Then
                    If Math.Abs(gAcft.ActualAltitudeMSL - Altitude) <= Geo.ConvertAltitudeFt(gTrafficVertSeparationFt, False) Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Fallback order is ATC identifier, then airline and flight number joined by a space (both are
    ''' needed), then the fixed text "AI Traffic"; XP-fed aircraft always get an empty name.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            If _AIInfo IsNot Nothing Then
                If Not String.IsNullOrEmpty(_AIInfo.ATCIdentifier) Then
                    Return _AIInfo.ATCIdentifier
                ElseIf Not String.IsNullOrEmpty(_AIInfo.Airline) AndAlso Not String.IsNullOrEmpty(_AIInfo.FlightNumber) Then
                    Return _AIInfo.Airline & Chr(32) & _AIInfo.FlightNumber
                Else
                    Return "AI Traffic"
                End If

            Else
                Return ""
            End If
        End Get
    End Property
    Friend Function FormatComFrequency(Frequency As UInt16) As String
        ' A UInt16 always pads to six digits here, for example 22800 becomes "022800", so the
        ' two-character split below always has enough characters.
        Dim Tmp As String = Frequency.ToString("000000")
        If Tmp.Length >= 2 Then
            Tmp = Chr(34) & Tmp.Substring(0, 2) & "." & Tmp.Substring(2)
            If IsNumeric(Tmp) Then
                If Val(Tmp) > 137.0 Then
                    Tmp = Tmp.Insert(1, Chr(34)).Replace(".", "")
                    Tmp = Tmp.Insert(3, ".")
                End If
                If Tmp.Last = "0" OrElse Tmp.Last = "2" Then
                    Tmp &= "5"
                End If
                Return Tmp

            End If
        End If
        Return Chr(34)
    End Function


    ''' <summary>
    ''' Only FSUIPC aircraft carry a radio frequency; XP aircraft return an empty string.
    ''' </summary>
    ReadOnly Property Com1 As String
        Get

            If _AIInfo IsNot Nothing Then
                Return FormatComFrequency(_AIInfo.Com1)
            Else
                Return ""
            End If

        End Get
    End Property

    ''' <summary>
    ''' Map marker for this aircraft, set and read by map code; nothing in this class uses it.
    ''' </summary>
    Public Property Marker As GMapMarkerX
#End Region

#Region "readonly shadowed members"
    ReadOnly Property AIInfo As AIPlaneInfo
        Get
            Return _AIInfo
        End Get
    End Property
    ReadOnly Property AIXPInfo As AIInfoXP
        Get
            Return _AIInfoXP
        End Get
    End Property
    ''' <summary>
    ''' Resolved on a read while still below 1, then cached. The FSUIPC ID is taken as its absolute
    ''' value, so a negative ID still gives the positive Id that checkPositionChanged requires
    ''' before doing any work. An ID of 0 leaves the cache at 0, so the source is read again on
    ''' every access.
    ''' </summary>
    ReadOnly Property Id As Integer
        Get
            If _Id < 1 Then
                If _AIInfo IsNot Nothing Then
                    _Id = Math.Abs(_AIInfo.ID)
                ElseIf _AIInfoXP IsNot Nothing Then
                    _Id = _AIInfoXP.id.ToString()
                End If
            End If
            Return _Id
        End Get
    End Property

    ReadOnly Property ATCIdentifier As String
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.ATCIdentifier
            ElseIf _AIInfoXP IsNot Nothing Then
                ' For XP aircraft the numeric id is returned as text.
                Return _AIInfoXP.id.ToString()
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' XP aircraft carry no traffic state and always report Sleeping.
    ''' </summary>
    ReadOnly Property State As AITrafficStatus
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.State
            Else
                Return AITrafficStatus.Sleeping
            End If
        End Get
    End Property
    ''' <summary>
    ''' FSUIPC supplies its own bearing; for XP it is computed from the user's position to this
    ''' aircraft, which needs gAcft to be set.
    ''' </summary>
    ReadOnly Property TrueBearingTo As Integer
        Get
            If _AIInfo IsNot Nothing Then
                Return Math.Round(_AIInfo.BearingTo)
            Else
                Return Math.Round(gAcft.Position.BearingToTrue(Me.Position))
            End If
        End Get
    End Property
    ''' <summary>
    ''' Gives the size of the turn from this aircraft's magnetic heading to the bearing of Pos,
    ''' rounded to whole degrees; the turn direction is dropped by Math.Abs.
    ''' </summary>
    Function TurnToPosition(Pos As GeoPoint) As Integer
        Dim Bearing As Single = Me.Position.BearingToTrue(Pos)
        Return Math.Abs(Math.Round(Geo.TurnToBearingDegrees(Me.HeadingMag, Bearing)))

    End Function
    Function DistanceTo(Pos As GeoPoint)
        Return Me.Position(Pos)
    End Function
    ''' <summary>
    ''' Angle from the user's magnetic heading to this aircraft, normalised by adding 360 before
    ''' Mod: a turn of -30 gives (-30+360) Mod 360 = 330, and a turn of 30 gives 30. For XP the
    ''' magnetic bearing comes from the two positions and gSim.MagVar; with no source the getter
    ''' falls through and returns 0.
    ''' </summary>
    ReadOnly Property RelativeBearingTo As Integer
        Get
            If _AIInfo IsNot Nothing Then
                Return Math.Round((Geo.TurnToBearingDegrees(gAcft.MagHeading, _AIInfo.BearingToMagnetic) + 360) Mod 360)
            ElseIf _AIInfoXP IsNot Nothing Then
                Return Math.Round((Geo.TurnToBearingDegrees(gAcft.MagHeading, Geo.GetMagneticCourseDegrees(gAcft.Position, Position, gSim.MagVar)) + 360) Mod 360)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each clock hour covers 30 degrees: a relative bearing of 95 gives 95/30 = 3.17, which rounds
    ''' to 3; a bearing of 355 gives 11.83, which rounds to 12; anything under 15 rounds to 0 and is
    ''' shown as 12.
    ''' </summary>
    ReadOnly Property ClockBearing As String
        Get
            Dim Pos As Integer = Math.Round(RelativeBearingTo / 30.0)
            If Pos = 0 Then Pos = 12
            If Pos < 0 Then Pos += 12
            Return GenerateMediumNumberPhonetic(Pos) & " O'Clock"
        End Get
    End Property
    ReadOnly Property GroundSpeed As Double
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.GroundSpeed
            Else
                Return _AIInfoXP.GroundSpeed
            End If
        End Get
    End Property
    ''' <summary>
    ''' Nautical miles to the user's aircraft, rounded to two decimals; TrafficAlert compares this
    ''' against gTrafficAlertProximity.
    ''' </summary>
    ReadOnly Property Distance As Single
        Get
            If _AIInfo IsNot Nothing Then
                Return Math.Round(_AIInfo.DistanceNM, 2)
            ElseIf _AIInfoXP IsNot Nothing Then
                Return Math.Round(_AIInfoXP.Position(gAcft.Position), 2)
            End If
        End Get
    End Property
    ReadOnly Property VerticalSeparationFt As Integer
        Get
            If _AIInfo IsNot Nothing Then
                Return Math.Round(_AIInfo.AltitudeDifferenceFeet)
            ElseIf _AIInfoXP IsNot Nothing Then
                ' The XP branch subtracts the user's altitude from this aircraft's, so a positive
                ' result means this aircraft is above.
                Return Math.Round(_AIInfoXP.AltitudeFt - gAcft.ActualAltitudeMSL)
            End If
        End Get
    End Property

    ''' <summary>
    ''' One GeoPoint instance is reused across reads, and its coordinates are overwritten in place,
    ''' so any caller holding a returned reference sees it move on the next read.
    ''' </summary>
    ReadOnly Property Position As GeoPoint
        Get
            If _AIInfo IsNot Nothing Then
                If _Position Is Nothing Then
                    _Position = New GeoPoint(_AIInfo.Location.Latitude.DecimalDegrees, _AIInfo.Location.Longitude.DecimalDegrees)
                Else
                    _Position.Latitude = _AIInfo.Location.Latitude.DecimalDegrees
                    _Position.Longitude = _AIInfo.Location.Longitude.DecimalDegrees
                End If
            ElseIf _AIInfoXP IsNot Nothing Then
                If _Position Is Nothing Then
                    ' The first XP read keeps whatever object _AIInfoXP.Position returns, and
                    ' later reads write coordinates into that same object.
                    _Position = _AIInfoXP.Position

                Else
                    _Position.Latitude = _AIInfoXP.Position.Latitude
                    _Position.Longitude = _AIInfoXP.Position.Longitude

                End If
            Else
                ' With no source, a new default GeoPoint is returned on every read.
                _Position = New GeoPoint()
            End If
            Return _Position
        End Get
    End Property
    Private _Position As GeoPoint


    ReadOnly Property RunwayAssigned As String
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.RunwayAssigned.ToString()
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Normalises the FSUIPC runway text by removing spaces and null characters, then adds a prefix
    ''' to short designators (one character, or two ending in a non-digit); OnFinal and OnTakeoffLeg
    ''' compare the result with Runway.RwyName.
    ''' </summary>
    ReadOnly Property AssignedRwyName As String
        Get
            Dim Tmp As String = ""
            If Not String.IsNullOrEmpty(RunwayAssigned) Then
                Tmp = RunwayAssigned
                If Tmp <> Chr(34) Then
                    Tmp = Tmp.Replace(" ", "").Replace(vbNullChar, "").Trim()

                    If Tmp.Length = 1 OrElse (Not IsNumeric(Tmp.Last) AndAlso Tmp.Length = 2) Then
                        Tmp = Chr(34) & Tmp
                    End If
                End If
            End If
            Return Tmp
        End Get
    End Property

    ReadOnly Property DepartureAirportICAO As String
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.DepartureICAO
            Else
                Return ""
            End If
        End Get
    End Property

    ReadOnly Property DestinationAirportICAO As String
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.ArrivalICAO
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Recomputed on every read from the current position, with the argument 25; Taxiway and
    ''' NextTaxiwayIntersection each call it again.
    ''' </summary>
    ReadOnly Property NearestAirport As Airport
        Get
            Return FlightData.GetNearestLandAirport(Position, 25)
        End Get
    End Property
    ''' <summary>
    ''' Only while on ground, this picks the nearest taxi path of at least two points within 0.25 NM
    ''' whose heading, in either direction, passes HeadingMatches with 10 against this aircraft's
    ''' magnetic heading.
    ''' </summary>
    ReadOnly Property Taxiway As TaxiPath
        Get
            Dim Apt As Airport = NearestAirport()
            If OnGround AndAlso Apt IsNot Nothing Then
                Dim List As List(Of TaxiPath) = (From O In Apt.TaxiPathList Where O.TaxiPoints.Count > 1 AndAlso
                                                 O.DistanceNM(Position) < 0.25 AndAlso
                                                 (HeadingMatches(HeadingMag, O.MagHeading, 10) OrElse HeadingMatches(HeadingMag, O.MagHeadingReverse, 10)) Select O).ToList
                If List.Count > 0 Then
                    'compare distance
                    Return (From D In List Order By D.DistanceNM(Position)).FirstOrDefault


                End If
            End If
            Return Nothing
        End Get
    End Property
    ReadOnly Property NextTaxiwayIntersection As TaxiPath
        Get
            Dim Apt As Airport = NearestAirport()
            If OnGround AndAlso Apt IsNot Nothing Then
                ' The starting path is chosen as in Taxiway but without the two-point minimum; the
                ' first candidate point must be a junction (shared by more than one path) that
                ' lies ahead within 30 degrees.
                Dim TaxiwayFrom As TaxiPath = (From O In Apt.TaxiPathList Where O.DistanceNM(Position) < 0.25 AndAlso
                                                         (HeadingMatches(HeadingMag, O.MagHeading, 10) OrElse HeadingMatches(HeadingMag, O.MagHeadingReverse, 10)) Order By O.DistanceNM(Position) Select O).FirstOrDefault
                If TaxiwayFrom IsNot Nothing Then
                    'we search for the nextpoint 
                    Dim TaxiwayPoint As TaxiPoint = (From O In TaxiwayFrom.TaxiPoints Where O.TaxiPaths.Count > 1 AndAlso
                                HeadingMatches(Geo.GetMagneticCourseDegrees(Position, O.Position, Apt.MagVar), HeadingMag, 30)
                                                     ).FirstOrDefault

                    ' With no junction ahead, this steps to a point ahead, moves to the other
                    ' segment of the same name that meets there, and takes that segment's other
                    ' point, whether or not that point is a junction. It returns Nothing when no
                    ' point lies ahead or the name does not continue.
                    While TaxiwayPoint Is Nothing
                        'we have the current point, now we want to know the next segment. if it has 3 choices, we wont take it. if only 2 choices yes.
                        TaxiwayPoint = (From O In TaxiwayFrom.TaxiPoints Where HeadingMatches(Geo.GetMagneticCourseDegrees(Position, O.Position, Apt.MagVar), HeadingMag, 30)).FirstOrDefault
                        If TaxiwayPoint IsNot Nothing Then
                            TaxiwayFrom = (From O In TaxiwayPoint.TaxiPaths Where O.Name = TaxiwayFrom.Name AndAlso Not (TaxiwayFrom.Id = O.Id)).FirstOrDefault
                            If TaxiwayFrom IsNot Nothing Then
                                TaxiwayPoint = (From O In TaxiwayFrom.TaxiPoints Where O.Id <> TaxiwayPoint.Id).FirstOrDefault
                            Else
                                Return Nothing
                            End If
                        Else
                            Return Nothing
                        End If


                    End While

                    ' The result is the first other named path at that point whose name differs
                    ' from the current taxiway, so it is Nothing when only same-named or unnamed
                    ' paths meet there.
                    If TaxiwayPoint IsNot Nothing Then
                        'just return any available path now
                        Dim Res = (From O In TaxiwayPoint.TaxiPaths Where O.Id <> TaxiwayFrom.Id AndAlso Not String.IsNullOrEmpty(O.Name) AndAlso O.Name <> TaxiwayFrom.Name).FirstOrDefault

                        Return Res
                    End If
                End If
            End If
            Return Nothing
        End Get
    End Property
    ReadOnly Property HeadingTrue As Single
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.HeadingDegrees
            ElseIf _AIInfoXP IsNot Nothing Then
                Return _AIInfoXP.Heading
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' XP headings are converted by subtracting gSim.MagVar and adding 360 before Mod; for example,
    ''' 5 with MagVar 10 gives (5-10+360) Mod 360 = 355.
    ''' </summary>
    ReadOnly Property HeadingMag As Single
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.HeadingDegreesMag()
            ElseIf _AIInfoXP IsNot Nothing Then
                Return (_AIInfoXP.Heading - gSim.MagVar + 360) Mod 360
            Else
                Return 0
            End If
        End Get
    End Property
    ReadOnly Property BearingFromAcftMag As Single
        Get
            If _AIInfo IsNot Nothing Then
                Return _AIInfo.BearingToMagnetic
            ElseIf _AIInfoXP IsNot Nothing Then
                Return _AIInfoXP.Bearing
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Infinity and NaN become 0 before the Integer conversion, which would otherwise throw
    ''' OverflowException; any other exception is logged through Trace and also gives 0. XP values
    ''' are truncated, so 1234.9 becomes 1234, while the FSUIPC value goes through VB's implicit
    ''' conversion, which rounds.
    ''' </summary>
    ReadOnly Property AltitudeFeet As Integer
        Get
            Try
                If _AIInfo IsNot Nothing Then
                    If Double.IsInfinity(_AIInfo.AltitudeFeet) OrElse Double.IsNaN(_AIInfo.AltitudeFeet) Then Return 0
                    Return _AIInfo.AltitudeFeet

                ElseIf _AIInfoXP IsNot Nothing Then
                    If Double.IsInfinity(_AIInfoXP.AltitudeFt) OrElse Double.IsNaN(_AIInfoXP.AltitudeFt) Then Return 0

                    Return Math.Truncate(_AIInfoXP.AltitudeFt)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Trace.WriteLine("AIAircraft AltitudeFeet failed with exception " & ex.ToString() & " _AIinfo is nothing= " & (_AIInfo IsNot Nothing).ToString() & " _AIInfoXP is nothing = " & (_AIInfoXP IsNot Nothing).ToString())
                Return 0
            End Try

        End Get
    End Property

    ''' <summary>
    ''' The unit follows gUnitsOfMeasure (metres when Metric, otherwise feet), and TrafficAlert
    ''' compares this value with gAcft.ActualAltitudeMSL.
    ''' </summary>
    ReadOnly Property Altitude As Integer
        Get
            If _AIInfo IsNot Nothing Then
                'return present altitude in metres
                If modP2AGlobals.gUnitsOfMeasure = InternationalUnitValue.Metric Then
                    Return _AIInfo.AltitudeMetres
                Else
                    Return _AIInfo.AltitudeFeet
                End If
            ElseIf _AIInfoXP IsNot Nothing Then
                If modP2AGlobals.gUnitsOfMeasure = InternationalUnitValue.Metric Then
                    Return Math.Truncate(_AIInfoXP.AltitudeMeters)
                Else
                    Return Math.Truncate(_AIInfoXP.AltitudeFt)
                End If
            Else
                Return 0
            End If
        End Get
    End Property


#End Region
    Public Event AITrafficAirborneChanged(sender As simAIAcft)
    ''' <summary>
    ''' True means on ground: XP uses its own ground flag, and FSUIPC counts anything below
    ''' _airportAlt + 45 ft. With _airportAlt at 0, 40 ft gives True and 50 ft gives False.
    ''' </summary>
    Private ReadOnly Property AITrafficAirborneCheck As Boolean
        Get
            If _AIInfoXP IsNot Nothing Then Return _AIInfoXP.OnGnd()
            If AIInfo IsNot Nothing AndAlso AIInfo.AltitudeFeet < _airportAlt + 45.0F Then Return True
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Reading this property is what detects changes: when the check differs from the stored state,
    ''' the state is updated and AITrafficAirborneChanged fires. The stored state starts False, so
    ''' the first read for an aircraft on the ground raises the event.
    ''' </summary>
    Public ReadOnly Property OnGround() As Boolean
        Get
            If AITrafficAirborneCheck <> _lastAITrafficAirborneState Then
                _lastAITrafficAirborneState = AITrafficAirborneCheck
                RaiseEvent AITrafficAirborneChanged(Me)
            End If
            Return _lastAITrafficAirborneState
        End Get
    End Property
    ''' <summary>
    ''' Only aircraft on the ground qualify; the geometry is left to RunwayPath.NearTakoffPosition.
    ''' </summary>
    Public Function NearRunway(Rwy As Runway) As Boolean
        If Rwy IsNot Nothing Then
            Return Me.OnGround AndAlso Rwy.RunwayPath.NearTakoffPosition(Me.Position)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Ignores ground state, unlike OverRunway (airborne only) and OnRunway (ground only), which
    ''' add OnGround to the same position test.
    ''' </summary>
    Public Function OnOrOverRunway(Rwy As Runway) As Boolean
        If Rwy IsNot Nothing AndAlso Position IsNot Nothing Then
            Return Rwy.RunwayPath.PositionOverRunway(Position)
        Else
            Return False
        End If
    End Function
    Public Function OverRunway(Rwy As Runway) As Boolean
        If Rwy IsNot Nothing AndAlso Position IsNot Nothing Then
            Return Not Me.OnGround AndAlso Rwy.RunwayPath.PositionOverRunway(Position)
        Else
            Return False
        End If
    End Function

    Public Function OnRunway(Rwy As Runway) As Boolean
        If Rwy IsNot Nothing AndAlso Position IsNot Nothing Then
            Return Me.OnGround AndAlso Rwy.RunwayPath.PositionOverRunway(Position)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Any failed test returns False. The aircraft must be airborne, below elevation plus MaxAGL,
    ''' nearer than Distance, and within the lateral limit. For example, with Distance 5, MaxAGL
    ''' 1500 and elevation 500, an aircraft at 1900 ft, 4 NM out and 0.1 NM off a runway with
    ''' parallels passes, because 0.1 is within 0.13. After that, a matching assigned runway is
    ''' enough; otherwise position and heading are checked, and then the closest centerline among
    ''' any parallels.
    ''' </summary>
    Public Function OnFinal(Distance As Single, Rwy As Runway, MaxAGL As Integer) As Boolean
        If Rwy Is Nothing OrElse Position Is Nothing Then Return False
        If Me.OnGround Then Return False
        If AltitudeFeet >= Rwy.ElevationFt + MaxAGL Then Return False
        If Position(Rwy.RunwayPath.Position) >= Distance Then Return False
        Dim laDistanceLimit As Double = 0.2 ' nm on either side of centerline for approach zone on non parallel runways

        If Rwy.ParallelRunways.Count > 0 Then laDistanceLimit = 0.13 'tighten approach zone on parallel runways.  This particular amount chosen based upon 750 ft separation between centerlines.
        If Math.Abs(Rwy.DistanceOffCenterlineNM(Position)) > laDistanceLimit Then Return False

        If AssignedRwyName = Rwy.RwyName Then Return True 'add this in for backward compatibility for flights without orientation information
        If Not PositionIsBeforeSegment(Position, Rwy.RunwayPath.Position, Rwy.OppositeRunwayPath.Position, Rwy.Airport.MagVar) Then Return False 'position check left (code will change if we start using lateoffset)
        If Math.Abs(Geo.TurnToBearingDegrees(Me.HeadingMag, Rwy.RunwayPath.Heading)) > 20 Then Return False 'heading check right
        If Rwy.ParallelRunways.Count = 0 Then Return True 'position and heading good and no parallel runways

        'if here, have parallel runway(s) this runway is closest

        If Rwy.ParallelRunways.Where(Function(O) Math.Abs(O.DistanceOffCenterlineNM(Position)) < Math.Abs(Rwy.DistanceOffCenterlineNM(Position))).FirstOrDefault Is Nothing Then Return True 'if not closest, we are confused

        ' Reached when a parallel runway's centerline is nearer to the aircraft than this
        ' runway's.
        Return False
    End Function
    ''' <summary>
    ''' Requires being under elevation + 2000 ft, under 6 NM from the runway and within 0.15 NM of
    ''' the centerline, plus either a heading within 15 degrees or a match on both assigned runway
    ''' and departure airport; AndAlso binds tighter than OrElse, so the name match needs both
    ''' parts.
    ''' </summary>
    Public Function OnTakeoffLeg(Rwy As Runway) As Boolean
        If Rwy Is Nothing Or Position Is Nothing Then Return False
        If AltitudeFeet >= Rwy.ElevationFt + 2000 Then Return False
        If Position(Rwy.Position) >= 6 Then Return False

        If (Math.Abs(Geo.TurnToBearingDegrees(Me.HeadingMag, Rwy.Heading)) < 15 OrElse AssignedRwyName = Rwy.RwyName AndAlso DepartureAirportICAO = Rwy.Airport.ICAO_Code) AndAlso Math.Abs(Rwy.DistanceOffCenterlineNM(Position)) < 0.15 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' This is OnFinal with a 0.1 NM distance limit and 100 ft above elevation, so it means
    ''' airborne very close to the runway path position.
    ''' </summary>
    Public Function OverThreshold(ByVal Rwy As Runway) As Boolean
        Return Me.OnFinal(0.1, Rwy, 100)
    End Function

    ''' <summary>
    ''' Identity is the simulator ID from whichever source this instance holds; an instance with no
    ''' source equals no object.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If _AIInfo IsNot Nothing Then
            If TypeOf (obj) Is simAIAcft AndAlso obj.Id IsNot Nothing Then
                Return Me._AIInfo.ID = CType(obj, simAIAcft)._AIInfo.ID
            Else
                Return False
            End If
        ElseIf _AIInfoXP IsNot Nothing Then
            If TypeOf (obj) Is simAIAcft AndAlso obj.AIXPInfo IsNot Nothing Then
                Return Me._AIInfoXP.id = CType(obj, simAIAcft).AIXPInfo.id
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Uses the raw FSUIPC ID rather than the absolute value from Id, matching Equals, which also
    ''' compares raw IDs.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        If _AIInfo IsNot Nothing Then
            Return _AIInfo.ID
        ElseIf _AIInfoXP IsNot Nothing Then
            Return _AIInfoXP.id
        Else
            Return 0
        End If
    End Function
    Public Event AITrafficStateChanged(newState As AITrafficStatus)
    Public Event AITrafficPositionChanged(sender As simAIAcft)
    ''' <summary>
    ''' The last state seen by OnGround, where True means on ground.
    ''' </summary>
    Private _lastAITrafficAirborneState As Boolean
    ''' <summary>
    ''' Called once per simulator second, and only for aircraft with a positive Id. The first call
    ''' only stores a copy of the position and raises no event. Later calls raise
    ''' AITrafficPositionChanged when Matches with 4 fails. The OnGround read at the end refreshes
    ''' the airborne state and may raise AITrafficAirborneChanged. An aircraft no traffic list holds
    ''' any more has been dropped, and it leaves the timer here instead.
    ''' </summary>
    Private Sub checkPositionChanged()
        ' The lists are searched by reference with Is, so a different instance that is equal by ID
        ' does not keep this handler attached.
        If Not gTrafficAirborne.Concat(gTrafficGround).Concat(AllAITraffic).Any(Function(a) a Is Me) Then
            RemoveHandler gSimSecondTimerFired, AddressOf checkPositionChanged
            Return
        End If
        If Me.Id > 0 Then
            ' Coordinates are copied into a separate object because Position returns one reused
            ' instance; holding that reference would make every comparison match itself.
            If Not Me.Position.Matches(_CheckedPosition, 4) Then
                If _CheckedPosition Is Nothing Then
                    _CheckedPosition = New GeoPoint(Me.Position.Latitude, Me.Position.Longitude)
                Else
                    _CheckedPosition.Latitude = Me.Position.Latitude
                    _CheckedPosition.Longitude = Me.Position.Longitude
                    RaiseEvent AITrafficPositionChanged(Me)

                End If
            End If
            'refresh the airborne state
            Dim StateOnGround As Boolean = Me.OnGround

        End If

    End Sub
    ''' <summary>
    ''' Stays Nothing until the first tick after Id becomes positive.
    ''' </summary>
    Private _CheckedPosition As GeoPoint

    ''' <summary>
    ''' Reference altitude that AITrafficAirborneCheck adds 45 ft to for FSUIPC aircraft; its
    ''' default is 0.
    ''' </summary>
    Private _airportAlt As Single

    '' General update function allowing external updates from GPS feds and
    '' simulator connections
    Public Sub SetAIInfo(ByVal newInfo As AIPlaneInfo)
        ' Replaces the FSUIPC source in place; the cached _Id and the reused _Position object are
        ' kept, so Id keeps the value resolved from the earlier record.
        Me._AIInfo = newInfo
    End Sub
    Public Sub SetAIInfoXP(ByVal newInfo As AIInfoXP)
        ' While _AIInfo is also set, this has no visible effect, because every property tests
        ' _AIInfo first.
        Me._AIInfoXP = newInfo
    End Sub
End Class
