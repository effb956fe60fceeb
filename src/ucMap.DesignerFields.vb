Imports P2A2021
Imports System.Net
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports System.Data.Entity
Imports System.Security
Imports System.IO.Compression
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucMap
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents panelTopHeader As Panel
    Friend WithEvents layoutTopPanel As TableLayoutPanel
    Friend WithEvents bsFltPlanRoute As BindingSource
    Friend WithEvents bsFlightPlan As BindingSource
    Friend WithEvents ContextMenu_GMap1 As ContextMenuStrip
    ''' <summary>
    ''' DoWork runs on a worker thread and must not touch controls. ProgressChanged and
    ''' RunWorkerCompleted are raised through the synchronization context of the thread that started
    ''' the worker.
    ''' </summary>
    Friend WithEvents bgWkrLoadForm As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgWkrDisplayAirports As System.ComponentModel.BackgroundWorker
    Friend WithEvents panelBottom As Panel
    Friend WithEvents panelRight As Panel
    Friend WithEvents panelLeft As Panel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents panelLocationInfo As Panel
    Friend WithEvents GMap1 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents btnSatMap As Button
    Friend WithEvents btnHiIFRMap As Button
    Friend WithEvents btnRlfMap As Button
    Friend WithEvents btnStrMap As Button
    Friend WithEvents btnTerMap As Button
    Friend WithEvents btnChtMap As Button
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents btnVORs As Button
    Friend WithEvents btnCenterRte As Button
    Friend WithEvents btnIntersection As Button
    Friend WithEvents btnNDBs As Button
    Friend WithEvents btnApts As Button
    Friend WithEvents btnMapMode As Btn2LineDisplay
    Friend WithEvents btnZoomIn As Button
    Friend WithEvents btnZoomOut As Button
    Friend WithEvents btnSearch As Btn2LineDisplay
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents btnInfo As Button
    Friend WithEvents btnFreq As Button
    Friend WithEvents btnRwys As Button
    Friend WithEvents btnTaxi As Button
    Friend WithEvents btnWx As Button
    Friend WithEvents btnCenterAcft As Button
    Friend WithEvents btnCenterApt As Button

    ''' <summary>
    ''' Shared, so every ucMap instance reads and writes this same value.
    ''' </summary>
    Friend Shared Sctr As Integer = 0   'Scratchpad integer holder

    Private intMaxZoom As Integer = 7
    Private bmTaxiway As Bitmap
    Private bmRunway As Bitmap
    Private bmMedBlue As Bitmap
    Private bmContour10000 As Bitmap
    Private bmBlueHiAirspace As Bitmap    'Class D airspace and other miscellaneous uncontrolled airspace

    Private bmLowAirspace As Bitmap   'Class E airspace below FL600
    Private bmOvfAirspace As Bitmap   'Class E airspace below FL600 .. above previous bitmap type
    Private bmAwyAirspace As Bitmap   'Class E airspace below FL600 .. above previous bitmap type
    Private bmRlfAirspace As Bitmap   'Class E airspace below FL600 .. above previous bitmap type
    Private bmTerminalPrimary As Bitmap 'Class B and C.
    Private bmTerminalSecondary As Bitmap 'Class D.
    Private bmProhibited As Bitmap  'Class P (Circle Marker)
    Private bmDanger As Bitmap  'Class DA (Circle Marker)
    Private bmRestricted As Bitmap  'Class R (Circle Marker)

    Private objHole As GMapOverlay  'Hole in map for mainform detached control
    Private objResearch As GMapOverlay  'Overlay Airports in view at low zoom level - but no detail
    Private objIntersection As GMapOverlay  'Intersections/Fixes in view
    Private objVORs As GMapOverlay  'VORs in view
    Private objNdbs As GMapOverlay  'NDBs in view
    Private objVisibleAirports As GMapOverlay   'Airports in view

    Private objRunways As GMapOverlay   'Runways in view
    Private objAptBoundaries As GMapOverlay 'Airport Boundaries
    Private objAptBndConnector As GMapOverlay   'Airport Boundary Connector lines
    Private objTaxiwaySegments As GMapOverlay   'Taxiway Segments
    Private objTaxiwayLabels As GMapOverlay 'Taxiway Labels or Heliports

    Private objAirspaceUncontrolled As GMapOverlay      'Class D and other less restricted Airspace
    Private objAirspaceLow As GMapOverlay               'Class E< FL600 - low airspace
    Private objAirspaceOvf As GMapOverlay               'Class E< FL600 - ovf airspace
    Private objAirspaceAwy As GMapOverlay               'Class E< FL600 - Airway
    Private objAirspaceRlf As GMapOverlay               'Class E< FL600 - Airway
    Private objTCAprimary As GMapOverlay                'B/C
    Private objTCAsecondary As GMapOverlay              'D

    Private objFlightPlanRoute As GMapOverlay   'Overlay for Route
    Private objPlanPath As GMapOverlay  'Overlay for Route Path
    Private primaryMarker As GMapMarkerX

    Private MapDragging As Boolean
    Private bMouseMovingMap As Boolean
    Private bUserMovingMap As Boolean
    Private bUserMovingTextDisplaySize As Boolean
    Private bMapZoomChanging As Boolean
    Private _UserMapMode As GCursorMode
    Private _InfoAirports As VisibleAirports
    Private _FontScale As Single = 1.0
    Private _TimerInterval As Integer = 6000
    ''' <summary>
    ''' SyncLock on Nothing throws ArgumentNullException, so this and the other lock objects must
    ''' hold an instance before any SyncLock uses them.
    ''' </summary>
    Private lockUpdateGps As Object
    Private bDisplayDragMarker As Boolean     'Indicates if the drag marker is displayed for current point while
    'dragging a point, a guide to tell user it's again moving that point.
    Private drawFontInfoDisplay1 As Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
    ''' <summary>
    ''' Brushes.Blue is a shared stock brush, so it must not be disposed through this field.
    ''' </summary>
    Private brushInfoDisplay1 As Object = Brushes.Blue
    ''' <summary>
    ''' Dim at class level declares a Private field.
    ''' </summary>
    Dim infoDisplay1 As String
    Dim infoMarkerInfoDisplay1 As GMapMarkerText

    ''' <summary>
    ''' Starts as an empty list, never Nothing, so route code can add points without a null check.
    ''' </summary>
    Private RoutePoints As New List(Of PointLatLng)

    Private m_TextBoxSearchControl As ucFreqDisplay

    Private _syncContext As WindowsFormsSynchronizationContext

    Private _bMapInitialized As Boolean
    Private _instrumentNum As Integer = 0
    Private _gMapMode As GMapMode
    Private _bWasVisible As Boolean
    Private _bWasFadeOut As Boolean
    Private _bWasCollapse As Boolean
    Private _bPanelBottomVisible As Boolean
    ''' <summary>
    ''' Elapsed fires on a thread-pool thread unless SynchronizingObject is set, so any handler that
    ''' touches controls must marshal back to the UI thread.
    ''' </summary>
    Private SimAircraftCheckTimer As System.Timers.Timer
    Private _bUseSimulatedAircraft As Boolean '24.2.50.3 Use SimulatedAircraft and Current Route or FlightPlan...

    Private ptLastMouseDown As PointLatLng
    Private intDragIndex As Integer
    Private lockAirports As Object
    Private intRouteIndex As Integer
    Private gpLastAircraft As GeoPoint
    Private rectLastView As RectLatLng
    Private lockDisplay As Object
    Private rectLastAirportView As RectLatLng
    Private lstViewAirports As List(Of Airport)
    Private currentMarker As GMapMarker
    Private infoMarkerText As GMapMarkerText
    Private lockRoute As Object
    Private intDownloadPercent As Integer
    ''' <summary>
    ''' A WebClient cannot run two transfers at once; starting another while one is busy throws
    ''' NotSupportedException.
    ''' </summary>
    Private wcDownload As WebClient
    Private ptContextMenu As PointLatLng
    Private intSelectedWaypoint As Integer
    Private bRouteDragging As Boolean
    Private gpMapCenter As GeoPoint
    Private intLastZoom As Integer


    ''' <summary>
    ''' The WithEvents fields are Nothing until InitializeComponent assigns them, and their Handles
    ''' clauses attach only then, so nothing may use a control before this call.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the designer components throws.
        ' Components are released only when disposing is True, because during finalization the
        ' managed objects they hold may already be gone.
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
