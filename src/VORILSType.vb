''' <summary>
''' Class of a VOR station: low-altitude VOR, or VOR with DME of long, medium or short range
''' (VOR.RangeNM reads the range from it).
''' </summary>
Public Enum VORILSType As Integer
    VOR_LOW = 0
    VOR_LDME = 1
    VOR_MDME = 2
    VOR_SDME = 3
End Enum
