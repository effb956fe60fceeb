''' <summary>
''' An approach plan seen as the approach ATC assigns. It converts both ways with ApproachPlan:
''' converting a plan to TERPApproach and back gives the same plan.
''' </summary>
Public Class TERPApproach

    Public Sub New(ByVal Plan As ApproachPlan)
        Me.Plan = Plan
    End Sub

    Public ReadOnly Property Plan As ApproachPlan

    Public Shared Widening Operator CType(ByVal Plan As ApproachPlan) As TERPApproach
        If Plan Is Nothing Then Return Nothing
        Return New TERPApproach(Plan)
    End Operator

    Public Shared Widening Operator CType(ByVal Appr As TERPApproach) As ApproachPlan
        If Appr Is Nothing Then Return Nothing
        Return Appr.Plan
    End Operator

End Class
