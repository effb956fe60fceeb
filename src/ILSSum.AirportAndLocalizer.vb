''' <summary>Other names the radio and airport look-ups use for an ILS summary's values.</summary>
Partial Public Class ILSSum
    Public ReadOnly Property AptICAO As String
        Get
            Return Airport_ICAO
        End Get
    End Property

    Public ReadOnly Property ICAOCode As String
        Get
            Return Airport_ICAO
        End Get
    End Property

    ''' <summary>The localizer: the ILS record itself.</summary>
    Public ReadOnly Property Loc As ILS
        Get
            Return ILS
        End Get
    End Property
End Class
