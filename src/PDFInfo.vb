''' <summary>
''' Plain property bag holding a name, a type kept as free text, and a url string.
''' </summary>
Public Class PDFInfo
    Property Name As String
    Property Type As String
    Property url As String
End Class
