''' <summary>
''' Prefixes of a STAR's runway name and of the via of its waypoints.
''' </summary>
Partial Public Class STARPlan
    ''' <summary>
    ''' Runway names are kept with this prefix, as "RW04R" (as SIDPlan does).
    ''' </summary>
    Private Const c_RWY_Default As String = "RW"
    ''' <summary>
    ''' Start of the via of STAR waypoints, "STAR: name runway"; exports strip it.
    ''' </summary>
    Private Const c_RTE_Default As String = "STAR: "
End Class
