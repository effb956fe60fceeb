''' <summary>
''' Holds one grammar node with its name, value, tags, nested items, rules and phrase flags; all
''' lists start empty, and the untyped Parent is Object.
''' </summary>
Public Class GrammarItem
    Public Property Name As String
    Public Property Value As String
    Public Property Tags As New List(Of GrammarTag)
    Public Property Items As New List(Of GrammarItem)
    Public Property Rules As New List(Of GrammarRule)
    Public Property OptionalPhrase As Boolean
    Public Property OneOf As Boolean
    Public Property Example As Boolean
    Public Property Parent
    Public Property Level As Integer
End Class
