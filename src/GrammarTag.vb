''' <summary>
''' Pairs a name with a string value, as kept in GrammarItem.Tags.
''' </summary>
Public Class GrammarTag
    Public Property Name As String
    Public Property Value As String
End Class
