''' <summary>
''' Holds airport and runway data as plain public fields with no behavior of their own. MakeRwy_Data
''' carries a list of airports. Each MakeRwy_ICAO carries identity, location and magnetic variation,
''' plus its own list of runways. Each MakeRwy_Rwy carries length, heading, ILS details,
''' coordinates, closure flags, lighting and pattern settings. No list is created here, so each
''' stays Nothing until whoever builds these objects assigns it.
''' </summary>
Public Class MakeRwy_Data

    Public Airports As List(Of MakeRwy_ICAO)

End Class

Public Class MakeRwy_ICAO

    Public Id As String
    Public ICAOName As String
    Public Country As String
    Public State As String
    Public City As String
    Public File As String
    Public SceneryName As String
    Public Longitude As Double
    Public Latitude As Double
    Public Altitude As Integer
    Public MagVar As Single
    Public Runways As List(Of MakeRwy_Rwy)

End Class

Public Class MakeRwy_Rwy

    Public id As String
    Public Len As Integer
    Public Hdg As Single
    Public Def As String
    Public ILSFreq As Single
    Public ILSHdg As Single
    Public ILSId As String
    Public ILSSlope As Single
    Public ILSName As String
    Public Lat As Double
    Public Lon As Double
    Public FSStartLat As Double
    Public FSStartLon As Double
    Public ClosedLanding As Boolean
    Public ClosedTakeoff As Boolean
    Public ApproachLights As String
    Public EdgeLights As String
    Public CenterLights As String
    Public CenterRed As String
    Public EndLights As Boolean
    Public REIL As Boolean
    Public Touchdown As Boolean
    Public Strobes As String
    Public LeftVASI As String
    Public RightVASI As String
    Public ThresholdOffset As Integer
    Public PatternTakeOff As String
    Public PatternLanding As String
    Public PatternAltitude As Integer

End Class
