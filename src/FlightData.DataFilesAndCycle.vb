Imports System.IO

''' <summary>
''' Where the navigation databases are and the names FlightData.Init fills: the current-cycle
''' lists are the ones Airports, ATCControllers and ILSs hand out.
''' </summary>
Partial Public Class FlightData

    ''' <summary>The entity model embedded in the program (P2ADataModel.csdl/.ssdl/.msl).</summary>
    Public Const DataModelName As String = "P2ADataModel"
    ''' <summary>Scenery and user data: airports, runways, taxiways, gates, controllers, airspaces.</summary>
    Public Const BaseDBName As String = "P2A2021Lib_Base"
    ''' <summary>The current AIRAC cycle: airports, controllers, navaids, airways and procedures.</summary>
    Public Const DynoDBName As String = "P2A2021Lib_Dyno"
    ''' <summary>Radius (NM) around each point of a route within which airports are listed beside the route.</summary>
    Private Const NormalAPchanges As Single = 10

    ''' <summary>The data folder (gDataDirectory, else Data beside the program).</summary>
    Public Shared ReadOnly Property DataFolder As String
        Get
            If Not String.IsNullOrEmpty(gDataDirectory) Then Return gDataDirectory
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")
        End Get
    End Property

    Public Shared ReadOnly Property BaseDBFileName As String
        Get
            Return Path.Combine(DataFolder, BaseDBName & ".mdf")
        End Get
    End Property

    Public Shared ReadOnly Property DynoDBFileName As String
        Get
            Return Path.Combine(DataFolder, DynoDBName & ".mdf")
        End Get
    End Property

    Private Shared Property AirportsCurrentCycle As List(Of Airport)
        Get
            Return _Airports
        End Get
        Set(value As List(Of Airport))
            _Airports = value
        End Set
    End Property

    Private Shared Property ATCControllersCurrentCycle As List(Of ATCController)
        Get
            Return _ATCControllers
        End Get
        Set(value As List(Of ATCController))
            _ATCControllers = value
        End Set
    End Property

    Private Shared Property AirspacesCurrentCycle As List(Of Airspace)
        Get
            Return _Airspaces
        End Get
        Set(value As List(Of Airspace))
            _Airspaces = value
        End Set
    End Property

    Private Shared ReadOnly Property ILSSummaries As List(Of ILSSum)
        Get
            If _ILSs Is Nothing Then _ILSs = New List(Of ILSSum)
            Return _ILSs
        End Get
    End Property

    ''' <summary>Gives the airports of the user-defined controllers those controllers.</summary>
    Private Shared Sub MakeUserCtrlrs()
        InitATCControllers()
    End Sub

    ''' <summary>Puts the controllers of the airport (all airports with user-defined controllers for "") in the controller list.</summary>
    Private Shared Sub MakeSOCtrlr(ICAO As String)
        AddUserDefinedCtlrs(ICAO)
    End Sub

    ''' <summary>
    ''' The current AIRAC cycle: from GlobalData.txt when it names one, else worked out from the
    ''' date (cycles run 28 days from 2 January 2020, cycle 2001; numbered YYnn within each year).
    ''' </summary>
    Private Shared Sub GetAIRACDates()
        GetGlobalAirRoutingData()
        If Not String.IsNullOrEmpty(gAIRACCycle) Then Return
        Dim epoch As New Date(2020, 1, 2)
        Dim cycleStart = epoch.AddDays(Math.Floor((Date.UtcNow.Date - epoch).TotalDays / 28) * 28)
        Dim firstOfYear = cycleStart
        Do While firstOfYear.AddDays(-28).Year = cycleStart.Year
            firstOfYear = firstOfYear.AddDays(-28)
        Loop
        Dim nn = CInt((cycleStart - firstOfYear).TotalDays / 28) + 1
        gAIRACCycle = (cycleStart.Year Mod 100).ToString("00") & nn.ToString("00")
    End Sub

    Public Shared Function GetNavFixByID(Id As Integer) As NavFix
        Return CType(GetNavFix(Id), NavFix)
    End Function

    ''' <summary>Orders the airport's controllers in the controller list by kind, then frequency; the others keep their places.</summary>
    Public Shared Sub SortCtlrs(ICAO As String)
        If _ATCControllers Is Nothing Then Exit Sub
        Dim slots = Enumerable.Range(0, _ATCControllers.Count).Where(Function(i) _ATCControllers(i).AptICAO = ICAO).ToList
        Dim sorted = slots.Select(Function(i) _ATCControllers(i)).OrderBy(Function(c) c.Category).ThenBy(Function(c) c.Freq).ToList
        For k = 0 To slots.Count - 1
            _ATCControllers(slots(k)) = sorted(k)
        Next
    End Sub

End Class
