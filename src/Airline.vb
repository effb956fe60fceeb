''' <summary>
''' Holds one airline's code, name, call sign, country and favorite flag. DisplayName joins code and
''' name, and ToCSV writes the five fields comma-separated.
''' </summary>
Public Class Airline
    Property ICAO_Code As String
    Property Name As String
    Property CallSign As String
    Property Country As String
    Property Favorite As Boolean

    Public ReadOnly Property DisplayName As String
        Get
            Return Me.ICAO_Code & ": " & Me.Name
        End Get
    End Property

    Public Function ToCSV() As String
        Return Me.ICAO_Code & "," & Name & "," & Me.CallSign & "," & Country & "," & CStr(Favorite)
    End Function

End Class
