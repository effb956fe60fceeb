Imports System.Collections

Public Class NumericComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Stays -1 unless both arguments are strings, so such pairs never compare equal.
        Dim returnVal As Integer = -1
        If TypeOf x Is String Then
            If TypeOf y Is String Then
                returnVal = StringLogicalComparer.Compare(CType(x, String), CType(y, String))
            End If
        End If
        Return returnVal
    End Function

End Class
