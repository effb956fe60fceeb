' Adds identity, derived values and lazy setup to an Airport that exists either as a base-database
' entity (baseDBContext True) or as a working copy that borrows taxi, runway, fuel and helipad
' data from its base counterpart. Equality and hashing rest only on ICAO_Code. Init loads the base
' airport once through FlightData.DB_Base, merges runway flags, guarantees a taxi point and
' subscribes to weather changes. InitCtlrs chooses the controller list and collapses controllers
' that share a frequency.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity
Partial Public Class Airport

    Public Event PropertyChanged As PropertyChangedEventHandler
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is Airport Then
            ' obj is typed Object, so ICAO_Code is read late-bound here; two airports are equal
            ' exactly when their codes match, whichever context they came from.
            Return ICAO_Code = obj.ICAO_Code
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Weights each character code by its 1-based position, e.g. "ABCD" gives 65*1 + 66*2 + 67*3 +
    ''' 68*4 = 670; equal codes always give equal hashes, as Equals requires.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Dim sum As Integer
        For i = 0 To ICAO_Code.Length - 1
            sum += Asc(ICAO_Code(i)) * (i + 1)
        Next
        Return sum
    End Function

    Public ReadOnly Property TransitionFlightLevelAltitude As Integer
        Get
            If TransitionAltitude IsNot Nothing AndAlso TransitionAltitude > 0 Then
                ' Geo.GetTransitionLevel's result is scaled by 100 into feet; a result of zero or
                ' less falls through to the defaults below.
                Dim tl As Integer = Geo.GetTransitionLevel(TransitionAltitude.Value, CurrentAltimeter) * 100
                If tl > 0 Then Return tl
                ' Defaults: a code starting with K, C or P gets 18000, another four-character code
                ' gets 5000, anything else 18000.
                If {"K", "C", "P"}.Contains(ICAO_Code.First) Then Return 18000
                If ICAO_Code.Length = 4 Then
                    Return 5000
                Else
                    Return 18000
                End If
            Else
                If {"K", "C", "P"}.Contains(ICAO_Code.First) Then Return 18000
                If ICAO_Code.Length = 4 Then
                    Return 5000
                Else
                    Return 18000
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cache for BaseApt; Init also fills it with the airport it loads, or Nothing when none is
    ''' found.
    ''' </summary>
    Dim _BaseApt As Airport
    Public ReadOnly Property BaseApt As Airport
        Get
            ' A base-context airport is its own base; otherwise the lookup goes through
            ' FlightData.GetBaseAirport and is cached, so it runs again only while the result is
            ' Nothing.
            If _BaseApt Is Nothing Then
                If baseDBContext Then
                    _BaseApt = Me
                Else
                    _BaseApt = FlightData.GetBaseAirport(ICAO_Code)
                End If
            End If
            Return _BaseApt
        End Get
    End Property
    Default Public ReadOnly Property DistanceTo(Pos As GeoPoint) As Single
        Get
            ' Any missing latitude or longitude on either side yields Single.MaxValue, so
            ' WithinRange is False for every range below that value.
            If Position IsNot Nothing AndAlso Position.Latitude IsNot Nothing AndAlso Position.Longitude IsNot Nothing AndAlso Pos IsNot Nothing AndAlso Pos.Latitude IsNot Nothing AndAlso Pos.Longitude IsNot Nothing Then
                Return Geo.GetDistanceNM(Position, Pos)
            Else
                Return Single.MaxValue
            End If
        End Get
    End Property
    Public ReadOnly Property Identifier As String
        Get
            Return ICAO_Code
        End Get
    End Property
    Public ReadOnly Property WithinRange(pos As GeoPoint, Range As Single) As Boolean
        Get
            Return DistanceTo(pos) <= Range
        End Get
    End Property
    Public Function GetDistanceInNM(Pos As GeoPoint) As Double
        Return Geo.GetDistanceNM(Pos, Position)
    End Function
    Public ReadOnly Property ElevationFt As Single
        Get
            If baseDBContext Then
                ' Base-context elevations are held in metres and the others in feet: a base value
                ' of 100 becomes Round(328.084) = 328 ft, and ElevationMtrs applies the inverse to
                ' non-base values.
                Return Math.Round(Elevation.Value * 3.28084, 0)
            Else
                Return Elevation
            End If
        End Get
    End Property
    Public ReadOnly Property ElevationMtrs As Single
        Get
            If baseDBContext = False Then
                Return Math.Round(Elevation.Value / 3.28084, 0)
            Else
                Return Elevation
            End If
        End Get
    End Property
    Public Sub ClearSetupOperations()
        AirportIFRArrivalOperationsSetupComplete = False
        AirportIFRDepartureOperationsSetupComplete = False
        AirportVFRArrivalOperationsSetupComplete = False
        AirportVFRDepartureOperationsSetupComplete = False
    End Sub
    ''' <summary>
    ''' Reading BaseApt here can itself trigger the base-airport lookup; Init runs only if that
    ''' still finds nothing.
    ''' </summary>
    Public ReadOnly Property PreferredNoWindRunways As List(Of Runway)
        Get
            If baseDBContext = False AndAlso BaseApt Is Nothing Then
                Init()
            End If
            Dim prefRwys = From rw In Runways Where rw.PreferredRunwayNoWind = True
            Return prefRwys.Select(Function(rw) rw).ToList
        End Get
    End Property

    Dim _LandRunways As List(Of Runway)
    Public ReadOnly Property LandRunways As List(Of Runway)
        Get
            ' Filled on first read and then kept, so later changes to Runways or to a runway's
            ' Landing flag do not show here, unlike LandingRunways, which filters again on every
            ' call.
            If _LandRunways Is Nothing Then
                If Runways IsNot Nothing Then
                    Dim rw = From r In Runways Where r.Landing = True
                    _LandRunways = rw.Select(Function(r) r).ToList
                Else
                    _LandRunways = New List(Of Runway)
                End If
            End If
            Return _LandRunways
        End Get
    End Property
    Public ReadOnly Property LandingRunways As List(Of Runway)
        Get
            If baseDBContext = False Then
                If BaseApt Is Nothing Then
                    Init()
                End If
            End If
            Dim prefRwys = From rw In Runways Where rw.Landing = True
            Return prefRwys.Select(Function(rw) rw).ToList
        End Get
    End Property
    ''' <summary>
    ''' Initializing blocks re-entry while setup runs; _InitComplete makes every later call return
    ''' at once.
    ''' </summary>
    Private Initializing As Boolean
    Private _InitComplete As Boolean
    Public Sub Init(Optional InitAptCtlrs As Object = True)
        If Initializing OrElse _InitComplete Then
            Exit Sub
        End If
        If InitAptCtlrs Then InitCtlrs()
        ' Checked again because Initializing is still False while InitCtlrs runs, so a nested Init
        ' reached from it would not be blocked and may already have finished.
        If _InitComplete Then Exit Sub
        Initializing = True
        If _BaseApt Is Nothing Then
            ' With no base airport cached, an instance that already holds taxi paths and taxi
            ' points is taken to be the base-database copy itself.
            If TaxiPaths.Count > 0 AndAlso TaxiPoints.Count > 0 Then
                baseDBContext = True
            End If
        End If
        If baseDBContext = False AndAlso
            (TaxiPaths.Count = 0 OrElse TaxiPoints.Count = 0) Then
            Dim apt As Airport
            Try
                ' Eager-loads every collection copied below in one query, matching on ICAO_Code.
                apt = FlightData.DB_Base.Airports.Include(Function(t) t.TaxiPaths).Include(Function(t) t.TaxiPoints).Include(Function(t) t.Runways).Include(Function(t) t.FuelPoints).Include(Function(t) t.Helipads).Include(Function(t) t.ATCControllers).Where(Function(ap) ap.ICAO_Code = Me.ICAO_Code).FirstOrDefault
                If apt IsNot Nothing Then
                    apt.baseDBContext = True
                    _BaseApt = apt
                    TaxiPaths = apt.TaxiPaths
                    TaxiPoints = apt.TaxiPoints
                    FuelPoints = apt.FuelPoints
                    Helipads = apt.Helipads
                    ' A copy with no runways takes the base list outright; otherwise flags are
                    ' copied onto runways matching by Designation and SurfaceType, and base
                    ' runways lacking either value are skipped.
                    If Runways.Count = 0 Then
                        Runways = apt.Runways
                    Else
                        Dim BaseRunways = (From bsRw In apt.Runways Where bsRw.Designation IsNot Nothing AndAlso bsRw.SurfaceType IsNot Nothing Select bsRw).ToList
                        For Each MyNullRunway In BaseRunways
                            Dim rw = (From rw1 In Runways Where rw1.Designation = MyNullRunway.Designation AndAlso rw1.SurfaceType = MyNullRunway.SurfaceType Select rw1).FirstOrDefault
                            If rw IsNot Nothing Then
                                rw.Landing = MyNullRunway.Landing
                                rw.Takeoff = MyNullRunway.Takeoff
                                rw.PreferredRunwayNoWind = MyNullRunway.PreferredRunwayNoWind
                                rw.UserModified = MyNullRunway.UserModified
                                rw.PatternDirection = MyNullRunway.PatternDirection
                            End If
                        Next
                    End If
                    ' Runs after the merge, so runways taken from the base list are updated too.
                    Dim SurfaceTypeUnknownRunways = From rw In Runways Where rw.SurfaceType Is Nothing
                    For Each unkRnwy In SurfaceTypeUnknownRunways
                        unkRnwy.SurfaceType = SurfaceType.Asphalt
                    Next
                End If
            Catch ex As Exception
                ' Initializing is cleared before rethrowing so a later Init call can try again;
                ' _InitComplete stays False.
                Threading.Thread.Sleep(1500)
                Initializing = False
                Throw
            End Try
            ' Nothing when no base row matched, which leaves BaseApt free to try
            ' FlightData.GetBaseAirport later.
            _BaseApt = apt
        End If
        If TaxiPoints.Count = 0 Then
            ' Guarantees at least one taxi point, placed at the airport position.
            TaxiPoints.Add(New TaxiPoint With {.Position = Position, .Name = "Default"})
        End If
        ' Removing first keeps repeated subscriptions to a single handler.
        RemoveHandler XPWeather.WeatherChanged, AddressOf WeatherChanged
        AddHandler XPWeather.WeatherChanged, AddressOf WeatherChanged
        Initializing = False
        _InitComplete = True
    End Sub

    Public Sub InitCtlrs(Optional ByVal ForceInit As Boolean = False)
        ' An airport of the base database keeps the controllers of its own context, which saves it:
        ' the lists below hold other contexts' controllers.
        If baseDBContext Then Exit Sub
        ' User-defined controllers win when any exist and only those flagged UserModifiedCtrlr are
        ' kept; otherwise the global list is filtered by ICAO.
        If _ATCControllers Is Nothing OrElse _ATCControllers.Count = 0 OrElse ForceInit Then
            Dim CtlrList = FlightData.GetUserDefinedCtlrs(ICAO_Code)
            If CtlrList.Count > 0 Then
                _ATCControllers = (From c In CtlrList Where c.UserModifiedCtrlr = True Select c).Distinct.ToList
            Else
                _ATCControllers = (From c In FlightData.ATCControllers Where c.ICAO = ICAO_Code Select c).Distinct.ToList
            End If
            ' Duplicate-frequency reconciliation happens once per instance, shared with
            ' GetResolvedControllerList through _ControllersResolved.
            If _ATCControllers.Count > 1 AndAlso _ControllersResolved = False Then
                _ATCControllers = ReconcileDuplicateCtlrs(_ATCControllers)
                _ControllersResolved = True
            ElseIf _ATCControllers.Count = 1 Then
                'Patch for old assembly airport ctlr structures that have non active ATIS at startup
                Dim ctlr = _ATCControllers.First
                Dim t = ctlr.Type
                If t = ATCControllerType.Arrival_ATIS Then ctlr.Type = ATCControllerType.Info_Twr
            End If
        End If
    End Sub
    Dim _ControllersResolved As Boolean
    Public Function GetResolvedControllerList() As List(Of ATCController)
        ' _ATCControllers must be set before this call, for example by InitCtlrs.
        If _ATCControllers.Count > 1 Then
            If _ControllersResolved = False Then
                _ControllersResolved = True
                _ATCControllers = ReconcileDuplicateCtlrs(_ATCControllers)
            End If
        End If
        Return Controllers
    End Function
    Private Function ReconcileDuplicateCtlrs(ByVal CtlrList As List(Of ATCController)) As List(Of ATCController)
        Dim tmpCtlrList As New List(Of ATCController)
        tmpCtlrList.AddRange(CtlrList)
        ' Only frequencies shared by two or more controllers form groups; each is replaced by the
        ' single controller ReconcileDuplicateCtlrFreqs returns, appended at the end. Three
        ' controllers on one frequency and one on another leave two entries, the merged one last.
        Dim groupedByFreq = tmpCtlrList.GroupBy(Function(Ctlr) Ctlr.Frequency).Where(Function(CtlrGroup) CtlrGroup.Count > 1).Select(Function(CtlrGroup) CtlrGroup).ToList
        For Each ArrOfCtlrs In groupedByFreq
            Dim MyCtlrGroup = ArrOfCtlrs.ToList
            Dim rtCtlr = ReconcileDuplicateCtlrFreqs(MyCtlrGroup)
            ' Removal keys on the returned controller's frequency, and the Add after it always
            ' runs.
            tmpCtlrList.RemoveAll(Function(c) c.Frequency = rtCtlr.Frequency)
            tmpCtlrList.Add(rtCtlr)
        Next
        Return tmpCtlrList
    End Function

    Public Sub SaveBase()
        ' The save completes before this returns; a failure is raised to the caller.
        FlightData.DB_Base.SaveChanges()
    End Sub
End Class
