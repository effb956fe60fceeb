Imports System.Xml.Serialization

''' <summary>
''' Members the airport's gate selection reads. None of them is stored: they are worked out from
''' Name, Type and the traffic on the ground, so the database model is unchanged.
''' </summary>
Partial Public Class Gate

    ''' <summary>
    ''' The first airline code of the gate ("Gate 12,AAL|DAL" gives "AAL"), or "" when the gate has
    ''' no airline.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AirlineAssigned As String
        Get
            Dim codes As List(Of String) = Me.AirlineCodes
            If codes Is Nothing OrElse codes.Count = 0 Then Return ""
            Return codes(0)
        End Get
    End Property

    ''' <summary>
    ''' All airline codes of the gate (the same list as AirlineCodes).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AssignedAirlinesCodes As List(Of String)
        Get
            Return Me.AirlineCodes
        End Get
    End Property

    ''' <summary>
    ''' The airlines of the gate (the same list as AssignedAirlines).
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AirlineNames As List(Of Airline)
        Get
            Return Me.AssignedAirlines
        End Get
    End Property

    ''' <summary>
    ''' False while an AI aircraft on the ground stands at this gate, as in
    ''' Airport.AvailableGatesOfType.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property Available As Boolean
        Get
            Return Not gTrafficGround.Exists(Function(l) l.GateName IsNot Nothing AndAlso l.GateName = Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' The parking type as a plain value; a gate without a type reads as Unknown.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AreaType As ParkingAreaType
        Get
            If Me.Type.HasValue Then Return Me.Type.Value
            Return ParkingAreaType.Unknown
        End Get
    End Property

    ''' <summary>
    ''' The ICAO code of the gate's airport, "" when the airport is not loaded.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property ICAO_Code As String
        Get
            If Me.Airport Is Nothing Then Return ""
            Return Me.Airport.ICAO_Code
        End Get
    End Property

    ''' <summary>
    ''' Selection order among free gates (lower first). Not stored; 0 unless set at run time.
    ''' </summary>
    <XmlIgnore>
    Public Property Priority As Integer

End Class
