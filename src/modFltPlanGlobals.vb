''' <summary>
''' Names and globals of the flight-plan area that the plan pieces share.
''' </summary>
Public Module modFltPlanGlobals

    ''' <summary>
    ''' Via of the top-of-descent point: the plan flies to it direct.
    ''' </summary>
    Public gDoneSearching As String = "DCT"

    ''' <summary>
    ''' Cruise altitude (ft) read from the last imported plan file, 0 until one was read.
    ''' </summary>
    Public gDefaultCruiseAlt As Integer = 0

    ''' <summary>
    ''' The path the aircraft means to fly (the GPS plan's route), used to pick gates near it.
    ''' </summary>
    Public gPrefFlightPath As New PreferredFlightPath

End Module

''' <summary>
''' Via names of plan legs.
''' </summary>
Public NotInheritable Class ViaType
    Public Const Direct As String = "DCT"
End Class

''' <summary>
''' Speed limit kinds of a waypoint, under the names the speed planning uses (same numbers as
''' SpeedConstraint).
''' </summary>
Public Enum WptSpeedConstraint As Integer
    None = 0
    AllAircraft = 1
    AtOrBelow = 2
End Enum

''' <summary>
''' Names used in the navigation data.
''' </summary>
Public NotInheritable Class NavData
    ''' <summary>
    ''' Transition name of a STAR flown without an en-route transition.
    ''' </summary>
    Public Const c_NONE_ENR_TRANS As String = "NONE"
End Class

''' <summary>
''' Where a plan came from. A plan's Type (FlightPlanType) holds IFR/VFR only, so it never equals
''' INTERNAL_SIMBRIEF.
''' </summary>
Public Enum FLIGHTPLANTYPES As Integer
    IFR = 0
    VFR = 1
    INTERNAL_SIMBRIEF = 100
End Enum

''' <summary>
''' Prefix of the via of waypoints that mark the aircraft's own position in a route.
''' </summary>
Public NotInheritable Class modGlobal
    Public Const AIRCRAFT As String = "AIRCRAFT"
End Class
