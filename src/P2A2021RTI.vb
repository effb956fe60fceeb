' The flight plan's string holder P2A2021RTI.My_Strings (FltPlan.DescentPlanning): the Via and the identifier of the
' top-of-descent waypoint, the same strings the rest of the flight plan code reads (ViaType.Direct,
' gTODIdent).
Namespace P2A2021RTI
    Friend NotInheritable Class My_Strings
        Public Const DCT As String = ViaType.Direct
        Public Const TOD As String = gTODIdent
    End Class
End Namespace
