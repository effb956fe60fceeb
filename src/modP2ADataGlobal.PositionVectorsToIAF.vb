Partial Public Module modP2ADataGlobal

    ' Identifiers and names CreateFPRoute and AddFPWaypoints give the approach legs that end
    ' nowhere in particular: the initial fix, heading and course legs (followed by the course or
    ' the bearing), altitude-terminated legs (followed by the altitude) and vector legs. A leg
    ' whose identifier starts with gcMissApprRoute (the missed approach point) ends a route built
    ' without its missed approach.
    Public Const gcIFFPWpt As String = "IF"
    Public Const gcHDGDirRadOut As String = "HDG"
    Public Const gcDirectHeadingWpt As String = "DIR"
    Public Const gcHDGDirAlt As String = "ALT"
    Public Const gcVectorWptIdentifierPrefix As String = "VEC"
    Public Const gcMissApprRoute As String = "MAP"

    ''' <summary>
    ''' A copy of the approach (its own waypoint list, the same waypoints) led by an IAF waypoint at
    ''' FromPos to be crossed at Altitude feet, the point the vectors to the approach start from.
    ''' The given approach's list is left as it is.
    ''' </summary>
    Public Function PrepareApproachToDisplayVectorsToIAF(ByVal Appr As ApproachPlan, ByVal FromPos As GeoPoint,
                                                         ByVal Altitude As Integer) As ApproachPlan
        If Appr Is Nothing OrElse FromPos Is Nothing Then Return Nothing
        Dim FAprp As ApproachPlan = CType(Appr.Clone, ApproachPlan)
        FAprp.ActiveWaypoints = New List(Of FPWpt)(FAprp.ActiveWaypoints)

        Dim magvar As Single = 0
        If Appr.Airport IsNot Nothing AndAlso Appr.Airport.MagVar.HasValue Then magvar = Appr.Airport.MagVar.Value
        Dim IAF As New FPWpt With {.Identifier = gcIAF, .Name = gcIAF, .Position = FromPos, .Via = gVector,
                                   .Type = FPWaypointType.UserDefined, .OwnerType = FPWptOwnerType.APPR, .MagVar = magvar}
        IAF.TargetAltitudeCalculated = False
        IAF.TargetAltitude = Altitude
        FAprp.InsertWptIntoActiveApproachRoute(0, IAF)
        Return FAprp
    End Function

End Module
