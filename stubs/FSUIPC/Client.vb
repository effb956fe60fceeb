' STAND-IN for the FSUIPC .NET client library (FSUIPCConnection, Offset(Of T), AI traffic and
' weather services), which needs FSUIPC inside a running flight simulator on Windows and cannot be
' had here. Only the members the program calls. Every value comes from FSUIPC.SimulatedSim (see
' SimulatedSim.vb): Process() encodes that state into the offsets and decodes what was written.
Imports System.Globalization

Namespace FSUIPC

    Public Class FSUIPCException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Friend Interface IOffset
        ReadOnly Property Group As String
        Sub ReadFromMemory()
        Function WriteToMemory() As Integer
    End Interface

    Public NotInheritable Class FSUIPCConnection
        Private Sub New()
        End Sub

        Private Shared _open As Boolean
        Friend Shared ReadOnly Offsets As New List(Of WeakReference)
        Private Shared _ai As AITrafficServices
        Private Shared _wx As WeatherServices

        Public Shared ReadOnly Property IsOpen As Boolean
            Get
                Return _open
            End Get
        End Property

        ''' <summary>Connects to the (simulated) simulator. Reads the file named by P2A_SIM_STATE
        ''' into SimulatedSim first; fails as FSUIPC does when no simulator is running.</summary>
        Public Shared Sub Open()
            If _open Then Throw New FSUIPCException("FSUIPC Error #1: FSUIPC_ERR_OPEN. The connection to FSUIPC is already open.")
            _stateFileTime = Nothing
            ReadStateFile()
            If Not SimulatedSim.Available Then Throw New FSUIPCException("FSUIPC Error #2: FSUIPC_ERR_NOFS. Cannot find FSUIPC or WideFS running on this machine.")
            _open = True
            _ai = New AITrafficServices()
            _wx = New WeatherServices()
        End Sub

        Private Shared _stateFileTime As Date

        ''' <summary>Reads the P2A_SIM_STATE file into SimulatedSim when it was changed since the last
        ''' read, so that editing it while connected changes the simulated state (its AI traffic
        ''' replaces the traffic there was). A file caught half-written is read again on the next Process.</summary>
        Private Shared Sub ReadStateFile()
            Dim path = Environment.GetEnvironmentVariable("P2A_SIM_STATE")
            If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return
            Dim t = IO.File.GetLastWriteTimeUtc(path)
            If t = _stateFileTime Then Return
            Try
                If _open Then SimulatedSim.AITraffic.Clear()
                SimulatedSim.LoadFile(path)
                _stateFileTime = t
            Catch ex As Exception When _open
            End Try
        End Sub

        Public Shared Sub Close()
            _open = False
            _ai = Nothing
            _wx = Nothing
        End Sub

        Public Shared ReadOnly Property AITrafficServices As AITrafficServices
            Get
                Return _ai
            End Get
        End Property

        Public Shared ReadOnly Property WeatherServices As WeatherServices
            Get
                Return _wx
            End Get
        End Property

        Public Shared Sub Process()
            Process("")
        End Sub

        ''' <summary>Writes the offsets of the group that were given a value, lets the simulator
        ''' take them, then reads every offset of the group.</summary>
        Public Shared Sub Process(groupName As String)
            If Not _open Then Throw New FSUIPCException("FSUIPC Error #9: FSUIPC_ERR_NOTOPEN. The connection to FSUIPC is not open.")
            If Not SimulatedSim.Available Then Throw New FSUIPCException("FSUIPC Error #13: FSUIPC_ERR_SENDMSG. The simulator is no longer running.")
            Dim g = If(groupName, "")
            SyncLock Offsets
                ReadStateFile()
                SimulatedSim.Encode()
                Dim live As New List(Of IOffset)
                Offsets.RemoveAll(Function(w) Not w.IsAlive)
                For Each w In Offsets
                    Dim o = TryCast(w.Target, IOffset)
                    If o IsNot Nothing AndAlso o.Group = g Then live.Add(o)
                Next
                For Each o In live
                    Dim a = o.WriteToMemory()
                    If a >= 0 Then SimulatedSim.Decode(a)
                Next
                SimulatedSim.AnswerRunwayRequest()
                For Each o In live
                    o.ReadFromMemory()
                Next
            End SyncLock
        End Sub
    End Class

    ''' <summary>One FSUIPC offset: address, size and type; Value is read on Process, and a value
    ''' set here is written on the next Process.</summary>
    Public Class Offset(Of T)
        Implements IOffset

        Private ReadOnly _group As String
        Private ReadOnly _address As Integer
        Private ReadOnly _length As Integer
        Private _value As T
        Private _pending As Boolean

        Public Sub New(address As Integer)
            Me.New("", address, 0)
        End Sub
        Public Sub New(address As Integer, length As Integer)
            Me.New("", address, length)
        End Sub
        Public Sub New(groupName As String, address As Integer)
            Me.New(groupName, address, 0)
        End Sub
        Public Sub New(groupName As String, address As Integer, length As Integer)
            _group = If(groupName, "")
            _address = address
            _length = If(length > 0, length, DefaultLength())
            If GetType(T) Is GetType(String) Then _value = CType(CObj(""), T)
            If GetType(T) Is GetType(Byte()) Then _value = CType(CObj(New Byte(_length - 1) {}), T)
            SyncLock FSUIPCConnection.Offsets
                FSUIPCConnection.Offsets.Add(New WeakReference(Me))
            End SyncLock
        End Sub

        Private Shared Function DefaultLength() As Integer
            Dim t = GetType(T)
            If t Is GetType(Byte) OrElse t Is GetType(SByte) OrElse t Is GetType(Boolean) Then Return 1
            If t Is GetType(Short) OrElse t Is GetType(UShort) Then Return 2
            If t Is GetType(Integer) OrElse t Is GetType(UInteger) OrElse t Is GetType(Single) Then Return 4
            If t Is GetType(Long) OrElse t Is GetType(ULong) OrElse t Is GetType(Double) Then Return 8
            Throw New FSUIPCException("An offset of type " & t.Name & " needs a length.")
        End Function

        Public ReadOnly Property Address As Integer
            Get
                Return _address
            End Get
        End Property

        Public Property Value As T
            Get
                Return _value
            End Get
            Set(v As T)
                _value = v
                _pending = True
            End Set
        End Property

        Private ReadOnly Property Group As String Implements IOffset.Group
            Get
                Return _group
            End Get
        End Property

        Private Function WriteToMemory() As Integer Implements IOffset.WriteToMemory
            If Not _pending Then Return -1
            _pending = False
            Dim b = ToBytes(_value)
            Array.Clear(SimulatedSim.Mem, _address, _length)
            Array.Copy(b, 0, SimulatedSim.Mem, _address, Math.Min(b.Length, _length))
            Return _address
        End Function

        Private Sub ReadFromMemory() Implements IOffset.ReadFromMemory
            Dim m = SimulatedSim.Mem
            Dim t = GetType(T)
            Dim v As Object
            If t Is GetType(String) Then
                v = Text.Encoding.ASCII.GetString(m, _address, _length).Split(ChrW(0))(0)
            ElseIf t Is GetType(Byte()) Then
                Dim b(_length - 1) As Byte
                Array.Copy(m, _address, b, 0, _length)
                v = b
            ElseIf t Is GetType(Byte) Then : v = m(_address)
            ElseIf t Is GetType(SByte) Then : v = CSByte(If(m(_address) > 127, CInt(m(_address)) - 256, m(_address)))
            ElseIf t Is GetType(Boolean) Then : v = m(_address) <> 0
            ElseIf t Is GetType(Short) Then : v = BitConverter.ToInt16(m, _address)
            ElseIf t Is GetType(UShort) Then : v = BitConverter.ToUInt16(m, _address)
            ElseIf t Is GetType(Integer) Then : v = BitConverter.ToInt32(m, _address)
            ElseIf t Is GetType(UInteger) Then : v = BitConverter.ToUInt32(m, _address)
            ElseIf t Is GetType(Single) Then : v = BitConverter.ToSingle(m, _address)
            ElseIf t Is GetType(Long) Then : v = BitConverter.ToInt64(m, _address)
            ElseIf t Is GetType(ULong) Then : v = BitConverter.ToUInt64(m, _address)
            ElseIf t Is GetType(Double) Then : v = BitConverter.ToDouble(m, _address)
            Else
                Throw New FSUIPCException("Offset type not supported: " & t.Name)
            End If
            _value = CType(v, T)
        End Sub

        Private Function ToBytes(v As Object) As Byte()
            If v Is Nothing Then Return New Byte() {}
            Select Case True
                Case TypeOf v Is String : Return Text.Encoding.ASCII.GetBytes(CStr(v))
                Case TypeOf v Is Byte() : Return CType(v, Byte())
                Case TypeOf v Is Byte : Return New Byte() {CByte(v)}
                Case TypeOf v Is SByte : Return New Byte() {CByte(CSByte(v) And &HFF)}
                Case TypeOf v Is Boolean : Return New Byte() {If(CBool(v), CByte(1), CByte(0))}
                Case TypeOf v Is Short : Return BitConverter.GetBytes(CShort(v))
                Case TypeOf v Is UShort : Return BitConverter.GetBytes(CUShort(v))
                Case TypeOf v Is Integer : Return BitConverter.GetBytes(CInt(v))
                Case TypeOf v Is UInteger : Return BitConverter.GetBytes(CUInt(v))
                Case TypeOf v Is Single : Return BitConverter.GetBytes(CSng(v))
                Case TypeOf v Is Long : Return BitConverter.GetBytes(CLng(v))
                Case TypeOf v Is ULong : Return BitConverter.GetBytes(CULng(v))
                Case TypeOf v Is Double : Return BitConverter.GetBytes(CDbl(v))
            End Select
            Throw New FSUIPCException("Offset type not supported: " & v.GetType().Name)
        End Function
    End Class

    ' ---------------- AI traffic ----------------

    Public Enum AITrafficStatus
        Initialising = &H80
        Sleeping = &H81
        Taxi_Out = &H86
        Takeoff = &H89
        Enroute = &H8B
        Landing = &H94
        Taxi_In = &H97
    End Enum

    Public Class FsLatitude
        Public Sub New(decimalDegrees As Double)
            Me.DecimalDegrees = decimalDegrees
        End Sub
        Public ReadOnly Property DecimalDegrees As Double
    End Class

    Public Class FsLongitude
        Public Sub New(decimalDegrees As Double)
            Me.DecimalDegrees = decimalDegrees
        End Sub
        Public ReadOnly Property DecimalDegrees As Double
    End Class

    Public Class FsLatLonPoint
        Public Sub New(lat As Double, lon As Double)
            Latitude = New FsLatitude(lat)
            Longitude = New FsLongitude(lon)
        End Sub
        Public ReadOnly Property Latitude As FsLatitude
        Public ReadOnly Property Longitude As FsLongitude
    End Class

    ''' <summary>Handle of one AI plane in the simulator's traffic table (the plane's ID).</summary>
    Public Class AIPlanePointer
        Private ReadOnly _id As Long
        Public Sub New(id As Long)
            _id = id
        End Sub
        Public Function ToInt64() As Long
            Return _id
        End Function
        Public Shared Widening Operator CType(p As AIPlanePointer) As AIPlaneInfo
            Return If(p Is Nothing, Nothing, New AIPlaneInfo(p.ToInt64()))
        End Operator
    End Class

    ''' <summary>One AI plane, its values taken from the simulated traffic at the last refresh and
    ''' relative ones (bearing, distance) from the simulated user aircraft.</summary>
    Public Class AIPlaneInfo
        Friend _src As SimulatedAIPlane

        Public Sub New(pointer As Long)
            _src = SimulatedSim.AITraffic.Find(Function(a) a.ID = pointer)
            If _src Is Nothing Then _src = New SimulatedAIPlane With {.ID = CInt(pointer)}
        End Sub
        Public Sub New(pointer As AIPlanePointer)
            Me.New(If(pointer Is Nothing, 0L, pointer.ToInt64()))
        End Sub
        Friend Sub New(src As SimulatedAIPlane)
            _src = src
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _src.ID
            End Get
        End Property
        Public ReadOnly Property ObjectID As Integer
            Get
                Return _src.ID
            End Get
        End Property
        ''' <summary>SimConnect object type: 1 aircraft.</summary>
        Public ReadOnly Property SimulatedObjectTypeCode As Integer
            Get
                Return 1
            End Get
        End Property
        Public ReadOnly Property Pointer As AIPlanePointer
            Get
                Return New AIPlanePointer(_src.ID)
            End Get
        End Property
        Public ReadOnly Property AircraftTitle As String
            Get
                Return _src.Title
            End Get
        End Property
        Public ReadOnly Property IsOnGround As Boolean
            Get
                Return _src.OnGround
            End Get
        End Property
        Public ReadOnly Property ATCIdentifier As String
            Get
                Return _src.ATCIdentifier
            End Get
        End Property
        Public ReadOnly Property Airline As String
            Get
                Return _src.Airline
            End Get
        End Property
        Public ReadOnly Property FlightNumber As String
            Get
                Return _src.FlightNumber
            End Get
        End Property
        ''' <summary>COM1 as the traffic table gives it: MHz above 100 in 10 kHz units (122.80 = 2280).</summary>
        Public ReadOnly Property Com1 As UShort
            Get
                Return CUShort(Math.Max(0, Math.Round((_src.Com1MHz - 100.0) * 100.0)))
            End Get
        End Property
        Public ReadOnly Property State As AITrafficStatus
            Get
                ' This stub works the state out from the ground flag and the ground speed alone,
                ' so it only ever gives Sleeping, Taxi_Out or Enroute. The library instead reports
                ' the state held in the simulator's traffic table, which can also be Initialising,
                ' Takeoff, Landing or Taxi_In.
                If _src.OnGround Then Return If(_src.GroundSpeedKnots > 0, AITrafficStatus.Taxi_Out, AITrafficStatus.Sleeping)
                Return AITrafficStatus.Enroute
            End Get
        End Property
        Public ReadOnly Property Location As FsLatLonPoint
            Get
                Return New FsLatLonPoint(_src.Latitude, _src.Longitude)
            End Get
        End Property
        Public ReadOnly Property RunwayAssigned As String
            Get
                Return _src.RunwayAssigned
            End Get
        End Property
        Public ReadOnly Property DepartureICAO As String
            Get
                Return _src.DepartureICAO
            End Get
        End Property
        Public ReadOnly Property ArrivalICAO As String
            Get
                Return _src.ArrivalICAO
            End Get
        End Property
        Public ReadOnly Property HeadingDegrees As Double
            Get
                Return _src.HeadingTrue
            End Get
        End Property
        Public ReadOnly Property HeadingDegreesMag As Double
            Get
                Return Norm(_src.HeadingTrue - SimulatedSim.MagVar)
            End Get
        End Property
        Public ReadOnly Property GroundSpeed As Double
            Get
                Return _src.GroundSpeedKnots
            End Get
        End Property
        Public ReadOnly Property AltitudeFeet As Double
            Get
                Return _src.AltitudeFeet
            End Get
        End Property
        Public ReadOnly Property AltitudeMetres As Double
            Get
                Return _src.AltitudeFeet / 3.28084
            End Get
        End Property
        Public ReadOnly Property AltitudeDifferenceFeet As Double
            Get
                Return _src.AltitudeFeet - SimulatedSim.AltitudeFeet
            End Get
        End Property
        ''' <summary>True bearing from the user aircraft to this plane.</summary>
        Public ReadOnly Property BearingTo As Double
            Get
                Dim la1 = Rad(SimulatedSim.Latitude), la2 = Rad(_src.Latitude), dl = Rad(_src.Longitude - SimulatedSim.Longitude)
                Dim y = Math.Sin(dl) * Math.Cos(la2)
                Dim x = Math.Cos(la1) * Math.Sin(la2) - Math.Sin(la1) * Math.Cos(la2) * Math.Cos(dl)
                Return Norm(Math.Atan2(y, x) * 180.0 / Math.PI)
            End Get
        End Property
        Public ReadOnly Property BearingToMagnetic As Double
            Get
                Return Norm(BearingTo - SimulatedSim.MagVar)
            End Get
        End Property
        ''' <summary>Great-circle distance from the user aircraft in nautical miles.</summary>
        Public ReadOnly Property DistanceNM As Double
            Get
                Dim la1 = Rad(SimulatedSim.Latitude), la2 = Rad(_src.Latitude)
                Dim dla = la2 - la1, dlo = Rad(_src.Longitude - SimulatedSim.Longitude)
                Dim h = Math.Sin(dla / 2) ^ 2 + Math.Cos(la1) * Math.Cos(la2) * Math.Sin(dlo / 2) ^ 2
                Return 2 * Math.Asin(Math.Min(1.0, Math.Sqrt(h))) * 3440.065
            End Get
        End Property

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, AIPlaneInfo)
            Return o IsNot Nothing AndAlso o.ID = ID
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return ID
        End Function

        Private Shared Function Rad(d As Double) As Double
            Return d * Math.PI / 180.0
        End Function
        Private Shared Function Norm(d As Double) As Double
            d = d Mod 360.0
            If d < 0 Then d += 360.0
            Return d
        End Function
    End Class

    Public Class AITrafficServices
        Private ReadOnly _planes As New List(Of AIPlaneInfo)
        Private _ground As Boolean = True
        Private _air As Boolean = True

        Public Sub RefreshAITrafficInformation()
            RefreshAITrafficInformation(True, True)
        End Sub

        ''' <summary>Takes the simulated traffic; planes keep their AIPlaneInfo between refreshes, with the latest state.</summary>
        Public Sub RefreshAITrafficInformation(includeGroundTraffic As Boolean, includeAirborneTraffic As Boolean)
            _ground = includeGroundTraffic
            _air = includeAirborneTraffic
            Dim now = SimulatedSim.AITraffic.ToList()
            _planes.RemoveAll(Function(p) Not now.Any(Function(a) a.ID = p.ID))
            For Each a In now
                Dim known = _planes.Find(Function(p) p.ID = a.ID)
                If known Is Nothing Then _planes.Add(New AIPlaneInfo(a)) Else known._src = a
            Next
        End Sub

        Public ReadOnly Property AllTraffic As List(Of AIPlaneInfo)
            Get
                Return _planes.Where(Function(p) If(p.IsOnGround, _ground, _air)).ToList()
            End Get
        End Property
        Public ReadOnly Property GroundTraffic As List(Of AIPlaneInfo)
            Get
                Return If(_ground, _planes.Where(Function(p) p.IsOnGround).ToList(), New List(Of AIPlaneInfo))
            End Get
        End Property
        Public ReadOnly Property AirborneTraffic As List(Of AIPlaneInfo)
            Get
                Return If(_air, _planes.Where(Function(p) Not p.IsOnGround).ToList(), New List(Of AIPlaneInfo))
            End Get
        End Property
    End Class

    ' ---------------- weather ----------------

    ''' <summary>Weather at one place as the simulator reports it (the simulated state's weather).</summary>
    Public Class FsWeather
        Public Property WindDirectionDegrees As Double
        Public Property WindSpeedKnots As Double
        Public Property PressureQNHMillibars As Double
        Public Property TemperatureCelsius As Double
        Public Property DewPointCelsius As Double
        Public Property VisibilityMetres As Double
        Public Property TimeStamp As Date
    End Class

    Public Class WeatherServices
        Public Function GetWeatherAtLocation(latitude As Double, longitude As Double) As FsWeather
            ' Latitude and longitude are ignored in this stub, which returns the one simulated
            ' weather for every place. The library reads the simulator's weather at the given
            ' position.
            Return Current()
        End Function
        Public Function GetGlobalWeather() As FsWeather
            ' Gives exactly the same values as GetWeatherAtLocation here, because the stub has
            ' only one simulated weather.
            Return Current()
        End Function
        ''' <summary>A METAR built from the simulated weather for the station.</summary>
        Public Function GetMetarAtLocation(icao As String) As String
            ' The station code is only copied into the text. The report is built from the single
            ' simulated weather and carries wind, visibility, temperature and dew point, and QNH,
            ' with no cloud group. It is not taken from the simulator for that station, as it is
            ' in the library.
            Dim w = Current()
            Dim ci = CultureInfo.InvariantCulture
            Dim wind = If(w.WindSpeedKnots < 1, "00000KT", CInt(w.WindDirectionDegrees).ToString("000", ci) & CInt(w.WindSpeedKnots).ToString("00", ci) & "KT")
            Dim vis = If(w.VisibilityMetres >= 9999, "9999", CInt(w.VisibilityMetres).ToString("0000", ci))
            Return String.Format(ci, "{0} {1:ddHHmm}Z {2} {3} {4} {5} Q{6:0000}", icao, w.TimeStamp, wind, vis,
                                 T(w.TemperatureCelsius) & "/" & T(w.DewPointCelsius), "NOSIG", Math.Round(w.PressureQNHMillibars)).Replace(" NOSIG", "")
        End Function
        Private Shared Function T(c As Double) As String
            Dim i = CInt(Math.Round(c))
            Return If(i < 0, "M", "") & Math.Abs(i).ToString("00", CultureInfo.InvariantCulture)
        End Function
        Private Shared Function Current() As FsWeather
            Return New FsWeather With {
                .WindDirectionDegrees = SimulatedSim.WindDirection, .WindSpeedKnots = SimulatedSim.WindSpeedKnots,
                .PressureQNHMillibars = SimulatedSim.QNHMillibars, .TemperatureCelsius = SimulatedSim.TemperatureC,
                .DewPointCelsius = SimulatedSim.DewPointC, .VisibilityMetres = SimulatedSim.VisibilityMeters,
                .TimeStamp = SimulatedSim.ZuluTime}
        End Function
    End Class

End Namespace
