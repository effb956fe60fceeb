Partial Public Class Controller

    ''' <summary>
    ''' The Controller pieces ask these of the ATC (gATC), where they are declared; both look at the
    ''' tuned controller.
    ''' </summary>
    Public Function ControllerIsTower() As Boolean
        Return gATC.ControllerIsTower()
    End Function

    Public Function ControllerIsGround() As Boolean
        Return gATC.ControllerIsGround()
    End Function

End Class
