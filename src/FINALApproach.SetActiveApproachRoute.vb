''' <summary>
''' More of the instrument approach: rebuilding its active route for the transition already chosen.
''' </summary>
Partial Public Class FINALApproach

    ''' <summary>Rebuilds the active route with the active transition (none when none is chosen).</summary>
    Public Sub SetActiveApproachRoute()
        SetActiveApproachRoute(ActiveAPPRTransition)
    End Sub

End Class
