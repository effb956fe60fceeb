''' <summary>
''' Holds a named rule with example items, content items, allowed controller names and phrase flags;
''' its three lists start empty.
''' </summary>
Public Class GrammarRule
    Public Property Name As String
    Public Property Examples As New List(Of GrammarItem)
    Public Property Items As New List(Of GrammarItem)
    Public Property AllowedControllers As New List(Of String)

    Public Property OptionalPhrase As Boolean
    Public Property OneOf As Boolean

    Public Property Parent
    Public Property Level As Integer

End Class
