' Wraps the simulator's live aircraft state in one object that the rest of the program reads for
' position, speed, altitude, heading, radio and call-sign data, converting the simulator's raw
' values into knots, feet or metres, and degrees. Most values are read fresh from the shared gSim,
' gRadioStack and gATCFlightPlan objects on each access; only the call sign, taxi route, pending
' hold points and two nearest-facility lookups are kept here. Distance and time queries share the
' default DistanceTo indexer, so Me(pos) and gAcft(pos) both mean distance in NM. Those queries
' return Single.MaxValue when a result cannot be computed, and callers compare against that
' sentinel. Setting TaxiRoute fills the hold-point queue that NextHoldPoint and
' RemoveNextHoldPoint then consume in order.
Imports System.ComponentModel

Public Class simAcft
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised only through OnPositionChanged, which is Friend, so only code in the same assembly
    ''' can signal a position update.
    ''' </summary>
    Public Event PositionChanged(sender As simAcft, e As EventArgs)

    Public Sub New()
        ' The list is created before anything else so the hold-point properties can be read before
        ' any taxi route has been assigned.
        ComingHoldPoints = New List(Of TaxiHoldPoint)
        InitCallSign()
    End Sub

    Public Property RadarContact As Boolean = False

    ''' <summary>
    ''' The caller supplies the property name; nothing here checks that it matches a real property.
    ''' </summary>
    Public Sub OnPropertyChanged(PropName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropName))
    End Sub


    Public Property CallSign As CallSign

    ''' <summary>
    ''' Replaces any existing call sign with a freshly loaded one, then passes it to
    ''' gOnCallSignChanged so other parts of the program can react; the constructor runs this once.
    ''' </summary>
    Public Sub InitCallSign()
        CallSign = New CallSign()
        CallSign.Load()
        gOnCallSignChanged(CallSign)
    End Sub

    Public ReadOnly Property TailCallSign As String
        Get
            Return CallSign.TailCallSign
        End Get
    End Property

    Public ReadOnly Property StdCallSign As String
        Get
            Return CallSign.ht
        End Get
    End Property

    Public ReadOnly Property FullCallSign As String
        Get
            Return CallSign.FullCallSign
        End Get
    End Property

    Public ReadOnly Property ShortCallSign As String
        Get
            Return CallSign.ShortCallSign
        End Get
    End Property

    Public ReadOnly Property IsAirline As Boolean
        Get
            Return CallSign.Type = CallSignType.Airline
        End Get
    End Property

    Public ReadOnly Property IsHeavy As Boolean
        Get
            Return CallSign.IsHeavy
        End Get
    End Property

    Public ReadOnly Property AirlineMfg As String
        Get
            Return CallSign.Call_Sign
        End Get
    End Property

    Public ReadOnly Property FlightTailNumber As String
        Get
            Return CallSign.FlightTailNumber
        End Get
    End Property


    Public ReadOnly Property TailNumber As String
        Get
            Return gSim.TailNumber
        End Get
    End Property

    ''' <summary>
    ''' String.Split returns at least one element, so the first word is returned even for an empty
    ''' type string. For an empty type that first word is itself empty.
    ''' </summary>
    Private Function GetAircraftTypeCode1() As String
        Dim terms() As String = AircraftType.Split(" "c)
        If terms.Count > 0 Then
            Return terms(0)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The getter has a side effect: a tail number shorter than 5 characters is cleared on gSim
    ''' before the result is built. For example, type "C172 Skyhawk" with tail "N12345" gives
    ''' "C172-N12345", and an empty first word gives "*N12345".
    ''' </summary>
    Public ReadOnly Property DefaultCallSign As String
        Get
            If String.IsNullOrEmpty(TailNumber) OrElse TailNumber.Length < 5 Then
                gSim.TailNumber = ""
            End If
            Dim cs As String = GetAircraftTypeCode1()
            If Not String.IsNullOrEmpty(cs) Then
                Return cs & "-" & TailNumber
            End If
            Return "*" & TailNumber
        End Get
    End Property


    ''' <summary>
    ''' The setter rebuilds ComingHoldPoints as a new list. It keeps the first hold point for each
    ''' runway name in route order, then appends the route's final hold point if grouping dropped
    ''' it. For example, A(09), B(09), C(27), D(27) becomes [A, C, D].
    ''' </summary>
    Public Property TaxiRoute() As TaxiRoute
        Get
            Return _TaxiRoute
        End Get
        Set(ByVal value As TaxiRoute)
            _TaxiRoute = value
            ComingHoldPoints = value.HoldPoints.GroupBy(Function(h) h.RunwayName).Select(Function(g) g.First).ToList
            If value.HoldPoints.Count > 0 Then
                Dim lastWpt As TaxiHoldPoint = value.HoldPoints.Last
                If lastWpt IsNot Nothing Then
                    If Not ComingHoldPoints.Contains(lastWpt) Then
                        ComingHoldPoints.Add(lastWpt)
                    End If
                End If
            End If
            ' Other parts of the program are notified only after ComingHoldPoints is rebuilt, so
            ' handlers see the new queue.
            gOnTaxiRouteChanged(value)
        End Set
    End Property
    Private _TaxiRoute As TaxiRoute

    Public Property ComingHoldPoints() As List(Of TaxiHoldPoint)
        Get
            Return _ComingHoldPoints
        End Get
        Set(ByVal value As List(Of TaxiHoldPoint))
            _ComingHoldPoints = value
        End Set
    End Property
    Private _ComingHoldPoints As List(Of TaxiHoldPoint)

    ''' <summary>
    ''' Uses the default DistanceTo indexer on the queue head, so the result is in NM. An empty
    ''' queue gives Single.MaxValue.
    ''' </summary>
    Public ReadOnly Property DistanceToNextHoldPoint As Single
        Get
            If ComingHoldPoints.Count > 0 Then
                Return Me(ComingHoldPoints.First.Position)
            End If
            Return Single.MaxValue
        End Get
    End Property

    ''' <summary>
    ''' Measures to the last hold point of the whole route, not of the queue, so the result does not
    ''' change as hold points are removed.
    ''' </summary>
    Public ReadOnly Property DistanceToLastHoldPoint As Single
        Get
            If TaxiRoute Is Nothing Then Return Single.MaxValue
            If TaxiRoute.HoldPoints.Count > 0 Then
                Return Me(TaxiRoute.HoldPoints.Last.Position)
            End If
            Return Single.MaxValue
        End Get
    End Property

    Public ReadOnly Property NextHoldPoint As TaxiHoldPoint
        Get
            If ComingHoldPoints.Count > 0 Then
                Return ComingHoldPoints.First
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Removing from an empty queue does nothing, so callers can call this without checking first.
    ''' </summary>
    Public Sub RemoveNextHoldPoint()
        If ComingHoldPoints.Count > 0 Then
            ComingHoldPoints.RemoveAt(0)
        End If
    End Sub

    ''' <summary>
    ''' Builds a new GeoPoint from gSim.Location on every read. Changing the returned object
    ''' therefore does not move the aircraft.
    ''' </summary>
    Public ReadOnly Property Position As GeoPoint
        Get
            If gSim IsNot Nothing Then
                Return New GeoPoint With {.Latitude = gSim.Location.Latitude, .Longitude = gSim.Location.Longitude}
            Else
                Return New GeoPoint
            End If
        End Get
    End Property
    Friend Sub OnPositionChanged()
        RaiseEvent PositionChanged(Me, New EventArgs)
    End Sub

    ' Distance to some Geo location
    Default Public ReadOnly Property DistanceTo(Pos As GeoPoint) As Single
        Get
            ' Missing coordinates on either point give Single.MaxValue, so range checks such as
            ' WithinRange come out False rather than throwing.
            If Position Is Nothing OrElse Not Position.Latitude.HasValue OrElse Not Position.Longitude.HasValue OrElse
                Pos Is Nothing OrElse Not Pos.Latitude.HasValue OrElse Not Pos.Longitude.HasValue Then Return Single.MaxValue
            Return Geo.GetDistanceNM(Position, Pos)
        End Get
    End Property

    ''' <summary>
    ''' Divides distance by ground speed in NM per minute. For example, 10 NM at 120 kts (2 NM/min)
    ''' gives 5 minutes; zero ground speed gives Single.MaxValue.
    ''' </summary>
    ReadOnly Property MinutesTo(ByVal Pos As GeoPoint) As Single
        Get
            If Position Is Nothing OrElse Not Position.Latitude.HasValue OrElse Not Position.Longitude.HasValue OrElse
                Pos Is Nothing OrElse Not Pos.Latitude.HasValue OrElse Not Pos.Longitude.HasValue OrElse GSNMperMin = 0 Then Return Single.MaxValue
            Return Geo.GetDistanceNM(Position, Pos) / GSNMperMin
        End Get
    End Property

    ''' <summary>
    ''' Estimates where the aircraft will be after the given seconds at current ground speed by
    ''' flying to the next waypoint and walking the flight plan on from there. Returns Nothing when
    ''' there is no plan, an empty route or no next waypoint.
    ''' </summary>
    ReadOnly Property PositionAlongRouteInSeconds(ByVal seconds As Integer) As GeoPoint
        Get
            If (gATCFlightPlan Is Nothing) OrElse (gATCFlightPlan.Route Is Nothing) OrElse (gATCFlightPlan.Route.Count = 0) OrElse (gATCFlightPlan.NextWaypoint Is Nothing) Then Return Nothing

            Dim wpt As FPWpt = gATCFlightPlan.NextWaypoint
            Dim wpt0 As FPWpt = wpt
            Dim sec As Integer = seconds
            Dim secTo As Single = SecondsTo(wpt.Position)
            ' Each pass uses up the time to reach wpt and moves one leg on, so after a pass wpt0
            ' and wpt bound the leg that holds the remaining seconds; with no pass both are the
            ' next waypoint and the seconds end before reaching it. When ground speed is zero,
            ' SecondsTo gives Single.MaxValue and the loop never runs.
            While secTo < sec
                sec -= secTo
                wpt0 = wpt
                wpt = wpt.NextWaypoint
                ' Later legs are timed from waypoint to waypoint, not from the aircraft, at the
                ' current ground speed in seconds.
                secTo = Geo.GetDistanceNM(wpt0.Position, wpt.Position) / GSNMperMin * 60.0
            End While

            ' Landing exactly on a waypoint returns its stored position rather than projecting a
            ' zero distance.
            If secTo = sec Then
                Return wpt.Position
            End If

            ' The remaining seconds become nautical miles along the true course from wpt0 to wpt
            ' (wpt's track is magnetic), or, when wpt is still ahead (wpt0 is wpt), along the course
            ' from the aircraft to wpt. For example, 30 s at 4 NM/min gives 2 NM.
            Dim dist As Single = sec * GSNMperMin / 60.0
            Dim fromPos As GeoPoint = If(wpt0 Is wpt, Position, wpt0.Position)
            Dim routePos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(fromPos, Geo.GetTrueCourseDegrees(fromPos, wpt.Position), dist)
            Return routePos
        End Get
    End Property

    ReadOnly Property SecondsTo(ByVal Pos As GeoPoint) As Single
        Get
            If Position Is Nothing OrElse Not Position.Latitude.HasValue OrElse Not Position.Longitude.HasValue OrElse
                Pos Is Nothing OrElse Not Pos.Latitude.HasValue OrElse Not Pos.Longitude.HasValue OrElse GSNMperMin = 0 Then Return Single.MaxValue
            ' A target needing more than a 90° turn is treated as already reached, so it reports 0
            ' seconds. PositionAlongRouteInSeconds therefore moves straight on to the next leg
            ' when the next waypoint is behind.
            If SizeOfTurn(Pos) > 90 Then Return 0
            Return Geo.GetDistanceNM(Position, Pos) / GSNMperMin * 60.0
        End Get
    End Property

    ReadOnly Property MinutesToAltitude(ByVal Alt As Integer) As Single
        Get
            ' Divides by the signed vertical speed, so the sign of the result follows the sign of
            ' VerticalSpeedFPM. For example, 2000 ft at 500 fpm gives 4.
            If VerticalSpeedFPM = 0 Then Return Single.MaxValue
            Return Math.Abs(IndicatedAltitudeMSL - Alt) / VerticalSpeedFPM
        End Get
    End Property

    ReadOnly Property SecondsToAltitude(ByVal Alt As Integer) As Single
        Get
            ' Being within gAltVar of the target counts as already there and returns 0, even when
            ' on the ground or not climbing.
            If IndicatedAltitudeMSL <= Alt + gAltVar AndAlso IndicatedAltitudeMSL >= Alt - gAltVar Then Return 0
            ' The ground check applies only when gAcft exists; a level or grounded aircraft that
            ' is not near the target gives Single.MaxValue.
            If ((gAcft IsNot Nothing) AndAlso OnGround) OrElse VerticalSpeedFPM = 0 Then Return Single.MaxValue
            If Math.Abs(IndicatedAltitudeMSL - Alt) <= gAltVar Then Return 0
            ' The outer Abs makes the result positive for descents too. For example, 3000 to 5000
            ' ft at 500 fpm gives 2000 / 500 * 60 = 240 s.
            Return Math.Abs(Math.Abs(IndicatedAltitudeMSL - Alt) / VerticalSpeedFPM * 60.0F)
        End Get
    End Property

    ReadOnly Property SecondsToPosition(ByVal Pos As GeoPoint) As Single
        Get
            Return SecondsTo(Pos)
        End Get
    End Property

    ReadOnly Property SecondsToDistanceNM(ByVal Distance As Single) As Single
        Get
            If GSKts = 0 Then Return Single.MaxValue
            ' Divides distance by knots and converts hours to seconds. For example, 2 NM at 120
            ' kts gives 60 s.
            Return Distance / GSKts * 3600
        End Get
    End Property

    Public ReadOnly Property WithinRange(pos As GeoPoint, Range As Single) As Boolean
        Get
            Return DistanceTo(pos) <= Range
        End Get
    End Property


    Public ReadOnly Property AircraftType() As String
        Get
            Return gSim.AircraftType
        End Get
    End Property

    Public ReadOnly Property Weight() As Single
        Get
            Return gSim.AircraftWeightPounds
        End Get
    End Property

    Public ReadOnly Property GearType() As GearType
        Get
            Return gSim.GearType
        End Get
    End Property

    Public ReadOnly Property EngineType() As EngineType
        Get
            Return gSim.EngineType
        End Get
    End Property

    Public ReadOnly Property VerticalSpeedFPM() As Single
        Get
            Return gSim.VerticalSpeedFPM
        End Get
    End Property

    Public ReadOnly Property FormattedAltimeterSetting() As String
        Get
            ' Units 0 shows inches of mercury rounded to two places; any other unit shows the
            ' stored value as hPa.
            If gUnitsOfMeasure = 0 Then
                Return String.Format("{0} Hg", Math.Round(AltimeterSetting, 2))
            End If
            Return String.Format("{0} hPa", AltimeterSetting)
        End Get
    End Property

    ''' <summary>In the units of measure: inches of mercury for units 0, hPa (millibars) otherwise.</summary>
    Public Property AltimeterSetting() As Single
        Get
            ' With no simulator the getter returns 29.92 whatever the units, so metric callers get
            ' an inches value.
            If gSim Is Nothing Then
                Return 29.92
            ElseIf gUnitsOfMeasure = 0 Then
                Return gSim.AltimeterSetting
            Else
                ' KohlsmanMillibars holds millibars times 16, so dividing by 16 gives hPa. For
                ' example, 16212 gives 1013.25.
                Return CSng(Math.Round(gSim.KohlsmanMillibars / 16.0, 2))
            End If
        End Get
        Set(ByVal value As Single)
            If gSim IsNot Nothing Then
                ' The simulator setting is always stored in inches. A hPa value is multiplied by
                ' 0.02953 first, so 1013.25 is stored as about 29.92.
                gSim.AltimeterSetting = If(gUnitsOfMeasure = 0, value, CSng(value * 0.02953))
            End If
        End Set
    End Property

    ReadOnly Property NearestAltimeter As Single
        Get
            Return FlightData.GetNearestAltimeter(Position)
        End Get
    End Property

    Public ReadOnly Property CurrentAltimeter As Single
        Get
            If gUnitsOfMeasure = 0 Then
                ' Reads the Kohlsman value directly, unlike AltimeterSetting, and requires gSim.
                ' For example, 16212 gives 29.92 in Hg or 1013 mb.
                Return Math.Round(gSim.KohlsmanMillibars / 16.0F * 0.02953, 2) 'in Hg
            End If
            Return Math.Round(gSim.KohlsmanMillibars / 16.0F, 0) ' mb
        End Get
    End Property

    Public ReadOnly Property BankAngle() As Single
        Get
            If gSim Is Nothing Then
                Return 0
            Else
                ' The simulator's bank angle is returned with its sign flipped.
                Return -gSim.BankAngle
            End If
        End Get
    End Property

    Public ReadOnly Property MagHeading() As Integer
        Get
            ' Subtracts the current variation from the truncated true heading, then wraps into 1
            ' to 360. For example, true 5 with variation 10 gives -5, then 355; an exact 0 becomes
            ' 360.
            Dim mh As Int64 = CInt(gSim.TrueHeading) - CurrentVariation
            mh = (mh + 360&) Mod 360&
            If mh = 0 Then mh = 360&
            Return CInt(mh)
        End Get
    End Property

    Public ReadOnly Property MagTrack() As Integer
        Get
            Dim i As Double = gSim.TrueTrack
            ' Only values above 360 are wrapped; the simulator's true track is returned as is,
            ' with no variation applied.
            If i > 360.0 Then i = i Mod 360.0
            Return CInt(i)
        End Get
    End Property

    Public ReadOnly Property WindAdjustedHeading(ByVal DesiredTrack As Integer) As Integer
        Get
            Return Geo.GetWindAdjustedHeading(AmbientWindDirection, AmbientWindSpeed, TASKts, DesiredTrack)
        End Get
    End Property

    Public ReadOnly Property AmbientWindDirection() As Integer
        Get
            Return gSim.AmbientWindDirectionDegrees
        End Get
    End Property

    Public ReadOnly Property AmbientWindSpeed() As Integer
        Get
            Return gSim.AmbientWindSpeedKnots
        End Get
    End Property

    Public ReadOnly Property IASKts() As Integer
        Get
            If gSim IsNot Nothing Then
                ' Divides the raw simulator airspeed by 128 and rounds to whole knots.
                Return CInt(Math.Round(gSim.IndicatedAirSpeed / 128.0, 0))
            End If
        End Get
    End Property

    Public ReadOnly Property TASKts() As Integer
        Get
            If gSim Is Nothing Then Return 0
            ' Uses the same divide-by-128 scaling as IASKts; returns 0 without a simulator.
            Return CInt(Math.Round(gSim.TrueAirSpeed / 128.0, 0))
        End Get
    End Property

    Public ReadOnly Property GSNMperMin() As Single
        Get
            ' Ground speed per minute; for example, 120 kts gives 2 NM/min. The time properties
            ' use this as their divisor, and zero makes them return Single.MaxValue.
            Return GSKts / 60.0
        End Get
    End Property

    Public ReadOnly Property GSKts() As Integer
        Get
            If gSim Is Nothing Then Return 0
            ' The raw value divided by 65536 is metres per second. Times 0.000539957 NM per metre
            ' and 3600 seconds per hour gives knots. For example, 10 m/s gives 19.44, rounded to
            ' 19.
            Return CInt(Math.Round(gSim.GroundVelocity / 65536.0 * 0.000539957 * 3600.0, 0)) 'knots
        End Get
    End Property

    Public ReadOnly Property TrueHeading() As Integer
        Get
            If gSim Is Nothing Then Return 0
            Return CInt(gSim.TrueHeading)
        End Get
    End Property

    Public ReadOnly Property IndicatedAltitudeMSL() As Integer
        Get
            If gSim Is Nothing Then Return 0
            ' Units 0 and Metric_Feet both show feet. gSim.InternationalUnits says whether the
            ' simulator's value is already metres, so it decides whether to multiply or divide by
            ' 3.28084.
            If gUnitsOfMeasure = 0 OrElse gUnitsOfMeasure = InternationalUnitValue.Metric_Feet Then
                'sim got from FSUIPC returns value in meters
                If (gSim.InternationalUnits = InternationalUnitValue.Metric) Then Return CInt(Math.Round(gSim.IndicatedAltitudeMetres * 3.28084, 0))
                'sim value from FSUIPC already in Feet
                Return Math.Round(CDec(gSim.IndicatedAltitudeMetres), 0)
            Else
                'metric!!! if sim returns meter from FSUIPC
                If (gSim.InternationalUnits = InternationalUnitValue.Metric) Then Return Math.Round(CDec(gSim.IndicatedAltitudeMetres), 0)
                'Metric!! if sim value from FSUIPC returns feet convert it
                Return CInt(Math.Round(gSim.IndicatedAltitudeMetres / 3.28084, 0))
            End If
        End Get
    End Property

    Public ReadOnly Property FormattedIndicatedAltitudeMSL() As String
        Get
            Return Format(IndicatedAltitudeMSL, gAltitudeFormatString)
        End Get
    End Property

    Public ReadOnly Property FormattedActualAltitudeMSL() As String
        Get
            Return Format(ActualAltitudeMSL, gAltitudeFormatString)
        End Get
    End Property

    Public ReadOnly Property FormattedAGLAltitude() As String
        Get
            Return Format(AGLAltitude, gAltitudeFormatString)
        End Get
    End Property


    Public ReadOnly Property ActualFlightLevel() As Integer
        Get
            If gSim Is Nothing Then Return 0
            Dim ret As Integer = 0
            If gUnitsOfMeasure = 0 OrElse gUnitsOfMeasure = InternationalUnitValue.Metric_Feet Then
                ' Each millibar of the altimeter setting (KohlsmanMillibars is mb * 16) below 1013
                ' adds 30 ft (9.144 m for metric). The result is rounded to the nearest hundred.
                ' For example, 5000 with 1003 gives 5300.
                ret = ActualAltitudeMSL + (30 * (1013 - gSim.KohlsmanMillibars / 16.0F))
            Else
                ret = ActualAltitudeMSL + (9.144 * (1013 - gSim.KohlsmanMillibars / 16.0F))
            End If
            Return CInt(Math.Round(ret / 100.0, 0) * 100.0)
        End Get
    End Property

    Public ReadOnly Property ActualAltitudeMSL() As Integer
        Get
            If gSim Is Nothing Then Return 0
            If gUnitsOfMeasure = 0 OrElse gUnitsOfMeasure = InternationalUnitValue.Metric_Feet Then
                ' Unlike IndicatedAltitudeMSL, the simulator value is always treated as metres
                ' here; it is converted for the feet units and left as is for metric.
                Return CInt(Math.Round(gSim.ActualAltitudeMetres * 3.28084, 0))
            Else
                Return Math.Round(CDec(gSim.ActualAltitudeMetres), 0)
            End If
        End Get
    End Property

    Public ReadOnly Property FormattedGroundElevaton() As String
        Get
            Return Format(GroundElevation, gGroundElevationFormatString)
        End Get
    End Property
    Public ReadOnly Property GroundElevation() As Integer
        Get
            If gSim Is Nothing Then Return 0
            If gUnitsOfMeasure = 0 OrElse gUnitsOfMeasure = InternationalUnitValue.Metric_Feet Then
                Return CInt(Math.Round(gSim.GroundElevation * 3.28084, 0))
            Else
                Return Math.Round(CDec(gSim.GroundElevation), 0)
            End If
        End Get
    End Property

    Public ReadOnly Property AGLAltitude() As Integer
        Get
            If gSim Is Nothing Then Return 0
            If gUnitsOfMeasure = 0 OrElse gUnitsOfMeasure = InternationalUnitValue.Metric_Feet Then
                Return CInt(Math.Round(gSim.AircraftAGLMetres * 3.28084, 0))
            Else
                Return Math.Round(CDec(gSim.AircraftAGLMetres), 0)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads Nullable.Value, so Position must have a latitude or this throws
    ''' InvalidOperationException; lng has the same requirement.
    ''' </summary>
    Public ReadOnly Property Lat() As Double
        Get
            Return Position.Latitude.Value
        End Get
    End Property

    Public ReadOnly Property lng() As Double
        Get
            Return Position.Longitude.Value
        End Get
    End Property


    Public Property SquawkCode() As Integer
        Get
            Return gRadioStack.TransponderCode
        End Get
        Set(ByVal value As Integer)
            gRadioStack.TransponderCode = value
        End Set
    End Property


    Public Property SquawkMode() As String
        Get
            ' When gSimVersion is "FSX", the TransponderModeX enum is used, which has no Ground or
            ' Test cases. Any other version uses TransponderMode.
            If gSimVersion = "FSX" Then
                Select Case gRadioStack.TransponderModeX
                    Case TransponderModeX.Off
                        Return "Off"
                    Case TransponderModeX.Standby
                        Return "Stby"
                    Case TransponderModeX.Active
                        Return "On"
                    Case TransponderModeX.Alt
                        Return "Alt"
                    Case Else
                        Return "Off"
                End Select
            End If
            Select Case gRadioStack.TransponderMode
                Case TransponderMode.Off
                    Return "Off"
                Case TransponderMode.Standby
                    Return "Stby"
                Case TransponderMode.Active
                    Return "On"
                Case TransponderMode.Alt
                    Return "Alt"
                Case TransponderMode.Ground
                    Return "Ground"
                Case TransponderMode.Test
                    Return "Test"
                Case Else
                    Return "Off"
            End Select
        End Get
        Set(ByVal value As String)
            ' Unknown strings set Off. Under FSX, "Ground" and "Test" also fall through to Off, so
            ' they do not round-trip.
            If gSimVersion = "FSX" Then
                Select Case value
                    Case "Off"
                        gRadioStack.TransponderModeX = TransponderModeX.Off
                    Case "Stby"
                        gRadioStack.TransponderModeX = TransponderModeX.Standby
                    Case "On"
                        gRadioStack.TransponderModeX = TransponderModeX.Active
                    Case "Alt"
                        gRadioStack.TransponderModeX = TransponderModeX.Alt
                    Case Else
                        gRadioStack.TransponderModeX = TransponderModeX.Off
                End Select
            Else
                Select Case value
                    Case "Off"
                        gRadioStack.TransponderMode = TransponderMode.Off
                    Case "Stby"
                        gRadioStack.TransponderMode = TransponderMode.Standby
                    Case "On"
                        gRadioStack.TransponderMode = TransponderMode.Active
                    Case "Alt"
                        gRadioStack.TransponderMode = TransponderMode.Alt
                    Case "Ground"
                        gRadioStack.TransponderMode = TransponderMode.Ground
                    Case "Test"
                        gRadioStack.TransponderMode = TransponderMode.Test
                    Case Else
                        gRadioStack.TransponderMode = TransponderMode.Off
                End Select
            End If
        End Set
    End Property

    Public ReadOnly Property OnGround() As Boolean
        Get
            If gSim IsNot Nothing Then
                ' The simulator's on-ground flag is trusted first. Below 20 ft AGL and under 30
                ' kts IAS also counts as on the ground, and no simulator means on the ground.
                Return gSim.OnGround OrElse (AGLAltitude < 20 AndAlso IASKts < 30)
            Else
                Return True
            End If
        End Get
    End Property

    Public Function OnRunway(ByVal Rwy As Runway) As Boolean
        If Rwy IsNot Nothing Then
            Return OnGround AndAlso Rwy.PositionOverRunway(Position)
        End If
        Return False
    End Function

    Public ReadOnly Property NearestAirport As Airport
        Get
            Return FlightData.GetNearestAirport(Position, 50)
        End Get
    End Property

    Public ReadOnly Property NearestTakeoffPositionRunway As Runway
        Get
            ' Chooses the runway whose own DistanceTo the aircraft position is smallest, among
            ' runways of NearestLandAirport.
            Return (From rw In NearestLandAirport.Runways Order By rw.DistanceTo(Position) Select rw).FirstOrDefault
        End Get
    End Property

    Public ReadOnly Property NearTakeoffPosition(ByVal Rwy As Runway) As Boolean
        Get
            If Rwy IsNot Nothing Then
                Return Rwy.NearTakoffPosition(Position)
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property NearLastTaxiPoint() As Boolean
        Get
            If TaxiRoute IsNot Nothing Then
                If TaxiRoute.HoldPoints.Count > 0 Then
                    ' Indexes the last hold point's GeoPoint with the aircraft position and
                    ' compares the result with 0.1.
                    If TaxiRoute.HoldPoints.Last.Position(Position) < 0.1 Then Return True
                End If
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property NearRunwayEnd(ByVal Rwy As Runway) As Boolean
        Get
            If Rwy IsNot Nothing Then
                Return Rwy.PositionNearRunwayEnd(Position)
            End If
        End Get
    End Property

    ' Is the aircraft within x nm of a runway position - default x = 0.1 nm
    Public ReadOnly Property NearRunway(ByVal Rwy As Runway, Optional ByVal Dist As Double = 0.1) As Boolean
        Get
            If Rwy Is Nothing Then Return False
            Return Rwy.PositionNearRunway(Position, Dist)
        End Get
    End Property

    Public Function OffRunway(ByVal Rwy As Runway) As Boolean
        If Rwy IsNot Nothing Then
            Return OnGround AndAlso Not Rwy.PositionOverRunway(Position)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Cached so the facility search runs only when the cached VOR is missing or more than 50 NM
    ''' away. The search radius is 150 NM.
    ''' </summary>
    Dim _NearestVOR As VOR
    Public ReadOnly Property NearestVOR() As VOR
        Get
            If _NearestVOR Is Nothing OrElse (Geo.GetDistanceNM(_NearestVOR.Position, Position) > 50) Then
                _NearestVOR = GetNearestVOR(150)
            End If
            Return _NearestVOR
        End Get
    End Property

    Dim _NearestLandAirport As Airport
    Public ReadOnly Property NearestLandAirport() As Airport
        Get
            ' Searches again within 25 NM when there is no cached airport or the aircraft is more
            ' than 1 NM from it. A failed search leaves Nothing, so the next read searches again.
            If _NearestLandAirport Is Nothing OrElse (Geo.GetDistanceNM(_NearestLandAirport.Position, Position) > 1) Then
                _NearestLandAirport = GetNearestLandAirport(25)
            End If
            Return _NearestLandAirport
        End Get
    End Property

    Public ReadOnly Property NearestRunway() As Runway
        Get
            If NearestLandAirport IsNot Nothing Then
                Return GetNearestRunway(NearestLandAirport.Runways.ToList)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property DistanceToNearestRunway As Single
        Get
            Return DistanceToRunway(NearestRunway)
        End Get
    End Property

    ReadOnly Property DistanceToRunway(ByVal Rwy As Runway) As Single
        Get
            If Rwy Is Nothing Then Return Single.MaxValue
            ' Measures to the runway's takeoff position, not its reference position, and needs
            ' both to have coordinates.
            Return Geo.GetDistanceNM(Lat, lng, Rwy.TakeoffPosition.Latitude.Value, Rwy.TakeoffPosition.Longitude.Value)
        End Get
    End Property

    Public ReadOnly Property CurrentVariation() As Integer
        Get
            ' A nonzero simulator variation wins. Otherwise the nearest VOR's MagVar is used, then
            ' the nearest airport's, then 0. A true sim value of 0 therefore also falls through to
            ' the lookups.
            Dim sv As Int16 = gsim.SimVariation
            If sv <> 0 Then
                Return sv
            Else
                If (NearestVOR IsNot Nothing) AndAlso NearestVOR.MagVar.HasValue Then Return CInt(NearestVOR.MagVar.Value)
                If (NearestAirport IsNot Nothing) AndAlso NearestAirport.MagVar.HasValue Then Return CInt(NearestAirport.MagVar.Value)
                Return 0
            End If
        End Get
    End Property

    Public Function GetBearingToFix(ByVal DestPosition As GeoPoint) As Single
        ' Single.MinValue marks a missing or empty destination; callers must check for it before
        ' using the value as a bearing.
        If (DestPosition Is Nothing) OrElse (DestPosition.IsEmpty) Then Return Single.MinValue
        Return Geo.GetMagneticCourseDegrees(Position, DestPosition, CurrentVariation)
    End Function

    Public Function GetBearingFromPosition(ByVal DestPosition As GeoPoint) As Single
        If (DestPosition Is Nothing) OrElse (DestPosition.IsEmpty) Then Return Single.MinValue
        ' Reverses the endpoints of GetBearingToFix, giving the course from the point to the
        ' aircraft. Compass callers use this to say which side of a place the aircraft is on.
        Return Geo.GetMagneticCourseDegrees(DestPosition, Position, CurrentVariation)
    End Function

    ' Return Aircraft Heading Relative to Fix
    Public Function GetRelativeBearingToGeoPoint(ByVal Pos As GeoPoint) As Single
        Dim bearing As Integer = Geo.GetMagneticCourseDegrees(Position, Pos, CurrentVariation)
        Return Geo.GetTurnToCourseDegrees(MagHeading, bearing)
    End Function

    Public Function GetNormalizedBearingToFix(ByVal DestPosition As GeoPoint) As Single
        Dim mc As Integer = Geo.GetMagneticCourseDegrees(Position, DestPosition, CurrentVariation)
        Dim tb As Single = Math.Abs(Geo.TurnToBearingDegrees(MagHeading, mc))
        ' Projects the aircraft ahead along its heading for the distance flown while turning. This
        ' assumes tb / 3 seconds, which is 3° per second, at TAS. For example, a 90° turn at 120
        ' kts gives 30 s and 1 NM. The course is then taken again from that point.
        mc = Geo.GetMagneticCourseDegrees(Geo.GetLatLonOfRadialDistanceNM(Position.Latitude.Value, Position.Longitude.Value, MagHeading, tb / 3.0F * TASKts / 3600.0F), DestPosition, CurrentVariation)
        Return RoundedHeading5Deg(mc)
    End Function

    Public Function GetBearingToNavAid(ByVal Fix As NDB) As Single
        Return GetBearingToFix(Fix.Position)
    End Function

    Public Function GetBearingToNavAid(ByVal Fix As VOR) As Single
        Return GetBearingToFix(Fix.Position)
    End Function

    Public Function getBearingToAirport(ByVal apt As Airport) As Single
        Return GetBearingToFix(apt.Position)
    End Function

    Public Function getBearingFromAirport(ByVal apt As Airport) As Single
        Return GetBearingFromPosition(apt.Position)
    End Function

    Public Function getCompassBearingToPosition(ByVal Pos As GeoPoint) As String
        Return Geo.GetSpokenCompassDirection(CInt(GetBearingToFix(Pos)))
    End Function

    Public Function getCompassBearingFromPosition(ByVal Pos As GeoPoint) As String
        Return Geo.GetSpokenCompassDirection(CInt(GetBearingFromPosition(Pos)))
    End Function

    Public Function GetBearingAndDistanceToAirport(ByVal Airport As Airport) As String
        Dim theString As String = ""

        ' The distance comes from the global gAcft indexer, not from Me, and is read before the
        ' position check below.
        Dim theDistance As Single = gAcft(Airport.Position)

        If (Airport IsNot Nothing) AndAlso (Airport.Position IsNot Nothing) AndAlso (Not Airport.Position.IsEmpty) Then
            Dim theBearing As String = gAcft.getCompassBearingFromPosition(Airport.Position)
            ' Produces text such as "<spoken distance> miles, <direction> of <spoken name>.";
            ' without a usable position it says "from" the airport instead.
            theString &= String.Format("{0} {1}, {2} {3}.", SpokenDistance(theDistance), "miles", theBearing, "of " & Airport.SpokenName)
        Else
            theString &= String.Format("{0} {1}, {2} {3}.", SpokenDistance(theDistance), "miles", "from", Airport.SpokenName)
        End If

        Return theString
    End Function

    Public Function GetBearingToOnCourse(ByVal ToWpt As FPWpt, ByVal InterceptAngle As Integer) As Integer
        If ToWpt.PreviousWaypoint IsNot Nothing Then
            ' The sign of the cross-track offset picks the intercept side. For example, with track
            ' 090 and a 30° intercept, a positive offset gives 060 and otherwise 120.
            Dim waypointdistance As Double = Geo.GetDistanceOffCourseNM(ToWpt.PreviousWaypoint.Position, ToWpt.Position, Position)
            Dim theBearing As Single
            If waypointdistance > 0 Then
                theBearing = Geo.NormalizeBearing(ToWpt.Track - InterceptAngle)
            Else
                theBearing = Geo.NormalizeBearing(ToWpt.Track + InterceptAngle)
            End If
            Return CInt(theBearing)
        Else
            ' With no previous waypoint there is no leg to intercept, so the direct magnetic
            ' course to the waypoint is used, with the waypoint's own MagVar.
            Return Geo.NormalizeBearing(Geo.GetMagneticCourseDegrees(Position, ToWpt.Position, ToWpt.MagVar))
        End If
    End Function

    Public Function GetNearestRunway(ByVal Runways As List(Of Runway)) As Runway
        Dim theRunway As Runway
        ' Draws a 5 NM line from each runway position along its opposite heading and orders by the
        ' aircraft's absolute cross-track distance from it. It picks the runway whose extended
        ' line the aircraft is closest to, not the closest runway.
        theRunway = (From rw In Runways Order By Math.Abs(Geo.GetDistanceOffCourseNM(rw.Position, Geo.GetLatLonOfRadialDistanceNM(rw.Position, rw.OppositeRunwayHeading(), 5), Position))).FirstOrDefault
        Return theRunway
    End Function

    Public Function GetLongestRunway(ByVal Runways As List(Of Runway)) As Runway
        ' Ties keep their input order, and an empty list gives Nothing.
        Return (From rw In Runways Order By rw.Length Descending).FirstOrDefault

    End Function

    Public Function SizeOfTurn(ByVal Bearing As Single) As Integer
        ' The absolute turn from the current magnetic heading; SecondsTo relies on this to treat
        ' targets more than 90° off as passed.
        Return CInt(Math.Abs(Geo.TurnToBearingDegrees(MagHeading, Bearing)))
    End Function

    Public Function SizeOfTurn(ByVal Pos As GeoPoint) As Integer
        Dim d As Single = GetBearingToFix(Pos)
        Return SizeOfTurn(d)
    End Function

    Public Function TurnToPosition(ByVal Pos As GeoPoint) As Integer
        ' Keeps the sign from TurnToBearingDegrees, unlike SizeOfTurn, so callers can tell the
        ' direction of the turn.
        Dim d As Single = GetBearingToFix(Pos)
        Return CInt(Geo.TurnToBearingDegrees(MagHeading, d))
    End Function

    Public Function TurnToBearing(ByVal Bearing As Single) As Integer
        Return CInt(Geo.TurnToBearingDegrees(MagHeading, Bearing))
    End Function

    Public Function SizeOfAltitudeChange(ByVal NewAltitude As Single) As Single
        Return Math.Abs(IndicatedAltitudeMSL - NewAltitude)
    End Function

    Public Function GetNearestVOR(ByVal rangeNM As Integer) As VOR
        Return FlightData.GetNearestVOR(Position, rangeNM)
    End Function

    Public Function GetNearestLandAirport(ByVal rangeNM As Integer) As Airport
        Return FlightData.GetNearestLandAirport(Position, rangeNM)
    End Function

    Public Function GetAirportsWithinRange(ByVal RangeNM As Integer) As List(Of Airport)
        Return FlightData.GetAirportsWithinRange(Position, RangeNM, True)
    End Function

    Public Function GetDistanceToAirport(ByVal apt As Airport) As Double
        If apt Is Nothing Then Return Double.MaxValue
        Return Me(apt.Position)
    End Function

    Public Function DistanceToDepApt() As Double

        ' Counts route entries up to and including the waypoint before gGPS.NextWaypoint, adds
        ' their TrackDistance, then adds the distance from the aircraft to that waypoint. For
        ' example, with route A, B, C, D and next C, the total is TrackDistance(A) +
        ' TrackDistance(B) + distance to B.
        If gATCFlightPlan Is Nothing Then Return 0
        Dim curridx As Integer = gATCFlightPlan.Route.IndexOf(gGPS.NextWaypoint.PreviousWaypoint)
        ' A previous waypoint not found in the ATC route gives 0, the same as having no plan.
        If curridx = -1 Then Return 0
        Dim flightPlanRouteUpToPrevWpt As IEnumerable(Of FPWpt) = gATCFlightPlan.Route.Take(curridx + 1)
        Dim distUpToPrevWpt As Double = flightPlanRouteUpToPrevWpt.Sum(Function(w) w.TrackDistance)
        distUpToPrevWpt += gAcft(gGPS.NextWaypoint.PreviousWaypoint.Position)
        Return distUpToPrevWpt
    End Function

    Public Function DistanceToDestApt()
        If gATCFlightPlan Is Nothing Then Return 0

        ' Counts only the entries after the next GPS waypoint, then adds the direct distance to
        ' it. For example, with route A, B, C, D and next C, the total is TrackDistance(D) +
        ' distance to C; an unmatched waypoint gives 0.
        Dim curridx As Integer = gATCFlightPlan.Route.IndexOf(gGPS.NextWaypoint)
        If curridx = -1 Then Return 0
        Dim flightPlanRouteFromNextWptOn As IEnumerable(Of FPWpt) = gATCFlightPlan.Route.Skip(curridx + 1)
        Dim distFromNextWptOn As Double = flightPlanRouteFromNextWptOn.Sum(Function(w) w.TrackDistance)
        distFromNextWptOn += gAcft(gGPS.NextWaypoint.Position)
        Return distFromNextWptOn

    End Function

    Function GetDistanceToGeoPoint(ByVal Pos As GeoPoint)
        Return Me(Pos)
    End Function

End Class
