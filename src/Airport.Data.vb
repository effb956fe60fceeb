''' <summary>Other names the look-ups use for an airport's stored values, and its summary line.</summary>
Partial Public Class Airport

    Public ReadOnly Property Location As GeoPoint
        Get
            Return Position
        End Get
    End Property

    Public ReadOnly Property Latitude As Double
        Get
            If Position Is Nothing OrElse Position.Latitude Is Nothing Then Return 0
            Return Position.Latitude.Value
        End Get
    End Property

    Public ReadOnly Property Longitude As Double
        Get
            If Position Is Nothing OrElse Position.Longitude Is Nothing Then Return 0
            Return Position.Longitude.Value
        End Get
    End Property

    Public ReadOnly Property Airport_Ident As String
        Get
            Return ICAO_Code
        End Get
    End Property

    Public ReadOnly Property Identification As String
        Get
            Return ICAO_Code
        End Get
    End Property

    ''' <summary>
    ''' Whether the airport is kept off the map (1) or shown (0). The navigation database keeps no
    ''' such flag, so every airport it holds is shown.
    ''' </summary>
    Public ReadOnly Property Off_Map As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>The line the non-AIRAC airport cache keeps for the airport: ICAO, name, country, latitude, longitude.</summary>
    Public ReadOnly Property NonAIRACData As String
        Get
            Return String.Join(",", {ICAO_Code, Name, Country, Latitude.ToString(Globalization.CultureInfo.InvariantCulture), Longitude.ToString(Globalization.CultureInfo.InvariantCulture)})
        End Get
    End Property

    ''' <summary>The size class of the airport, from its longest runway (10000 ft or more International, 7000 Major, 4000 Medium).</summary>
    Public ReadOnly Property A_Type As LandminarkTypes
        Get
            Dim l = LongestRunwayLengthFt
            If l >= 10000 Then Return LandminarkTypes.International
            If l >= 7000 Then Return LandminarkTypes.Major
            If l >= 4000 Then Return LandminarkTypes.Medium
            Return LandminarkTypes.Small
        End Get
    End Property

    ''' <summary>True course in degrees from Pos to the airport.</summary>
    Public Function HeadingFrom(Pos As GeoPoint) As Single
        If Pos Is Nothing OrElse Pos.IsEmpty OrElse Position Is Nothing OrElse Position.IsEmpty Then Return 0
        Return Geo.GetTrueCourseDegrees(Pos, Position)
    End Function

End Class

''' <summary>Size classes of airports (Airport.A_Type).</summary>
Public Enum LandminarkTypes As Integer
    Small = 0
    Medium = 1
    Major = 2
    International = 3
End Enum
