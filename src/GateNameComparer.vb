Imports System.Collections.Generic

Public Class GateNameComparer
    Implements IComparer(Of Gate)

    Public Function Compare(x As Gate, y As Gate) As Integer Implements IComparer(Of Gate).Compare
        If TypeOf x Is Gate AndAlso TypeOf y Is Gate Then
            ' Natural order puts "A2" before "A10".
            Return StringLogicalComparer.Compare(x.GateName, y.GateName)
        Else
            ' If either gate is Nothing, x sorts first.
            Return -1
        End If
    End Function

End Class
