''' <summary>
''' A runway end of an airport (one row per landing direction). Position is the end's threshold,
''' Heading its magnetic heading, Length and Elevation are in feet.
''' </summary>
Partial Public Class Runway
    Public Sub New()
        Me.Position = New GeoPoint
        Me.ILSs = New HashSet(Of ILS)
        Me.FINALApproaches = New HashSet(Of FINALApproach)
    End Sub

    Public Property Id As Integer
    Public Property Name As String
    Public Property Heading As Single?
    Public Property Length As Single?
    Public Property Width As Single?
    Public Property Elevation As Single?
    Public Property SurfaceType As SurfaceType?
    Public Property Type As RunwayType?
    Public Property Landing As Boolean?
    Public Property Takeoff As Boolean?
    Public Property PreferredRunwayNoWind As Boolean?
    Public Property UserModified As Boolean?
    Public Property PatternDirection As String
    Public Property PatternAltitude As Single?
    Public Property Airport_Id As Integer
    Public Property Position As GeoPoint
    Public Property MidPosition As GeoPoint

    Public Overridable Property Airport As Airport
    Public Overridable Property ILSs As ICollection(Of ILS)
    Public Overridable Property FINALApproaches As ICollection(Of FINALApproach)
End Class
