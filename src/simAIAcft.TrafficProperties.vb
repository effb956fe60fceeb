Imports FSUIPC

''' <summary>
''' AI traffic: the members the traffic lists and controllers use beside those in simAIAcft.vb, and
''' the conversions between a simulator traffic entry (FSUIPC.AIPlaneInfo) and its simAIAcft.
''' </summary>
Partial Public Class simAIAcft

    ''' <summary>Distance from a runway inside which AI traffic is looked at for that runway.</summary>
    Public Property defaultAITransferDistanceNM As Single = 15

    ''' <summary>Below this speed (knots) an airborne AI aircraft is not counted as on an approach.</summary>
    Public Property MinVASpeed As Integer = 50

    ''' <summary>The simulator's traffic entry (FSUIPC traffic); Nothing for X-Plane traffic.</summary>
    Public ReadOnly Property Acft As FSUIPC.AIPlaneInfo
        Get
            Return _AIInfo
        End Get
    End Property

    Public ReadOnly Property AIPlaneInfo As FSUIPC.AIPlaneInfo
        Get
            Return _AIInfo
        End Get
    End Property

    ''' <summary>The source entry: FSUIPC.AIPlaneInfo or AIInfoXP.</summary>
    Public ReadOnly Property AITrafficData As Object
        Get
            If _AIInfoXP IsNot Nothing Then Return _AIInfoXP
            Return _AIInfo
        End Get
    End Property

    Public ReadOnly Property ObjectID As Integer
        Get
            If _AIInfo IsNot Nothing Then Return _AIInfo.ObjectID
            If _AIInfoXP IsNot Nothing Then Return _AIInfoXP.id
            Return 0
        End Get
    End Property

    ''' <summary>Still in the simulator's traffic list at the last refresh.</summary>
    Public ReadOnly Property IsActive As Boolean
        Get
            If _AIInfoXP IsNot Nothing Then Return True
            If _AIInfo Is Nothing OrElse FSUIPCConnection.AITrafficServices Is Nothing Then Return False
            Return FSUIPCConnection.AITrafficServices.AllTraffic.Contains(_AIInfo)
        End Get
    End Property

    Public ReadOnly Property Callsign As String
        Get
            If _AIInfoXP IsNot Nothing Then Return ATCIdentifier
            Return Name
        End Get
    End Property

    ''' <summary>Ground speed in knots.</summary>
    Public ReadOnly Property GndSpeed As Double
        Get
            If _AIInfo Is Nothing AndAlso _AIInfoXP Is Nothing Then Return 0
            Return GroundSpeed
        End Get
    End Property

    ''' <summary>Speed in knots as the traffic entry gives it (its ground speed).</summary>
    Public ReadOnly Property IasKts As Integer
        Get
            Return CInt(Math.Round(GndSpeed))
        End Get
    End Property

    Public ReadOnly Property Pos_Lat As Double
        Get
            Return If(Position.Latitude, 0)
        End Get
    End Property

    Public ReadOnly Property Pos_Long As Double
        Get
            Return If(Position.Longitude, 0)
        End Get
    End Property

    ''' <summary>Name of the gate of the nearest airport the aircraft stands at (within 0.03 NM,
    ''' stopped on the ground); Nothing when it is not at a gate.</summary>
    Public ReadOnly Property GateName As String
        Get
            If Not OnGround OrElse GndSpeed >= 1 Then Return Nothing
            Dim apt As Airport = NearestAirport
            If apt Is Nothing OrElse apt.GateList Is Nothing Then Return Nothing
            Dim g = (From gt In apt.GateList Where gt.Position IsNot Nothing AndAlso Position(gt.Position) <= 0.03
                     Order By Position(gt.Position)).FirstOrDefault
            Return If(g Is Nothing, Nothing, g.Name)
        End Get
    End Property

    ''' <summary>Distance in NM from the user aircraft.</summary>
    Public Function DistanceFrom(Acft As simAcft) As Single
        If Acft Is Nothing Then Return Single.MaxValue
        Return Acft.DistanceTo(Position)
    End Function

    ''' <summary>Distance in NM to the runway's threshold.</summary>
    Public Function DistanceFromRwy(Rwy As Runway) As Single
        If Rwy Is Nothing OrElse Position Is Nothing Then Return Single.MaxValue
        Return Position(Rwy.RunwayPath.Position)
    End Function

    ''' <summary>Distance in NM to the threshold at the runway's other end.</summary>
    Public Function DistanceFromRwyOpp(Rwy As Runway) As Single
        If Rwy Is Nothing OrElse Position Is Nothing Then Return Single.MaxValue
        Return Position(Rwy.OppositeRunwayPath.Position)
    End Function

    ''' <summary>The runway the aircraft flies to: its assigned runway at its destination, or else
    ''' the runway of the nearest airport it is on final for (10 NM, 3000 ft).</summary>
    Public ReadOnly Property HeadingForRunway As Runway
        Get
            If OnGround Then Return Nothing
            Dim apt As Airport = Nothing
            If Not String.IsNullOrEmpty(DestinationAirportICAO) Then apt = FlightData.GetAirport(DestinationAirportICAO, False, True)
            If apt Is Nothing Then apt = NearestAirport
            If apt Is Nothing Then Return Nothing
            If Not String.IsNullOrEmpty(AssignedRwyName) Then
                Dim r = apt.GetRunway(AssignedRwyName)
                If r IsNot Nothing Then Return r
            End If
            If apt.Runways Is Nothing Then Return Nothing
            Return apt.Runways.FirstOrDefault(Function(r) OnFinal(10, r, 3000))
        End Get
    End Property

    ''' <summary>On the ground, moving, on a runway of the nearest airport and across its direction.</summary>
    Public ReadOnly Property IsCrossingRunway As Boolean
        Get
            If Not OnGround OrElse GndSpeed < 2 Then Return False
            Dim apt As Airport = NearestAirport
            If apt Is Nothing OrElse apt.Runways Is Nothing Then Return False
            Return apt.Runways.Any(Function(r) OnRunway(r) AndAlso
                                       Math.Abs(Geo.TurnToBearingDegrees(HeadingMag, r.Heading)) > 45 AndAlso
                                       Math.Abs(Geo.TurnToBearingDegrees(HeadingMag, r.Heading)) < 135)
        End Get
    End Property

    ''' <summary>Stopped on the ground next to (not on) the named runway of the nearest airport.</summary>
    Public Function IsHoldingShort(RwyName As String) As Boolean
        If Not OnGround OrElse GndSpeed >= 1 Then Return False
        Dim apt As Airport = NearestAirport
        If apt Is Nothing Then Return False
        Dim rwy = apt.GetRunway(RwyName)
        If rwy Is Nothing Then Return False
        Return NearRunway(rwy) AndAlso Not OnRunway(rwy)
    End Function

    Public ReadOnly Property Type As AITrafficType
        Get
            If Not OnGround Then Return AITrafficType.Airborne
            If IsCrossingRunway Then Return AITrafficType.TaxingToDepartAndCross
            If GndSpeed >= 2 Then Return AITrafficType.Taxiing
            Return AITrafficType.Parked
        End Get
    End Property

    Public Shared Widening Operator CType(info As FSUIPC.AIPlaneInfo) As simAIAcft
        If info Is Nothing Then Return Nothing
        Return New simAIAcft(info)
    End Operator

    Public Shared Narrowing Operator CType(acft As simAIAcft) As FSUIPC.AIPlaneInfo
        If acft Is Nothing Then Return Nothing
        Return acft._AIInfo
    End Operator
End Class

''' <summary>What an AI aircraft is doing, as far as the controllers care.</summary>
Public Enum AITrafficType As Integer
    Parked = 0
    Taxiing = 1
    TaxingToDepartAndCross = 2
    Airborne = 3
End Enum
