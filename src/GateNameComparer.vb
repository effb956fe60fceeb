Imports System.Collections.Generic

Public Class GateNameComparer
    Implements IComparer(Of Gate)

    Public Function Compare(x As Gate, y As Gate) As Integer Implements IComparer(Of Gate).Compare
        If TypeOf x Is Gate AndAlso TypeOf y Is Gate Then
            ' Natural order puts "A2" before "A10".
            Return StringLogicalComparer.Compare(x.GateName, y.GateName)
        Else
            ' A gate that is Nothing sorts before any other gate.
            If x Is y Then Return 0
            Return If(x Is Nothing, -1, 1)
        End If
    End Function

End Class
