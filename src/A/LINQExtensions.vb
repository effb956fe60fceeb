' Keeps the first element of each group that shares a key, in the order GroupBy yields the groups.
Imports P2A2021
Namespace Global.A
Module LINQExtensions
    Public Function Distinct(Of T0, T1)(source As IEnumerable(Of T0), keySelector As Func(Of T0, T1)) As IEnumerable(Of T0)
        Return From x As IGrouping(Of T1, T0) In source.GroupBy(keySelector) Select x.First()
    End Function

End Module
End Namespace
