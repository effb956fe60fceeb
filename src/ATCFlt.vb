Imports P2A2021.Geo

''' <summary>
''' The flight as ATC sees it (gATCFlt): its flight-phase state machine, the active waypoint of the
''' ATC flight plan, the assigned squawk, the call sign in its spoken forms, the departure and
''' destination airports and the distances and times the triggers measure. onSecondTimerFired runs
''' the state machine once a second.
''' </summary>
Public Class ATCFlt

    Public State As New P2AStateMachine(FlightState.Initialized)

    Private mNextWaypoint As FPWpt
    Private mSquawkCode As String = ""
    Private ReadOnly mRandom As New Random

    Public Sub New()
        RegisterStateTriggers()
    End Sub

#Region "State triggers"
    ''' <summary>
    ''' Registers, for each flight state, the triggers the state machine checks in that state. Each
    ''' trigger X runs P2AStateMachine.CheckX.
    ''' </summary>
    Private Sub RegisterStateTriggers()
        Dim airborne() As FlightTrigger = {FlightTrigger.DynamicFlightTrigger, FlightTrigger.DirectToWaitOver, FlightTrigger.OffAssignedFrequency}
        Dim add = Sub(st As FlightState, trgs() As FlightTrigger)
                      State.CheckTriggers(st, trgs)
                  End Sub

        add(FlightState.FlightPlanReadbackCorrect, {FlightTrigger.ArriveAtDepartureRunway})
        add(FlightState.TaxiOut, {FlightTrigger.ArriveAtDepartureRunway, FlightTrigger.ArrivedAtCrossRunwayHoldPt, FlightTrigger.DirectToWaitOver})
        add(FlightState.TaxiUnmonitored, {FlightTrigger.ArriveAtDepartureRunway})
        add(FlightState.WaitingToCrossRunway, {FlightTrigger.ClearedToCrossRunway})
        add(FlightState.AtDepartureRunway, {FlightTrigger.NumberOneForDeparture, FlightTrigger.ArrivedAtTakeoffPoint})
        add(FlightState.NumberOneForDeparture, {FlightTrigger.RunwayClearForTakeoff, FlightTrigger.LineUpPositionClear, FlightTrigger.ArrivedAtTakeoffPoint})
        add(FlightState.WaitingForLineUpPositionClear, {FlightTrigger.LineUpPositionClear})
        add(FlightState.ClearedToLineUpAndWait, {FlightTrigger.FinalClearForTakeoff, FlightTrigger.RunwayClearForTakeoff, FlightTrigger.ArrivedAtTakeoffPoint})
        add(FlightState.AtTakeoffPoint, {FlightTrigger.FinalClearForTakeoff, FlightTrigger.RunwayClearForTakeoff})
        add(FlightState.ClearedForTakeoff, {FlightTrigger.ReachedTowerRadius, FlightTrigger.ReachedDepartureManualTermination, FlightTrigger.AboveSIDAltitudeRestriction})
        add(FlightState.TakeoffIFR, {FlightTrigger.ReachedTowerRadius, FlightTrigger.ReachedDepartureManualTermination, FlightTrigger.AboveSIDAltitudeRestriction})
        add(FlightState.TakeoffVFR, {FlightTrigger.ReachedTowerRadius})

        add(FlightState.DepartureIFR, airborne.Concat({FlightTrigger.ReachedDepartureRadius, FlightTrigger.ReachedNextClimbAltitude,
            FlightTrigger.ReachedDepartureManualTermination, FlightTrigger.AboveSIDAltitudeRestriction, FlightTrigger.OffEnRouteCourse,
            FlightTrigger.OffAssignedHeading, FlightTrigger.OffRestrictedSpeed, FlightTrigger.OffAltitudeSpeed,
            FlightTrigger.AboveAssignedAltitude, FlightTrigger.ReachedNextFltPlanWaypoint}).ToArray)
        add(FlightState.DepartureVFR, {FlightTrigger.ReachedTowerRadius, FlightTrigger.ReachedDepartureRadius})
        add(FlightState.DepartureVFRFlightFollowing, airborne.Concat({FlightTrigger.ReachedDepartureRadius, FlightTrigger.ReachedCenterRadius}).ToArray)

        add(FlightState.EnRouteIFR, airborne.Concat({FlightTrigger.ReachedCenterRadius, FlightTrigger.ReachedNextClimbAltitude,
            FlightTrigger.ReachedArrivalSetup, FlightTrigger.ReachedTOD, FlightTrigger.OffEnRouteCourse, FlightTrigger.OffEnRouteAltitude,
            FlightTrigger.AboveAssignedAltitude, FlightTrigger.OffAltitudeSpeed, FlightTrigger.ReachedNextFltPlanWaypoint,
            FlightTrigger.ReachedVectorStartPoint}).ToArray)
        add(FlightState.EnRouteVFRFlightFollow, airborne.Concat({FlightTrigger.ReachedCenterRadius, FlightTrigger.ReachedArrivalSetup,
            FlightTrigger.ReachedApproachRadius}).ToArray)
        add(FlightState.EnRouteVFR, {FlightTrigger.ReachedDestinationTowerRadius})

        Dim descent() As FlightTrigger = airborne.Concat({FlightTrigger.ReachedTODNextAltitude, FlightTrigger.ReachedArrivalSetup,
            FlightTrigger.ReachedApproachRadius, FlightTrigger.OffEnRouteCourse, FlightTrigger.BelowAssignedAltitude,
            FlightTrigger.AboveAssignedAltitude, FlightTrigger.OffAltitudeSpeed, FlightTrigger.ReachedNextFltPlanWaypoint,
            FlightTrigger.ReachedVectorStartPoint}).ToArray
        add(FlightState.IFRDescent, descent)
        add(FlightState.TODDescent, descent)
        Dim star() As FlightTrigger = airborne.Concat({FlightTrigger.ReachedFirstSTARWaypoint, FlightTrigger.ReachedNextSTARWaypoint,
            FlightTrigger.ReachedLastSTARWaypoint, FlightTrigger.ReachedArrivalManualTermination, FlightTrigger.ReachedTODNextAltitude,
            FlightTrigger.OffRestrictedSpeed, FlightTrigger.ReachedApproachRadius, FlightTrigger.ReachedVectorStartPoint}).ToArray
        add(FlightState.STARDescent, star)
        add(FlightState.STARArrival, star)
        add(FlightState.APPRDescent, airborne.Concat({FlightTrigger.ReachedApproachIAF, FlightTrigger.ReachedFirstApproachWaypoint,
            FlightTrigger.ReachedApproachInitialFix, FlightTrigger.ReachedApproachDelayedDescent, FlightTrigger.BelowAssignedAltitude}).ToArray)

        Dim vectored() As FlightTrigger = airborne.Concat({FlightTrigger.ReachedVectorStartPoint, FlightTrigger.ReachedFirstVectoredApproachWaypoint,
            FlightTrigger.ReachedNextVectoredApproachWaypoint, FlightTrigger.ReachedLastVectoredApproachWaypoint,
            FlightTrigger.OffAssignedHeading, FlightTrigger.PendingReturnToCourse}).ToArray
        add(FlightState.IFRVectoredArrival, vectored)
        add(FlightState.VectoredVisualApproach, vectored.Concat({FlightTrigger.ReachedDestinationTowerRadius}).ToArray)
        Dim vfrArrival() As FlightTrigger = {FlightTrigger.ReachedApproachRadius, FlightTrigger.ReachedDestinationTowerRadius}
        add(FlightState.VFRArrival, vfrArrival)
        add(FlightState.VFRFlightFollowArrival, vfrArrival)
        add(FlightState.VFRVectoredArrival, vfrArrival)

        add(FlightState.ClearedForApproach, {FlightTrigger.ReachedNextApproachWaypoint, FlightTrigger.ReachedLastApproachWaypoint,
            FlightTrigger.OffApproachCourse, FlightTrigger.ReturnedToApproachCourse, FlightTrigger.OffApproachAltitude,
            FlightTrigger.ReachedDestinationTowerRadius, FlightTrigger.Reached2MileFinal})
        add(FlightState.ClearedForVectoredApproach, {FlightTrigger.ReachedNextVectoredApproachWaypoint, FlightTrigger.ReachedLastVectoredApproachWaypoint,
            FlightTrigger.OffApproachCourse, FlightTrigger.ReturnedToApproachCourse, FlightTrigger.OffApproachHeading,
            FlightTrigger.ReachedDestinationTowerRadius})
        add(FlightState.ClearedToLand, {FlightTrigger.Reached2MileFinal, FlightTrigger.LandingTouchdown})
        add(FlightState.ClearedTouchAndGo, {FlightTrigger.Reached2MileFinal, FlightTrigger.LandingTouchdown})
        add(FlightState.LandingPattern, {FlightTrigger.LandingTouchdown})
        add(FlightState.MissedApproach, airborne.Concat({FlightTrigger.ReachedApproachRadius}).ToArray)
        add(FlightState.LandingRoll, {FlightTrigger.ClearOfActiveRunway})
        add(FlightState.TouchAndGoLandingRoll, {FlightTrigger.ClearOfActiveRunway})
    End Sub

    ''' <summary>
    ''' Once a second (gMainSecondTimerFired): picks an active waypoint when none is set, or moves it
    ''' on as the GPS's tracking (whose tick runs first) sequences on passage, and runs the triggers
    ''' of the current state.
    ''' </summary>
    Public Sub onSecondTimerFired()
        If gSim Is Nothing OrElse gAcft Is Nothing Then Return
        Try
            If NextWaypoint Is Nothing AndAlso gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Route IsNot Nothing AndAlso gATCFlightPlan.Route.Count > 1 Then
                SetNearestActiveWaypoint()
            ElseIf gATCFlightPlan IsNot Nothing AndAlso gGPS.NextWaypoint IsNot Nothing Then
                ' Once the GPS has passed this fix, its waypoint is a later one of the ATC route (the
                ' same fix, by Equals); in the approach states the GPS shows this one, which stays.
                Dim idx As Integer = gATCFlightPlan.Route.IndexOf(NextWaypoint)
                Dim gpsIdx As Integer = gATCFlightPlan.Route.IndexOf(gGPS.NextWaypoint)
                If idx >= 0 AndAlso gpsIdx > idx Then SetNextWaypoint(gATCFlightPlan.Route(gpsIdx))
            End If
            State.CheckActiveTriggers()
        Catch ex As Exception
            Trace.WriteLine("ATCFlt.onSecondTimerFired: " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Airports and departure"
    Public Property DepartureAirport As Airport
    Public Property DestinationAirport As Airport
    Public Property DestinationAirportICAOCode As String = ""
    Public Property DepartureType As DepartureType = DepartureType.None
    Public Property VFRFlightFollowingActivated As Boolean
    Public Property IsAwaitingVectorStart As Boolean
    Public Property SIDClimbRestrictionAltitude As Integer
    Public Property ActiveSpeedRestriction As Integer

    Public Sub SetDepartureAirport(ICAOCode As String)
        If String.IsNullOrEmpty(ICAOCode) Then Return
        Dim apt As Airport = FlightData.GetAirport(ICAOCode, False, True)
        If apt IsNot Nothing Then DepartureAirport = apt
    End Sub

    Public Sub SetDestinationAirport(ICAOCode As String)
        If String.IsNullOrEmpty(ICAOCode) Then Return
        Dim apt As Airport = FlightData.GetAirport(ICAOCode, False, True)
        If apt IsNot Nothing Then
            DestinationAirport = apt
            DestinationAirportICAOCode = apt.ICAO_Code
        End If
    End Sub

    ''' <summary>
    ''' Makes the ATC route a direct leg from the aircraft's position to the airport and activates it.
    ''' </summary>
    Public Sub CalculateDirectRouteTo(Apt As Airport)
        If Apt Is Nothing OrElse gAcft Is Nothing Then Return
        If gATCFlightPlan Is Nothing Then gATCFlightPlan = New FltPlan With {.Type = FlightPlanType.VFR}
        Dim here As New FPWpt("PPOS", gAcft.Position, FPWaypointType.Unknown)
        Dim there As New FPWpt(Apt)
        there.PreviousWaypoint = here
        here.SubsequentWaypoint = there
        gATCFlightPlan.Route.Clear()
        gATCFlightPlan.Route.Add(here)
        gATCFlightPlan.Route.Add(there)
        here.Passed = True
        SetNextWaypoint(there)
    End Sub
#End Region

#Region "Squawk"
    ''' <summary>
    ''' The assigned transponder code as four digits; the VFR code while none is assigned (callers
    ''' compare it with the transponder as a number).
    ''' </summary>
    Public Property SquawkCode As String
        Get
            If mSquawkCode = "" Then Return gVFRSquawkCode.ToString("0000")
            Return mSquawkCode
        End Get
        Set(value As String)
            mSquawkCode = If(value, "")
        End Set
    End Property

    ''' <summary>The code spelled digit by digit, e.g. "One Two Three Four".</summary>
    Public ReadOnly Property SpokenSquawkCode As String
        Get
            Return GeneratePhonetic(SquawkCode).Trim
        End Get
    End Property

    ''' <summary>
    ''' Assigns a random four-digit octal code, never 1200 (VFR), 7500, 7600, 7700 or the VFR code.
    ''' </summary>
    Public Sub GenerateRandomSquawkCode()
        Dim code As String
        Do
            code = ""
            For i As Integer = 1 To 4
                code &= mRandom.Next(0, 8).ToString
            Next
        Loop While code.StartsWith("0") OrElse {"1200", "7500", "7600", "7700", gVFRSquawkCode.ToString("0000")}.Contains(code)
        SquawkCode = code
    End Sub

    Public Sub SetVFRSquawkCode()
        SquawkCode = gVFRSquawkCode.ToString("0000")
    End Sub
#End Region

#Region "Call sign"
    Public ReadOnly Property CallSign As String
        Get
            If gCallSign Is Nothing Then Return ""
            Return gCallSign.FullCallSign
        End Get
    End Property

    Public ReadOnly Property FullCallSign As String
        Get
            Return CallSign
        End Get
    End Property

    Public ReadOnly Property SpokenCallSign As String
        Get
            Return getPhoneticCallSign(False)
        End Get
    End Property
    Public ReadOnly Property SpokenFullCallSign As String
        Get
            Return getPhoneticFullCallSign(False)
        End Get
    End Property
    Public ReadOnly Property SpokenTailCallSign As String
        Get
            Return getPhoneticTailCallSign()
        End Get
    End Property
    Public ReadOnly Property SpokenShortCallSign As String
        Get
            Return getPhoneticShortCallSign(False)
        End Get
    End Property
    Public ReadOnly Property SpokenAirlineCallSign As String
        Get
            Return getAirlineCallSign(False)
        End Get
    End Property
    Public ReadOnly Property USSpokenFullCallSign As String
        Get
            Return getPhoneticFullCallSign(True)
        End Get
    End Property
    Public ReadOnly Property USSpokenCallSign As String
        Get
            Return getPhoneticCallSign(True)
        End Get
    End Property
    Public ReadOnly Property USSpokenAirlineCallSign As String
        Get
            Return getAirlineCallSign(True)
        End Get
    End Property
    Public ReadOnly Property USSpokenShortCallSign As String
        Get
            Return getPhoneticShortCallSign(True)
        End Get
    End Property

    Private Shared Function NormalizeCallSign(s As String) As String
        If s Is Nothing Then Return ""
        Return String.Join(" ", s.ToLower.Replace("-", " ").Replace(",", " ").Replace(".", " ").Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    ''' <summary>
    ''' True when the text is one of the flight's valid spoken call signs (case, dashes and
    ''' punctuation ignored).
    ''' </summary>
    Public Function CallSignIsValid(Text As String) As Boolean
        If String.IsNullOrEmpty(Text) Then Return False
        If gValidCallSigns.Count = 0 Then GenerateValidCallSigns()
        Dim t As String = NormalizeCallSign(Text)
        If t = "" Then Return False
        Return gValidCallSigns.Any(Function(cs) NormalizeCallSign(cs) = t) OrElse
               (CallSign <> "" AndAlso NormalizeCallSign(CallSign) = t)
    End Function

    ''' <summary>
    ''' True when the phrase contains one of the flight's valid spoken call signs.
    ''' </summary>
    Public Function PhraseContainsValidCallSign(Phrase As String) As Boolean
        If String.IsNullOrEmpty(Phrase) Then Return False
        If gValidCallSigns.Count = 0 Then GenerateValidCallSigns()
        Dim t As String = " " & NormalizeCallSign(Phrase) & " "
        Return gValidCallSigns.Any(Function(cs) NormalizeCallSign(cs) <> "" AndAlso t.Contains(" " & NormalizeCallSign(cs) & " "))
    End Function

    ''' <summary>
    ''' Adds ", " and the spoken call sign to a phrase that carries no call sign.
    ''' </summary>
    Public Sub AppendCallSignToPhrase(ByRef Phrase As String)
        If Phrase Is Nothing Then Phrase = ""
        If Not PhraseContainsValidCallSign(Phrase) Then
            Phrase = Phrase.TrimEnd & ", " & SpokenCallSign
        End If
    End Sub
#End Region

#Region "Weather and altitudes"
    Public Property LastReportedAltimeter As Single
    Public Property LastReportedAltitude As Single
    Public Property LastReportedHeading As Single

    Private mCurrentAltimeter As Single

    ''' <summary>
    ''' The altimeter ATC reports: the last one a controller gave, else the nearest reporting
    ''' station's, or the aircraft's own setting when none is known.
    ''' </summary>
    Public Property CurrentAltimeter As Single
        Get
            If mCurrentAltimeter > 0 Then Return mCurrentAltimeter
            If gAcft Is Nothing Then Return 0
            Dim a As Single = 0
            Try
                a = gAcft.NearestAltimeter
            Catch ex As Exception
            End Try
            If a <= 0 Then a = CurrentAcftAltimeter
            Return a
        End Get
        Set(value As Single)
            mCurrentAltimeter = value
        End Set
    End Property

    Public ReadOnly Property CurrentAcftAltimeter As Single
        Get
            If gAcft Is Nothing OrElse gSim Is Nothing Then Return 0
            Return gAcft.CurrentAltimeter
        End Get
    End Property

    Public ReadOnly Property SpokenAltimeterSetting As String
        Get
            Return GenerateAltimeterPhonetic(CurrentAltimeter)
        End Get
    End Property

    Public ReadOnly Property SpokenWinds(Apt As Airport) As String
        Get
            If Apt Is Nothing Then Return ""
            Return modGlobalSpeech.SpokenWinds(Apt)
        End Get
    End Property

    Public ReadOnly Property CurrentTransitionAltitude As Integer
        Get
            If gAcft Is Nothing Then Return 18000
            Dim apt As Airport = If(DestinationAirport, gAcft.NearestLandAirport)
            If apt IsNot Nothing AndAlso apt.TransitionAltitude.HasValue AndAlso apt.TransitionAltitude > 0 Then Return apt.TransitionAltitude.Value
            Return FlightData.GetNearestTransitionAltitude(gAcft.Position, 150)
        End Get
    End Property

    Public ReadOnly Property CurrentTransitionFlightLevelAltitude As Integer
        Get
            If gAcft IsNot Nothing Then
                Dim apt As Airport = If(DestinationAirport, gAcft.NearestLandAirport)
                If apt IsNot Nothing Then Return apt.TransitionFlightLevelAltitude
            End If
            Return CurrentTransitionAltitude
        End Get
    End Property

    ''' <summary>
    ''' The lowest altitude ATC assigns on the rest of the route: the highest minimum safe altitude
    ''' of the waypoints not yet passed, rounded up to 1000 ft, or 1500 ft above the destination.
    ''' </summary>
    Public ReadOnly Property FlightMinAltitude As Integer
        Get
            Dim msa As Integer = 0
            If gATCFlightPlan IsNot Nothing AndAlso gATCFlightPlan.Route IsNot Nothing Then
                For Each w As FPWpt In gATCFlightPlan.Route
                    If Not w.Passed AndAlso w.MinSafeAltitude > msa Then msa = w.MinSafeAltitude
                Next
            End If
            If msa > 0 Then Return CInt(Math.Ceiling(msa / 1000.0) * 1000)
            Dim elev As Single = 0
            If DestinationAirport IsNot Nothing Then elev = DestinationAirport.ElevationFt
            Return CInt(Math.Ceiling((elev + 1500) / 500.0) * 500)
        End Get
    End Property
#End Region

#Region "Waypoints"
    ''' <summary>
    ''' The active waypoint of the ATC route; setting it raises gActiveATCWaypointChanged.
    ''' </summary>
    Public Property NextWaypoint As FPWpt
        Get
            Return mNextWaypoint
        End Get
        Set(value As FPWpt)
            If value Is mNextWaypoint Then Return
            mNextWaypoint = value
            If value IsNot Nothing Then gOnActiveATCWaypointChanged(value)
        End Set
    End Property

    ''' <summary>
    ''' Makes the waypoint active and marks the waypoints before it passed.
    ''' </summary>
    Public Sub SetNextWaypoint(NxtWpt As FPWpt)
        If NxtWpt Is Nothing Then
            mNextWaypoint = Nothing
            Return
        End If
        Dim x As FPWpt = NxtWpt.PreviousWaypoint
        Do While x IsNot Nothing AndAlso Not x.Passed
            x.Passed = True
            x = x.PreviousWaypoint
        Loop
        NextWaypoint = NxtWpt
        SetWaypointSpeedRestriction(NxtWpt)
    End Sub

    ''' <summary>
    ''' Finds the route waypoint ahead of the aircraft and makes it active. On the ground at the
    ''' departure airport that is the first waypoint after the departure.
    ''' </summary>
    Public Sub SetNearestActiveWaypoint()
        If gATCFlightPlan Is Nothing OrElse gATCFlightPlan.Route Is Nothing OrElse gATCFlightPlan.Route.Count < 2 Then Return
        If gAcft Is Nothing OrElse gAcft.Position Is Nothing OrElse gAcft.Position.IsEmpty Then
            gATCFlightPlan.Route(0).Passed = True
            SetNextWaypoint(gATCFlightPlan.Route(1))
            Return
        End If
        If gAcft.OnGround Then
            Dim apt As Airport = gAcft.NearestLandAirport
            If apt IsNot Nothing AndAlso gATCFlightPlan.DepartureAirport IsNot Nothing AndAlso apt.ICAO_Code = gATCFlightPlan.DepartureAirport.ICAO_Code Then
                gATCFlightPlan.Route(0).Passed = True
                SetNextWaypoint(gATCFlightPlan.Route(1))
                Return
            End If
        End If
        Dim w As FPWpt = gATCFlightPlan.FindNextWaypoint(gAcft.Position, gAcft.MagHeading)
        If w IsNot Nothing AndAlso gATCFlightPlan.Route.Contains(w) Then
            SetNextWaypoint(w)
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next waypoint of the assigned approach: the one after the active waypoint, or
    ''' the first not passed.
    ''' </summary>
    Public Sub SetNextApproachWaypoint()
        If gATC Is Nothing OrElse gATC.AssignedApproach Is Nothing Then Return
        Dim wpts As List(Of FPWpt) = gATC.AssignedApproach.ActiveWaypoints
        If wpts Is Nothing OrElse wpts.Count = 0 Then Return
        Dim idx As Integer = If(NextWaypoint Is Nothing, -1, wpts.IndexOf(NextWaypoint))
        If idx >= 0 AndAlso idx < wpts.Count - 1 Then
            NextWaypoint.Passed = True
            SetNextWaypoint(wpts(idx + 1))
        ElseIf idx < 0 Then
            Dim w As FPWpt = wpts.FirstOrDefault(Function(p) Not p.Passed)
            If w IsNot Nothing Then SetNextWaypoint(w)
        End If
    End Sub

    ''' <summary>
    ''' The speed restriction in force from the waypoint: its maximum speed when it has one.
    ''' </summary>
    Public Sub SetWaypointSpeedRestriction(Wpt As FPWpt)
        If Wpt Is Nothing Then Return
        If Wpt.SpeedConstraint <> SpeedConstraint.NoRestriction AndAlso Wpt.MaxSpeed > 0 Then
            ActiveSpeedRestriction = Wpt.MaxSpeed
        ElseIf Wpt.FirstSpeed.HasValue AndAlso Wpt.FirstSpeed.Value > 0 Then
            ActiveSpeedRestriction = Wpt.FirstSpeed.Value
        End If
    End Sub
#End Region

#Region "Distances and times"
    ''' <summary>Direct distance in NM from the aircraft to the waypoint.</summary>
    Public Function DistanceToWaypoint(Wpt As FPWpt) As Single
        If Wpt Is Nothing OrElse gAcft Is Nothing OrElse Wpt.Position Is Nothing Then Return Single.MaxValue
        Return gAcft(Wpt.Position)
    End Function

    ''' <summary>Distance in NM the aircraft is from a waypoint already flown past.</summary>
    Public Function DistancePastWaypoint(Wpt As FPWpt) As Single
        If Wpt Is Nothing OrElse gAcft Is Nothing OrElse Wpt.Position Is Nothing Then Return 0
        Return gAcft(Wpt.Position)
    End Function

    ''' <summary>Seconds to the waypoint at the present ground speed, Single.MaxValue when slower than 30 kt.</summary>
    Public Function SecondsToWaypoint(Wpt As FPWpt) As Single
        If Wpt Is Nothing OrElse gAcft Is Nothing OrElse gAcft.GSKts <= 30 Then Return Single.MaxValue
        Return DistanceToWaypoint(Wpt) / gAcft.GSKts * 3600
    End Function

    ''' <summary>Cross-track distance in NM from the leg that ends at the active waypoint.</summary>
    Public ReadOnly Property DistanceOffCourse As Single
        Get
            If gAcft Is Nothing OrElse NextWaypoint Is Nothing OrElse NextWaypoint.PreviousWaypoint Is Nothing Then Return 0
            Return CSng(GetDistanceOffCourseNM(NextWaypoint.PreviousWaypoint.Position, NextWaypoint.Position, gAcft.Position))
        End Get
    End Property

    ''' <summary>
    ''' Lead distance in NM to start a standard-rate turn from one track to another at this speed.
    ''' </summary>
    Public Function DistanceForTurn(FromTrack As Single, ToTrack As Single, GSKts As Single) As Single
        Dim delta As Double = Math.Abs(((ToTrack - FromTrack) Mod 360 + 540) Mod 360 - 180)
        Dim r As Double = GetTurnRadius(Math.Max(GSKts, 60), 3)
        Return CSng(r * Math.Tan(Deg2Rad(Math.Min(delta, 170) / 2)))
    End Function

    ''' <summary>
    ''' Lead distance in NM to turn from the heading to the bearing of the active waypoint; the
    ''' standard-rate turn radius when there is no active waypoint.
    ''' </summary>
    Public Function TurnToWaypointRadius(Heading As Single, GSKts As Single) As Single
        If NextWaypoint Is Nothing OrElse gAcft Is Nothing OrElse NextWaypoint.Position Is Nothing Then
            Return CSng(GetTurnRadius(Math.Max(GSKts, 60), 3))
        End If
        Return DistanceForTurn(Heading, gAcft.GetBearingToFix(NextWaypoint.Position), GSKts)
    End Function

    ''' <summary>TurnToWaypointRadius as the indexer: gATCFlt(Heading, GSKts).</summary>
    Default Public ReadOnly Property TurnRadius(Heading As Single, GSKts As Single) As Single
        Get
            Return TurnToWaypointRadius(Heading, GSKts)
        End Get
    End Property

    ''' <summary>Distance in NM along the ATC route from the aircraft to the destination.</summary>
    Public ReadOnly Property DistanceToDestination As Single
        Get
            If gAcft Is Nothing Then Return 0
            If NextWaypoint Is Nothing OrElse gATCFlightPlan Is Nothing Then
                If DestinationAirport IsNot Nothing Then Return gAcft.GetDistanceToAirport(DestinationAirport)
                Return 0
            End If
            Dim d As Single = DistanceToWaypoint(NextWaypoint)
            Dim idx As Integer = gATCFlightPlan.Route.IndexOf(NextWaypoint)
            If idx > -1 Then
                For x As Integer = idx + 1 To gATCFlightPlan.Route.Count - 1
                    d += gATCFlightPlan.Route(x).TrackDistance
                Next
            End If
            Return d
        End Get
    End Property

    ''' <summary>Minutes to the active waypoint at the present ground speed, 0 below 30 kt.</summary>
    Public ReadOnly Property TimeToNextWaypoint As Single
        Get
            If gAcft Is Nothing OrElse gAcft.GSKts <= 30 OrElse NextWaypoint Is Nothing Then Return 0
            Return CSng(Math.Round(DistanceToWaypoint(NextWaypoint) / gAcft.GSKts * 60, 2))
        End Get
    End Property

    ''' <summary>Minutes to the destination at the present ground speed, 0 below 30 kt.</summary>
    Public ReadOnly Property TimeToDestination As Single
        Get
            If gAcft Is Nothing OrElse gAcft.GSKts <= 30 Then Return 0
            Dim d As Single = DistanceToDestination
            If d <= 0 Then Return 0
            Return CSng(Math.Round(d / gAcft.GSKts * 60, 2))
        End Get
    End Property
#End Region

End Class
