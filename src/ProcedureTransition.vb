''' <summary>
''' One segment of a SID or STAR in flying order (en-route transition, common route, runway
''' transition): its name (the transition's fix or runway) and its legs.
''' </summary>
Public Class ProcedureTransition
    Public Property Name As String
    Public Property Legs As List(Of TERP_Leg)
End Class
