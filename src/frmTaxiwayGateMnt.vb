Imports P2ACore
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.WindowsForms.ToolTips
Imports System.IO
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Speech
Imports Equin.ApplicationFramework
Imports System.Math
Imports System.Data.Entity


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn

    'declare other globals.
    Private _NewTimage As Drawing.Bitmap 'displayed in listview for newly added taxiways.
    ''' <summary>
    ''' Bitmap holds a GDI+ handle. It should be disposed when it is replaced or when the form
    ''' closes, not left for the finalizer.
    ''' </summary>
    Private _NodeTimage As Drawing.Bitmap 'displayed in listview for existing taxiways without endpoint at an intersection.
    Private _ModifiedTimage As Drawing.Bitmap 'displayed in listview for modified taxiways.
    ''' <summary>
    ''' Markers and routes drawn on the map belong to an overlay. An overlay shows only after it is
    ''' added to the map control's Overlays collection.
    ''' </summary>
    Private _IntersectionOverlay As GMapOverlay 'overlay for intersections on the airport.
    Private _RunwayPathOverlay As GMapOverlay 'overlay for runways at the airport.
    Private _TaxiwayPathOverlay As GMapOverlay 'overlay for taxiways at the airport
    Private _GateOverlay As GMapOverlay 'overlay for gates at the airport
    Private _TaxiwaySEOverlay As GMapOverlay 'overlay for start and endpoint on a taxiway segment
    Private _RteMarkerOverlay As GMapOverlay 'overlay for route markers
    Private _ParkingPosOverlay As GMapOverlay 'overlay for parking positions.
    Private _AircraftMarker As GMapMarkerX
    Private _AircraftPosition As GeoPoint
    Private _intCounter As Integer
    Private _boolShowTaxiways As Boolean
    Private _boolShowGates As Boolean
    Private _boolShowRunwayNames As Boolean
    Private _boolAircraftMoving As Boolean
    ''' <summary>
    ''' System.Random is not thread-safe. Concurrent calls to Next on one instance can corrupt its
    ''' state, after which it may keep returning 0.
    ''' </summary>
    Private _Random As System.Random
    ''' <summary>
    ''' Friend makes this context reachable from any class in the assembly, so every caller shares
    ''' its change tracker. A DbContext instance must not be used from two threads at once. Keep all
    ''' work on it on one thread at a time, or give the other thread its own context.
    ''' </summary>
    Friend _db As P2ADataModelContainer
    ''' <summary>
    ''' This is a second context, separate from _db. An Entity Framework entity can be tracked by
    ''' only one context at a time. An entity loaded through one of them must be detached before it
    ''' is attached to the other, or the attach throws.
    ''' </summary>
    Private _dbImport As P2ADataModelContainer
    ''' <summary>
    ''' Post and Send on this context run the delegate on the UI thread. That is the only safe way
    ''' to touch the form's controls from a worker thread.
    ''' </summary>
    Private _SyncContext As System.Windows.Forms.WindowsFormsSynchronizationContext
    Private _CurrentAirport As Airport
    Private _boolAirlinesChanged As Boolean
    Private _boolCtlrsChanged As Boolean
    ''' <summary>
    ''' The view wraps a source list and filters or sorts what it shows. Items hidden by a filter
    ''' stay in the source list.
    ''' </summary>
    Private _blvAirlines As BindingListView(Of Airline)
    Private _boolOnTop As Boolean
    ''' <summary>
    ''' An array's length is fixed once created. Any index into it must stay between 0 and Length
    ''' minus 1.
    ''' </summary>
    Private _TaxiwayColors As System.Drawing.Color()
    Private _boolMouseDown As Boolean
    ''' <summary>
    ''' PointLatLng is a structure, so this starts at 0,0 rather than Nothing. Since 0,0 is a valid
    ''' coordinate, the default cannot by itself mean "no mouse-down yet".
    ''' </summary>
    Private _MouseDownPosition As PointLatLng
    Private _CurrentMarker As GMapMarker
    Private _DelTaxiwayPathSeg_Selected As GMapRoute 'deleted taxiway path segment currently selected.
    ''' <summary>
    ''' GPoint is a structure holding pixel coordinates, and it also defaults to 0,0 rather than
    ''' Nothing.
    ''' </summary>
    Private _MouseDownPoint As GPoint
    ''' <summary>
    ''' All mode flags start False. Nothing in their types stops two of them from being True at
    ''' once.
    ''' </summary>
    Private _BlnDelTaxiwayPath As Boolean 'if true, then we are making a taxiway path selection
    Private _boolDraggingMarker As Boolean
    Private _boolAddingTaxiPath As Boolean
    Private _boolAddingGate As Boolean
    Private _CurrentRote As GMapRoute 'the current underlying taxiway route
    Private _CurrentTaxiwayPath As TaxiPath
    Private _nearestTaxiPt As TaxiPoint
    Private _CurrentTaxiwayPathSeg As TaxiPath
    ''' <summary>
    ''' These lists start as Nothing until assigned. Code that reads them before the first
    ''' assignment gets a NullReferenceException rather than an empty list.
    ''' </summary>
    Private _CurrentTaxiwayPoints As List(Of TaxiPoint)
    Private _CurrentTaxiwayPaths As List(Of TaxiPath)
    Private _SelectedGate As Gate
    Private _cGate As ATCController 'used to hold the class that has the search algorithm
    Private _currentRectText As GMapTextRectangle
    ''' <summary>
    ''' This starts as Nothing until assigned, the same as the taxiway lists.
    ''' </summary>
    Private _currentGates As List(Of Gate) 'holds all of the gates that are currently loaded.
    Private _CurrentGateMarker As GMapMarkerText
    Private _RunwayAssignedToAircraft As Runway
    Private _AircraftGatePosition As GeoPoint
    Private _CurrentAirportName As String
    Private _CurrentSelectedGate As Gate
    Private _currentTaxiwayName As String
    Private _DestGateId As String
    Private _currentTaxiPathName As String
    Private _currentTaxiPathType As String
    Private _currentSurfaceType As String
    ''' <summary>
    ''' VB checks integer arithmetic by default. Incrementing one of these past 2,147,483,647 throws
    ''' OverflowException instead of wrapping to a negative number.
    ''' </summary>
    Private _CounterTaxiwayPaths As Integer
    Private _CounterTaxiPoints As Integer
    Private _CounterRunways As Integer
    Private _CounterGates As Integer
    Private _CounterGateAirlines As Integer
    Private _CounterGateTypes As Integer
    Private _CounterGateNames As Integer
    Private _CounterCenters As Integer
    ''' <summary>
    ''' List(Of T) is not thread-safe. Reading it while another thread adds or removes items can
    ''' throw or give inconsistent results.
    ''' </summary>
    Private _AllAirports As List(Of Airport)
    Private _boolShowAllAirlines As Boolean
    Private _ParkingAreaTypes As List(Of ParkingAreaType)
    Private _RegKeyAppLocation As String
    Private _boolInitializing As Boolean
    ''' <summary>
    ''' These are plain object references, usable as SyncLock targets. SyncLock on Nothing throws,
    ''' so each field must be assigned before its first lock. Reassigning one while a thread holds
    ''' it lets a second thread lock a different object and enter together.
    ''' </summary>
    Private _SyncObject As Object
    Private _currentProgramFilesx86Folder As String
    Private _SyncObjectGates As Object
    Private _SyncObjectTaxiways As Object
    Private _SyncObjectRunways As Object

End Class
