Namespace P2ADataModel

    ''' <summary>Where the navigation database's records come from: all of it is AIRAC (CIFP) data.</summary>
    Public Module NavDataSource
        Public Const CIFP_DATASOURCE As String = "CIFP"
    End Module

    ''' <summary>Kinds of navigation records as the look-ups name them (values of NavFixType).</summary>
    Public Enum NavType As Integer
        FIX = NavFixType.Waypoint
        VOR = NavFixType.VOR
        NDB = NavFixType.NDB
    End Enum

End Namespace
