''' <summary>
''' Natural ("logical") string order used to sort gate names: runs of digits compare by their
''' number, so "A2" sorts before "A10"; the other characters compare without regard to case.
''' </summary>
Public NotInheritable Class StringLogicalComparer

    Private Sub New()
    End Sub

    Public Shared Function Compare(x As String, y As String) As Integer
        If x Is Nothing AndAlso y Is Nothing Then Return 0
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return 1

        Dim ix As Integer = 0
        Dim iy As Integer = 0
        While ix < x.Length AndAlso iy < y.Length
            If Char.IsDigit(x(ix)) AndAlso Char.IsDigit(y(iy)) Then
                ' Compare the two digit runs by value: skip leading zeros, then the longer run
                ' is the larger number, else the first differing digit decides.
                Dim sx As Integer = ix
                Dim sy As Integer = iy
                While ix < x.Length AndAlso Char.IsDigit(x(ix)) : ix += 1 : End While
                While iy < y.Length AndAlso Char.IsDigit(y(iy)) : iy += 1 : End While
                Dim nx As String = x.Substring(sx, ix - sx).TrimStart("0"c)
                Dim ny As String = y.Substring(sy, iy - sy).TrimStart("0"c)
                If nx.Length <> ny.Length Then Return If(nx.Length < ny.Length, -1, 1)
                Dim c As Integer = String.CompareOrdinal(nx, ny)
                If c <> 0 Then Return Math.Sign(c)
            Else
                Dim c As Integer = String.Compare(x(ix).ToString, y(iy).ToString, StringComparison.CurrentCultureIgnoreCase)
                If c <> 0 Then Return Math.Sign(c)
                ix += 1
                iy += 1
            End If
        End While
        ' The shorter string (all of it matched so far) comes first.
        Return Math.Sign((x.Length - ix) - (y.Length - iy))
    End Function

End Class
