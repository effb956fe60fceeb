' Holds an airport's stored data, such as identity, location, elevation, magnetic variation and
' transition altitude, along with its related runways, gates, taxi network, procedures,
' controllers and fuel points. The constructor creates the position and every collection up front,
' so callers can add to a new instance without creating them first. Properties marked XmlIgnore
' hold per-session selections and setup flags.
#Region "Imports"

Imports GMap.NET.WindowsForms
Imports System.Xml.Serialization
Imports GMap.NET
Imports System.Data.Entity
#End Region

Partial Public Class Airport

#Region "Constructor"

    ''' <summary>
    ''' Each related collection starts as an empty HashSet, so adding the same instance twice keeps
    ''' one entry; BaseRunways alone gets a List, which keeps order and allows repeats.
    ''' </summary>
    Public Sub New()
        Me.Position = New GeoPoint()
        Me.ATCControllers = New HashSet(Of ATCController)()
        Me.FuelPoints = New HashSet(Of FuelPoint)()
        Me.Helipads = New HashSet(Of Helipad)()
        Me.Runways = New HashSet(Of Runway)()
        Me.SIDs = New HashSet(Of SID)()
        Me.STARs = New HashSet(Of STAR)()
        Me.TaxiPaths = New HashSet(Of TaxiPath)()
        Me.TaxiPoints = New HashSet(Of TaxiPoint)()
        Me.FINALApproaches = New HashSet(Of FINALApproach)()
        Me.APPRTransitions = New HashSet(Of APPRTransition)()
        Me.Gates = New HashSet(Of Gate)()
        Me.BaseRunways = New List(Of Runway)()

    End Sub

#End Region

#Region "Properties"

#Region "DB properties"
    Public Property Id As Integer
    Public Property Name As String
    Public Property ICAO_Code As String
    ''' <summary>
    ''' Nullable, so an airport with no recorded value stores Nothing rather than zero.
    ''' </summary>
    Public Property Elevation As System.Nullable(Of Single)
    Public Property MagVar As System.Nullable(Of Single)
    Public Property Country As String
    Public Property City As String
    Public Property State As String
    Public Property UserModified As System.Nullable(Of Boolean)
    Public Property TransitionAltitude As System.Nullable(Of Integer)
    Public Property CountryCode As String
    Public Property Position As GeoPoint
    ''' <summary>
    ''' Overridable collections follow the Entity Framework pattern that lets proxy types override
    ''' them for lazy loading and change tracking.
    ''' </summary>
    Public Overridable Property ATCControllers As ICollection(Of ATCController)
    Public Overridable Property FuelPoints As ICollection(Of FuelPoint)
    Public Overridable Property Helipads As ICollection(Of Helipad)
    Public Overridable Property Runways As ICollection(Of Runway)
    Public Overridable Property SIDs As ICollection(Of SID)
    Public Overridable Property STARs As ICollection(Of STAR)
    Public Overridable Property TaxiPaths As ICollection(Of TaxiPath)
    Public Overridable Property TaxiPoints As ICollection(Of TaxiPoint)
    Public Overridable Property FINALApproaches As ICollection(Of FINALApproach)
    Public Overridable Property APPRTransitions As ICollection(Of APPRTransition)
    Public Overridable Property Gates As ICollection(Of Gate)

#End Region

#Region "Members"

    Public Event CurrentWeatherChanged As CurrentWeatherChangedEventHandler

#End Region

    ''' <summary>
    ''' XmlIgnore keeps this and the following properties out of XmlSerializer output, so a
    ''' deserialized Airport takes them from the constructor, not from the XML.
    ''' </summary>
    <XmlIgnore()>
    Public Property baseDBContext As Boolean

    <XmlIgnore()>
    Public Property AirportOperationsType As FlightPlanType

    <XmlIgnore()>
    Public Property AirportDepartureOperationsSetupComplete() As Object

    <XmlIgnore()>
    Public Property AirportIFRDepartureOperationsSetupComplete() As Boolean

    <XmlIgnore()>
    Public Property AirportVFRDepartureOperationsSetupComplete() As Boolean

    <XmlIgnore()>
    Public Property AirportIFRArrivalOperationsSetupComplete() As Boolean

    <XmlIgnore()>
    Public Property AirportVFRArrivalOperationsSetupComplete() As Boolean

    ''' <summary>
    ''' Both runway selections stay Nothing until assigned.
    ''' </summary>
    <XmlIgnore()>
    Public Property UserSelectedDepRwy As Runway

    <XmlIgnore()>
    Public Property UserSelectedArrRwy As Runway

    <XmlIgnore()>
    Public Property BaseRunways() As Object

#End Region

End Class
