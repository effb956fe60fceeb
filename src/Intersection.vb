''' <summary>
''' A named en-route fix (intersection) of the plan, such as the fix a STAR is chosen to join.
''' It is a waypoint, so it can be passed where a waypoint is expected.
''' </summary>
Public Class Intersection
    Inherits FPWpt

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Wpt As FPWpt)
        MyBase.New(Wpt)
    End Sub

End Class
