''' <summary>
''' A charted procedure as the STAR choice reads it: its legs and the waypoints built from them.
''' A FINALApproach converts to it, so the preferred approach of a runway can be held as a
''' FlightProcedure.
''' </summary>
Public Class FlightProcedure

    Public Sub New()
    End Sub

    Public Sub New(ByVal Appr As FINALApproach)
        Approach = Appr
    End Sub

    ''' <summary>
    ''' The approach this procedure stands for (Nothing for an empty procedure).
    ''' </summary>
    Public Property Approach As FINALApproach

    Public ReadOnly Property TERP_Legs As ICollection(Of TERP_Leg)
        Get
            If Approach Is Nothing Then Return Nothing
            Return Approach.TERP_Legs
        End Get
    End Property

    Public ReadOnly Property ActiveApproachRoute As List(Of FPWpt)
        Get
            If Approach Is Nothing Then Return Nothing
            Return Approach.ActiveApproachRoute
        End Get
    End Property

    Public Shared Widening Operator CType(ByVal Appr As FINALApproach) As FlightProcedure
        If Appr Is Nothing Then Return Nothing
        Return New FlightProcedure(Appr)
    End Operator

    Public Shared Widening Operator CType(ByVal Proc As FlightProcedure) As FINALApproach
        If Proc Is Nothing Then Return Nothing
        Return Proc.Approach
    End Operator

End Class
