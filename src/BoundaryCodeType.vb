''' <summary>
''' How an airspace boundary runs on from a BoundaryPoint (BoundaryPoint.BoundaryVia). The values
''' are those modP2ADataGlobal.DisplayAirspaceBoundary draws: a line to the point, nothing, a left
''' or right arc to the next point, a full circle, a plain point, and a left or right arc back to
''' the first point.
''' </summary>
Public Enum BoundaryCodeType As Integer
    CCA = 1
    CCO = 2
    CCW = 3
    CW = 4
    GRC = 10
    RHM = 11
    RMI = 13
    RPI = 14
End Enum
