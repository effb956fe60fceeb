''' <summary>Other names the look-ups use for a fix's stored values.</summary>
Partial Public Class NavFix
    Public ReadOnly Property FIX_IDENT As String
        Get
            Return Identifier
        End Get
    End Property

    Public ReadOnly Property Code As String
        Get
            Return Identifier
        End Get
    End Property

    Public ReadOnly Property CntryCD As String
        Get
            Return CountryCode
        End Get
    End Property

    Public ReadOnly Property Location As GeoPoint
        Get
            Return Position
        End Get
    End Property

    ''' <summary>The position as a point with X = longitude, Y = latitude.</summary>
    Public ReadOnly Property LL As PointF
        Get
            Return New PointF(CSng(Position_Longitude), CSng(Position_Latitude))
        End Get
    End Property

    Public ReadOnly Property Source As String
        Get
            Return P2ADataModel.CIFP_DATASOURCE
        End Get
    End Property

    ''' <summary>Distance in NM from the user's aircraft.</summary>
    Public ReadOnly Property DistanceFromAircraft As Single
        Get
            If gAcft Is Nothing OrElse gAcft.Position Is Nothing OrElse Position Is Nothing Then Return Single.MaxValue
            Return CSng(Geo.GetDistanceNM(Position, gAcft.Position))
        End Get
    End Property
End Class
