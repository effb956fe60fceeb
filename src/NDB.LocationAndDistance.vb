''' <summary>Other names the look-ups use for an NDB's stored values.</summary>
Partial Public Class NDB
    Public ReadOnly Property Location As GeoPoint
        Get
            Return Position
        End Get
    End Property

    Public ReadOnly Property CODE As String
        Get
            Return Identifier
        End Get
    End Property

    Public ReadOnly Property ICAO_Code As String
        Get
            Return Identifier
        End Get
    End Property

    Public ReadOnly Property CNTRY_CODE As String
        Get
            Return CountryCode
        End Get
    End Property

    Public ReadOnly Property Source As String
        Get
            Return P2ADataModel.CIFP_DATASOURCE
        End Get
    End Property
    ''' <summary>NM from the user aircraft (Single.MaxValue while it has no position).</summary>
    Public ReadOnly Property DistanceFromAircraft As Single
        Get
            If gAcft Is Nothing Then Return Single.MaxValue
            Return DistanceTo(gAcft.Position)
        End Get
    End Property
End Class
