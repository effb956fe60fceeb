' Holds the state of a map form that edits taxi points, taxi paths and gates, with two data
' containers opened from separate connection strings and three map tile providers. The constructor
' only builds the designer controls, and Dispose frees them before the base form.
Imports Equin.ApplicationFramework
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports P2A2021.ConflictNodeController

Partial Public Class frmTaxiwayGateMnt
    Inherits System.Windows.Forms.Form

    Private c3f24f64882024f9932bc3e585ffb5fae As New GeoPoint

    ''' <summary>
    ''' These four option switches all start False, so each behavior stays off until something sets
    ''' it.
    ''' </summary>
    Private mOverwriteGatesAtModifiedAirports As Boolean = False
    Private mOverwriteTaxiwaysAtModifiedAirports As Boolean = False
    Private mMarkAirportsAsUnmodified As Boolean = False
    Private mImportMkRWNewAirports As Boolean = False
    Private mRandom As New System.Random()

    ''' <summary>
    ''' Field initializers run before the constructor body, so both containers exist before
    ''' InitializeComponent runs.
    ''' </summary>
    Friend mBaseDb As P2ADataModelContainer = New P2ADataModelContainer(FlightData.BaseDB_ConnectionString)
    Private mDynoDb As P2ADataModelContainer = New P2ADataModelContainer(FlightData.DynoDB_Connectionstring)

    Private mColors() As Drawing.Color = {Drawing.Color.Blue, Drawing.Color.Brown, Drawing.Color.Red, Drawing.Color.Green, Drawing.Color.Gold, Drawing.Color.Purple,
        Drawing.Color.Coral, Drawing.Color.Cyan}

    Private mTaxiPoints As New List(Of TaxiPoint)
    Private mTaxiPaths As New List(Of TaxiPath)
    Private mGates As New List(Of Gate)

    Private ca7d75ab45d02a0de40960ec91d9328a5 As Gate = Nothing
    ' Looked up when read, not when the window is created (the hidden string table is not in this build).
    Private ReadOnly Property cf48c768c188549749a408406bf2379b4 As String
        Get
            Return A.c4505d28677d81a80ebe93044d4d901f7.cddec01bc22d789e32dafc8f71135f511(175193)
        End Get
    End Property

    Private mLastTaxiPathId As Integer = 0
    Private mLastTaxiPointId As Integer = 0

    Private mParkingAreaTypes As List(Of ParkingAreaType) = New List(Of ParkingAreaType)

    Private c0c8ca9eaa3f0922034caf872ef464790 As String = ""
    Private c8a2a960c9b8ec47236e9e2fc2de46689 As String = ""

    ''' <summary>
    ''' These fields are declared without As, so they are typed Object and calls on them bind late.
    ''' </summary>
    Dim mOsmProvider = OpenStreetMapProvider.Instance
    Dim mBingSatelliteProvider = BingSatelliteMapProvider.Instance
    Dim mGoogleSatelliteProvider = GoogleSatelliteMapProvider.Instance

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the designer
        ' components throws.
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
