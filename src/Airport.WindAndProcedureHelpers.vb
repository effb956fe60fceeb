''' <summary>
''' More of the airport (none stored): distance to a point, runway lists for the wind, and the
''' arrival and departure procedure choices the other pieces call.
''' </summary>
Partial Public Class Airport

    ''' <summary>
    ''' Identifier of a STAR's last waypoint that only marks where VNAV starts; the waypoint
    ''' before it is used instead.
    ''' </summary>
    Private Const MAX_VNAV_START_WPTS As String = "VNAV START"
    ''' <summary>
    ''' Runway name a STAR plan has when it was made for no runway ("RW" with nothing after it).
    ''' </summary>
    Private Const NO_RUNWAY_ASSIGNED As String = "RW"

    Public ReadOnly Property ICAOCode As String
        Get
            Return ICAO_Code
        End Get
    End Property

    ''' <summary>
    ''' Name of the active arrival runway ("" without one).
    ''' </summary>
    Public ReadOnly Property ArrivalRunwayName As String
        Get
            If ActiveArrivalRunway Is Nothing Then Return ""
            Return ActiveArrivalRunway.Name
        End Get
    End Property

    ''' <summary>
    ''' The words of the airport's name (split at spaces and punctuation), for the speech
    ''' grammar.
    ''' </summary>
    Public Function GetAirportNamePhraseArray() As String()
        If String.IsNullOrEmpty(Name) Then Return New String() {}
        Return Name.Split({" "c, "-"c, "/"c, ","c, "."c, "("c, ")"c, "'"c}, StringSplitOptions.RemoveEmptyEntries).
            Where(Function(w) w.Any(Function(c) Char.IsLetterOrDigit(c))).Distinct.ToArray
    End Function

    ''' <summary>
    ''' New weather from the weather service: when it is this airport's, it becomes the current
    ''' weather and the active runways are chosen again for the new wind.
    ''' </summary>
    Private Sub WeatherChanged(ByVal NewW As METAR)
        If NewW Is Nothing OrElse String.IsNullOrEmpty(NewW.ICAO) OrElse String.IsNullOrEmpty(ICAO_Code) Then Exit Sub
        If Not String.Equals(NewW.ICAO, ICAO_Code, StringComparison.OrdinalIgnoreCase) Then Exit Sub
        mCurrentWeather = NewW
        _CurrentWeatherLastUpdate = Now
        SetActiveRunways(False)
    End Sub

    ''' <summary>
    ''' The code the navigation data files this airport's ILSs under (its ICAO code).
    ''' </summary>
    Public ReadOnly Property AerodromeCode As String
        Get
            If ICAO_Code Is Nothing Then Return ""
            Return ICAO_Code
        End Get
    End Property

    ''' <summary>
    ''' The gate kind for an aircraft size.
    ''' </summary>
    Private Shared Function GetGateType(ByVal Size As GroundTypeCode) As ParkingAreaType
        Select Case Size
            Case GroundTypeCode.Small : Return ParkingAreaType.Gate_Small
            Case GroundTypeCode.Heavy : Return ParkingAreaType.Gate_Heavy
            Case Else : Return ParkingAreaType.Gate_Medium
        End Select
    End Function

    ''' <summary>
    ''' Runways open for takeoff.
    ''' </summary>
    Public ReadOnly Property TakeoffRunways As List(Of Runway)
        Get
            If Runways Is Nothing Then Return New List(Of Runway)
            Return Runways.Where(Function(rw) rw.Takeoff.GetValueOrDefault(False)).ToList
        End Get
    End Property

    ''' <summary>
    ''' Headwind component in knots of a wind on a runway (negative for a tailwind).
    ''' </summary>
    Private Shared Function HeadwindKts(ByVal Rwy As Runway, ByVal WindSpd As Integer, ByVal WindDir As Integer) As Double
        If Rwy Is Nothing OrElse Not Rwy.Heading.HasValue Then Return 0
        Return WindSpd * Math.Cos(Geo.Deg2Rad(WindDir - Rwy.Heading.Value))
    End Function

    ''' <summary>
    ''' The runways in use in a wind: those within the aircraft's crosswind and tailwind limits
    ''' (Runway.WindTooHigh), in the one direction most into the wind (the best runway and its
    ''' parallels), most headwind first, then the longest. In calm wind simply the longest first.
    ''' None when no runway is within the limits.
    ''' </summary>
    Private Shared Function OrderForWind(ByVal Rwys As IEnumerable(Of Runway), ByVal WindSpd As Integer, ByVal WindDir As Integer) As List(Of Runway)
        If Rwys Is Nothing Then Return New List(Of Runway)
        Dim ordered = Rwys.Where(Function(r) Not r.WindTooHigh).
                           OrderByDescending(Function(r) Math.Round(HeadwindKts(r, WindSpd, WindDir))).
                           ThenByDescending(Function(r) r.Length.GetValueOrDefault(0)).ToList
        Return ordered.Where(Function(r) r.IsParallel(ordered(0))).ToList
    End Function

    ''' <summary>
    ''' Landing runways for the wind (see OrderForWind), or the simulator's active one and its
    ''' parallels.
    ''' </summary>
    Private Function FindLargestRunways(ByVal WindSpd As Integer, ByVal WindDir As Integer) As List(Of Runway)
        Dim simRwy As Runway = GetSIMActiveRunway(False)
        If simRwy IsNot Nothing Then Return LandingRunways.Where(Function(r) r.IsParallel(simRwy)).ToList
        Return OrderForWind(LandingRunways, WindSpd, WindDir)
    End Function

    ''' <summary>
    ''' Takeoff runways for the wind (see OrderForWind), or the simulator's active one and its
    ''' parallels.
    ''' </summary>
    Private Function GetNewActiveTakeOffRunways(ByVal WindSpd As Integer, ByVal WindDir As Integer) As List(Of Runway)
        Dim simRwy As Runway = GetSIMActiveRunway(True)
        If simRwy IsNot Nothing Then Return TakeoffRunways.Where(Function(r) r.IsParallel(simRwy)).ToList
        Return OrderForWind(TakeoffRunways, WindSpd, WindDir)
    End Function

    ''' <summary>
    ''' The simulator's active takeoff (or landing) runway here when the program follows the
    ''' simulator's runways (gMatchSIMRwy, as SetIFRDepartureRunway does), else Nothing.
    ''' </summary>
    Private Function GetSIMActiveRunway(ByVal Takeoff As Boolean) As Runway
        If gSim Is Nothing OrElse Not gMatchSIMRwy OrElse gForcePilotRunwaySelect Then Return Nothing
        Dim RwyName As String = gSim.GetSIMActiveRunwayName(ICAO_Code, Takeoff)
        If String.IsNullOrEmpty(RwyName) Then Return Nothing
        Return GetRunway(RwyName)
    End Function

    ''' <summary>
    ''' Makes sure the airport is loaded and its active runways are chosen (in case an earlier
    ''' setup was skipped).
    ''' </summary>
    Private Sub SetUpAirport(ByVal FP As FltPlan, ByVal Rwy As Runway)
        Init()
        SetActiveRunways(False)
    End Sub

    ''' <summary>
    ''' The last waypoint before the arrival: from the recommended STAR when UseRecommendedSTAR,
    ''' else the route's end (see GetLastWptFromFlightPlan).
    ''' </summary>
    Private Function GetPreviousArrivalWpt(ByVal FP As FltPlan, ByVal UseRecommendedSTAR As Boolean) As FPWpt
        Return GetLastWptFromFlightPlan(FP, UseRecommendedSTAR)
    End Function

    ''' <summary>
    ''' Last en-route waypoint of the plan (not an airport or runway); with UseSID the SID's last
    ''' waypoint when the route has none. Nothing without a plan.
    ''' </summary>
    Private Function GetLastRouteEnrouteWpt(ByVal FP As FltPlan, ByVal UseSID As Boolean) As FPWpt
        If FP Is Nothing Then Return Nothing
        Dim w = FP.ActiveRouteWpts.LastOrDefault(Function(x) x.Type <> FPWaypointType.Airport AndAlso x.Type <> FPWaypointType.Runway)
        If w Is Nothing AndAlso UseSID AndAlso FP.ActiveSIDPlan IsNot Nothing AndAlso FP.ActiveSIDPlan.ActiveWaypoints.Count > 0 Then
            w = FP.ActiveSIDPlan.ActiveWaypoints.Last
        End If
        Return w
    End Function

    ''' <summary>
    ''' The fix where the plan's route should join a STAR: its last airway/en-route waypoint.
    ''' </summary>
    Private Function GetPreferredIntx(ByVal FP As FltPlan) As Intersection
        If FP Is Nothing Then Return Nothing
        Dim w = GetLastWaypoint(FP)
        If w Is Nothing Then Return Nothing
        Return New Intersection(w)
    End Function

    ''' <summary>
    ''' A STAR plan for the runway: the recommended STAR (getRecommendedSTAR), entered by its
    ''' en-route transition when the STAR found is one. Nothing when none fits.
    ''' </summary>
    Private Function FindRecommendedSTARPlan(ByVal RwyName As String, ByVal FP As FltPlan) As STARPlan
        Dim st = getRecommendedSTAR(RwyName, FP)
        If st Is Nothing Then Return Nothing
        Dim trans As String = ""
        If st.STARSegmentType.HasValue AndAlso {STARSegmentType.EnrouteTransition, STARSegmentType.RNAVEnrouteTransition}.Contains(st.STARSegmentType.Value) Then
            trans = st.TransitionWptName
        End If
        Return CreateSTARPlan(RwyName, st.Name, trans)
    End Function

    Private Function GetBestSTARPlan(ByVal RwyName As String, ByVal FP As FltPlan) As STARPlan
        Return FindRecommendedSTARPlan(RwyName, FP)
    End Function

    ''' <summary>
    ''' Works out the recommended STAR for the IFR arrival runway (RecommendedSTARPlan). Rwy, when
    ''' given, is the runway to use instead.
    ''' </summary>
    Private Sub CheckAircraftandClearanceStatuses(ByVal FP As FltPlan, ByVal ApprType As String, ByVal UseRecommendedSTAR As Boolean,
                                                  ByVal Force As Boolean, ByVal Rwy As Runway, ByVal Announce As Boolean)
        If FP Is Nothing OrElse Not UseRecommendedSTAR Then Exit Sub
        If Rwy Is Nothing Then
            If IFRArrivalRunway Is Nothing Then SetIFRArrivalRunway(Nothing, False)
            Rwy = IFRArrivalRunway
        End If
        If Rwy Is Nothing Then Exit Sub
        If Force OrElse _RecommendedSTARPlan Is Nothing OrElse _RecommendedSTARPlan.RunwayName.Replace("RW", "") <> Rwy.Name.Replace("RW", "") Then
            _RecommendedSTARPlan = FindRecommendedSTARPlan(Rwy.Name, FP)
        End If
    End Sub

    ''' <summary>
    ''' Works out the SID for the departure runway and keeps it as the recommended SID.
    ''' </summary>
    Private Sub SetPlannedSID(ByVal RwyName As String, ByVal FP As FltPlan)
        SetSIDPlan(RwyName, FP)
        c_RecommendedSIDPlan = _SIDPlan
    End Sub

    ''' <summary>
    ''' Works out the recommended approach for Rwy from the end of the arrival (the recommended
    ''' STAR when UseRecommendedSTAR): the preferred approach of the airport's approach types, or,
    ''' when Forced and none is found, the runway's fallback approach (a visual one when the
    ''' runway has no instrument approach). Returns whether there is one.
    ''' </summary>
    Private Function SetRecommendedApproachPlan(ByVal FP As FltPlan, ByVal ApprType As String, ByVal UseRecommendedSTAR As Boolean,
                                                ByVal UseSTARForLastWpt As Boolean, ByVal Rwy As Runway, ByVal Forced As Boolean) As Boolean
        If Rwy Is Nothing Then Return False
        Dim lastWpt = GetLastWptFromFlightPlan(FP, UseRecommendedSTAR AndAlso UseSTARForLastWpt)
        mRecommendedApproachPlan = GetPreferredApproachPlan(Rwy.Name, lastWpt)
        If mRecommendedApproachPlan Is Nothing AndAlso Forced Then
            Dim fa = GetPreferredFINALAppr(Rwy.Name, lastWpt)
            If fa IsNot Nothing Then mRecommendedApproachPlan = New ApproachPlan(fa)
        End If
        Return mRecommendedApproachPlan IsNot Nothing
    End Function

End Class

''' <summary>
''' Aircraft size classes for choosing a gate.
''' </summary>
Public Enum GroundTypeCode As Integer
    Small = 0
    Medium = 1
    Heavy = 2
End Enum
