' Entity Framework context that connects either through a named connection-string entry or through
' a string the caller passes, and exposes one DbSet per airport, navigation and airspace table for
' querying and saving those entities.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Public Class P2ADataModelContainer
    Inherits DbContext
    Public Sub New()
        ' The "name=" form makes Entity Framework look the entry up in the application
        ' configuration and throw if it is absent.
        MyBase.New("name=P2ADataModelContainer")
    End Sub

    Public Sub New(ConnStr As String)
        ' DbContext accepts either a full connection string or a "name=" reference here.
        MyBase.New(ConnStr)
    End Sub
    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        ' Throwing UnintentionalCodeFirstException stops Entity Framework from building the model
        ' by Code First conventions, so the model has to come from the mapping metadata named in
        ' the connection string.
        Throw New UnintentionalCodeFirstException()
    End Sub
    ''' <summary>
    ''' Overridable properties with setters let DbContext fill each set on construction and let
    ''' Entity Framework substitute proxies.
    ''' </summary>
    Public Overridable Property Airports() As DbSet(Of Airport)
    Public Overridable Property Helipads() As DbSet(Of Helipad)
    Public Overridable Property FuelPoints() As DbSet(Of FuelPoint)
    Public Overridable Property Fuels() As DbSet(Of Fuel)
    Public Overridable Property TaxiPoints() As DbSet(Of TaxiPoint)
    Public Overridable Property TaxiPaths() As DbSet(Of TaxiPath)
    Public Overridable Property SIDs() As DbSet(Of SID)
    Public Overridable Property STARs() As DbSet(Of STAR)
    Public Overridable Property APPRTransitions() As DbSet(Of APPRTransition)
    Public Overridable Property FINALApproaches() As DbSet(Of FINALApproach)
    Public Overridable Property ATCControllers() As DbSet(Of ATCController)
    Public Overridable Property Runways() As DbSet(Of Runway)
    Public Overridable Property ILSs() As DbSet(Of ILS)
    Public Overridable Property GlideSlopes() As DbSet(Of GlideSlope)
    Public Overridable Property DMEs() As DbSet(Of DME)
    Public Overridable Property NDBs() As DbSet(Of NDB)
    Public Overridable Property VORs() As DbSet(Of VOR)
    Public Overridable Property Airways() As DbSet(Of Airway)
    Public Overridable Property AirwaySegments() As DbSet(Of AirwaySegment)
    Public Overridable Property NavFixes() As DbSet(Of NavFix)
    Public Overridable Property Gates() As DbSet(Of Gate)

    Public Overridable Property TERP_Leg() As DbSet(Of TERP_Leg)
    Public Overridable Property Airspaces() As DbSet(Of Airspace)
    Public Overridable Property BoundaryPoints() As DbSet(Of BoundaryPoint)

End Class
