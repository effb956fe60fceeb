''' <summary>
''' More members of the plan: the route as shown, names of the active procedures, lat/long
''' entries of pasted plans and user airports of imported plans.
''' </summary>
Partial Public Class FltPlan

    ''' <summary>
    ''' The route as the plan shows it (every waypoint of Route in order).
    ''' </summary>
    Public ReadOnly Property DisplayRoute As List(Of FPWpt)
        Get
            Return Route
        End Get
    End Property

    ''' <summary>
    ''' Name of the active STAR ("" without one).
    ''' </summary>
    Public ReadOnly Property STARName As String
        Get
            If ActiveSTARPlan Is Nothing Then Return ""
            Return ActiveSTARPlan.Name
        End Get
    End Property

    ''' <summary>
    ''' Runway of the active STAR ("" without one).
    ''' </summary>
    Public ReadOnly Property STARRunway As String
        Get
            If ActiveSTARPlan Is Nothing Then Return ""
            Return ActiveSTARPlan.RunwayName
        End Get
    End Property

    ''' <summary>
    ''' Name of the SID loaded into the plan ("" without one).
    ''' </summary>
    Public ReadOnly Property ActiveSIDRouteLoaded As String
        Get
            If ActiveSIDPlan Is Nothing Then Return ""
            Return ActiveSIDPlan.Name
        End Get
    End Property

    ''' <summary>
    ''' Position of a five-character lat/long entry (5040N, 50N40 ...); Nothing if it is not one.
    ''' </summary>
    Public Function ConvertWpt(ByVal Code As String) As GeoPoint
        Return GetGeoPointFromLatLongCode(Code)
    End Function

    ''' <summary>
    ''' Adds a waypoint given by a lat/long text (as 50N020W or 5030N02015W) to the route and
    ''' returns it; Nothing (and nothing added) when the text is not a position.
    ''' </summary>
    Public Function AddWaypoint(ByVal Code As String) As FPWpt
        Dim wpt = ParseLatLongFPWPT(Code)
        If wpt Is Nothing Then Return Nothing
        AddWaypoint(wpt)
        Return wpt
    End Function

    ''' <summary>
    ''' Waypoint for a seven-character identifier of an imported plan: the airport of that code
    ''' if the database has one, else the lat/long code read as a position; Nothing otherwise.
    ''' </summary>
    Public Function CreateUserAirportWpt(ByVal Ident As String) As FPWpt
        If String.IsNullOrEmpty(Ident) Then Return Nothing
        Dim apt = FlightData.GetAirport(Ident.Trim, True, True)
        If apt IsNot Nothing Then Return New FPWpt(apt) With {.OwnerType = FPWptOwnerType.Route, .Via = DCT}
        Return ParseLatLongFPWPT(Ident)
    End Function

    ''' <summary>
    ''' Works out again where radar vectors to the approach start (see SetVectorStartPoint).
    ''' </summary>
    Public Sub RefreshVectorStartPoint()
        SetVectorStartPoint(False)
    End Sub

    ''' <summary>
    ''' Speed below 10000 ft: the plan speed, at most 250 kt.
    ''' </summary>
    Private Function GetRouteSpeedRestriction() As Integer
        Return Math.Min(GetDefaultTargetSpeed(), 250)
    End Function

    ''' <summary>
    ''' A record name not yet in Existing (see GenerateUniqueID).
    ''' </summary>
    Private Function getNewFileName(ByVal Name As String, ByVal Existing As List(Of String)) As String
        If Existing Is Nothing OrElse Not Existing.Contains(Name) Then Return Name
        Return GenerateUniqueID(Name, Existing)
    End Function

    ''' <summary>
    ''' Adds an unnamed waypoint at whole degrees Lat/Lon to the route and returns it.
    ''' </summary>
    Public Function AddWaypoint(ByVal Lat As Integer, ByVal Lon As Integer) As FPWpt
        Dim wpt = AddNewWpt(Lat, Lon)
        AddWaypoint(wpt)
        Return wpt
    End Function

End Class
