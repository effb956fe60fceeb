' Connects to the flight simulator through the FSUIPC library and turns raw offset values into
' properties in usable units. Offsets sit in three named groups, so each FSUIPCConnection.Process
' call reads or writes one group. Init reads the static and live groups once. A 500 ms timer then
' re-reads the live group, reports pause and position changes, raises HalfSecondTimerFired, and
' calls gOnSimSecondTimerFired when the simulator's second changes while unpaused. The altimeter
' and tail-number setters stage a value in the write group and process it at once. Hotkeys and
' joystick buttons are wired in Init, torn down in ShutDown, and re-raised as this class's events
' or passed to gRadioStack.
Imports System.ComponentModel
Imports FSUIPC

''' <summary>
''' The link to the flight simulator through FSUIPC (gSim). Init opens the FSUIPC connection and reads
''' the aircraft's static and live values; a half-second timer then re-reads the live offsets, raises
''' HalfSecondTimerFired, and once per simulator second gOnSimSecondTimerFired (and
''' gOnSimPausedChanged when the pause state changes). Values are kept in FSUIPC units where the
''' callers convert them (IAS/TAS knots*128, ground speed m/s*65536, Kohlsman mb*16). The hotkeys and
''' joystick buttons (PTT, Say It, play chatter, speech assistant, transponder ident, mini) are joined
''' here and raised as this object's events.
''' </summary>
Public Class P2ASimulatorFSUIPC
    Inherits SimStatus
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Within this class it is raised, through OnPropertyChanged, for Paused, UserPaused,
    ''' bIgnoreTransponderSetting, AltimeterSetting and TailNumber.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised on every tick whose live read succeeds, whether or not the simulator is paused. It
    ''' comes after the pause and position checks and before the per-second check. A failed read
    ''' skips it.
    ''' </summary>
    Public Event HalfSecondTimerFired()
    ''' <summary>
    ''' Raised both from the keyboard key and from the joystick button, always with Me as sender.
    ''' The key path passes the key's EventArgs; the joystick path passes EventArgs.Empty.
    ''' </summary>
    Public Event PTTButtonPressed(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Like the press event, this is fed by both the key and the joystick. A subscriber pairing
    ''' press with release can therefore get a press from one source and a release from the other.
    ''' </summary>
    Public Event PTTButtonReleased(sender As Object, e As EventArgs)
    Public Event SayItButtonPressed(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Comes from the keyboard hotkey only; no joystick button raises it.
    ''' </summary>
    Public Event PlayChatterHotKeyPressed(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Comes from the joystick button only; no keyboard hotkey raises it.
    ''' </summary>
    Public Event MiniButtonPressed(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Comes from the keyboard hotkey only.
    ''' </summary>
    Public Event SpchAsstKeyPressed(sender As Object, e As EventArgs)

#Region "Offsets"
    ''' <summary>
    ''' Each offset joins the group named here, and Process(group) exchanges all of that group's
    ''' offsets at once. Write offsets live in their own group, so the timer's live reads and the
    ''' static reads do not process them. They are processed only by WriteNow and the TailNumber
    ''' setter.
    ''' </summary>
    Private Const LiveGroup As String = "P2ALive"
    Private Const StaticGroup As String = "P2AStatic"
    Private Const WriteGroup As String = "P2AWrite"

    ''' <summary>
    ''' The time fields are single bytes. SimTimeDate applies Mod to them before building a Date,
    ''' because the Date constructor rejects out-of-range values.
    ''' </summary>
    Private ReadOnly oLocalHour As New Offset(Of Byte)(LiveGroup, &H238)
    Private ReadOnly oLocalMin As New Offset(Of Byte)(LiveGroup, &H239)
    Private ReadOnly oSecond As New Offset(Of Byte)(LiveGroup, &H23A)
    Private ReadOnly oZuluHour As New Offset(Of Byte)(LiveGroup, &H23B)
    Private ReadOnly oZuluMin As New Offset(Of Byte)(LiveGroup, &H23C)
    Private ReadOnly oDayOfYear As New Offset(Of Short)(LiveGroup, &H23E)
    Private ReadOnly oYear As New Offset(Of Short)(LiveGroup, &H240)
    Private ReadOnly oPaused As New Offset(Of Short)(LiveGroup, &H264)
    Private ReadOnly oMagVar As New Offset(Of Short)(LiveGroup, &H2A0)
    Private ReadOnly oGroundSpeed As New Offset(Of Integer)(LiveGroup, &H2B4)
    Private ReadOnly oTAS As New Offset(Of Integer)(LiveGroup, &H2B8)
    Private ReadOnly oIAS As New Offset(Of Integer)(LiveGroup, &H2BC)
    Private ReadOnly oVerticalSpeed As New Offset(Of Integer)(LiveGroup, &H2C8)
    Private ReadOnly oGroundAltitude As New Offset(Of Integer)(LiveGroup, &H20)
    Private ReadOnly oKohlsman As New Offset(Of UShort)(LiveGroup, &H330)
    Private ReadOnly oOnGround As New Offset(Of Short)(LiveGroup, &H366)
    ''' <summary>
    ''' The raw 64-bit latitude and longitude are compared with mLastLat/mLastLon on every tick to
    ''' detect movement. They are scaled to degrees only in Location.
    ''' </summary>
    Private ReadOnly oLatitude As New Offset(Of Long)(LiveGroup, &H560)
    Private ReadOnly oLongitude As New Offset(Of Long)(LiveGroup, &H568)
    Private ReadOnly oAltitude As New Offset(Of Long)(LiveGroup, &H570)
    Private ReadOnly oBank As New Offset(Of Integer)(LiveGroup, &H57C)
    Private ReadOnly oHeading As New Offset(Of UInteger)(LiveGroup, &H580)
    Private ReadOnly oWindSpeed As New Offset(Of UShort)(LiveGroup, &HE90)
    Private ReadOnly oWindDirection As New Offset(Of UShort)(LiveGroup, &HE92)
    Private ReadOnly oIndicatedAltitude As New Offset(Of Integer)(LiveGroup, &H3324)
    Private ReadOnly oRadioAltitude As New Offset(Of Integer)(LiveGroup, &H31E4)
    ''' <summary>
    ''' This value is in radians; TrueTrack converts it to degrees.
    ''' </summary>
    Private ReadOnly oTrack As New Offset(Of Double)(LiveGroup, &H6040)
    Private ReadOnly oUnits As New Offset(Of Short)(LiveGroup, &HC18)

    ''' <summary>
    ''' The static group is re-read only by UpdateStaticInfo and after a tail-number write, never by
    ''' the timer. These values are as fresh as the last of those calls.
    ''' </summary>
    Private ReadOnly oFSVersion As New Offset(Of UShort)(StaticGroup, &H3308)
    ''' <summary>
    ''' The string offsets carry a fixed length. TailNumber and AircraftType trim what they read.
    ''' </summary>
    Private ReadOnly oTitle As New Offset(Of String)(StaticGroup, &H3D00, 256)
    Private ReadOnly oATCId As New Offset(Of String)(StaticGroup, &H313C, 12)
    Private ReadOnly oATCType As New Offset(Of String)(StaticGroup, &H3160, 24)
    Private ReadOnly oATCModel As New Offset(Of String)(StaticGroup, &H3500, 24)
    Private ReadOnly oEngineType As New Offset(Of Byte)(StaticGroup, &H609)
    Private ReadOnly oGearType As New Offset(Of Byte)(StaticGroup, &H60C)
    Private ReadOnly oWeight As New Offset(Of Double)(StaticGroup, &H30C0)

    Private ReadOnly wPause As New Offset(Of Short)(WriteGroup, &H262)
    ''' <summary>
    ''' wKohlsman and wATCId share addresses with oKohlsman and oATCId. After each write, the group
    ''' that holds the matching read offset is processed again, so the read side shows the new
    ''' setting.
    ''' </summary>
    Private ReadOnly wKohlsman As New Offset(Of UShort)(WriteGroup, &H330)
    Private ReadOnly wATCId As New Offset(Of String)(WriteGroup, &H313C, 12)
#End Region

    ''' <summary>
    ''' Declared WithEvents so that Handles mTimer.Tick binds mTimer_Tick. Init creates it once and
    ''' restarts it on later calls.
    ''' </summary>
    Private WithEvents mTimer As Timer
    ''' <summary>
    ''' Counts only ticks that got past a successful read. RefreshAITraffic runs on even counts,
    ''' which is every second tick, about once a second at 500 ms.
    ''' </summary>
    Private mHalfTicks As Integer
    ''' <summary>
    ''' Starts at -1 so it cannot equal any byte second. Init overwrites it with the current second,
    ''' so the first tick fires only if the second has moved since Init.
    ''' </summary>
    Private mLastSecond As Integer = -1
    ''' <summary>
    ''' Init seeds this from the current pause state. A simulator that is already paused at Init
    ''' therefore causes no change notification on the first tick.
    ''' </summary>
    Private mLastPaused As Boolean
    ''' <summary>
    ''' Both start at 0. The first tick therefore calls OnPositionChanged unless the raw position is
    ''' exactly 0/0.
    ''' </summary>
    Private mLastLat As Long
    Private mLastLon As Long

    ''' <summary>
    ''' Builds every key and joystick object up front. The Init and Deactivate methods, including
    ''' those ShutDown calls, can then add and remove handlers without null checks, even before Init
    ''' has run.
    ''' </summary>
    Public Sub New()
        mPTTKey = New simKeyPress
        mSayItKey = New simHotKey
        mPlayChatterKey = New simHotKey
        mSpchAsstKey = New simHotKey
        mXPDRKey = New simHotKey
        mJoystick = New simJoystick
    End Sub

#Region "Connection"
    Public ReadOnly Property FSUIPCIsOpen As Boolean
        Get
            ' Reads the library's own open state, independent of mConnected.
            Return FSUIPCConnection.IsOpen
        End Get
    End Property

    ''' <summary>True while FSUIPC is open and the last read succeeded; set False when the
    ''' session is torn down.</summary>
    Public Overrides Property IsConnected As Boolean
        Get
            ' Both must hold, so a closed connection reads False even while mConnected is still
            ' True.
            Return mConnected AndAlso FSUIPCConnection.IsOpen
        End Get
        Set(value As Boolean)
            ' Assigning True while FSUIPC is closed stores False, so callers cannot mark the link
            ' connected without an open connection.
            mConnected = value AndAlso FSUIPCConnection.IsOpen
        End Set
    End Property
    ''' <summary>
    ''' Written by Init, by each tick (True on a good read, False on a failed one) and by ShutDown.
    ''' </summary>
    Private mConnected As Boolean

    ''' <summary>
    ''' Opens FSUIPC (a failure leaves FSUIPCIsOpen False), reads everything once, joins the hotkeys
    ''' and joystick and starts the half-second timer.
    ''' </summary>
    Public Sub Init()
        ' Open is called only when the connection is not open yet, so a repeated Init reuses a
        ' live connection and re-reads and re-registers everything.
        Try
            If Not FSUIPCConnection.IsOpen Then FSUIPCConnection.Open()
        Catch ex As Exception
            Trace.WriteLine("FSUIPC open failed: " & ex.Message)
            mConnected = False
            ' Returning here skips the reads, the key registration and the timer. No tick runs,
            ' and Init can simply be called again.
            Return
        End Try
        ' ReadLive below is not inside a Try. A failed first read therefore propagates to the
        ' caller after both connected flags are set, with the timer not started.
        SIMWeather.IsConnectedToSim = True
        mConnected = True
        UpdateStaticInfo()
        ReadLive()
        ' Seed the change trackers from the values just read so the first tick compares against
        ' real state.
        mLastPaused = Paused
        mLastSecond = oSecond.Value

        ' Each parameterless Init*Key checks its enabled global, registering the key when it is on
        ' and deactivating it when it is off.
        InitPTTKey()
        InitSayItKey()
        InitPlayChatterKey()
        InitSpchAsstKey()
        InitXPDRKey()
        InitJoyStick()

        ' The timer is created only on the first Init; every Init starts it.
        If mTimer Is Nothing Then mTimer = New Timer With {.Interval = 500}
        mTimer.Start()
    End Sub

    ''' <summary>Stops the timer, frees the keys and closes FSUIPC.</summary>
    Public Sub ShutDown()
        ' Stop the timer first so no tick reads from a connection that is about to close.
        If mTimer IsNot Nothing Then mTimer.Stop()
        DeactivatePTTKey()
        DeactivateSayItKey()
        DeactivatePlayChatterKey()
        DeactivateSpchAsstKey()
        DeactivateXPDRKey()
        ' Only the joystick's polling timer is stopped here; its handlers stay attached.
        ' InitJoyStick removes them before adding, so a later Init does not double them.
        If mJoystick IsNot Nothing AndAlso mJoystick.aTimer IsNot Nothing Then mJoystick.aTimer.Stop()
        ' The flags are cleared before Close, so the link reports disconnected even if Close
        ' throws.
        mConnected = False
        SIMWeather.IsConnectedToSim = False
        ' Close errors are logged and swallowed, so ShutDown itself does not throw from here.
        Try
            FSUIPCConnection.Close()
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>Reads what does not change during a flight: simulator, aircraft title, type, tail
    ''' number, engine, gear, weight.</summary>
    Public Sub UpdateStaticInfo()
        ' With no open connection, nothing is read and gSimVersion keeps its previous value.
        If Not FSUIPCConnection.IsOpen Then Exit Sub
        Try
            ' If this read fails, the catch leaves gSimVersion and the static offsets as they
            ' were.
            FSUIPCConnection.Process(StaticGroup)
            gSimVersion = SimVersion
        Catch ex As Exception
            Trace.WriteLine("UpdateStaticInfo: " & ex.Message)
        End Try
    End Sub

    Private Sub ReadLive()
        ' Any failure propagates. The timer and WriteNow catch it and each treat it in their own
        ' way.
        FSUIPCConnection.Process(LiveGroup)
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        ' While FSUIPC is closed the tick does nothing at all, and IsConnected already reads False
        ' through its getter.
        If Not FSUIPCConnection.IsOpen Then Exit Sub
        Try
            ReadLive()
            mConnected = True
        Catch ex As Exception
            ' The simulator went away.
            Trace.WriteLine("FSUIPC read failed: " & ex.Message)
            ' The early Exit skips every event for this tick. Unless gDisableAutoDisconnect is
            ' set, the timer stops and gOnSimDisconnected runs once. With it set, the timer keeps
            ' ticking and a later good read sets mConnected back to True.
            mConnected = False
            If Not gDisableAutoDisconnect Then
                mTimer.Stop()
                gOnSimDisconnected()
            End If
            Exit Sub
        End Try

        ' The tracker is updated before notifying, so gOnSimPausedChanged and then PropertyChanged
        ' each see the new value once per transition.
        If Paused <> mLastPaused Then
            mLastPaused = Paused
            gOnSimPausedChanged(mLastPaused)
            OnPropertyChanged(NameOf(Paused))
        End If

        ' Compares raw values, so any change in either coordinate counts, however small. gAcft may
        ' be Nothing, in which case the change is recorded but not reported.
        If oLatitude.Value <> mLastLat OrElse oLongitude.Value <> mLastLon Then
            mLastLat = oLatitude.Value
            mLastLon = oLongitude.Value
            If gAcft IsNot Nothing Then gAcft.OnPositionChanged()
        End If

        RaiseEvent HalfSecondTimerFired()

        ' At 500 ms the clock is sampled about twice per second. For seconds read as 10, 10, 11,
        ' the call happens on the third tick. mLastSecond updates even while paused, so unpausing
        ' causes no burst. Several seconds passing between two ticks still give one call.
        If oSecond.Value <> mLastSecond Then
            mLastSecond = oSecond.Value
            If Not Paused Then gOnSimSecondTimerFired()
        End If

        ' With MonitorAITraffic on, RefreshAITraffic runs on counts 2, 4, 6 and so on.
        mHalfTicks += 1
        If MonitorAITraffic AndAlso mHalfTicks Mod 2 = 0 Then RefreshAITraffic()
    End Sub

    ''' <summary>
    ''' Processes the write group and then re-reads the live group, so oKohlsman reflects the new
    ''' setting straight away. Failures are logged, not rethrown, so the caller's PropertyChanged
    ''' still fires.
    ''' </summary>
    Private Sub WriteNow()
        Try
            FSUIPCConnection.Process(WriteGroup)
            ReadLive()
        Catch ex As Exception
            Trace.WriteLine("FSUIPC write failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Public, so other code can raise change notifications through this object.
    ''' </summary>
    Public Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub
#End Region

#Region "Simulator state"
    ''' <summary>Simulator name from FSUIPC's version code: "XP", "MSFS20", "FSX", "P3D".</summary>
    Public ReadOnly Property SimVersion As String
        Get
            ' 8 maps to FSX, 13 or 14 to MSFS2020, and 0 (as before any static read) to an empty
            ' name. Any other code, for example 12, falls to P3D.
            Select Case oFSVersion.Value
                Case 8 : Return P2ASimVersions.FSX
                Case 13, 14 : Return P2ASimVersions.MSFS2020
                Case 0 : Return ""
                Case Else : Return P2ASimVersions.P3D
            End Select
        End Get
    End Property

    Public ReadOnly Property Paused As Boolean
        Get
            ' Any nonzero value counts as paused.
            Return oPaused.Value <> 0
        End Get
    End Property

    ''' <summary>ATC paused by the pilot (the simulator keeps running).</summary>
    Public Property UserPaused As Boolean
        Get
            Return mUserPaused
        End Get
        Set(value As Boolean)
            ' Notifies only on a real change, so setting the same value twice raises nothing.
            If mUserPaused <> value Then
                mUserPaused = value
                OnPropertyChanged(NameOf(UserPaused))
            End If
        End Set
    End Property
    Private mUserPaused As Boolean

    ''' <summary>Refresh the AI traffic lists (and raise their events) once a second while connected.</summary>
    Public Property MonitorAITraffic As Boolean = True

    ''' <summary>The pilot chose to ignore the transponder (ATC does not ask to squawk).</summary>
    Public Property bIgnoreTransponderSetting As Boolean
        Get
            Return mIgnoreXpdr
        End Get
        Set(value As Boolean)
            ' Unlike UserPaused, this notifies on every assignment, even when the value is
            ' unchanged.
            mIgnoreXpdr = value
            OnPropertyChanged(NameOf(bIgnoreTransponderSetting))
        End Set
    End Property
    Private mIgnoreXpdr As Boolean

    Public ReadOnly Property mLocalTimeHr As Integer
        Get
            ' Returned as read, with no Mod 24 applied, unlike SimTimeDate.
            Return oLocalHour.Value
        End Get
    End Property

    ''' <summary>Simulator date and time (UTC).</summary>
    Public ReadOnly Property SimTimeDate As Date
        Get
            Dim y As Integer = oYear.Value
            ' A year below 1, such as a zero before the first read, falls back to the machine's
            ' current UTC time.
            If y < 1 Then Return Date.UtcNow
            ' Builds 1 January of the simulator year at the Zulu time, then adds day-of-year minus
            ' one. Day 1 adds nothing; day 32 adds 31 days. The Max stops a day value of 0 or less
            ' from moving back into the previous year.
            Return New Date(y, 1, 1, oZuluHour.Value Mod 24, oZuluMin.Value Mod 60, oSecond.Value Mod 60, DateTimeKind.Utc).AddDays(Math.Max(0, oDayOfYear.Value - 1))
        End Get
    End Property

    ''' <summary>Zulu time as HHmm, e.g. "1430".</summary>
    Public ReadOnly Property ZuluTime As String
        Get
            ' Each part is padded to two digits, so hour 9 and minute 5 give "0905".
            Return CInt(oZuluHour.Value).ToString("00") & CInt(oZuluMin.Value).ToString("00")
        End Get
    End Property

    ''' <summary>0 US, 1 metric with feet altitudes, 2 metric.</summary>
    Public ReadOnly Property InternationalUnits As InternationalUnitValue
        Get
            ' The short is cast to the enum without a range check, so an unlisted value passes
            ' through as a bare number.
            Return CType(CInt(oUnits.Value), InternationalUnitValue)
        End Get
    End Property
#End Region

#Region "Aircraft"
    Public ReadOnly Property Location As GeoPoint
        Get
            ' Latitude is raw × 90 / (10001750 × 2^32), so a raw value of 10001750 × 2^32 gives
            ' 90°. Longitude is raw × 360 / 2^64, so a raw value of 2^62 gives 90°. Both are
            ' narrowed to Single.
            Return New GeoPoint(CSng(oLatitude.Value * 90.0 / (10001750.0 * 65536.0 * 65536.0)),
                                CSng(oLongitude.Value * 360.0 / (65536.0 * 65536.0 * 65536.0 * 65536.0)))
        End Get
    End Property

    ''' <summary>True altitude above sea level in metres.</summary>
    Public ReadOnly Property ActualAltitudeMetres As Double
        Get
            ' The raw value is metres × 2^32, so 1000 × 2^32 gives 1000 m.
            Return oAltitude.Value / (65536.0 * 65536.0)
        End Get
    End Property

    ''' <summary>The altimeter's reading: feet, or metres when the simulator shows metric altitudes.</summary>
    Public ReadOnly Property IndicatedAltitudeMetres As Double
        Get
            ' Returned unscaled, so its unit follows the simulator's altimeter display.
            Return oIndicatedAltitude.Value
        End Get
    End Property

    ''' <summary>Ground elevation under the aircraft in metres.</summary>
    Public ReadOnly Property GroundElevation As Double
        Get
            ' The raw value is metres × 256, so 25600 gives 100 m.
            Return oGroundAltitude.Value / 256.0
        End Get
    End Property

    ''' <summary>Height above ground in metres.</summary>
    Public ReadOnly Property AircraftAGLMetres As Double
        Get
            ' The raw value is metres × 65536, so 655360 gives 10 m.
            Return oRadioAltitude.Value / 65536.0
        End Get
    End Property

    Public ReadOnly Property OnGround As Boolean
        Get
            Return oOnGround.Value <> 0
        End Get
    End Property

    Public ReadOnly Property TrueHeading As Double
        Get
            ' The unsigned raw value maps 2^32 onto a full circle, so 2^30 gives 90° and every
            ' result lies in [0, 360).
            Return oHeading.Value * 360.0 / (65536.0 * 65536.0)
        End Get
    End Property

    Public ReadOnly Property TrueTrack As Double
        Get
            ' Radians to degrees: π/2 gives 90°.
            Return oTrack.Value * 180.0 / Math.PI
        End Get
    End Property

    ''' <summary>Magnetic variation in degrees, East positive (magnetic = true - MagVar).</summary>
    Public ReadOnly Property MagVar As Double
        Get
            ' The signed short maps 65536 onto 360°. Raw 1820 gives about 10.0°, and raw -1820
            ' gives about -10.0°.
            Return oMagVar.Value * 360.0 / 65536.0
        End Get
    End Property

    ''' <summary>MagVar in whole degrees (0 when the simulator gives none).</summary>
    Public ReadOnly Property SimVariation As Short
        Get
            ' Math.Round defaults to banker's rounding here, so 2.5 becomes 2 and 3.5 becomes 4.
            Return CShort(Math.Round(MagVar))
        End Get
    End Property

    ''' <summary>Bank in degrees as FSUIPC gives it (left wing down positive).</summary>
    Public ReadOnly Property BankAngle As Double
        Get
            ' Same scale as TrueHeading but signed: raw 2^28 gives 22.5°.
            Return oBank.Value * 360.0 / (65536.0 * 65536.0)
        End Get
    End Property

    Public ReadOnly Property VerticalSpeedFPM As Double
        Get
            ' The raw value is m/s × 256. Multiplying by 60 gives m/min and by 3.28084 gives
            ' ft/min, so raw 1280 gives 5 m/s, which is about 984 fpm.
            Return oVerticalSpeed.Value / 256.0 * 60.0 * 3.28084
        End Get
    End Property

    ''' <summary>Knots * 128.</summary>
    Public ReadOnly Property IndicatedAirSpeed As Integer
        Get
            ' Passed through unscaled, so 12800 means 100 knots and callers must divide by 128.
            Return oIAS.Value
        End Get
    End Property

    ''' <summary>Knots * 128.</summary>
    Public ReadOnly Property TrueAirSpeed As Integer
        Get
            Return oTAS.Value
        End Get
    End Property

    ''' <summary>Metres per second * 65536.</summary>
    Public ReadOnly Property GroundVelocity As Integer
        Get
            Return oGroundSpeed.Value
        End Get
    End Property

    ''' <summary>Altimeter (Kohlsman) setting in millibars * 16.</summary>
    Public ReadOnly Property KohlsmanMillibars As Integer
        Get
            Return oKohlsman.Value
        End Get
    End Property

    ''' <summary>Altimeter setting in inches of mercury; setting it sets the aircraft's altimeter.</summary>
    Public Property AltimeterSetting As Single
        Get
            ' Divide by 16 for millibars, then multiply by 0.02953 for inches. Raw 16208 gives
            ' 1013 mb, which rounds to 29.91 inHg.
            Return CSng(Math.Round(oKohlsman.Value / 16.0 * 0.02953, 2))
        End Get
        Set(value As Single)
            ' The inverse of the getter: 29.92 inHg gives 1013.2 mb, which becomes 16211 after
            ' scaling. CUShort throws OverflowException for a negative or oversized result, before
            ' anything is written.
            wKohlsman.Value = CUShort(Math.Round(value / 0.02953 * 16.0))
            WriteNow()
            OnPropertyChanged(NameOf(AltimeterSetting))
        End Set
    End Property

    Public ReadOnly Property AmbientWindDirectionDegrees As Integer
        Get
            ' Rounding can produce 360 (raw 65500 gives 359.8, which rounds to 360), and Mod 360
            ' folds that to 0.
            Return CInt(Math.Round(oWindDirection.Value * 360.0 / 65536.0)) Mod 360
        End Get
    End Property

    Public ReadOnly Property AmbientWindSpeedKnots As Integer
        Get
            ' Returned as read, with no scaling applied.
            Return oWindSpeed.Value
        End Get
    End Property

    Public Property TailNumber As String
        Get
            ' The If guards against Nothing before Trim, which strips the fixed-length padding.
            Return If(oATCId.Value, "").Trim()
        End Get
        Set(value As String)
            ' Nothing is written as an empty string. Processing the static group afterwards
            ' re-reads oATCId so the getter returns the new tail number. A failure is logged, and
            ' PropertyChanged is raised anyway.
            wATCId.Value = If(value, "")
            Try
                FSUIPCConnection.Process(WriteGroup)
                FSUIPCConnection.Process(StaticGroup)
            Catch ex As Exception
                Trace.WriteLine("FSUIPC write failed: " & ex.Message)
            End Try
            OnPropertyChanged(NameOf(TailNumber))
        End Set
    End Property

    ''' <summary>ATC type and model then the title, e.g. "C172 C172 Cessna Skyhawk".</summary>
    Public ReadOnly Property AircraftType As String
        Get
            ' Blank parts are dropped and the rest trimmed and joined with single spaces. If all
            ' three parts are blank, the result is an empty string.
            Return String.Join(" ", {oATCType.Value, oATCModel.Value, oTitle.Value}.Where(Function(s) Not String.IsNullOrWhiteSpace(s)).Select(Function(s) s.Trim()))
        End Get
    End Property

    Public ReadOnly Property AircraftWeightPounds As Single
        Get
            ' Narrowed from Double to Single; no unit conversion is applied.
            Return CSng(oWeight.Value)
        End Get
    End Property

    Public ReadOnly Property GearType As GearType
        Get
            ' Cast to the enum without a range check, like EngineType below.
            Return CType(CInt(oGearType.Value), GearType)
        End Get
    End Property

    Public ReadOnly Property EngineType As EngineType
        Get
            Return CType(CInt(oEngineType.Value), EngineType)
        End Get
    End Property
#End Region

#Region "Runways and flight plan"
    ''' <summary>The runway the simulator's own ATC uses at the airport for takeoff (or landing),
    ''' Nothing when it gives none.</summary>
    Public Function GetSIMActiveRunwayName(ICAO As String, Takeoff As Boolean) As String
        Dim rwys = SIMWeather.GetActiveRunways(ICAO)
        ' Slots 0–1 are read as takeoff runways and 2–3 as landing runways. A list shorter than
        ' four gives Nothing.
        If rwys.Count < 4 Then Return Nothing
        Dim pick = If(Takeoff, {rwys(0), rwys(1)}, {rwys(2), rwys(3)})
        ' Takes the first non-empty name of the pair. For {"", "27", "09", ""}, takeoff gives "27"
        ' and landing gives "09".
        Return pick.FirstOrDefault(Function(r) Not String.IsNullOrEmpty(r))
    End Function

    Public Function getArrivalRunwayNames(ICAO As String) As List(Of String)
        Dim rwys = SIMWeather.GetActiveRunways(ICAO)
        If rwys.Count < 4 Then Return New List(Of String)
        ' Keeps both non-empty landing slots in order. For {"", "27", "09", ""} the result is just
        ' "09".
        Return {rwys(2), rwys(3)}.Where(Function(r) Not String.IsNullOrEmpty(r)).ToList
    End Function

    ''' <summary>Hands the ATC-cleared flight plan file to the simulator through SimConnect.</summary>
    Public Sub ClearFlightPlan(FileName As String)
        ' A fresh SimConnect client is used per call. Close runs in Finally even if the load
        ' throws, but an exception from Open leaves before the Try.
        Dim sc As New BeatlesBlog.SimConnect.SimConnect()
        sc.Open("Pilot2ATC")
        Try
            sc.FlightPlanLoad(FileName)
        Finally
            sc.Close()
        End Try
    End Sub
#End Region

#Region "Hotkeys and joystick"
    ''' <summary>Push-to-talk needs press and release, so it polls the key (simKeyPress).</summary>
    Public mPTTKey As simKeyPress
    ''' <summary>
    ''' These are public fields built in New; the Init and Deactivate methods below attach and
    ''' detach their handlers.
    ''' </summary>
    Public mSayItKey As simHotKey
    Public mPlayChatterKey As simHotKey
    Public mSpchAsstKey As simHotKey
    Public mXPDRKey As simHotKey
    Public mJoystick As simJoystick

    ''' <summary>Keys needs focus unless gHotKeysRequireFocus is off, as in modP2AEventGlobal.</summary>
    Private Sub RegisterKey(k As simHotKey, KeyCode As Integer, KeyMod As Integer)
        ' Clearing first makes re-initialising with a new key replace the old registration. A
        ' KeyCode of 0 or less leaves the key unregistered, and Not gHotKeysRequireFocus is passed
        ' as the third argument.
        k.ClearHotKeyRegistrations()
        If KeyCode > 0 Then k.RegisterHotKey(CType(KeyCode, Keys), CType(KeyMod, ModifierKeys), Not gHotKeysRequireFocus)
    End Sub

    Public Sub InitPTTKey(KeyCode As Integer, KeyMod As Integer)
        ' In VB, RemoveHandler on a handler that is not attached does nothing. Removing before
        ' adding leaves exactly one handler, however many times Init runs.
        RemoveHandler mPTTKey.KeyPressed, AddressOf OnPTTKeyPressed
        RemoveHandler mPTTKey.KeyReleased, AddressOf OnPTTKeyReleased
        AddHandler mPTTKey.KeyPressed, AddressOf OnPTTKeyPressed
        AddHandler mPTTKey.KeyReleased, AddressOf OnPTTKeyReleased
        mPTTKey.Init(KeyCode, KeyMod)
    End Sub
    Public Sub InitPTTKey()
        ' The enabled flag decides whether the key is registered or deactivated.
        If gPTTHotKeyEnabled Then InitPTTKey(gPTTKeyCode, gPTTKeyMod) Else DeactivatePTTKey()
    End Sub
    Public Sub DeactivatePTTKey()
        RemoveHandler mPTTKey.KeyPressed, AddressOf OnPTTKeyPressed
        RemoveHandler mPTTKey.KeyReleased, AddressOf OnPTTKeyReleased
        mPTTKey.Init(0, 0)
    End Sub

    Public Sub InitSayItKey(KeyCode As Integer, KeyMod As Integer)
        RemoveHandler mSayItKey.KeyPressed, AddressOf OnSayItKeyPressed
        AddHandler mSayItKey.KeyPressed, AddressOf OnSayItKeyPressed
        RegisterKey(mSayItKey, KeyCode, KeyMod)
    End Sub
    Public Sub InitSayItKey()
        If gSayItHotKeyEnabled Then InitSayItKey(gSayItKeyCode, gSayItKeyMod) Else DeactivateSayItKey()
    End Sub
    Public Sub DeactivateSayItKey()
        RemoveHandler mSayItKey.KeyPressed, AddressOf OnSayItKeyPressed
        mSayItKey.ClearHotKeyRegistrations()
    End Sub

    Public Sub InitPlayChatterKey(KeyCode As Integer, KeyMod As Integer)
        RemoveHandler mPlayChatterKey.KeyPressed, AddressOf OnPlayChatterKeyPressed
        AddHandler mPlayChatterKey.KeyPressed, AddressOf OnPlayChatterKeyPressed
        RegisterKey(mPlayChatterKey, KeyCode, KeyMod)
    End Sub
    Public Sub InitPlayChatterKey()
        If gPlayChatterHotKeyEnabled Then InitPlayChatterKey(gPlayChatterKeyCode, gPlayChatterKeyMod) Else DeactivatePlayChatterKey()
    End Sub
    Public Sub DeactivatePlayChatterKey()
        RemoveHandler mPlayChatterKey.KeyPressed, AddressOf OnPlayChatterKeyPressed
        mPlayChatterKey.ClearHotKeyRegistrations()
    End Sub

    Public Sub InitSpchAsstKey(KeyCode As Integer, KeyMod As Integer)
        RemoveHandler mSpchAsstKey.KeyPressed, AddressOf OnSpchAsstKeyPressed
        AddHandler mSpchAsstKey.KeyPressed, AddressOf OnSpchAsstKeyPressed
        RegisterKey(mSpchAsstKey, KeyCode, KeyMod)
    End Sub
    Public Sub InitSpchAsstKey()
        If gSpchAsstHotKeyEnabled Then InitSpchAsstKey(gSpchAsstKeyCode, gSpchAsstKeyMod) Else DeactivateSpchAsstKey()
    End Sub
    Public Sub DeactivateSpchAsstKey()
        RemoveHandler mSpchAsstKey.KeyPressed, AddressOf OnSpchAsstKeyPressed
        mSpchAsstKey.ClearHotKeyRegistrations()
    End Sub

    Public Sub InitXPDRKey(KeyCode As Integer, KeyMod As Integer)
        RemoveHandler mXPDRKey.KeyPressed, AddressOf OnXPDRKeyPressed
        AddHandler mXPDRKey.KeyPressed, AddressOf OnXPDRKeyPressed
        RegisterKey(mXPDRKey, KeyCode, KeyMod)
    End Sub
    Public Sub InitXPDRKey()
        If gXPDRHotKeyEnabled Then InitXPDRKey(gXPDRKeyCode, gXPDRKeyMod) Else DeactivateXPDRKey()
    End Sub
    Public Sub DeactivateXPDRKey()
        RemoveHandler mXPDRKey.KeyPressed, AddressOf OnXPDRKeyPressed
        mXPDRKey.ClearHotKeyRegistrations()
    End Sub

    ''' <summary>The speech-output key lives in modP2AEventGlobal; these switch it from gSim.</summary>
    Public Sub InitSpeechOutputKey()
        modP2AEventGlobal.InitSpeechOutputKey()
    End Sub
    Public Sub DeactivateSpeechOutputKey()
        ' Clears the speech-output key's registration directly, while InitSpeechOutputKey goes
        ' through the module routine.
        mSpeechOutputKey.ClearHotKeyRegistrations()
    End Sub

    ''' <summary>Picks the joystick that carries the PTT button (else the first one with any button
    ''' the pilot assigned) and listens to its buttons.</summary>
    Public Sub InitJoyStick()
        ' Handlers are attached before the device check, so they stay in place even when no device
        ' is present.
        RemoveHandler mJoystick.ButtonPressed, AddressOf OnJoystickButtonPressed
        RemoveHandler mJoystick.ButtonReleased, AddressOf OnJoystickButtonReleased
        AddHandler mJoystick.ButtonPressed, AddressOf OnJoystickButtonPressed
        AddHandler mJoystick.ButtonReleased, AddressOf OnJoystickButtonReleased
        If mJoystick.Devices.Count = 0 Then Exit Sub
        ' Names are tried in the order PTT, Say It, transponder, mini, and the first configured
        ' name that matches an instance becomes active. If none matches, ActiveDeviceName is left
        ' as it was.
        For Each name In {gPTTJoyName, gSayItJoyName, gXPDRJoyName, gMiniJoyName}
            If Not String.IsNullOrEmpty(name) AndAlso mJoystick.Devices.Exists(Function(d) d.InstanceName = name) Then
                mJoystick.ActiveDeviceName = name
                Exit Sub
            End If
        Next
    End Sub

    Private Sub OnJoystickButtonPressed(sender As Object, e As JoystickButtonPressedEventArgs)
        ' If no joystick is attached to the event, the name is an empty string. The four checks
        ' below are independent, so a button assigned to two functions fires both.
        Dim name As String = If(e.Joystick IsNot Nothing, e.Joystick.Information.InstanceName, "")
        If gPTTJoystickBtnEnabled AndAlso name = gPTTJoyName AndAlso e.ButtonNumber = gPTTBtnNum Then RaiseEvent PTTButtonPressed(Me, EventArgs.Empty)
        If gSayItJoystickBtnEnabled AndAlso name = gSayItJoyName AndAlso e.ButtonNumber = gSayItBtnNum Then RaiseEvent SayItButtonPressed(Me, EventArgs.Empty)
        ' The transponder button raises no event. It calls TransponderIdent directly, and only
        ' when gRadioStack exists.
        If gXPDRJoystickBtnEnabled AndAlso name = gXPDRJoyName AndAlso e.ButtonNumber = gXPDRBtnNum AndAlso gRadioStack IsNot Nothing Then gRadioStack.TransponderIdent()
        If gMiniJoystickBtnEnabled AndAlso name = gMiniJoyName AndAlso e.ButtonNumber = gMiniBtnNum Then RaiseEvent MiniButtonPressed(Me, EventArgs.Empty)
    End Sub

    Private Sub OnJoystickButtonReleased(sender As Object, e As JoystickButtonPressedEventArgs)
        Dim name As String = If(e.Joystick IsNot Nothing, e.Joystick.Information.InstanceName, "")
        ' PTT is the only button whose release is reported.
        If gPTTJoystickBtnEnabled AndAlso name = gPTTJoyName AndAlso e.ButtonNumber = gPTTBtnNum Then RaiseEvent PTTButtonReleased(Me, EventArgs.Empty)
    End Sub

    Private Sub OnPTTKeyPressed(sender As Object, e As EventArgs)
        ' The enabled flag is checked again when the key fires. Turning a flag off blocks the
        ' event even while the key is still registered.
        If gPTTHotKeyEnabled Then RaiseEvent PTTButtonPressed(Me, e)
    End Sub
    Private Sub OnPTTKeyReleased(sender As Object, e As EventArgs)
        If gPTTHotKeyEnabled Then RaiseEvent PTTButtonReleased(Me, e)
    End Sub
    Private Sub OnSayItKeyPressed(sender As Object, e As EventArgs)
        If gSayItHotKeyEnabled Then RaiseEvent SayItButtonPressed(Me, e)
    End Sub
    Private Sub OnPlayChatterKeyPressed(sender As Object, e As EventArgs)
        If gPlayChatterHotKeyEnabled Then RaiseEvent PlayChatterHotKeyPressed(Me, e)
    End Sub
    Private Sub OnSpchAsstKeyPressed(sender As Object, e As EventArgs)
        If gSpchAsstHotKeyEnabled Then RaiseEvent SpchAsstKeyPressed(Me, e)
    End Sub
    Private Sub OnXPDRKeyPressed(sender As Object, e As EventArgs)
        ' Like the joystick path, the transponder key calls TransponderIdent directly, and only
        ' when gRadioStack exists.
        If gXPDRHotKeyEnabled AndAlso gRadioStack IsNot Nothing Then gRadioStack.TransponderIdent()
    End Sub
#End Region

End Class
