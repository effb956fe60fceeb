' STAND-IN (not the real FSUIPC client library, which needs a running flight simulator on Windows).
' SimulatedSim is the one simulated aircraft and simulator that this stand-in answers from. Its
' properties are in plain units (degrees, feet, knots, millibars, MHz); FSUIPCConnection.Process
' encodes them into the standard FSUIPC offsets in the FSUIPC units the program's conversions expect,
' and decodes the offsets the program writes back into them.
' Set it from a test (FSUIPC.SimulatedSim.Latitude = ...) or from a file of key=value lines named by
' the environment variable P2A_SIM_STATE, read at FSUIPCConnection.Open and again whenever it is
' changed while connected (keys are the property
' names below, case-insensitive; "ai=ID,lat,lon,altFt,hdg,gsKts,onGround,ATCId" adds AI traffic;
' lines starting with # are comments).
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace FSUIPC

    ''' <summary>
    ''' Holds one aircraft's state and a list of AI planes as shared values in plain units. Reset
    ''' restores them from a reflection snapshot taken when the class loads. Encode first advances
    ''' ZuluTime by the wall-clock time since its previous call, unless Paused, then packs every
    ''' value into the shared Mem byte array. Decode copies back only the offsets its Select Case
    ''' lists, so a write anywhere else leaves the state unchanged. AnswerRunwayRequest writes a
    ''' reply with a fresh stamp only while the request code sits at &amp;HD000.
    ''' </summary>
    Public Class SimulatedAIPlane
        Public Property ID As Integer
        Public Property Latitude As Double
        Public Property Longitude As Double
        Public Property AltitudeFeet As Double
        Public Property HeadingTrue As Double
        Public Property GroundSpeedKnots As Double
        Public Property OnGround As Boolean
        Public Property ATCIdentifier As String = ""
        Public Property Airline As String = ""
        Public Property FlightNumber As String = ""
        Public Property Title As String = "AI Traffic"
        Public Property DepartureICAO As String = ""
        Public Property ArrivalICAO As String = ""
        Public Property RunwayAssigned As String = ""
        Public Property Com1MHz As Double = 0
    End Class

    Public NotInheritable Class SimulatedSim
        Private Sub New()
        End Sub

        ' --- simulator ---
        ''' <summary>False makes FSUIPCConnection.Open fail as when no simulator is running.</summary>
        Public Shared Property Available As Boolean = True
        ''' <summary>FSUIPC's simulator code at &amp;H3308: 8 FSX, 10/12 Prepar3D, 13 MSFS.</summary>
        Public Shared Property FSVersion As Integer = 12
        Public Shared Property Paused As Boolean
        ''' <summary>Simulator UTC date and time; advances with the wall clock unless paused.</summary>
        Public Shared Property ZuluTime As Date = Date.UtcNow
        Public Shared Property LocalOffsetHours As Double = 0
        ''' <summary>0 US, 1 metric with feet altitudes, 2 metric (offset &amp;H0C18).</summary>
        Public Shared Property Units As Integer = 0

        ' --- user aircraft ---
        Public Shared Property Latitude As Double = 47.449
        Public Shared Property Longitude As Double = -122.309
        Public Shared Property AltitudeFeet As Double = 433
        ''' <summary>NaN means equal to AltitudeFeet.</summary>
        Public Shared Property IndicatedAltitudeFeet As Double = Double.NaN
        Public Shared Property GroundElevationFeet As Double = 433
        Public Shared Property HeadingTrue As Double = 160
        ''' <summary>NaN means equal to HeadingTrue.</summary>
        Public Shared Property TrackTrue As Double = Double.NaN
        ''' <summary>Magnetic variation in degrees, East positive (magnetic = true - variation).</summary>
        Public Shared Property MagVar As Double = 15
        ''' <summary>Bank in degrees, right wing down positive.</summary>
        Public Shared Property BankDegrees As Double
        Public Shared Property IASKnots As Double
        Public Shared Property TASKnots As Double = Double.NaN
        Public Shared Property GroundSpeedKnots As Double = Double.NaN
        Public Shared Property VerticalSpeedFPM As Double
        Public Shared Property OnGround As Boolean = True
        Public Shared Property QNHMillibars As Double = 1013.25
        Public Shared Property WindDirection As Double = 160
        Public Shared Property WindSpeedKnots As Double = 5
        Public Shared Property TemperatureC As Double = 15
        Public Shared Property DewPointC As Double = 8
        Public Shared Property VisibilityMeters As Double = 10000
        Public Shared Property Title As String = "Cessna Skyhawk"
        Public Shared Property TailNumber As String = "N172SP"
        Public Shared Property ATCType As String = "C172"
        Public Shared Property ATCModel As String = "C172"
        Public Shared Property ATCAirline As String = ""
        Public Shared Property ATCFlightNumber As String = ""
        ''' <summary>0 piston, 1 jet, 2 sailplane, 3 helicopter, 4 rocket, 5 turboprop (&amp;H0609).</summary>
        Public Shared Property EngineType As Integer = 0
        ''' <summary>0 fixed, 1 retractable, 2 skids/floats (&amp;H060C).</summary>
        Public Shared Property GearType As Integer = 0
        Public Shared Property WeightPounds As Double = 2300

        ' --- radios ---
        Public Shared Property Com1MHz As Double = 118.3
        Public Shared Property Com1StandbyMHz As Double = 121.9
        Public Shared Property Com2MHz As Double = 124.7
        Public Shared Property Com2StandbyMHz As Double = 120.95
        Public Shared Property Nav1MHz As Double = 110.5
        Public Shared Property Nav1StandbyMHz As Double = 113.4
        Public Shared Property Nav2MHz As Double = 111.1
        Public Shared Property Nav2StandbyMHz As Double = 116.8
        Public Shared Property AdfKHz As Double = 362
        Public Shared Property AdfStandbyKHz As Double = 400
        Public Shared Property Squawk As Integer = 1200
        ''' <summary>0 off, 1 standby, 2 test, 3 on, 4 alt, 5 ground (&amp;H0B46).</summary>
        Public Shared Property TransponderState As Integer = 4
        ''' <summary>&amp;H3122 radio switches: bit 7 COM1 transmit, bit 6 COM2 transmit.</summary>
        Public Shared Property RadioSwitches As Integer = &H80

        Public Shared Property MasterBattery As Boolean = True
        Public Shared Property MasterAvionics As Boolean = True
        ''' <summary>Set when the program sends transponder IDENT (&amp;H7B91).</summary>
        Public Shared Property TransponderIdent As Boolean

        ' --- autopilot ---
        Public Shared Property APMaster As Boolean
        Public Shared Property APWingLeveler As Boolean
        Public Shared Property APNavHold As Boolean
        Public Shared Property APHeadingHold As Boolean
        Public Shared Property APHeading As Double
        Public Shared Property APAltitudeHold As Boolean
        Public Shared Property APAltitudeFeet As Double
        Public Shared Property APAirspeedHold As Boolean
        Public Shared Property APAirspeedKnots As Double
        Public Shared Property APVerticalSpeedHold As Boolean
        Public Shared Property APVerticalSpeedFPM As Double
        Public Shared Property APApproachHold As Boolean
        Public Shared Property APAutothrottleArmed As Boolean
        Public Shared Property APAutothrottleAvailable As Boolean
        Public Shared Property APFlightDirector As Boolean
        ''' <summary>False NAV, True GPS (&amp;H132C).</summary>
        Public Shared Property APNavGPS As Boolean
        Public Shared Property Nav1OBS As Double

        ' --- active runways as the simulator's ATC reports them (answer to the &amp;HD000 request) ---
        ''' <summary>Airport the runways below belong to; empty means any airport.</summary>
        Public Shared Property ActiveRunwayAirport As String = ""
        Public Shared Property TakeoffRunway As String = ""
        Public Shared Property LandingRunway As String = ""

        Public Shared ReadOnly Property AITraffic As New List(Of SimulatedAIPlane)

        Friend Shared ReadOnly Mem(&HFFFF + 8) As Byte
        Private Shared _runwayStamp As UInteger
        Private Shared _lastTick As Date = Date.UtcNow

        ''' <summary>Sets every value back to its start value (a parked aircraft at Seattle).</summary>
        Public Shared Sub Reset()
            For Each p In GetType(SimulatedSim).GetProperties(BindingFlags.Public Or BindingFlags.Static)
                If p.CanWrite Then
                    Dim d As Object = Nothing
                    If _defaults.TryGetValue(p.Name, d) Then p.SetValue(Nothing, d)
                End If
            Next
            ZuluTime = Date.UtcNow
            AITraffic.Clear()
            Array.Clear(Mem, 0, Mem.Length)
        End Sub

        Private Shared ReadOnly _defaults As Dictionary(Of String, Object) = SnapshotDefaults()
        Private Shared Function SnapshotDefaults() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)
            For Each p In GetType(SimulatedSim).GetProperties(BindingFlags.Public Or BindingFlags.Static)
                If p.CanWrite Then d(p.Name) = p.GetValue(Nothing)
            Next
            Return d
        End Function

        ''' <summary>Reads key=value lines (property names) into the state.</summary>
        Public Shared Sub LoadFile(path As String)
            For Each raw In File.ReadAllLines(path)
                Dim line = raw.Trim()
                If line.Length = 0 OrElse line.StartsWith("#") Then Continue For
                Dim i = line.IndexOf("="c)
                If i < 1 Then Continue For
                SetValue(line.Substring(0, i).Trim(), line.Substring(i + 1).Trim())
            Next
        End Sub

        ''' <summary>Sets one value by property name from text (invariant culture); "ai" adds a plane.</summary>
        Public Shared Sub SetValue(key As String, text As String)
            If key.Equals("ai", StringComparison.OrdinalIgnoreCase) Then
                Dim f = text.Split(","c)
                Dim ai As New SimulatedAIPlane With {.ID = CInt(f(0)), .Latitude = Num(f(1)), .Longitude = Num(f(2))}
                If f.Length > 3 Then ai.AltitudeFeet = Num(f(3))
                If f.Length > 4 Then ai.HeadingTrue = Num(f(4))
                If f.Length > 5 Then ai.GroundSpeedKnots = Num(f(5))
                If f.Length > 6 Then ai.OnGround = Boolean.Parse(f(6).Trim())
                If f.Length > 7 Then ai.ATCIdentifier = f(7).Trim()
                AITraffic.Add(ai)
                Return
            End If
            Dim p = GetType(SimulatedSim).GetProperty(key, BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            If p Is Nothing OrElse Not p.CanWrite Then Throw New ArgumentException("unknown simulated value: " & key)
            Dim t = p.PropertyType
            Dim v As Object
            If t Is GetType(String) Then
                v = text
            ElseIf t Is GetType(Boolean) Then
                v = (text = "1" OrElse text.Equals("true", StringComparison.OrdinalIgnoreCase))
            ElseIf t Is GetType(Date) Then
                v = Date.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal)
            Else
                v = Convert.ChangeType(Num(text), t, CultureInfo.InvariantCulture)
            End If
            p.SetValue(Nothing, v)
        End Sub

        Private Shared Function Num(s As String) As Double
            Return Double.Parse(s.Trim(), CultureInfo.InvariantCulture)
        End Function

        ' ---------------- offsets ----------------
        Private Const TwoPow32 As Double = 65536.0 * 65536.0

        ''' <summary>Advances the clock and writes the state into the offset memory.</summary>
        Friend Shared Sub Encode()
            Dim now = Date.UtcNow
            If Not Paused Then ZuluTime = ZuluTime.Add(now - _lastTick)
            _lastTick = now
            Dim lt = ZuluTime.AddHours(LocalOffsetHours)
            PutB(&H238, lt.Hour) : PutB(&H239, lt.Minute) : PutB(&H23A, ZuluTime.Second)
            PutB(&H23B, ZuluTime.Hour) : PutB(&H23C, ZuluTime.Minute)
            PutI16(&H23E, ZuluTime.DayOfYear) : PutI16(&H240, ZuluTime.Year)
            PutI16(&H264, If(Paused, 1, 0))
            PutI16(&H2A0, CInt(Math.Round(MagVar * 65536.0 / 360.0)))
            Dim gs = If(Double.IsNaN(GroundSpeedKnots), If(OnGround, IASKnots, TasOrIas()), GroundSpeedKnots)
            PutI32(&H2B4, CLng(Math.Round(gs / 3600.0 * 1852.0 * 65536.0)))
            PutI32(&H2B8, CLng(Math.Round(TasOrIas() * 128.0)))
            PutI32(&H2BC, CLng(Math.Round(IASKnots * 128.0)))
            PutI32(&H2C8, CLng(Math.Round(VerticalSpeedFPM / 60.0 / 3.28084 * 256.0)))
            PutI32(&H20, CLng(Math.Round(GroundElevationFeet / 3.28084 * 256.0)))
            PutI16(&H330, CInt(Math.Round(QNHMillibars * 16.0)))
            PutI16(&H366, If(OnGround, 1, 0))
            PutI64(&H560, CLng(Latitude * 10001750.0 * TwoPow32 / 90.0))
            PutI64(&H568, CLng(Longitude * TwoPow32 * TwoPow32 / 360.0))
            PutI64(&H570, CLng(AltitudeFeet / 3.28084 * TwoPow32))
            PutI32(&H57C, CLng(Math.Round(-BankDegrees * TwoPow32 / 360.0)))
            PutI32(&H580, CLng(Math.Round(Norm(HeadingTrue) * TwoPow32 / 360.0)))
            PutB(&H609, EngineType) : PutB(&H60C, GearType)
            PutI16(&HC18, Units)
            PutI16(&HE90, CInt(Math.Round(WindSpeedKnots)))
            PutI16(&HE92, CInt(Math.Round(Norm(WindDirection) * 65536.0 / 360.0)))
            Dim ind = If(Double.IsNaN(IndicatedAltitudeFeet), AltitudeFeet, IndicatedAltitudeFeet)
            PutI32(&H3324, CLng(Math.Round(If(Units = 2, ind / 3.28084, ind))))
            PutI32(&H31E4, CLng(Math.Max(0, (AltitudeFeet - GroundElevationFeet) / 3.28084) * 65536.0))
            PutI16(&H3308, FSVersion)
            PutS(&H3D00, 256, Title) : PutS(&H313C, 12, TailNumber) : PutS(&H3148, 24, ATCAirline)
            PutS(&H3130, 12, ATCFlightNumber) : PutS(&H3160, 24, ATCType) : PutS(&H3500, 24, ATCModel)
            PutD(&H30C0, WeightPounds)
            PutD(&H6040, Norm(If(Double.IsNaN(TrackTrue), HeadingTrue, TrackTrue)) * Math.PI / 180.0)
            ' radios: COM in Hz (8.33 kHz capable), NAV/ADF/squawk in BCD
            PutI32(&H5C4, Hz(Com1MHz)) : PutI32(&H5C8, Hz(Com2MHz)) : PutI32(&H5CC, Hz(Com1StandbyMHz)) : PutI32(&H5D0, Hz(Com2StandbyMHz))
            PutI16(&H34E, ComBcd(Com1MHz)) : PutI16(&H3118, ComBcd(Com2MHz)) : PutI16(&H311A, ComBcd(Com1StandbyMHz)) : PutI16(&H311C, ComBcd(Com2StandbyMHz))
            PutI16(&H350, ComBcd(Nav1MHz)) : PutI16(&H352, ComBcd(Nav2MHz)) : PutI16(&H311E, ComBcd(Nav1StandbyMHz)) : PutI16(&H3120, ComBcd(Nav2StandbyMHz))
            PutI16(&H34C, ToBcd(CInt(Math.Floor(AdfKHz)) Mod 1000))
            PutI16(&H354, ToBcd(Squawk))
            PutI16(&H2D4, ToBcd(CInt(Math.Floor(AdfStandbyKHz)) Mod 1000))
            PutB(&HB46, TransponderState)
            PutB(&H3122, RadioSwitches)
            PutI32(&H281C, B(MasterBattery)) : PutI32(&H2E80, B(MasterAvionics))
            PutB(&H7B91, B(TransponderIdent))
            ' autopilot
            PutI32(&H7BC, B(APMaster)) : PutI32(&H7C0, B(APWingLeveler)) : PutI32(&H7C4, B(APNavHold))
            PutI32(&H7C8, B(APHeadingHold)) : PutI16(&H7CC, CInt(Math.Round(Norm(APHeading) * 65536.0 / 360.0)) And &HFFFF)
            PutI32(&H7D0, B(APAltitudeHold)) : PutI32(&H7D4, CLng(Math.Round(APAltitudeFeet / 3.28084 * 65536.0)))
            PutI32(&H7DC, B(APAirspeedHold)) : PutI16(&H7E2, CInt(Math.Round(APAirspeedKnots)))
            PutI32(&H7EC, B(APVerticalSpeedHold)) : PutI16(&H7F2, CInt(Math.Round(APVerticalSpeedFPM)))
            PutI32(&H800, B(APApproachHold)) : PutI32(&H810, B(APAutothrottleArmed))
            PutI32(&H764, B(APAutothrottleAvailable))
            PutI32(&H2EE0, B(APFlightDirector)) : PutI32(&H132C, B(APNavGPS))
            PutI16(&HC4E, CInt(Math.Round(Norm(Nav1OBS))))
        End Sub

        ''' <summary>Takes a value the program wrote at an offset into the state (only the offsets a
        ''' simulator accepts writes on); then answers the active-runway request.</summary>
        Friend Shared Sub Decode(address As Integer)
            Select Case address
                Case &H262 : Paused = GetI16(&H262) <> 0
                Case &H330 : QNHMillibars = GetI16(&H330) / 16.0
                Case &H313C : TailNumber = GetS(&H313C, 12)
                Case &H5C4 : Com1MHz = GetI32(&H5C4) / 1000000.0
                Case &H5C8 : Com2MHz = GetI32(&H5C8) / 1000000.0
                Case &H5CC : Com1StandbyMHz = GetI32(&H5CC) / 1000000.0
                Case &H5D0 : Com2StandbyMHz = GetI32(&H5D0) / 1000000.0
                Case &H34E : Com1MHz = FromComBcd(GetI16(&H34E))
                Case &H3118 : Com2MHz = FromComBcd(GetI16(&H3118))
                Case &H311A : Com1StandbyMHz = FromComBcd(GetI16(&H311A))
                Case &H311C : Com2StandbyMHz = FromComBcd(GetI16(&H311C))
                Case &H350 : Nav1MHz = FromComBcd(GetI16(&H350))
                Case &H352 : Nav2MHz = FromComBcd(GetI16(&H352))
                Case &H311E : Nav1StandbyMHz = FromComBcd(GetI16(&H311E))
                Case &H3120 : Nav2StandbyMHz = FromComBcd(GetI16(&H3120))
                Case &H34C : AdfKHz = FromBcd(GetI16(&H34C))
                Case &H354 : Squawk = FromBcd(GetI16(&H354))
                Case &HB46 : TransponderState = Mem(&HB46)
                Case &H3122 : RadioSwitches = Mem(&H3122)
                Case &H281C : MasterBattery = GetI32(&H281C) <> 0
                Case &H2E80 : MasterAvionics = GetI32(&H2E80) <> 0
                Case &H7B91 : TransponderIdent = Mem(&H7B91) <> 0
                Case &H7BC : APMaster = GetI32(&H7BC) <> 0
                Case &H7C0 : APWingLeveler = GetI32(&H7C0) <> 0
                Case &H7C4 : APNavHold = GetI32(&H7C4) <> 0
                Case &H7C8 : APHeadingHold = GetI32(&H7C8) <> 0
                Case &H7CC : APHeading = (GetI16(&H7CC) And &HFFFF) * 360.0 / 65536.0
                Case &H7D0 : APAltitudeHold = GetI32(&H7D0) <> 0
                Case &H7D4 : APAltitudeFeet = GetI32(&H7D4) / 65536.0 * 3.28084
                Case &H7DC : APAirspeedHold = GetI32(&H7DC) <> 0
                Case &H7E2 : APAirspeedKnots = GetI16(&H7E2)
                Case &H7EC : APVerticalSpeedHold = GetI32(&H7EC) <> 0
                Case &H7F2 : APVerticalSpeedFPM = GetI16(&H7F2)
                Case &H800 : APApproachHold = GetI32(&H800) <> 0
                Case &H810 : APAutothrottleArmed = GetI32(&H810) <> 0
                Case &H2EE0 : APFlightDirector = GetI32(&H2EE0) <> 0
                Case &H132C : APNavGPS = GetI32(&H132C) <> 0
                Case &HC4E : Nav1OBS = GetI16(&HC4E)
            End Select
        End Sub

        ''' <summary>Simulator side of the active-runway request block at &amp;HD000: while the
        ''' request code is there, each Process gives a new reply with a new stamp.</summary>
        Friend Shared Sub AnswerRunwayRequest()
            If GetI32(&HD000) <> 326599 Then Return
            Dim icao = GetS(&HD004, 4)
            Dim known = String.IsNullOrEmpty(ActiveRunwayAirport) OrElse ActiveRunwayAirport.Equals(icao, StringComparison.OrdinalIgnoreCase)
            RunwayBytes(&HD00C, If(known, TakeoffRunway, ""))
            RunwayBytes(&HD010, If(known, LandingRunway, ""))
            _runwayStamp += 1UI
            PutI32(&HD008, _runwayStamp)
        End Sub

        ''' <summary>Runway "27L" as number 27 and designator code (1 L, 2 R, 3 C, 4 W), twice if
        ''' a second runway follows after a comma.</summary>
        Private Shared Sub RunwayBytes(addr As Integer, text As String)
            Dim parts = If(text, "").Split(","c)
            For i = 0 To 1
                Dim num = 0, des = 0
                If i < parts.Length Then
                    Dim s = parts(i).Trim().ToUpperInvariant()
                    Dim digits = New String(s.TakeWhile(Function(c) Char.IsDigit(c)).ToArray())
                    If digits.Length > 0 Then num = CInt(digits)
                    Dim rest = s.Substring(digits.Length)
                    des = If(rest = "L", 1, If(rest = "R", 2, If(rest = "C", 3, If(rest = "W", 4, 0))))
                End If
                Mem(addr + i * 2) = CByte(num And &HFF)
                Mem(addr + i * 2 + 1) = CByte(des)
            Next
        End Sub

        Private Shared Function TasOrIas() As Double
            Return If(Double.IsNaN(TASKnots), IASKnots, TASKnots)
        End Function
        Private Shared Function Norm(d As Double) As Double
            d = d Mod 360.0
            If d < 0 Then d += 360.0
            Return d
        End Function
        Private Shared Function B(v As Boolean) As Integer
            Return If(v, 1, 0)
        End Function
        Private Shared Function Hz(mhz As Double) As Long
            Return CLng(Math.Round(mhz * 1000000.0))
        End Function
        ''' <summary>FSUIPC COM/NAV BCD: 4 digits without the leading 1, e.g. 122.80 = &amp;H2280.</summary>
        Private Shared Function ComBcd(mhz As Double) As Integer
            Dim v = CInt(Math.Round((mhz - 100.0) * 100.0))
            If v < 0 Then v = 0
            Return ToBcd(v Mod 10000)
        End Function
        Private Shared Function FromComBcd(bcd As Integer) As Double
            Return 100.0 + FromBcd(bcd) / 100.0
        End Function
        Private Shared Function ToBcd(v As Integer) As Integer
            Dim r = 0, shift = 0
            For i = 0 To 3
                r = r Or ((v Mod 10) << shift)
                v \= 10 : shift += 4
            Next
            Return r
        End Function
        Private Shared Function FromBcd(b As Integer) As Integer
            Dim r = 0, m = 1
            For i = 0 To 3
                r += ((b >> (i * 4)) And &HF) * m
                m *= 10
            Next
            Return r
        End Function

        Private Shared Sub PutB(a As Integer, v As Integer)
            Mem(a) = CByte(v And &HFF)
        End Sub
        Private Shared Sub PutI16(a As Integer, v As Integer)
            Array.Copy(BitConverter.GetBytes(CUShort(v And &HFFFF)), 0, Mem, a, 2)
        End Sub
        Private Shared Sub PutI32(a As Integer, v As Long)
            Array.Copy(BitConverter.GetBytes(CUInt(v And &HFFFFFFFFL)), 0, Mem, a, 4)
        End Sub
        Private Shared Sub PutI64(a As Integer, v As Long)
            Array.Copy(BitConverter.GetBytes(v), 0, Mem, a, 8)
        End Sub
        Private Shared Sub PutD(a As Integer, v As Double)
            Array.Copy(BitConverter.GetBytes(v), 0, Mem, a, 8)
        End Sub
        Private Shared Sub PutS(a As Integer, len As Integer, s As String)
            Array.Clear(Mem, a, len)
            Dim b = Text.Encoding.ASCII.GetBytes(If(s, ""))
            Array.Copy(b, 0, Mem, a, Math.Min(b.Length, len - 1))
        End Sub
        Private Shared Function GetI16(a As Integer) As Integer
            Return BitConverter.ToInt16(Mem, a)
        End Function
        Private Shared Function GetI32(a As Integer) As Integer
            Return BitConverter.ToInt32(Mem, a)
        End Function
        Private Shared Function GetS(a As Integer, len As Integer) As String
            Return Text.Encoding.ASCII.GetString(Mem, a, len).Split(ChrW(0))(0)
        End Function
    End Class

End Namespace
