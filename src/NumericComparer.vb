Imports System.Collections

Public Class NumericComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Non-string items, including Nothing, sort before strings and compare equal to each other.
        Dim returnVal As Integer = 0
        If TypeOf x Is String Then
            If TypeOf y Is String Then
                returnVal = StringLogicalComparer.Compare(CType(x, String), CType(y, String))
            Else
                returnVal = 1
            End If
        ElseIf TypeOf y Is String Then
            returnVal = -1
        End If
        Return returnVal
    End Function

End Class
