''' <summary>
''' One subject heard in a pilot call: the semantic key the pilot grammar put on a part of the
''' phrase (Name) and the words said for it (Value), e.g. Name "altitude", Value "one two thousand".
''' The shared constants are the keys the controllers ask for; they are the semantic keys written in
''' Data/PilotGrammar.grxml.
''' </summary>
Public Class PhraseSubject

    Public Const Altitude As String = "altitude"
    Public Const FlightLevel As String = "flight_level"
    Public Const Heading As String = "heading"
    Public Const Speed As String = "speed"
    Public Const Altimeter As String = "altimeter"
    ''' <summary>Local (tower/ground) frequency the pilot reports or reads back.</summary>
    Public Const PhraseSubjectKeyLocalRep As String = "local_rep"
    Public Const PhraseSubjectKeyLocalRepFreq As String = "local_rep_freq"
    ''' <summary>Squawk code read back to ATC.</summary>
    Public Const PhraseSubjectKeyATCSQK As String = "squawk"

    Public Property Name As String = ""
    Public Property Value As String = ""

    ''' <summary>The subject key under the name some callers use (same as Name).</summary>
    Public Property Subject As String
        Get
            Return Name
        End Get
        Set(value As String)
            Name = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(SubjectName As String, SubjectValue As String)
        Name = SubjectName
        Value = SubjectValue
    End Sub

    ''' <summary>
    ''' The lowercased words of the value, e.g. "VOR one one three" gives {"vor", "one", "one", "three"}.
    ''' </summary>
    Public ReadOnly Property Tokens As List(Of String)
        Get
            If String.IsNullOrEmpty(Value) Then Return New List(Of String)
            Return Value.ToLower.Split({" "c, ","c, "-"c}, StringSplitOptions.RemoveEmptyEntries).ToList
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Name & "=" & Value
    End Function

End Class
