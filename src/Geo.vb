' Navigation arithmetic for flight planning: wind components and wind correction, transition
' levels, coordinate text, great-circle distances and courses, radial intersections, DME arcs,
' intermediate points, and terrain queries against an elevation web service. The degree-based
' public methods convert their inputs with Deg2Rad, call a radian routine such as GetDistance,
' GetTrueCourse or GetLatLonOfRadialDistance, and convert back with Rad2Deg, RadiansToNM or
' NMToRadians. Each method that calls the service opens its own ElevSvcSoapClient in a Using block
' and turns any exception into 0 or an empty GeoPoint, so a failed call cannot be told apart from
' a real zero. Unit output depends on the shared gUnitsOfMeasure setting, and GetMinSafeAltitude
' reads the shared gAcft. Most members are Shared; gcv and the three circle helpers at the end
' need an instance.
Imports System.Net
Imports P2A2021.P2AElevWebSvc
Public Class Geo
    Private Shared wc As System.Net.WebClient
    ''' <summary>
    ''' Builds a three-element array from sums and differences of the two latitudes and longitudes;
    ''' the values go straight into Math.Sin and Math.Cos, so they must already be radians, and the
    ''' untyped parameters make every operation late-bound.
    ''' </summary>
    Public Function gcv(ByVal lat1, ByVal lon1, ByVal lat2, ByVal lon2)
        Return {Math.Sin(lat1 - lat2) * Math.Sin((lon1 + lon2) / 2) * Math.Cos((lon1 - lon2) / 2) - Math.Sin(lat1 + lat2) * Math.Cos((lon1 + lon2) / 2) * Math.Sin((lon1 - lon2) / 2), Math.Sin(lat1 - lat2) * Math.Cos((lon1 + lon2) / 2) * Math.Cos((lon1 - lon2) / 2) + Math.Sin(lat1 + lat2) * Math.Sin((lon1 + lon2) / 2) * Math.Sin((lon1 - lon2) / 2), Math.Cos(lat1) * Math.Cos(lat2) * Math.Sin(lon1 - lon2)}
    End Function
    ''' <summary>
    ''' Return the max crosswind component for the given wind direction and speed and heading
    ''' </summary>
    ''' <param name="WindDir"></param>
    ''' <param name="WindSpd"></param>
    ''' <param name="Heading"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCrosswind(ByVal WindDir As Integer, ByVal WindSpd As Integer, ByVal Heading As Integer)
        ' Signed angle from the heading to the wind direction in (-180, 180]; positive means the
        ' wind comes from the right. Example: heading 360, wind 030 at 20 kt gives crs 30 and 20 ×
        ' sin 30° = 10, while wind 330 gives -10.
        Dim crs As Single = TurnToBearingDegrees(CSng(Heading), CSng(WindDir))
        Dim angle = Math.Abs(crs)
        ' Wind straight on the nose or tail has no crosswind; returning 0 here avoids the tiny
        ' non-zero value Math.Sin(π) would give.
        If angle = 0 OrElse angle = 180 Then
            Return 0
        End If
        Dim RadVal As Double = Math.PI * crs / 180
        Dim dCrosswind As Double = WindSpd * Math.Sin(RadVal)
        Return dCrosswind
    End Function
    ''' <summary>
    ''' Return the Head/Tailwind wind component for the given wind direction and speed and heading
    ''' </summary>
    ''' <param name="WindDir"></param>
    ''' <param name="WindSpd"></param>
    ''' <param name="Heading"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHeadTailwind(ByVal WindDir As Integer, ByVal WindSpd As Integer, ByVal Heading As Integer) As Decimal
        ' Any of the three inputs being 0 short-circuits to 0, so a heading given as 0 rather than
        ' 360 is treated like a missing value.
        If WindDir = 0 OrElse WindSpd = 0 OrElse Heading = 0 Then Return 0
        ' WindDir + 180 is the direction the wind blows toward; the angle from the heading to it
        ' is 0 for a pure tailwind and 180 for a pure headwind. Example: heading 090, wind 270 at
        ' 10 gives 90, angle 0, cos = 1, so +10 (tailwind); wind 090 gives 270, angle 180, so -10
        ' (headwind).
        Dim Rad As Single = Math.Abs(TurnToBearingDegrees(CSng(Heading), (WindDir + 180) Mod 360))
        Dim RadVal As Double = Math.PI * Rad / 180
        Dim dTailwind = WindSpd * Math.Cos(RadVal)
        Return dTailwind
    End Function
    ''' <summary>
    ''' Return the heading adjusted for wind
    ''' </summary>
    ''' <param name="WndDir"></param>
    ''' <param name="WndSpd"></param>
    ''' <param name="TAS"></param>
    ''' <param name="DesiredTrack"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetWindAdjustedHeading(ByVal WndDir As Integer, ByVal WndSpd As Integer, ByVal TAS As Integer, ByVal DesiredTrack As Integer) As Integer
        ' The early exit below keeps the track unchanged when there is no wind or no airspeed,
        ' which also keeps the division by TAS from seeing zero.
        GetWindAdjustedHeading = 0
        If WndSpd = 0 OrElse TAS = 0 Then GetWindAdjustedHeading = DesiredTrack : Exit Function
        Dim WindDirRad As Double = Deg2Rad(WndDir)
        Dim DesTrackRad As Double = Deg2Rad(DesiredTrack)
        ' Drift is the sine of the wind correction angle. Example: track 360, wind 090 at 20 kt,
        ' TAS 100: 0.2 × sin 90° = 0.2, asin gives 11.54°, and CInt returns heading 12.
        Dim Drift As Double = WndSpd / TAS * Math.Sin(WindDirRad - DesTrackRad)
        ' A crosswind stronger than the airspeed has no solution for Asin; Integer.MaxValue is the
        ' signal callers must test for.
        If Math.Abs(Drift) > 1 Then Return Integer.MaxValue
        Dim ComputedHdg As Double = DesTrackRad + Math.Asin(Drift)
        ' Adding the correction can leave the range [0, 2π]; one wrap each way is enough because
        ' the correction angle is at most ±π/2.
        If ComputedHdg < 0 Then
            ComputedHdg += 2 * Math.PI
        ElseIf ComputedHdg > 2 * Math.PI Then
            ComputedHdg -= 2 * Math.PI
        End If
        Return CInt(Rad2Deg(ComputedHdg))
    End Function
    ''' <summary>
    ''' Uses the same correction-angle step as GetWindAdjustedHeading, then projects airspeed onto
    ''' the track and subtracts the wind along it.
    ''' </summary>
    Public Shared Function GetCalculatedGroundspeed(ByVal WndDir As Single, ByVal WndSpd As Single, ByVal TAS As Integer, ByVal DesiredTrack As Integer) As Double
        Dim WindDirRad As Double = Deg2Rad(WndDir)
        Dim DesTrackRad As Double = Deg2Rad(DesiredTrack)
        Dim Drift As Double = WndSpd / TAS * Math.Sin(WindDirRad - DesTrackRad)
        ' No heading can hold the track when the crosswind exceeds TAS, so 0 groundspeed is
        ' returned instead of letting Math.Sqrt see a negative.
        If Math.Abs(Drift) > 1 Then Return 0
        Dim ComputedHdg As Double = DesTrackRad + Math.Asin(Drift)
        If ComputedHdg < 0 Then
            ComputedHdg += 2 * Math.PI
        ElseIf ComputedHdg > 2 * Math.PI Then
            ComputedHdg -= 2 * Math.PI
        End If
        ' Groundspeed = TAS × cos(correction) − wind × cos(wind − track). Example: TAS 100, wind
        ' 360 at 20, track 360: drift 0, so 100 × 1 − 20 × 1 = 80.
        Return TAS * Math.Sqrt(1 - Math.Pow(Drift, 2)) - WndSpd * Math.Cos(WindDirRad - DesTrackRad)
    End Function
    ''' <summary>
    ''' Return the transition flight level based on the transition altitude and the altimeter setting
    ''' </summary>
    ''' <param name="TransAltitude">the transition altitude</param>
    ''' <param name="QNH">the altimeter setting in millibars</param>
    ''' <returns>the transition flight level for the altitude and pressure</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTransitionLevel(ByVal TransAltitude As Integer, ByVal QNH As Integer) As Integer
        ' A zero or negative QNH or transition altitude means no data, and 0 is returned rather
        ' than a level.
        If QNH > 0 AndAlso TransAltitude > 0 Then
            Dim t As Integer = 0
            ' Select Case True takes the first case whose condition holds; QNH 1014 to 1031, and
            ' QNH 942 or below, match nothing and leave t at 0.
            Select Case True
                Case QNH >= 1032 : t = -500
                Case QNH < 1014 AndAlso QNH > 995 : t = 500
                Case QNH < 996 AndAlso QNH > 977 : t = 1000
                Case QNH < 978 AndAlso QNH > 959 : t = 1500
                Case QNH < 960 AndAlso QNH > 942 : t = 2000
            End Select
            ' Feet become hundreds of feet. Example: transition altitude 5000 ft with QNH 1000
            ' takes t = 500, so CInt(5500 / 100) = FL55; QNH 1035 gives 4500 / 100 = FL45.
            Dim FL As Integer = CInt((TransAltitude + t) / 100)
            Return FL
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Return the transition flight level based on the transition altitude and the altimeter setting
    ''' </summary>
    ''' <param name="TransAltitude">the transition altitude</param>
    ''' <param name="Altimeter">the altimeter setting in inches</param>
    ''' <returns>the transition flight level for the altitude and pressure</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTransitionLevel(ByVal TransAltitude As Integer, ByVal Altimeter As Single) As Integer
        If TransAltitude > 0 Then
            ' Convert from inches to millibars
            If Altimeter = 0 Then Altimeter = 29.92
            ' Dividing inches by 0.02953 gives millibars, rounded to a whole number. Example:
            ' 29.92 gives 1013.2, so 1013; 29.50 gives 998.98, so 999, which then falls in the 996
            ' to 1013 band.
            Dim intMilliBars As Integer = CInt(Math.Round(Altimeter / 0.02953, 0))
            ' Passes an Integer, so overload resolution picks the millibar version instead of
            ' calling this method again.
            Return GetTransitionLevel(TransAltitude, intMilliBars)
        Else
            Return 0
        End If
    End Function
    Public Shared Function DecLatToDeg(ByVal Lat As Double, Optional ByVal ShowSeconds As Boolean = True, Optional ByVal UseDegreeSymbol As Boolean = True) As String
        ' Degrees and the fraction are taken from the absolute value, so the digits are never
        ' signed; the Lat < 0 branch below decides which text goes in front.
        Dim Deg As Double = Math.Truncate(Math.Abs(Lat))
        Dim Frac As Double = Math.Abs(Lat) - Deg
        Dim Mins As Double, Secs As Double
        If ShowSeconds Then
            ' With seconds, minutes are truncated and seconds rounded to 2 decimals. Example:
            ' 37.62 gives 37 degrees, frac 0.62, minutes 37, seconds about 12.
            Mins = Math.Truncate(Frac * 60)
            Secs = Math.Round((Frac * 60 - Mins) * 60, 2)
        Else
            ' Without seconds, minutes keep the whole remainder rounded to 2 decimals, so 37.62
            ' shows 37.2 minutes.
            Mins = Math.Round(Frac * 60, 2)
        End If
        Dim sb As New System.Text.StringBuilder
        If Lat < 0 Then
            sb.Append("")
        Else
            sb.Append("")
        End If
        If UseDegreeSymbol Then
            sb.Append(Deg.ToString & "")
        Else
            sb.Append(Deg.ToString & "")
        End If
        sb.Append(Mins.ToString & "")
        If ShowSeconds Then
            sb.Append(Secs.ToString & "")
        End If
        Return sb.ToString
    End Function
    ''' <summary>The digits, point and sign of a coordinate part, without its marks.</summary>
    Private Shared Function NumberPart(ByVal Part As String) As String
        ' Only digits, '.' and '-' are kept, so 37' becomes "37" and a part holding only marks
        ' becomes an empty string.
        Return New String(Part.Where(Function(c) Char.IsDigit(c) OrElse c = "."c OrElse c = "-"c).ToArray)
    End Function
    Public Shared Function DegLatToDec(ByVal StrLat As String) As Double
        ' Parts are separated by single spaces; at least two parts are required, because Parts(1)
        ' is read without a length check.
        Dim Parts() As String = StrLat.Trim.Split(" "c)
        Dim iSign As Integer = Math.Sign(1)
        Dim Deg As Double
        ' The marks of the degrees, minutes and seconds are left out by taking each part's number
        ' (a plan file writes N37° 37' 12.00"); a leading hemisphere letter gives the sign.
        Dim DegStr As String = NumberPart(Parts(0))
        ' A leading letter sets the sign; without one, the sign comes from the degrees number
        ' itself.
        If Char.IsLetter(Parts(0)(0)) Then
            If Char.ToUpper(Parts(0)(0)) = "S"c Then iSign = Math.Sign(-1)
            Deg = Val(DegStr) * iSign
        Else
            Deg = Val(DegStr)
            iSign = Math.Sign(Deg)
        End If
        ' CDbl, unlike Val above, throws on a part with no number in it, so the minutes part (and
        ' the seconds part, when present) must contain digits. Example: "N37° 37' 12.00"" gives 37
        ' + 37/60 + 12/3600 = 37.62.
        Dim Mins As Double = CDbl(NumberPart(Parts(1)))
        Dim Secs As Double
        If Parts.Count > 2 Then
            Secs = CDbl(NumberPart(Parts(2)))
        End If
        ' The absolute value of Deg is used so a sign carried on Deg is not counted twice; iSign
        ' alone sets the final sign.
        Return (Math.Abs(Deg) + Mins / 60 + Secs / 3600) * iSign
    End Function
    Public Shared Function DegLonToDec(ByVal StrLon As String) As Double
        ' Same layout rules as DegLatToDec: single-space parts, at least two of them, and a number
        ' in every part after the first.
        Dim Parts() As String = StrLon.Trim.Split(" "c)
        Dim iSign As Integer = Math.Sign(1)
        Dim Deg As Double
        ' As in DegLatToDec: each part's number, the sign from a leading hemisphere letter.
        Dim DegStr As String = NumberPart(Parts(0))
        If Char.IsLetter(Parts(0)(0)) Then
            ' Only W makes the result negative; E or any other letter leaves it positive.
            If Char.ToUpper(Parts(0)(0)) = "W"c Then iSign = Math.Sign(-1)
            Deg = Val(DegStr)
        Else
            Deg = Val(DegStr)
            iSign = Math.Sign(Deg)
        End If
        Dim Mins As Double = CDbl(NumberPart(Parts(1)))
        Dim Secs As Double
        If Parts.Count > 2 Then
            Secs = CDbl(NumberPart(Parts(2)))
        End If
        Return (Math.Abs(Deg) + Mins / 60 + Secs / 3600) * iSign
    End Function
    Public Shared Function DecLonToDeg(ByVal Lon As Double, Optional ByVal ShowSeconds As Boolean = True, Optional ByVal UseDegreeSymbol As Boolean = True) As String
        ' Same layout as DecLatToDeg: unsigned degrees, minutes and seconds, with the Lon < 0
        ' branch choosing the leading text.
        Dim Deg As Double = Math.Truncate(Math.Abs(Lon))
        Dim Frac As Double = Math.Abs(Lon) - Deg
        Dim Mins As Double, Secs As Double
        If ShowSeconds Then
            Mins = Math.Truncate(Frac * 60)
            Secs = Math.Round((Frac * 60 - Mins) * 60, 2)
        Else
            Mins = Math.Round(Frac * 60, 2)
        End If
        Dim sb As New System.Text.StringBuilder
        If Lon < 0 Then
            sb.Append("")
        Else
            sb.Append("")
        End If
        If UseDegreeSymbol Then
            sb.Append(Deg.ToString & "")
        Else
            sb.Append(Deg.ToString & "")
        End If
        sb.Append(Mins.ToString & "")
        If ShowSeconds Then
            sb.Append(Secs.ToString & "")
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Return a string in the format +##°, where the sign is reversed to match the conventions for magnetic variation
    ''' </summary>
    ''' <param name="MagVar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function VariationToPlusString(ByVal MagVar As Single) As String
        VariationToPlusString = ""
        Dim fVar = MagVar
        ' Negative values are moved into 0–359 before formatting. Example: -5 becomes 355 and
        ' gives "+355"; 7 gives "+07".
        If fVar < 0 Then fVar += 360
        VariationToPlusString = "+"
        ' Only one zero is padded, so values under 10 still come out as two digits, as in "+07".
        If fVar < 100 Then VariationToPlusString &= "0"
        VariationToPlusString &= fVar.ToString
    End Function
    Public Shared Function GetDescentRate(ByVal SlopeDeg As Single, ByVal GroundSpeed As Integer) As Integer
        ' The result is SlopeDeg × GroundSpeed × 5 / 3. Example: a 3° slope at 120 kt gives 3/60 ×
        ' 120/60 × 6000 = 600.
        Return CInt(SlopeDeg / 60 * GroundSpeed / 60 * 6000)
    End Function
    Public Shared Function GetElevationAtPosInFeet(ByVal Pos As GeoPoint) As Integer
        Try
            Dim svc As New P2AElevWebSvc.ElevSvcSoapClient
            Using (svc)
                ' Latitude and Longitude are read through .Value, so a position without
                ' coordinates throws inside the Try and the method returns 0.
                GetElevationAtPosInFeet = CInt(svc.GetElevationFeet(Pos.Latitude.Value, Pos.Longitude.Value))
            End Using
        Catch ex As Exception
            Return 0
        End Try

    End Function
    Shared Function GetMaxElevation(ByVal startPos As GeoPoint, ByVal EndPos As GeoPoint, ByVal SampleRateNM As Single,
                                    ByVal Rounding As Integer) As Integer
        Return GetMaxElevation(startPos, EndPos, SampleRateNM, Rounding, 0.5)
    End Function
    Shared Function GetMaxElevation(ByVal startPos As GeoPoint, ByVal EndPos As GeoPoint, ByVal SampleRateNM As Single,
                                    ByVal Rounding As Integer, ByVal pathWidthNM As Single) As Integer
        ' Missing or empty endpoints return 0 before any service call is made.
        If startPos Is Nothing OrElse EndPos Is Nothing OrElse startPos.IsEmpty OrElse EndPos.IsEmpty Then Return 0
        Try
            Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                ' Math.Max makes the path width at least 1 NM, so the 0.5 NM passed by the shorter
                ' overload reaches the service as 1.
                Dim elev = svc.GetMaxElevationAlongPathFeet(startPos.Latitude, startPos.Longitude, EndPos.Latitude,
                                                            EndPos.Longitude, Math.Max(pathWidthNM, 1),
                                                            SampleRateNM)
                ' Rounding goes to the nearest multiple of Rounding, with Math.Round's
                ' half-to-even rule. Example: 4321 with Rounding 100 gives 4300; 4350 gives 43.5,
                ' rounded to 44, so 4400; 4250 gives 4200.
                If elev > 0 AndAlso Rounding > 0 Then
                    elev = CSng(Math.Round(elev / Rounding, 0) * Rounding)
                End If
                Return CInt(elev)
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Shared Function ConvertAltitude(ByVal AltMeters As Single, ByVal Round As Boolean) As Single
        ' gUnitsOfMeasure is global state, so the same input gives metres or feet depending on the
        ' current setting.
        If gUnitsOfMeasure = InternationalUnitValue.Metric Then
            ' IIf evaluates both branches before choosing one; here both are plain arithmetic.
            ' Metric rounding goes to the nearest 10 m.
            Return CSng(IIf(Round, Math.Round(AltMeters / 10, 0) * 10, AltMeters))
        Else
            ' AltMeters × 0.0328084 is hundreds of feet. Example: 1000 m gives 32.81, rounded to
            ' 33, so 3300 ft; without rounding it gives 3281 ft.
            Return CSng(IIf(Round, Math.Round(AltMeters * 0.0328084, 0) * 100, Math.Round(AltMeters * 3.28084, 0)))
        End If
    End Function
    Public Shared Function ConvertAltitudeFt(ByVal AltFt As Single, ByVal Round As Boolean) As Single
        If gUnitsOfMeasure = InternationalUnitValue.Metric Then
            ' AltFt / 32.8084 is tens of metres. Example: 5000 ft gives 152.4, rounded to 152, so
            ' 1520 m; without rounding it gives 1524.0 m.
            Return CSng(IIf(Round, Math.Round(AltFt / 32.8084) * 10, Math.Round(AltFt / 3.28084, 1)))
        Else
            Return CSng(IIf(Round, Math.Round(AltFt / 100, 0) * 100, AltFt))
        End If
    End Function
    Public Shared Function GetElevationAt(ByVal Pos As GeoPoint) As Integer
        Try
            Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                ' Unlike GetElevationAtPosInFeet, the nullable coordinates are passed directly and
                ' rely on implicit conversion; a failure still returns 0.
                GetElevationAt = CInt(svc.GetElevationFeet(Pos.Latitude, Pos.Longitude))
            End Using
        Catch ex As Exception
            Return 0
        End Try

    End Function
    Shared Function GetMinSafeAltitude(ByVal StartPos As GeoPoint, ByVal EndPos As GeoPoint, ByVal MinAGL As Integer, Optional ByVal RoundTo1000 As Boolean = False)
        ' The bearing is taken from gAcft to EndPos, not from StartPos, and StartPos(EndPos) is
        ' passed as the distance; sampling is every 0.5 NM over a 1 NM wide path.
        Dim MaxElev = GetMaxElevationAlongPath(StartPos, gAcft.GetBearingToFix(EndPos), StartPos(EndPos), 0.5, 1)
        MaxElev += MinAGL
        If RoundTo1000 Then
            ' Rounds to the nearest step and then adds one more step. Example: a terrain peak of
            ' 3240 ft plus MinAGL 1000 gives 4240; by hundreds Round(42.4) = 42, so 4300; with
            ' RoundTo1000, Round(4.24) = 4, so 5000.
            MaxElev = CInt((Math.Round(MaxElev / 1000, 0) + 1) * 1000)
        Else
            MaxElev = CInt((Math.Round(MaxElev / 100, 0) + 1) * 100)
        End If
        Return MaxElev
    End Function
    Shared Function GetMaxElevationAlongPath(ByVal StartPos As GeoPoint, ByVal Bearing As Single,
                                             ByVal Distance As Double, ByVal DistanceIncr As Double,
             ByVal PathWidthNM As Single) As Integer
        Dim MaxElev As Integer
        Try
            Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                ' The far end is projected from StartPos along Bearing, so the service sees a
                ' start–end pair rather than a bearing and distance.
                Dim EndPos = GetLatLonOfRadialDistanceNM(StartPos.Latitude, StartPos.Longitude, Bearing, CSng(Distance))
                MaxElev = CInt(svc.GetMaxElevationAlongPathFeet(StartPos.Latitude, StartPos.Longitude,
                                                EndPos.Latitude, EndPos.Longitude, PathWidthNM, DistanceIncr))
            End Using
        Catch ex As Exception
            ' Only this overload logs a failure; it still returns 0, the same value as flat
            ' ground.
            Trace.WriteLine("Error getting (web service) max elevation")
            Return 0
        End Try
        Return MaxElev
    End Function
    Shared Function FindDistanceToElevationFt(ByVal StartPos As GeoPoint, ByVal Bearing As Integer,
                                              ByVal ElevFt As Integer, ByVal Distance As Single) As Single
        Try
            Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                ' The path runs Distance NM along Bearing; the service call below uses width 0 and
                ' a 0.2 NM sample interval.
                Dim ept = GetLatLonOfRadialDistanceNM(StartPos.Latitude, StartPos.Longitude, Bearing, Distance)
                Dim dist As Single = svc.FindDistanceToElevationAlongPathFeet(StartPos.Latitude,
                                                StartPos.Longitude, ept.Latitude, ept.Longitude, ElevFt, 0, 0.2)
                Return dist
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Shared Function GetMaxElevationAlongPath(ByVal StartPos As GeoPoint, ByVal Bearing As Single,
                                             ByVal Distance As Double, ByVal DistanceIncr As Double) As Integer
        ' Fills in a 0.5 NM path width for callers that don't pass one.
        Return GetMaxElevationAlongPath(StartPos, Bearing, Distance, DistanceIncr, 0.5)
    End Function
    Shared Function GetMaxElevationAlongPath(ByVal StartPos As GeoPoint, ByVal EndPos As GeoPoint,
                                             ByVal PathWidthNM As Single, ByVal SampleIntervalNM As Single) As Single
        Try
            Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                ' Returns the service value unrounded as a Single, unlike the Integer overloads
                ' above.
                Return svc.GetMaxElevationAlongPathFeet(StartPos.Latitude, StartPos.Longitude, EndPos.Latitude,
                                                        EndPos.Longitude, PathWidthNM, SampleIntervalNM)
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Shared Function GetLocationOfMaxElevation(ByVal StartPos As GeoPoint, ByVal EndPos As GeoPoint, ByVal PathWidthNM As Single,
                                              ByVal SampleIntervalNM As Single, Optional ByVal MaxElevation As Single = 0) As GeoPoint
        Dim ElevMaxFT As Single
        Try
            ElevMaxFT = MaxElevation
            ' A MaxElevation of 0 means unknown, and the service is asked for it; a caller that
            ' already has the value saves one service call.
            If ElevMaxFT = 0 Then
                Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                    ElevMaxFT = svc.GetMaxElevationAlongPathFeet(StartPos.Latitude, StartPos.Longitude, EndPos.Latitude, EndPos.Longitude, PathWidthNM, SampleIntervalNM)
                End Using
            End If
            ' Searches for the first point within 100 ft of the maximum, so the point found sits
            ' at or just before the peak along the path.
            Dim DistFromStartPos As Single =
                FindDistanceNMToElevationFt(StartPos, EndPos, CInt(Math.Truncate(ElevMaxFT) - 100), PathWidthNM, SampleIntervalNM)
            ' Projects the found distance along the true course from StartPos; a distance of 0
            ' (nothing found) puts the result at StartPos itself.
            Dim LocOfMax = GetLatLonOfRadialDistanceNM(StartPos, GetTrueCourseDegrees(StartPos, EndPos), DistFromStartPos)
            Return LocOfMax
        Catch ex As Exception
            ' An empty GeoPoint, not Nothing, signals failure, so callers must check IsEmpty.
            Return New GeoPoint
        End Try
    End Function
    Shared Function FindDistanceNMToElevationFt(ByVal StartPos As GeoPoint, ByVal EndPos As GeoPoint, ByVal ElevFt As Integer,
                                                ByVal PathWidthNM As Single, ByVal SampleIntervalNM As Single) As Single
        Try
            Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                ' With no path width only the centre line is searched, in a single call.
                If PathWidthNM = 0 Then
                    Return svc.FindDistanceToElevationAlongPathFeet(StartPos.Latitude, StartPos.Longitude,
                                                                    EndPos.Latitude, EndPos.Longitude, ElevFt, PathWidthNM, SampleIntervalNM)
                End If

                ' The loops below treat a service result at or beyond this total as "elevation not
                ' reached".
                Dim TotalDistToGo As Single = StartPos(EndPos)
                Dim BearingToEndPos As Single = StartPos.BearingToTrue(EndPos)
                ' The centre line is searched first; the offset lines are only tried when it finds
                ' nothing.
                Dim fDist =
                    svc.FindDistanceToElevationAlongPathFeet(StartPos.Latitude, StartPos.Longitude,
                    EndPos.Latitude, EndPos.Longitude, ElevFt, PathWidthNM, SampleIntervalNM)
                Dim fDistOffsetLeft As Single = SampleIntervalNM
                ' Steps outward to the left (bearing + 90) in SampleIntervalNM increments until a
                ' hit or until PathWidthNM is passed. Example: width 1 and interval 0.5 try
                ' offsets 0.5 and 1.0, so together with the centre and the right side at most five
                ' calls are made.
                While fDist >= TotalDistToGo AndAlso fDistOffsetLeft <= PathWidthNM
                    Dim LeftStartPos = GetLatLonOfRadialDistanceNM(StartPos, BearingToEndPos + 90, fDistOffsetLeft)
                    Dim LeftEndPos = GetLatLonOfRadialDistanceNM(EndPos, BearingToEndPos + 90, fDistOffsetLeft)
                    fDist = svc.FindDistanceToElevationAlongPathFeet(LeftStartPos.Latitude, LeftStartPos.Longitude,
                                                                     LeftEndPos.Latitude, LeftEndPos.Longitude, ElevFt, PathWidthNM, SampleIntervalNM)
                    fDistOffsetLeft += SampleIntervalNM
                End While
                If fDist < TotalDistToGo Then Return fDist
                ' The same counter is reset and reused for the right-hand offsets (bearing − 90).
                fDistOffsetLeft = SampleIntervalNM
                While fDist >= TotalDistToGo AndAlso fDistOffsetLeft <= PathWidthNM
                    Dim RightStartPos = GetLatLonOfRadialDistanceNM(StartPos, BearingToEndPos - 90, fDistOffsetLeft)
                    Dim RightEndPos = GetLatLonOfRadialDistanceNM(EndPos, BearingToEndPos - 90, fDistOffsetLeft)
                    fDist = svc.FindDistanceToElevationAlongPathFeet(RightStartPos.Latitude, RightStartPos.Longitude,
                                                                     RightEndPos.Latitude, RightEndPos.Longitude, ElevFt, PathWidthNM, SampleIntervalNM)
                    fDistOffsetLeft += SampleIntervalNM
                End While

                If fDist < TotalDistToGo Then Return fDist

                ' No line within the path width reached the elevation, and 0 is returned, which
                ' callers cannot tell apart from a hit at the start.
                Return 0
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Shared Function GetElevationsAlongPathFeet(ByVal StartPos As GeoPoint,
                                               ByVal EndPos As GeoPoint, ByVal DistanceIncrNM As Single)
        Try
            Using svc As New P2AElevWebSvc.ElevSvcSoapClient
                Return svc.GetElevationsAlongPathFeet(StartPos.Latitude, StartPos.Longitude, EndPos.Latitude,
                                                      EndPos.Longitude, DistanceIncrNM)
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Shared Function GetMaxElevationAlongPathManually(ByVal StartPos As GeoPoint,
                                                     ByVal Bearing As Single, ByVal Distance As Double, ByVal DistanceIncr As Double) As Integer
        ' Sampling starts 0.01 NM out, not at StartPos itself.
        Dim CurDist As Double = 0.01
        Dim Points As New List(Of GeoPoint)
        Dim MaxElevFt As Integer
        Dim CurPos As GeoPoint
        CurPos = GetLatLonOfRadialDistanceNM(StartPos.Latitude, StartPos.Longitude, Bearing, CSng(CurDist))
        Points.Add(CurPos)
        MaxElevFt = GetElevationAtPosInFeet(CurPos)
        Dim ElevCurPos As Integer = Integer.MinValue
        ' Samples continue while CurDist < Distance, so the last one can lie up to one increment
        ' past Distance. Example: Distance 1 and increment 0.5 sample at 0.01, 0.51 and 1.01 NM.
        ' DistanceIncr must be positive or the loop never ends.
        While CurDist < Distance
            CurDist += DistanceIncr
            CurPos = GetLatLonOfRadialDistanceNM(StartPos.Latitude, StartPos.Longitude, Bearing, CSng(CurDist))
            Points.Add(CurPos)
            ' Each sample is a separate service call through GetElevationAtPosInFeet, and a failed
            ' sample counts as 0 ft.
            ElevCurPos = GetElevationAtPosInFeet(CurPos)
            If ElevCurPos > MaxElevFt Then
                MaxElevFt = ElevCurPos
            End If
        End While
        If MaxElevFt = Integer.MinValue Then Return 0 'Nothing found
        ' Rounds to the nearest 100 ft and adds a 100 ft margin. Example: 2345 gives 23.45, so 23,
        ' then 2300 + 100 = 2400.
        MaxElevFt = CInt(Math.Round(MaxElevFt / 100, 0) * 100 + 100)
        If gUnitsOfMeasure = InternationalUnitValue.Metric Then
            ' Converts the padded feet to metres rounded to 10. Example: 2400 / 32.8084 = 73.15,
            ' so 73, giving 730.
            GetMaxElevationAlongPathManually = CInt(Math.Round((MaxElevFt / 32.8084), 0) * 10)
        Else
            GetMaxElevationAlongPathManually = MaxElevFt
        End If
    End Function
    Public Shared Function NormalizeBearing(ByVal Brg As Integer) As Integer
        ' VB Mod keeps the sign of the dividend, so -90 Mod 360 is -90.
        Dim Res As Integer = Brg Mod 360
        ' The result lies in 1–360, with 0 mapped to 360. Examples: -90 gives 270, 0 gives 360,
        ' 720 gives 360.
        If Res <= 0 Then Res += 360
        Return Res
    End Function
    Shared Function GetSpokenCompassDirection(ByVal Bearing As Integer) As String
        Dim blnEnglish As Boolean = True
        ' Select Case on True matches the first case whose condition holds; the sectors are
        ' uneven, 40° for the four main points and 50° for the others.
        Select Case blnEnglish
            ' 340–360 and 0–19 are both North; a bearing outside 0–360 matches no case, and the
            ' function returns Nothing.
            Case Bearing >= 340 AndAlso Bearing <= 360, Bearing >= 0 AndAlso Bearing < 20 : Return "North"
            Case Bearing >= 20 AndAlso Bearing < 70 : Return "Northeast"
            Case Bearing >= 70 AndAlso Bearing < 110 : Return "East"
            Case Bearing >= 110 AndAlso Bearing < 160 : Return "Southeast"
            Case Bearing >= 160 AndAlso Bearing < 200 : Return "South"
            Case Bearing >= 200 AndAlso Bearing < 250 : Return "Southwest"
            Case Bearing >= 250 AndAlso Bearing < 290 : Return "West"
            Case Bearing >= 290 AndAlso Bearing < 340 : Return "Northwest"
        End Select
    End Function
    Shared Function TurnToBearingDegrees(ByVal Heading As Single, ByVal Bearing As Single, ByVal turnDir As TurnDirection) As Single
        ' Gets the shortest signed turn, then forces it to the requested side. Example: heading
        ' 000 to bearing 090 is +90; TurnLeft makes it -270.
        Dim ang = TurnToBearingDegrees(Heading, Bearing)
        If turnDir = TurnDirection.TurnLeft Then
            If ang <= 0 Then
                Return ang
            Else
                Return ang - 360I
            End If
        Else
            If ang >= 0 Then
                Return ang
            Else
                Return ang + 360I
            End If
        End If
    End Function
    Shared Function TurnToBearingDegrees(ByVal Heading As Single, ByVal Bearing As Single) As Single
        Dim bhdg As Double = Deg2Rad(CDbl(Heading))
        ' The raw difference lies in (-2π, 2π) and is folded into (-π, π] below, with positive
        ' meaning a right (clockwise) turn. Example: heading 350, bearing 010 gives -340°, folded
        ' to +20.
        Dim barg As Double = Deg2Rad(CDbl(Bearing)) - bhdg
        'normalize between +/- pi rad (+/- 180°)
        If barg > Math.PI Then
            barg -= 2 * Math.PI
        ElseIf barg < -Math.PI Then
            barg += 2 * Math.PI
        End If
        Return CSng(Rad2Deg(barg))
    End Function
    Shared Function TurnToBearingDirectionString(ByVal Heading As Single, ByVal Bearing As Single) As String
        Dim ang = TurnToBearingDegrees(Heading, Bearing)
        ' A zero difference has no turn side and returns an empty string.
        If ang = 0 Then Return ""
        Return IIf(ang > 0, "right", "left")
    End Function
    Shared Function TurnToBearingTurnDirection(ByVal Heading As Single, ByVal Bearing As Single) As TurnDirection
        ' A zero difference counts as a right turn here, unlike TurnToBearingDirectionString.
        Return IIf(TurnToBearingDegrees(Heading, Bearing) >= 0, TurnDirection.TurnRight, TurnDirection.TurnLeft)
    End Function
    Shared Function GetShortDistanceNM(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double,
                                       ByVal Lon2 As Double) As Double
        ' Uses the haversine form in GetShortDistance, which stays accurate for short legs where
        ' the arccos form loses precision.
        Return RadiansToNM(GetShortDistance(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(Lat2), Deg2Rad(Lon2)))
    End Function
    Public Shared Function GetDistanceNM(ByVal fromPt As GeoPoint, ByVal toPt As GeoPoint) As Double
        ' Any missing point or coordinate gives Double.MaxValue, so such legs sort as the farthest
        ' rather than the nearest.
        If fromPt Is Nothing OrElse toPt Is Nothing OrElse fromPt.Latitude Is Nothing OrElse fromPt.Longitude Is Nothing _
            OrElse toPt.Longitude Is Nothing OrElse toPt.Latitude Is Nothing Then Return Double.MaxValue
        If fromPt.Equals(toPt) Then Return 0
        Dim fDist As Double = GetDistanceNM(fromPt.Latitude.Value, fromPt.Longitude.Value, toPt.Latitude.Value,
                                            toPt.Longitude.Value)
        ' Rounding can push the arccos argument in GetDistance just past 1, which yields NaN;
        ' identical coordinates then mean 0 and anything else means Double.MaxValue.
        If Double.IsNaN(fDist) Then
            If fromPt.Latitude = toPt.Latitude AndAlso fromPt.Longitude = toPt.Longitude Then
                Return 0
            Else
                Return Double.MaxValue
            End If
        Else
            Return fDist
        End If
    End Function
    Shared Function GetDistanceNM(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double,
                                  ByVal Lon2 As Double) As Double
        ' Non-finite coordinates give Double.MaxValue before any trigonometry is done.
        If Double.IsNaN(Lat1) OrElse Double.IsNegativeInfinity(Lat1) OrElse Double.IsPositiveInfinity(Lat1) _
       OrElse Double.IsNaN(Lon1) OrElse Double.IsNegativeInfinity(Lon1) OrElse Double.IsPositiveInfinity(Lon1) _
       OrElse Double.IsNaN(Lon2) OrElse Double.IsNegativeInfinity(Lon2) OrElse Double.IsPositiveInfinity(Lon2) _
       OrElse Double.IsNaN(Lat2) OrElse Double.IsNegativeInfinity(Lat2) OrElse Double.IsPositiveInfinity(Lat2) _
 Then
            Return Double.MaxValue
        Else
            Return RadiansToNM(GetDistance(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(Lat2), Deg2Rad(Lon2)))
        End If
    End Function
    ''' <summary>
    ''' Public wrapper around function that returns the magnetic course in degrees between two points in GeoPoint form
    ''' </summary>
    ''' <param name="FmPt">starting GeoPoint</param>
    ''' <param name="toPt">ending GeoPoint</param>
    ''' <param name="MagVar"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetMagneticCourseDegrees(ByVal FmPt As GeoPoint, ByVal toPt As GeoPoint,
                                                    ByVal MagVar As Single) As Integer
        If FmPt Is Nothing OrElse toPt Is Nothing Then Return 0
        Dim fDist = GetMagneticCourseDegrees(FmPt.Latitude, FmPt.Longitude, toPt.Latitude, toPt.Longitude,
                                             MagVar)
        ' A result below 1 (0, or -1 from the overload) is reported as 360, so north reads 360
        ' rather than 0.
        If fDist < 1 Then
            fDist = 360
        End If
        Return fDist
    End Function
    ''' <summary>
    ''' Returns a list of GeoPoints representing (nearly) a great circle route
    ''' This is broken up into multiple lists of Geopoints to handle crossing
    ''' of  the 180th meridian where longitude is doing from +180 to -180
    ''' caller can test the dimension of the list to see how many lists were 
    ''' returned. 
    ''' </summary>
    ''' <param name="FmPt">the starting geopoint</param>
    ''' <param name="ToPt">the ending geopoint</param>
    ''' <param name="NumOfPts">the number of points to divide the route into (1% intervals by default)</param>
    ''' <returns>a list of geopoints nearly on a great circle route</returns>
    ''' <remarks></remarks>
    Shared Function GetGreatCircleRoute(ByVal FmPt As GeoPoint, ByVal toPt As GeoPoint, ByVal NumOfPts As Integer) As List(Of List(Of GeoPoint))
        ' At least two segments are used even if NumOfPts is smaller.
        Dim MinPts As Integer = Math.Max(2, NumOfPts)
        Dim LstGrtCircleRte As New List(Of GeoPoint)
        Dim LstSubGreatCircleRte As New List(Of GeoPoint)
        Dim Res As New List(Of List(Of GeoPoint))
        Dim fIncr As Single = CSng(1 / MinPts)
        ' The first running fraction is 1/MinPts rounded to 2 decimals; later steps add the
        ' unrounded increment. The last point lands near (MinPts − 1)/MinPts of the way, and toPt
        ' itself is not appended here. Example: MinPts 4 gives fractions 0.25, 0.5 and 0.75 after
        ' FmPt.
        Dim fRunningTotal As Double = Math.Round(fIncr, 2)
        ' Longitude divided by its absolute value is +1 or -1, the longitude sign of the start
        ' point.
        Dim dMod = FmPt.Longitude / Math.Abs(CDbl(FmPt.Longitude))
        Dim dEndMod = toPt.Longitude / Math.Abs(CDbl(toPt.Longitude))
        Dim MeridianCrossed As Boolean = False
        LstGrtCircleRte.Add(FmPt)
        For i = 0 To MinPts - 2
            ' The sign test starts only once the list holds more than two points, so the first two
            ' intermediate points never cause a split.
            If LstGrtCircleRte.Count > 2 Then
                Dim IntPt As GeoPoint = GetIntermediatePoint(FmPt, toPt, fRunningTotal)
                Dim dSelLonMark = IntPt.Longitude / Math.Abs(CDbl(IntPt.Longitude))
                ' Any change of longitude sign, at the 180th meridian or at 0°, closes the current
                ' list; only the first change splits, and later points stay in the second list.
                If Not MeridianCrossed AndAlso dSelLonMark <> dMod Then
                    MeridianCrossed = True
                    ' The points are copied before Clear, because clearing the working list would
                    ' otherwise empty the list just added to Res.
                    LstSubGreatCircleRte.AddRange(LstGrtCircleRte.ToArray)
                    Res.Add(LstSubGreatCircleRte)
                    LstGrtCircleRte.Clear()
                End If
            End If
            LstGrtCircleRte.Add(GetIntermediatePoint(FmPt, toPt, fRunningTotal))
            fRunningTotal += fIncr
        Next
        Res.Add(LstGrtCircleRte)
        Return Res
    End Function
    Shared Function GetDMEArcRoute(ByVal CtrPos As GeoPoint, ByVal FmPt As GeoPoint, ByVal toPt As GeoPoint, ByVal radiusNM As Single,
    ByVal TurnDir As TurnDirection, ByVal DegreesOfArcBetweenPts As Integer) As List(Of GeoPoint)
        ' Both radials are whole degrees from GetTrueCourseDegrees, measured from CtrPos to each
        ' endpoint.
        Dim StartRad As Single = GetTrueCourseDegrees(CtrPos, FmPt)
        Dim fArcEndRad As Single = StartRad
        Dim EndRad As Single = GetTrueCourseDegrees(CtrPos, toPt)
        Dim lstArcRte As New List(Of GeoPoint)
        lstArcRte.Add(FmPt)
        If TurnDir = TurnDirection.TurnLeft Then
            ' For a left turn the end radial is placed below the start. Example: start 090, end
            ' 030, 10° spacing: the difference is -60, NumPts = 6 − 1 = 5, and the loop 0..5 adds
            ' arc points at 080, 070, 060, 050, 040 and 030 before toPt.
            If EndRad > StartRad Then EndRad -= 360
            Dim NumPts = Math.Abs(Math.Truncate((EndRad - StartRad) / DegreesOfArcBetweenPts)) - 1
            For Pt = 0 To NumPts
                fArcEndRad -= DegreesOfArcBetweenPts
                ' Keeps the radial at or above 0 after stepping past north.
                If fArcEndRad < 0 Then fArcEndRad += 360
                Dim OrthoPtNextPos As GeoPoint = GetLatLonOfRadialDistanceNM(CtrPos, fArcEndRad, radiusNM)
                OrthoPtNextPos.IsArc = True : lstArcRte.Add(OrthoPtNextPos)
            Next
            lstArcRte.Add(toPt)
        Else
            ' For a right turn the end radial is placed above the start. Example: start 350, end
            ' 020: End becomes 380, the difference is 30, and the loop adds 360, 010 and 020.
            If EndRad < StartRad Then EndRad += 360
            Dim NumPts = Math.Truncate((EndRad - StartRad) / DegreesOfArcBetweenPts) - 1
            For Pt = 0 To NumPts
                fArcEndRad += DegreesOfArcBetweenPts
                ' Only values above 360 wrap, so 360 itself is used as a radial.
                If fArcEndRad > 360 Then fArcEndRad -= 360
                Dim OrthoPtNextPos As GeoPoint = GetLatLonOfRadialDistanceNM(CtrPos, fArcEndRad, radiusNM)
                OrthoPtNextPos.IsArc = True : lstArcRte.Add(OrthoPtNextPos)
            Next
            lstArcRte.Add(toPt)
        End If
        Return lstArcRte
    End Function
    Shared Function GetDMEArcRoute(ByVal CtrPos As GeoPoint, ByVal StartRadial As Integer, ByVal TurnDir As TurnDirection, ByVal EndRadial As Double, ByVal radiusNM As Single, ByVal DegreesOfArcBetweenPts As Integer) As List(Of GeoPoint)
        Dim arcStartRad As Integer = StartRadial
        ' The delta comes from GetTurnToCourseDegrees, so it is already rounded to a multiple of
        ' 5° and lies in (-180, 180].
        Dim StartEndDelta As Integer = GetTurnToCourseDegrees(StartRadial, CInt(EndRadial))
        ' Turning against the shorter way goes the long way round: right from 0 to 270 is 270°.
        If (StartEndDelta < 0 AndAlso TurnDir = TurnDirection.TurnRight) OrElse (StartEndDelta > 0 AndAlso
                      TurnDir = TurnDirection.TurnLeft) Then
            ' Example: a right turn from 000 to 270 starts with delta -90 and becomes 270.
            StartEndDelta -= Math.Sign(StartEndDelta) * 360
        End If
        ' Math.Round rounds halves to even. Example: a delta of 95 with 10° spacing gives 9.5,
        ' rounded to 10 points.
        Dim NumPts = Math.Round(Math.Abs(StartEndDelta) / DegreesOfArcBetweenPts, 0)
        Dim lstArcRte As New List(Of GeoPoint)
        ' Each step advances before placing a point, so StartRadial itself is not in the list and
        ' the last point is StartRadial ± NumPts × spacing. The radial may run below 0 or past
        ' 360, which sine and cosine accept unchanged.
        For Pt = 0 To NumPts - 1
            If TurnDir = TurnDirection.TurnLeft Then
                arcStartRad -= DegreesOfArcBetweenPts
            Else
                arcStartRad += DegreesOfArcBetweenPts
            End If
            Dim OrthoPtNextPos As GeoPoint = GetLatLonOfRadialDistanceNM(CtrPos, CSng(arcStartRad), radiusNM)
            OrthoPtNextPos.IsArc = True : lstArcRte.Add(OrthoPtNextPos)
        Next
        Return lstArcRte
    End Function
    Shared Function GetMagneticCourseDegrees(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double,
                                             ByVal Lon2 As Double, ByVal MagVar As Single) As Integer
        Dim fCourse As Double = GetTrueCourse(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(Lat2), Deg2Rad(Lon2))
        If fCourse <> -1 Then
            ' Adding 360 − MagVar subtracts east variation while keeping the sum positive.
            ' Example: true 090 with variation 10 gives 440 Mod 360 = 80; true -90 (Atan2 range)
            ' with variation 10 gives 260.
            Return CInt((Math.Round(Rad2Deg(fCourse), 0) + (360 - MagVar)) Mod 360)
        Else
            Return -1
        End If
    End Function

    Public Shared Function GetTrueCourseDegrees(ByVal fromPt As GeoPoint, ByVal toPt As GeoPoint) As Single
        ' The .Value reads throw when either point has no coordinates.
        Return GetTrueCourseDegrees(fromPt.Latitude.Value, fromPt.Longitude.Value, toPt.Latitude.Value,
                                    toPt.Longitude.Value)
    End Function
    Shared Function GetRecipricalCourseDegrees(ByVal Heading As Integer) As Integer
        ' Results fall in 1–360. Examples: 180 gives 360, 200 gives 20, 0 gives 180.
        Return IIf((Heading + 180 > 360), Heading + 180 - 360, Heading + 180)
    End Function
    Public Shared Function GetTrueCourseDegrees(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double,
                                                ByVal Lon2 As Double) As Integer
        Try

            Dim fCourse As Double = GetTrueCourse(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(Lat2), Deg2Rad(Lon2))
            If fCourse <> -1 Then
                ' Atan2 returns (-180, 180]; adding 360 and taking Mod maps it to 0–359. Example:
                ' -90 gives 270.
                Return CInt((Math.Round(Rad2Deg(fCourse), 0) + 360) Mod 360)
            Else
                Return -1
            End If
        Catch ex As Exception
            Dim msg = ex.Message
            ' The original exception is not attached, so callers see a bare
            ' InvalidOperationException.
            Throw New InvalidOperationException
        End Try
    End Function
    Shared Function GetTurnToCourseDegrees(ByVal Heading As Integer, ByVal Course As Integer) As Integer
        Dim fHdg As Double = Deg2Rad(Heading)
        Dim fCrs As Double = Deg2Rad(Course)
        ' Atan2 of the sine and cosine of the difference gives the signed shortest turn in (-180,
        ' 180]; it is then rounded to a multiple of 5. Example: heading 350 to course 013 gives
        ' 23, then 4.6 rounds to 5, so 25; a difference of 2 becomes 0.
        Return CInt(Math.Round((Math.Round(Rad2Deg(Math.Atan2(Math.Sin(fCrs - fHdg), Math.Cos(fCrs - fHdg))), 0) / 5),
                               0) * 5)
    End Function
    Shared Function GetTurnRadius(ByVal TAS As Single, ByVal RateOfTurn As Single) As Double
        ' For a rate in degrees per second a full circle takes 360/rate seconds, so the radius in
        ' NM is TAS/(rate × 20π). Example: 120 kt at the standard 3°/s gives 120 / 188.5 = 0.64
        ' NM.
        Return TAS / (RateOfTurn * 20 * Math.PI)
    End Function
    Shared Function GetTurnRadiusForBankAngle(ByVal TAS As Single, ByVal bankAngle As Single) As Double
        ' Gives the radius in NM, as GetTurnRadius does, for TAS in knots and a bank in degrees:
        ' TAS² / (11.29 × tan(bank)) is feet, and 6076.12 ft make a NM. Example: 120 kt at 25° gives
        ' 14400 / (11.29 × 0.466), about 2735 ft or 0.45 NM.
        Return TAS ^ 2 / (11.29 * Math.Tan(Deg2Rad(bankAngle))) / 6076.12
    End Function
    ''' <summary>
    ''' returns the rate of turn in deg/sec given the bank angle and true airspeed
    ''' a standard rate of turn is 3 deg/sec
    ''' </summary>
    ''' <param name="bankAngle">the bank angle in degrees</param>
    ''' <param name="TAS">the true air speed in knots</param>
    ''' <returns>the rate of turn (deg/sec)</returns>
    ''' <remarks></remarks>
    Shared Function GetRateOfTurn(TAS As Single, bankAngle As Single) As Double
        ' Example: 120 kt at a 17.5° bank gives 1091 × 0.315 / 120, about 2.9°/s.
        Return 1091 * Math.Tan(Deg2Rad(bankAngle)) / TAS
    End Function
    Shared Function GetTurnDistance(ByVal StartHeading As Integer, ByVal EndHeading As Integer,
                                    ByVal SpeedKts As Integer) As Single
        '20 seconds plus an additional 1/3 sec per degree of turn
        Return Math.Abs((Math.Abs(TurnToBearingDegrees(CSng(StartHeading), CSng(EndHeading))) / 3 + 20) *
                        SpeedKts / 3600)
    End Function
    Shared Function GetRadialPosition(ByVal ArcCenter As GeoPoint, ByVal RadiusNM As Decimal, ByVal StartPos As GeoPoint,
                                      ByVal RadialArcDegrees As Integer) As GeoPoint
        ' Adds the arc offset to the radial of StartPos and wraps it. Example: radial 350 plus 30
        ' gives 740 Mod 360 = 20.
        Dim crs As Single = (GetTrueCourseDegrees(ArcCenter, StartPos) + RadialArcDegrees + 360) Mod 360
        Return GetLatLonOfRadialDistanceNM(ArcCenter, crs, Convert.ToSingle(RadiusNM))
    End Function
    Shared Function GetIntersectionOfRadialsDeg(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Crs1 As Double,
                                                ByVal Lat2 As Double, ByVal Lon2 As Double,
                                                ByVal Crs2 As Double) As GeoPoint
        Try
            Dim aKeepLatSign As Integer = Math.Sign(Lon1)
            Dim bKeepLatSign As Integer = Math.Sign(Lon2)
            ' Longitudes are negated because GetIntersectionOfRadials works with west-positive
            ' longitude (it subtracts dLon13 and picks bearings by the sign of Lon2R − Lon1R); the
            ' result's longitude is negated back below.
            Lon1 *= -1
            Lon2 *= -1
            Dim fIntersectionInRadians As PointF =
                Rad2DegPtF(GetIntersectionOfRadials(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(Crs1), Deg2Rad(Lat2),
                                                    Deg2Rad(Lon2), Deg2Rad(Crs2)))
            ' An empty PointF means no intersection, the same lines of position, or coincident
            ' start points, and Nothing is returned.
            If Not fIntersectionInRadians.IsEmpty Then
                Return New GeoPoint With {.Latitude = fIntersectionInRadians.X, .Longitude = fIntersectionInRadians.Y * -1}
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Shared Function GetIntersectionOfRadialsDeg(ByVal Pos1 As GeoPoint, ByVal Crs1 As Double, ByVal Pos2 As GeoPoint,
                                                ByVal Crs2 As Double) As GeoPoint
        Return _
            GetIntersectionOfRadialsDeg(Pos1.Latitude, Pos1.Longitude, Crs1, Pos2.Latitude, Pos2.Longitude, Crs2)
    End Function

    Shared Function GetMidPoint(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal lat2 As Double,
                                ByVal lon2 As Double) As GeoPoint
        ' The course is whole degrees from GetTrueCourseDegrees, so on long legs the midpoint
        ' found by projecting half the distance can sit slightly off the exact great-circle
        ' midpoint.
        Dim fCrs = GetTrueCourseDegrees(Lat1, Lon1, lat2, lon2)
        Dim fDist As Double = GetDistanceNM(Lat1, Lon1, lat2, lon2) / 2
        Return GetLatLonOfRadialDistanceNM(Lat1, Lon1, fCrs, fDist)
    End Function
    Shared Function GetMidPoint(ByVal Pt1 As GeoPoint, ByVal Pt2 As GeoPoint) As GeoPoint
        Return GetMidPoint(Pt1.Latitude, Pt1.Longitude, Pt2.Latitude, Pt2.Longitude)
    End Function
    Public Shared Function GetLatLonOfRadialDistanceNM(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal TrueCourseDeg As Single, ByVal distanceNM As Single) As GeoPoint
        Dim LatLon = Rad2DegPtF(GetLatLonOfRadialDistance(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(CDbl(TrueCourseDeg)),
              CSng(NMToRadians(distanceNM))))
        ' VB Mod keeps the sign in GetLatLonOfRadialDistance, so its longitude can fall below
        ' -180; one wrap brings it back to ±180.
        If Math.Abs(LatLon.Y) > 180.0 Then
            If LatLon.Y > 0 Then
                LatLon.Y -= 360
            Else
                LatLon.Y += 360
            End If
        End If
        Return New GeoPoint With {.Latitude = LatLon.X, .Longitude = LatLon.Y}
    End Function
    Public Shared Function GetLatLonOfRadialDistanceNM(ByVal Orig As GeoPoint, ByVal TrueCourseDeg As Single, ByVal distanceNM As Single) As GeoPoint
        Return GetLatLonOfRadialDistanceNM(Orig.Latitude, Orig.Longitude, TrueCourseDeg, distanceNM)
    End Function
    Shared Function HasPassedPosition(ByVal Heading As Integer, ByVal FixPos As GeoPoint,
                                      ByVal AcftPos As GeoPoint) As Boolean
        ' The fix counts as passed when its bearing is more than 90° off the heading, that is,
        ' behind the aircraft. Example: heading 090, fix bearing 270 gives 180, so True; the 5°
        ' rounding in GetTurnToCourseDegrees means 92° counts as 90 and is not yet passed.
        Dim fcrs As Single = GetTrueCourseDegrees(AcftPos, FixPos)
        Dim tc As Integer = CInt(Math.Abs(GetTurnToCourseDegrees(Heading, CInt(fcrs))))
        Return (tc > 90)
    End Function
    Shared Function GetDistanceOffCourseNM(ByVal fromPt As GeoPoint, ByVal toPt As GeoPoint,
                                           ByVal AcftPos As GeoPoint) As Double
        ' Any missing or empty point gives 0, the same value as being on course.
        If fromPt Is Nothing OrElse toPt Is Nothing OrElse AcftPos Is Nothing OrElse fromPt.IsEmpty OrElse toPt.IsEmpty _
            OrElse AcftPos.IsEmpty Then Return 0
        Return GetDistanceOffCourseNM(fromPt.Latitude, fromPt.Longitude, toPt.Latitude, toPt.Longitude,
                                      AcftPos.Latitude, AcftPos.Longitude)
    End Function
    Shared Function GetDistanceOffCourseNM(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double,
                                           ByVal Lon2 As Double, ByVal CurLat As Double, ByVal CurLon As Double) As Double
        ' The sign comes from GetDistanceOffCourse: positive when the aircraft's bearing from the
        ' start is clockwise of the course, that is, right of track.
        Return RadiansToNM(GetDistanceOffCourse(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(Lat2), Deg2Rad(Lon2),
                                                Deg2Rad(CurLat), Deg2Rad(CurLon)))
    End Function

    Shared Function GetDistanceAlongTrackNM(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double,
                                            ByVal Lon2 As Double, ByVal CurLat As Double,
                                            ByVal CurLon As Double) As Double
        ' The along-track distance is unsigned, because Acos always returns a non-negative angle.
        Return RadiansToNM(GetDistanceAlongTrack(Deg2Rad(Lat1), Deg2Rad(Lon1), Deg2Rad(Lat2), Deg2Rad(Lon2),
                                                 Deg2Rad(CurLat), Deg2Rad(CurLon)))
    End Function
    Shared Function PointInAirspace(ByVal lat As Double, ByVal lng As Double, ByVal space As List(Of GeoPoint))
        ' Latitude goes to X and longitude to Y as Single, and the test is planar in degrees with
        ' no allowance for the 180th meridian.
        Dim pt As New PointF(CSng(lat), CSng(lng))
        Dim poly As New List(Of PointF)
        For Each apt In space
            Dim tpt As New PointF(apt.Latitude, apt.Longitude)
            poly.Add(tpt)
        Next
        Return PointInAirspace(pt, poly)
    End Function
    Shared Function PointInAirspace(ByVal Pt As PointF, ByVal space As List(Of PointF)) As Boolean
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        ' GraphicsPath.IsVisible tests the point against the filled polygon.
        gp.AddPolygon(space.ToArray)
        Return gp.IsVisible(Pt)
    End Function
    Shared Function PointInMapViewRect(ByVal Pt As PointF, ByVal RectF As RectangleF)
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        gp.AddRectangle(RectF)
        Return gp.IsVisible(Pt)
    End Function
    Shared Function PointInLatLonRect(ByVal Pos As GeoPoint, ByVal RectLatLon As RectangleF) As Boolean
        If Pos Is Nothing OrElse Pos.Latitude Is Nothing OrElse Pos.Longitude Is Nothing OrElse RectLatLon.IsEmpty _
            Then Return False
        ' Bounds are strict, so a point exactly on an edge is outside. Longitude is checked
        ' against Left/Right and latitude against Top/Bottom, with Top the smaller latitude.
        Dim blnWithinLng As Boolean = (Pos.Longitude < RectLatLon.Right AndAlso
                                       Pos.Longitude > RectLatLon.Left)
        Dim blnWithinLat As Boolean = (Pos.Latitude < RectLatLon.Bottom AndAlso Pos.Latitude > RectLatLon.Top)
        Return (blnWithinLat AndAlso blnWithinLng)
    End Function
    Shared Function Dist2Rad(ByVal DistUnits As DistanceUnits) As Double
        Select Case DistUnits
            ' The NM value equals NMToRadians' factor, π / 10800; any other unit gives -1.
            Case DistanceUnits.NM : Return 0.0002908882086657216
            Case DistanceUnits.KM : Return 0.0001570670673141045
            Case DistanceUnits.SM : Return 0.00025277504079038773
            Case Else : Return -1
        End Select
    End Function
    Public Shared Function Deg2Rad(ByVal deg As Double) As Double
        Try
            ' Non-finite input maps to 0 rather than propagating NaN or infinity into the
            ' trigonometry.
            If Not IsNumeric(deg) OrElse Double.IsNaN(deg) OrElse Double.IsNegativeInfinity(deg) OrElse
               Double.IsPositiveInfinity(deg) Then Return 0

            ' The sign is removed and restored around the multiplication; for 0 the sign is 0 and
            ' the result is 0.
            Dim s = Math.Sign(deg)
            deg *= s
            Deg2Rad = ((Math.PI / 180) * deg) * s
        Catch ex As Exception
            Dim msg = ex.ToString
        End Try
    End Function
    Shared Function Rad2Deg(ByVal rad As Double) As Double
        Return (180 / Math.PI) * rad
    End Function
    Shared Function Rad2DegPtF(ByVal PtF As PointF) As PointF
        ' Both coordinates narrow to Single, so points built this way carry about seven
        ' significant digits.
        Return New PointF(CSng(Rad2Deg(PtF.X)), CSng(Rad2Deg(PtF.Y)))
    End Function
    Shared Function Deg2RadPtF(ByVal PtF As PointF) As PointF
        Return New PointF(CSng(Deg2Rad(PtF.X)), CSng(Deg2Rad(PtF.Y)))
    End Function
    Shared Function NMToRadians(ByVal distanceNM As Double) As Double
        ' One NM is one arc minute of a great circle, so the factor is π / (180 × 60); RadiansToNM
        ' uses its reciprocal, so 1 radian ≈ 3437.75 NM.
        Return 0.0002908882086657216 * distanceNM
    End Function
    Shared Function RadiansToNM(ByVal distRadians As Double) As Double
        Return 3437.7467707849396 * distRadians
    End Function
    Shared Function GetShortDistance(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Lat2R As Double,
                                     ByVal Lon2R As Double) As Double
        ' Only the size of the longitude difference matters, because it is squared through the
        ' sine.
        Dim dlon As Double = Math.Max(Lon1R, Lon2R) - Math.Min(Lon1R, Lon2R)
        ' Haversine form: 2 asin √(sin²(Δlat/2) + cos lat1 cos lat2 sin²(Δlon/2)).
        Return 2 * Math.Asin(Math.Sqrt((Math.Sin((Lat2R - Lat1R) / 2) ^ 2) + (Math.Cos(Lat1R) * Math.Cos(Lat2R) *
                                                                   (Math.Sin(dlon / 2) ^ 2))))
    End Function
    ''' <summary>
    ''' The spherical law of cosines is used to calculate the great circle distance between two points
    ''' </summary>
    ''' <param name="Lat1R">the latitude of the first point in radians</param>
    ''' <param name="Lon1R">the longitude of the first point in radians</param>
    ''' <param name="Lat2R">the latitude of the second point in radians</param>
    ''' <param name="Lon2R">the longitude of the second point in radians</param>
    ''' <returns>the distance expressed as an angle, multiply by radius of earth to get real distance </returns>
    ''' <remarks></remarks>
    Shared Function GetDistance(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Lat2R As Double,
                                ByVal Lon2R As Double) As Double
        Return Math.Acos(Math.Sin(Lat1R) * Math.Sin(Lat2R) + Math.Cos(Lat1R) * Math.Cos(Lat2R) * Math.Cos(Lon1R - Lon2R))
    End Function
    'This function calculates the heading between two geo points' start point and end point
    Shared Function GetTrueCourse(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Lat2R As Double,
                                  ByVal Lon2R As Double) As Double
        ' Coincident points have no course, and 0 is returned.
        If GetDistance(Lat1R, Lon1R, Lat2R, Lon2R) < 0.0000000000000001 Then Return 0
        ' At a pole every direction is south or north: (3 − sin lat)π/2 gives π (due south) at the
        ' north pole and 2π at the south pole.
        If Math.Abs(Math.Cos(Lat1R)) < 0.0000000000000001 Then
            Return (3 - Math.Sin(Lat1R)) * Math.PI / 2
        Else
            ' Atan2 returns (-π, π], so callers add 2π or 360° to get a compass course.
            Return _
                Math.Atan2(
                    Math.Sin(Lon2R - Lon1R) * Math.Cos(Lat2R),
                    Math.Cos(Lat1R) * Math.Sin(Lat2R) - Math.Sin(Lat1R) * Math.Cos(Lat2R) * Math.Cos(Lon2R - Lon1R)
                )
        End If
    End Function
    Shared Function GetIntersectionOfRadials(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Crs13R As Double,
                                             ByVal Lat2R As Double, ByVal Lon2R As Double,
                                             ByVal Crs23R As Double) As PointF
        ' Haversine distance between the two start points; 0 means the same point, which has no
        ' single intersection.
        Dim dist12 As Double = 2 *
                               Math.Asin(
                                   Math.Sqrt(
                                        Math.Sin((Lat1R - Lat2R) / 2) ^ 2 +
                                        Math.Cos(Lat1R) * Math.Cos(Lat2R) * Math.Sin((Lon1R - Lon2R) / 2) ^ 2)
                               )
        Dim fIntersect As PointF
        If dist12 = 0 Then Return New PointF
        Dim brngA, brngB As Object
        'initial/final bearings between points
        If Math.Sin(Lon2R - Lon1R) < 0 Then
            brngA = Math.Acos((Math.Sin(Lat2R) - Math.Sin(Lat1R) * Math.Cos(dist12)) / (Math.Sin(dist12) * Math.Cos(Lat1R)))
            brngB =
                2 * Math.PI - Math.Acos((Math.Sin(Lat1R) - Math.Sin(Lat2R) * Math.Cos(dist12)) /
                                      (Math.Sin(dist12) * Math.Cos(Lat2R)))
        Else
            brngA =
                2 * Math.PI - Math.Acos((Math.Sin(Lat2R) - Math.Sin(Lat1R) * Math.Cos(dist12)) /
                                      (Math.Sin(dist12) * Math.Cos(Lat1R)))
            brngB = Math.Acos((Math.Sin(Lat1R) - Math.Sin(Lat2R) * Math.Cos(dist12)) / (Math.Sin(dist12) * Math.Cos(Lat2R)))
        End If
        ' The angles at points 1 and 2 between the baseline and each given course, each folded
        ' into [-π, π) by FloorMod.
        Dim ang1 As Object = FloorMod((Crs13R - brngA + Math.PI), (Math.PI * 2)) - Math.PI
        Dim ang2 As Object = FloorMod((brngB - Crs23R + Math.PI), (Math.PI * 2)) - Math.PI
        'infinite intersections
        If Math.Sin(ang1) = 0 AndAlso Math.Sin(ang2) = 0 Then Return New PointF
        'ambiguous intersection
        If Math.Sin(ang1) * Math.Sin(ang2) < 0 Then Return New PointF
        ' Signs have been checked above; from here only the angle sizes matter.
        ang1 = Math.Abs(ang1)
        ang2 = Math.Abs(ang2)
        ' The angle at the intersection, from the spherical law of cosines for angles.
        Dim ang3 As Double = Math.Acos(-Math.Cos(ang1) * Math.Cos(ang2) + Math.Sin(ang1) * Math.Sin(ang2) * Math.Cos(dist12))
        'angular dist between 1 and 3
        Dim dist13 As Double = Math.Atan2(Math.Sin(dist12) * Math.Sin(ang1) * Math.Sin(ang2),
                                 Math.Cos(ang2) + Math.Cos(ang1) * Math.Cos(ang3))
        ' The angular distance from point 1 along Crs13R gives the intersection latitude and its
        ' longitude change.
        Dim lat3 As Double = Math.Asin(Math.Sin(Lat1R) * Math.Cos(dist13) +
                                       Math.Cos(Lat1R) * Math.Sin(dist13) * Math.Cos(Crs13R))
        Dim dLon13 As Double = Math.Atan2(Math.Sin(Crs13R) * Math.Sin(dist13) * Math.Cos(Lat1R),
                                          Math.Cos(dist13) - Math.Sin(Lat1R) * Math.Sin(lat3))
        ' Subtracting dLon13 keeps the west-positive longitude; FloorMod folds it into [-π, π).
        Dim lon3 = FloorMod(((Lon1R - dLon13) + Math.PI), (Math.PI * 2)) - Math.PI
        fIntersect = New PointF(CSng(lat3), CSng(lon3))
        Return fIntersect
    End Function
    Private Shared Function FloorMod(ByVal value As Double,
                                     ByVal modulus As Double)
        ' Unlike VB Mod, this keeps the result in [0, modulus) for a positive modulus. Example: -1
        ' with modulus 2π gives about 5.28, where -1 Mod 2π would stay -1.
        Return value -
               (modulus *
                Math.Floor(value / modulus))
    End Function
    Private Shared Function ArcSin(ByVal x)
        ' Arcsine through the identity asin x = 2 atan(x / (1 + √(1 − x²))), valid for x in [-1,
        ' 1].
        Return 2.0 *
            Math.Atan(x / (1.0 + Math.Sqrt(1 - x * x)))
    End Function
    Private Shared Function ArcCos(ByVal x)
        ' Arccosine through half-angle arctangents, with a separate form for negative x that
        ' measures from π.
        If x >= 0 Then
            Return 2.0 * Math.Atan(Math.Sqrt((1 - x) / (1 + x)))
        Else
            Return Math.PI -
                2.0 * Math.Atan(Math.Sqrt((1 + x) / (1 - x)))
        End If
    End Function
    Private Shared Function ArcTan2(ByVal y As Object,
                                    ByVal x As Object)
        Dim HalfPi As Double = Math.PI / 2
        If Math.Abs(y) >= Math.Abs(x) Then
            Return Math.Abs(y) * HalfPi - Math.Atan(x / y)
        Else
            If x > 0 Then
                Return Math.Atan(y / x)
            Else
                If y >= 0 Then
                    Return Math.PI + Math.Atan(y / x)
                Else
                    Return -Math.PI + Math.Atan(y / x)
                End If
            End If
        End If
    End Function

    Shared Function GetLatLonOfRadialDistance(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal TrueCourse As Single,
                                              ByVal distanceR As Single) As PointF
        Dim fLatLon As New PointF
        ' Destination latitude from the start latitude, the angular distance and the course.
        fLatLon.X = CSng(Math.Asin(Math.Sin(Lat1R) * Math.Cos(distanceR) +
                                   Math.Cos(Lat1R) * Math.Sin(distanceR) * Math.Cos(TrueCourse)))
        ' At a pole longitude is undefined, so the start longitude is kept.
        If Math.Cos(fLatLon.X) = 0 Then
            fLatLon.Y = CSng(Lon1R) 'endpoint a pole
        Else
            ' Longitude increases with an eastward course. Asin limits the longitude change to
            ' ±90°, so this form suits short distances; VB Mod keeps the sign, which is why
            ' GetLatLonOfRadialDistanceNM wraps again.
            fLatLon.Y =
                CSng((Lon1R + Math.Asin(Math.Sin(TrueCourse) * Math.Sin(distanceR) / Math.Cos(fLatLon.X)) + Math.PI) Mod
                     (2 * Math.PI) - Math.PI)
        End If
        Return fLatLon
    End Function
    Shared Function GetLatLonOfLongRadialDistance(ByVal Lat1R As Double, ByVal Lon1R As Double,
                                                  ByVal TrueCourse As Single, ByVal distanceR As Single) As PointF
        Dim fLatLon As New PointF
        fLatLon.X = CSng(Math.Asin(Math.Sin(Lat1R) * Math.Cos(distanceR) +
                                   Math.Cos(Lat1R) * Math.Sin(distanceR) * Math.Cos(TrueCourse)))
        ' Atan2 allows any longitude change, so long distances work here; subtracting dlon means
        ' this result uses west-positive longitude, unlike GetLatLonOfRadialDistance.
        Dim dlon As Double = Math.Atan2(Math.Sin(TrueCourse) * Math.Sin(distanceR) * Math.Cos(Lat1R),
                                        Math.Cos(distanceR) - Math.Sin(Lat1R) * Math.Sin(fLatLon.X))
        fLatLon.Y = CSng((Lon1R - dlon + Math.PI) Mod (2 * Math.PI) - Math.PI)
        Return fLatLon
    End Function
    Shared Function GetIntermediatePoint(ByVal startPt As GeoPoint, ByVal endPt As GeoPoint,
                                         ByVal fraction As Single) As GeoPoint
        Dim fIntPt = GetIntermediatePoint(Deg2Rad(startPt.Latitude), Deg2Rad(startPt.Longitude),
                                          Deg2Rad(endPt.Latitude), Deg2Rad(endPt.Longitude), fraction)
        ' The radian result is converted back to degrees.
        Return New GeoPoint With {.Latitude = Rad2Deg(fIntPt.X), .Longitude = Rad2Deg(fIntPt.Y)}
    End Function
    Shared Function GetIntermediatePoint(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Lat2R As Double,
                                         ByVal Lon2R As Double, ByVal fraction As Single) As PointF
        ' A fraction outside 0–1 is replaced by 0, which returns the start point.
        If fraction < 0 OrElse fraction > 1 Then fraction = 0
        Dim d As Double = 2 *
                          Math.Asin(Math.Sqrt(Math.Sin((Lat1R - Lat2R) / 2) ^ 2 +
                                              Math.Cos(Lat1R) * Math.Cos(Lat2R) * Math.Sin((Lon1R - Lon2R) / 2) ^ 2))
        ' A and B weight the two endpoints' unit vectors along the great circle. Identical
        ' endpoints give d = 0 and 0/0, so the coordinates come out NaN.
        Dim A As Double = Math.Sin((1 - fraction) * d) / Math.Sin(d)
        Dim B As Double = Math.Sin(fraction * d) / Math.Sin(d)
        Dim x As Double = A * Math.Cos(Lat1R) * Math.Cos(Lon1R) + B * Math.Cos(Lat2R) * Math.Cos(Lon2R)
        Dim y As Double = A * Math.Cos(Lat1R) * Math.Sin(Lon1R) + B * Math.Cos(Lat2R) * Math.Sin(Lon2R)
        Dim z As Double = A * Math.Sin(Lat1R) + B * Math.Sin(Lat2R)
        Dim fReturn As New PointF
        Dim x2y2 As Double = x ^ 2 + y ^ 2
        ' Turns the blended vector back into latitude and longitude. Example: halfway from (0, 0)
        ' to (0, 90°) gives d = π/2, A = B ≈ 0.707, x = y ≈ 0.707, z = 0, so latitude 0 and
        ' longitude 45°.
        fReturn.X = CSng(Math.Atan2(z, Math.Sqrt(x2y2)))
        fReturn.Y = CSng(Math.Atan2(y, x))
        Return fReturn
    End Function
    Shared Function GetDistanceOffCourse(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Lat2R As Double,
                                         ByVal Lon2R As Double, ByVal CurLatR As Double,
                                         ByVal CurLonR As Double) As Double
        ' Cross-track angle = asin(sin d13 × sin(θ13 − θ12)), with d13 the angular distance from
        ' the start to the current point and θ the courses from the start.
        Dim CrsAbt As Double = GetTrueCourse(Lat1R, Lon1R, Lat2R, Lon2R)
        Dim BearingAbtCur As Double = GetTrueCourse(Lat1R, Lon1R, CurLatR, CurLonR)
        Dim DistAbtCur As Double = GetDistance(Lat1R, Lon1R, CurLatR, CurLonR)
        If Lat1R = 90 Then Return Math.Asin(Math.Sin(DistAbtCur) * Math.Sin(CurLonR - Lon2R))
        If Lat1R = -90 Then Return Math.Asin(Math.Sin(DistAbtCur) * Math.Sin(Lon2R - CurLonR))
        Return Math.Asin(Math.Sin(DistAbtCur) * Math.Sin(BearingAbtCur - CrsAbt))
    End Function
    Shared Function GetDistanceAlongTrack(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Lat2R As Double,
                                          ByVal Lon2R As Double, ByVal CurLat As Double,
                                          ByVal CurLon As Double) As Double
        ' Along-track angle = acos(cos d13 / cos xtd); it is unsigned.
        Return _
            Math.Acos(
                Math.Cos(GetDistance(Lat1R, Lon1R, CurLat, CurLon)) /
                Math.Cos(GetDistanceOffCourse(Lat1R, Lon1R, Lat2R, Lon2R, CurLat, CurLon)))
    End Function
    Shared Function GetShortDistanceAlongTrack(ByVal Lat1R As Double, ByVal Lon1R As Double, ByVal Lat2R As Double,
                                               ByVal Lon2R As Double, ByVal CurLat As Double,
                                               ByVal CurLon As Double) As Double
        Dim fDistCurEndPos As Double = GetDistance(Lat1R, Lon1R, CurLat, CurLon)
        Dim fOffCourseAngle As Double = GetDistanceOffCourse(Lat1R, Lon1R, Lat2R, Lon2R, CurLat, CurLon)
        ' An asin form of the along-track angle, built from the same d13 and cross-track values;
        ' the parameters are radians despite their names.
        Return _
            Math.Asin(Math.Sqrt(Math.Pow(Math.Sin(fDistCurEndPos), 2) - Math.Pow(Math.Sin(fOffCourseAngle), 2)) /
                      Math.Cos(fOffCourseAngle))
    End Function
    Shared Function GetShortDistanceAlongTrack(ByVal FromPos As GeoPoint, ByVal ToPos As GeoPoint,
                                               ByVal CurPos As GeoPoint)
        ' The return type is undeclared, so the radian angle comes back as Object.
        Return _
            GetShortDistanceAlongTrack(Deg2Rad(FromPos.Latitude), Deg2Rad(FromPos.Longitude), Deg2Rad(ToPos.Latitude),
                                       Deg2Rad(ToPos.Longitude), Deg2Rad(CurPos.Latitude), Deg2Rad(CurPos.Longitude))
    End Function
    Shared Function ModCourse(ByVal crs As Double) As Double
        Dim fTwoPI As Double = (2 * Math.PI)
        ' Folds a course in radians into (0, 2π]; 0 maps to 2π.
        Return fTwoPI - ((fTwoPI - crs) Mod fTwoPI)
    End Function
    Shared Function ModLongitude(ByVal lon As Double) As Double
        ' VB Mod keeps the sign, so only inputs above -π come out in [-π, π).
        Return (lon + Math.PI) Mod (2 * Math.PI) - Math.PI
    End Function
    Shared Function TODDistanceNM(ByVal StartAlt As Integer, ByVal EndAlt As Integer, ByVal DescentRate As Integer,
                                  ByVal speed As Integer) As Double
        ' The quotient is in the time unit of DescentRate; with feet per minute and knots, speed ×
        ' minutes / 60 is NM. Example: 10000 ft to 2000 ft at 1000 ft/min and 240 kt takes 8
        ' minutes, giving 32 NM.
        Dim tDesHrs As Double = (StartAlt - EndAlt) / DescentRate
        Return (speed * tDesHrs / 60)
    End Function
    Function PtInsideCircle(ByVal CenterPos As GeoPoint, ByVal radius As Double, ByVal Pos As GeoPoint) As Boolean
        ' A planar distance in degrees mixing latitude and longitude, so radius is in degrees too;
        ' a point exactly on the circle is outside.
        If Math.Sqrt(Math.Pow((CenterPos.Longitude - Pos.Longitude), 2) +
           Math.Pow((CenterPos.Latitude - Pos.Latitude), 2)) <
           radius Then
            Return True
        Else
            Return False
        End If
    End Function
    Function LineIntersectsCircle(ByVal CenterPos As GeoPoint, ByVal radius As Double, ByVal lineStart As GeoPoint,
                                  ByVal lineEnd As GeoPoint) As Boolean
        ' Xor is True only when exactly one endpoint is inside; a segment with both ends outside
        ' that still cuts the circle gives False.
        If PtInsideCircle(CenterPos, radius, lineStart) Xor PtInsideCircle(CenterPos, radius, lineEnd) Then
            Return True
        Else
            Return False
        End If
    End Function
    Function IntersectionOfCircleAndLine(ByVal CenterPos As GeoPoint, ByVal radius As Double, ByVal lineStart As GeoPoint,
                                         ByVal lineEnd As GeoPoint) As GeoPoint
        If Not LineIntersectsCircle(CenterPos, radius, lineStart, lineEnd) Then Return New GeoPoint(0, 0)

        Dim dX = (lineEnd.Latitude - lineStart.Latitude)
        Dim dY = (lineEnd.Longitude - lineStart.Longitude)
        ' The line is written as latitude = U × longitude + C; putting it into the circle equation
        ' gives A·y² + B·y + D = 0 with y the longitude.
        Dim U = dX / dY
        Dim C = lineStart.Latitude - (U * lineStart.Longitude)
        Dim A = 1 + (U * U)
        Dim B = 2 * ((U * C) - (U * CenterPos.Latitude) - CenterPos.Longitude)
        Dim D = (CenterPos.Longitude * CenterPos.Longitude) + (C * C) + (CenterPos.Latitude * CenterPos.Latitude) - radius * radius - (2 * C * CenterPos.Latitude)

        ' Q is the discriminant; the first root is kept unless it fails the range test below, in
        ' which case the other root is used.
        Dim Q = ((B * B) - (4 * A * D))
        Dim QR As Double = Math.Sqrt(Q)
        Dim Y1 = (-B + QR) / (2 * A)
        If Y1 < Math.Min(lineStart.Latitude.Value, lineEnd.Latitude.Value) OrElse Y1 > Math.Max(lineStart.Latitude.Value, lineEnd.Latitude.Value) Then
            Y1 = (-B - QR) / (2 * A)
        End If
        ' X1 is the latitude on the line for the chosen longitude root.
        Dim X1 = (U * Y1) + C

        Return New GeoPoint(CSng(Y1), CSng(X1))
    End Function

End Class
