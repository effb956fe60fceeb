Partial Public Class ATCController

    ''' <summary>
    ''' The frequency the controller answers on, under the name ucATCFreq's frequency label is bound
    ''' to (the airport information window's controller list).
    ''' </summary>
    Public ReadOnly Property CurrentFreq As Single
        Get
            Return Frequency.GetValueOrDefault
        End Get
    End Property

    ''' <summary>
    ''' The frequency in MHz as the radio displays show it (118.200), under the name the COM
    ''' window's search display is bound to.
    ''' </summary>
    Public ReadOnly Property FreqMHS As String
        Get
            Return Frequency.GetValueOrDefault.ToString("0.000", Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    ''' <summary>
    ''' The stored ICAO code under the name the controller editor's ICAO Code box is bound to.
    ''' </summary>
    <System.ComponentModel.DataAnnotations.Schema.NotMapped>
    Public Property ICAO_Code As String
        Get
            Return ICAO
        End Get
        Set(value As String)
            ICAO = value
        End Set
    End Property

End Class
