' Models one instrument approach and turns its stored legs into flyable waypoint lists. TERP_Legs
' holds the full leg sequence. MissedApproachStartIndex splits it into final-approach legs and
' missed-approach legs, and an optional APPRTransition adds legs in front of the final.
' SetActiveApproachRoute, Deserialize and InitFromClone each rebuild the private
' _ActiveApproachRoute, FinalApproachRoute and MissedApproachRoute from those legs. NextWaypoint
' then acts as a cursor into ActiveApproachRoute for the guidance members (bearing, turn distance,
' off-course distance, vectors). Several values are cached on first read and are not reset when
' the route is rebuilt.
Imports P2A2021
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports P2A2021.Geo
''' <summary>
''' Members without XmlIgnore are what XML serialization keeps. The XmlIgnore lists and waypoints
''' are run-time route state, which Deserialize or InitFromClone rebuild from the stored ids, names
''' and legs.
''' </summary>
Public Class FINALApproach
    Implements ICloneable
    Public Property Id As Integer
    Public Property ApprName As String
    Public Property RunwayName As String
    Public Property ApprType As ApproachType?
    Public Property Runway_Id As Integer
    Public Property Airport_Id As Integer
    ''' <summary>
    ''' Index into the leg list where missed-approach legs start. With 6 legs and index 4, the final
    ''' approach keeps legs 0..3, and the missed list keeps legs 3..5, because RemoveRange(0, index
    ''' - 1) removes only 3 legs. The missed list therefore starts with the last final leg.
    ''' </summary>
    Public Property MissedApproachStartIndex As Integer?
    ''' <summary>
    ''' Initialised to an empty HashSet, so a new instance can be enumerated before any transitions
    ''' are loaded.
    ''' </summary>
    Public Overridable Property APPRTransitions As ICollection(Of APPRTransition) = New HashSet(Of APPRTransition)
    Public Overridable Property Runway As Runway
    Public Overridable Property Airport As Airport
    ''' <summary>
    ''' Full ordered leg sequence (final followed by missed). Every split in this class copies it
    ''' with ToList or ToArray before trimming.
    ''' </summary>
    Public Overridable Property TERP_Legs As ICollection(Of TERP_Leg) = New HashSet(Of TERP_Leg)
    <XmlIgnore>
    Public Property ActiveTransitionRoute As New List(Of FPWpt)
    ''' <summary>
    ''' Lazy: whenever the backing list is Nothing or empty, it is rebuilt from TransitionApprLegs,
    ''' then FinalApproachLegs. The live backing list is returned, so inserts made through it
    ''' persist. A route that stays empty is rebuilt on every read.
    ''' </summary>
    Public ReadOnly Property ActiveApproachRoute As List(Of FPWpt)
        Get
            'If Active transition is something like ISLIP, this is inclusive of that
            If _ActiveApproachRoute Is Nothing OrElse _ActiveApproachRoute.Count = 0 Then
                _ActiveApproachRoute = New List(Of FPWpt)
                If Not TransitionApprLegs Is Nothing Then
                    If TransitionApprLegs.Count > 0 Then
                        _ActiveApproachRoute.AddRange(CreateFPRoute(TransitionApprLegs, False, FPWptOwnerType.APPR, Airport.MagVar))
                    End If
                End If
                If Not FinalApproachLegs Is Nothing Then
                    If FinalApproachLegs.Count > 0 Then
                        _ActiveApproachRoute.AddRange(CreateFPRoute(FinalApproachLegs, False, FPWptOwnerType.APPR, Airport.MagVar))
                    End If
                End If
            End If
            Return _ActiveApproachRoute
        End Get
    End Property
    <XmlIgnore>
    Public Property FinalApproachRoute As New List(Of FPWpt)
    <XmlIgnore>
    Public Property MissedApproachRoute As New List(Of FPWpt)
    <XmlIgnore>
    Public Property VectoredApproachRoute As New List(Of FPWpt)
    <XmlIgnore>
    Public Property VFRPatternDirection As String    'For Circle-to-land, VFR approaches 
    <XmlIgnore>
    Public Property InitialFix As FPWpt
    <XmlIgnore>
    Public Property ActiveAPPRTransition As APPRTransition
    <XmlIgnore>
    Public Property ActiveAPPRTransitionId As Integer
    <XmlIgnore>
    Public ReadOnly Property ActiveApproachTransitionName As String
        Get
            ' An empty name stands for "no transition", so callers never get Nothing.
            If ActiveAPPRTransition Is Nothing Then Return ""
            Return ActiveAPPRTransition.Name
        End Get
    End Property
    <XmlIgnore>
    Public Property IFAdded As Boolean
    <XmlIgnore>
    Public Property Activated As Boolean
    <XmlIgnore>
    Public Property TransitionApprLegs As New List(Of TERP_Leg)
    <XmlIgnore>
    Public Property FinalApproachLegs As New List(Of TERP_Leg)
    <XmlIgnore>
    Public Property ActiveApproachLegs As New List(Of TERP_Leg)
    <XmlIgnore>
    Public Property MissedApproachLegs As New List(Of TERP_Leg)
    <XmlIgnore>
    Public Property CircleToRunway As Runway
    <XmlIgnore>
    Public Property ActiveApproachID As Integer
    <XmlIgnore>
    Public Property ActiveApproachName As String
    ''' <summary>
    ''' Computed once, from the last final leg's course and the runway heading. Later changes to
    ''' FinalApproachLegs do not refresh it.
    ''' </summary>
    Public ReadOnly Property FinalTurnToRwy As Long
        Get
            If _FinalTurnToRunway Is Nothing Then _FinalTurnToRunway = CLng(Math.Abs(TurnToBearingDegrees(FinalApproachLegs.Last.MagCourse, Runway.Heading)))
            Return _FinalTurnToRunway
        End Get
    End Property
    ''' <summary>
    ''' Cached on first read. If no final legs exist yet, it first builds the route with the current
    ''' transition. A final turn of 30 degrees or more counts as circling. A last leg without a
    ''' course is treated as straight-in.
    ''' </summary>
    Public ReadOnly Property IsCircling As Boolean
        Get
            If _IsCircling Is Nothing Then
                If FinalApproachLegs.Count = 0 Then SetActiveApproachRoute(ActiveAPPRTransition)
                If FinalApproachLegs.Last.MagCourse.HasValue Then
                    _IsCircling = (FinalTurnToRwy >= 30)
                Else
                    _IsCircling = False
                End If
            End If
            Return _IsCircling
        End Get
    End Property
    ''' <summary>
    ''' Cursor into ActiveApproachRoute. SetNextWaypoint advances it, SetNearestWaypoint chooses it,
    ''' and the bearing, distance and SubsequentWaypoint members read it.
    ''' </summary>
    <XmlIgnore>
    Public Property NextWaypoint As FPWpt
        Get
            Return _NextWaypoint
        End Get
        Set(value As FPWpt)
            _NextWaypoint = value
        End Set
    End Property
    ''' <summary>
    ''' When NextWaypoint is not in the route, IndexOf gives -1, so the route's first waypoint is
    ''' returned. An empty route or a cursor on the last waypoint gives Nothing.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property SubsequentWaypoint As FPWpt
        Get
            If ActiveApproachRoute.IndexOf(NextWaypoint) < (ActiveApproachRoute.Count - 1) Then
                Return ActiveApproachRoute(ActiveApproachRoute.IndexOf(NextWaypoint) + 1)
            Else
                Return Nothing
            End If
        End Get
    End Property


    ''' <summary>
    ''' Cached once non-zero; a zero result is recomputed on the next read. Each waypoint's
    ''' TrackDistance is set from the waypoint before it, but only when both positions exist and are
    ''' non-empty. The sum then adds every TrackDistance, including the first waypoint's existing
    ''' value. Example: legs of 5 NM and 3 NM give 8 plus whatever waypoint 0 already holds.
    ''' </summary>
    Public ReadOnly Property TotalDistance As Single
        Get
            If _TotalDistance = 0 Then
                If Not ActiveApproachRoute Is Nothing Then
                    If ActiveApproachRoute.Count > 0 Then
                        For Idx As Integer = 1 To ActiveApproachRoute.Count - 1
                            If Not ActiveApproachRoute(Idx).Position Is Nothing Then
                                If Not ActiveApproachRoute(Idx - 1).Position Is Nothing Then
                                    If Not ActiveApproachRoute(Idx).Position.IsEmpty Then
                                        If Not ActiveApproachRoute(Idx - 1).Position.IsEmpty Then
                                            ActiveApproachRoute(Idx).TrackDistance = ActiveApproachRoute(Idx).Position.DistanceFromInNM(ActiveApproachRoute(Idx - 1).Position)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        _TotalDistance = ActiveApproachRoute.Sum(Function(x) x.TrackDistance)
                    End If
                End If
            End If
            Return _TotalDistance
        End Get
    End Property

    Public ReadOnly Property RwyName As String
        Get
            ' Strips every occurrence of "RWY ", so "RWY 27L" becomes "27L".
            Return RunwayName.Replace("RWY ", "")
        End Get
    End Property


    ''' <summary>
    ''' Rebuilds run-time state after XML load. It resolves Airport, Runway and the stored approach
    ''' by id, then the transition by ActiveAPPRTransitionId, and rebuilds the leg lists and routes.
    ''' MissedApproachStartIndex must have a value between 1 and the final leg count.
    ''' </summary>
    Public Sub Deserialize()
        Airport = FlightData.GetAirport(Airport_Id, True, True)
        Runway = Airport.GetRunway(RunwayName)
        Dim tPhase As FINALApproach = FlightData.GetApproach(Id)
        ' Assigns the list reference itself. The RemoveRange further down therefore trims the list
        ' tPhase holds as well.
        FinalApproachLegs = tPhase.FinalApproachLegs
        ActiveAPPRTransition = FlightData.GetApproachTransition(ActiveAPPRTransitionId)
        _ActiveApproachRoute = New List(Of FPWpt)
        If ActiveAPPRTransition IsNot Nothing Then
            ActiveApproachLegs.AddRange(ActiveAPPRTransition.TERP_Legs)
            ActiveTransitionRoute = CreateTransitionFPRoute(ActiveAPPRTransition)
            _ActiveApproachRoute.AddRange(ActiveTransitionRoute)
        End If
        ' Copied before the trim below, so it still holds every final and missed leg.
        MissedApproachLegs = FinalApproachLegs.ToList
        ActiveApproachLegs.AddRange(FinalApproachLegs)
        ' Example: 3 transition legs, 6 final legs and index 4 give 9 active legs. RemoveRange(9 -
        ' 6 + 4 = 7, 2) drops the two missed legs at the end.
        ActiveApproachLegs.RemoveRange(ActiveApproachLegs.Count - FinalApproachLegs.Count + MissedApproachStartIndex, FinalApproachLegs.Count - MissedApproachStartIndex)
        FinalApproachLegs.RemoveRange(MissedApproachStartIndex, FinalApproachLegs.Count - MissedApproachStartIndex)
        FinalApproachRoute = CreateFPRoute(FinalApproachLegs, False, FPWptOwnerType.APPR, Airport.MagVar)
        _ActiveApproachRoute.AddRange(FinalApproachRoute)

        MissedApproachLegs = MissedApproachLegs
        ' Removes index - 1 legs: with index 4, legs 0..2 go and legs 3..5 remain.
        MissedApproachLegs.RemoveRange(0, MissedApproachStartIndex - 1)
        ' True is passed only when building a missed-approach route. Every other CreateFPRoute
        ' call in this class passes False.
        MissedApproachRoute = CreateFPRoute(MissedApproachLegs, True, FPWptOwnerType.APPR, Airport.MagVar)
    End Sub

    ''' <summary>
    ''' Backing store for ActiveApproachRoute. Set to a new empty list before each rebuild, so the
    ''' lazy getter refills it if it is read in between.
    ''' </summary>
    Private _ActiveApproachRoute As List(Of FPWpt)
    ''' <summary>
    ''' Shallow copy: the lists, Airport and the transition are shared references, not duplicates.
    ''' Reading ActiveApproachRoute here may build the route as a side effect. Runway, NextWaypoint
    ''' and MissedApproachRoute are not copied, and InitFromClone looks Runway up again.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim AClone As New FINALApproach
        AClone.ActiveAPPRTransition = ActiveAPPRTransition
        AClone.FinalApproachLegs = FinalApproachLegs
        AClone.MissedApproachLegs = MissedApproachLegs
        AClone.MissedApproachStartIndex = MissedApproachStartIndex
        AClone._ActiveApproachRoute = ActiveApproachRoute
        AClone.TERP_Legs = TERP_Legs
        AClone.ActiveApproachLegs = ActiveApproachLegs
        AClone.ActiveApproachName = ActiveApproachName
        AClone.ActiveTransitionRoute = ActiveTransitionRoute
        AClone.Airport = Airport
        AClone.Airport_Id = Airport_Id
        AClone.FinalApproachRoute = FinalApproachRoute
        AClone.ApprType = ApprType
        AClone.Airport = Airport
        AClone.RunwayName = RunwayName
        AClone.Id = Id
        Return AClone
    End Function
    ''' <summary>
    ''' Rebuilds this instance from a clone in the same order as Deserialize, but takes legs from
    ''' the clone instead of FlightData.
    ''' </summary>
    Public Sub InitFromClone(tApprClone As FINALApproach)
        Airport = tApprClone.Airport
        RunwayName = tApprClone.RunwayName
        Runway = Airport.GetRunway(RunwayName)
        ActiveAPPRTransition = tApprClone.ActiveAPPRTransition
        _ActiveApproachRoute = New List(Of FPWpt)
        If tApprClone.ActiveAPPRTransition IsNot Nothing Then
            ActiveApproachLegs.AddRange(tApprClone.ActiveAPPRTransition.TERP_Legs)
            ActiveTransitionRoute = CreateTransitionFPRoute(tApprClone.ActiveAPPRTransition)
            ' Goes through the lazy getter. Because the list was just emptied, the getter first
            ' rebuilds it from TransitionApprLegs and FinalApproachLegs as they stand, then the
            ' transition route is appended.
            ActiveApproachRoute.AddRange(ActiveTransitionRoute)
        End If
        ActiveApproachLegs.AddRange(tApprClone.FinalApproachLegs)
        MissedApproachStartIndex = tApprClone.MissedApproachStartIndex
        ' Same arithmetic as in Deserialize: it keeps the transition legs plus final legs before
        ' MissedApproachStartIndex.
        ActiveApproachLegs.RemoveRange(ActiveApproachLegs.Count - tApprClone.FinalApproachLegs.Count + MissedApproachStartIndex, tApprClone.FinalApproachLegs.Count - MissedApproachStartIndex)
        ' Takes the clone's list reference. The trim below also shortens the clone's list and any
        ' list the clone shares with the object it was cloned from.
        FinalApproachLegs = tApprClone.FinalApproachLegs
        FinalApproachLegs.RemoveRange(MissedApproachStartIndex, FinalApproachLegs.Count - MissedApproachStartIndex)
        FinalApproachRoute = CreateFPRoute(FinalApproachLegs, False, FPWptOwnerType.APPR, Airport.MagVar)
        _ActiveApproachRoute.AddRange(FinalApproachRoute)

        ' Built from the clone's full TERP_Legs, so it is unaffected by the final-leg trim above.
        MissedApproachLegs = tApprClone.TERP_Legs.ToList
        MissedApproachLegs.RemoveRange(0, MissedApproachStartIndex - 1)
        MissedApproachRoute = CreateFPRoute(MissedApproachLegs, True, FPWptOwnerType.APPR, Airport.MagVar)
    End Sub

    ''' <summary>
    ''' Needs at least two route waypoints, because the vector geometry reads the second waypoint's
    ''' track. Otherwise VectoredApproachRoute is left unchanged.
    ''' </summary>
    Public Sub SetVectoredApproachRoute(ByVal CurHeading As Integer, CurPos As GeoPoint, TASKts As Integer)
        If Not ActiveApproachRoute Is Nothing Then
            If ActiveApproachRoute.Count >= 2 Then
                Dim VectorsToFAWpts As List(Of FPWpt) = GetVectorsToFinalApproach(CurHeading, CurPos, TASKts)
                VectoredApproachRoute.Clear()
                VectoredApproachRoute.AddRange(VectorsToFAWpts)
                VectoredApproachRoute.AddRange(ActiveApproachRoute)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns radar-vector waypoints from the aircraft to the first route fix. The list starts
    ''' with a "Radar Vector" point at CurPos. Turns over 90 degrees add one or two "Bogey" points
    ''' so the aircraft can turn onto the inbound course. Tracks, distances, previous links and
    ''' target altitudes are then filled in.
    ''' </summary>
    Public Function GetVectorsToFinalApproach(ByVal CurHeading As Integer, CurPos As GeoPoint, TASKts As Integer) As List(Of FPWpt)
        Dim tRtn As New List(Of FPWpt)
        If ActiveApproachRoute Is Nothing OrElse ActiveApproachRoute.Count < 2 Then Return tRtn
        Dim OppCourse As Integer, MagCourse As Integer, VectorWpt As FPWpt
        Dim ApprMagVar As Single? = Airport.MagVar

        Dim FirstWpt As FPWpt = ActiveApproachRoute(0)
        Dim LastWpt As FPWpt = ActiveApproachRoute.Last
        Dim FADist As Double = GetDistanceNM(FirstWpt.Position, LastWpt.Position)

        ' Reciprocal of the inbound course (track 090 gives 270), used to lay bogey points out
        ' beyond the first fix. OppCourse is the inbound track itself.
        MagCourse = NormalizedHeading(ActiveApproachRoute(1).Track + 180)
        OppCourse = ActiveApproachRoute(1).Track

        Dim IWp As GeoPoint = FirstWpt.Position
        Dim HeadingToVector As Single = TurnToBearingDegrees(CurHeading, OppCourse)
        VectorWpt = New FPWpt("Radar Vector", CurPos, FPWaypointType.UserDefined) With {
            .MagVar = Airport.MagVar}
        tRtn.Add(VectorWpt)
        ' Seconds needed for the turn at 3 degrees per second, plus 10%. A 90-degree turn gives 30
        ' s × 1.1 = 33 s.
        Dim ATurnToVectorDist As Double = (Math.Abs(HeadingToVector / 3)) * 1.1
        ' Distance flown during that turn. At 180 kt, 180 / 3600 = 0.05 NM/s, and 33 s × 0.05 =
        ' 1.65 NM.
        Dim TransitionDistance As Double = (TASKts / 3600) * ATurnToVectorDist
        ' Its sign picks the side of the course where bogey points go, at MagCourse - 90 or
        ' MagCourse + 90.
        Dim TurnToIntersectionAngle As Integer = GetTurnToCourseDegrees(GetMagneticCourseDegrees(FirstWpt.Position, CurPos, ApprMagVar), MagCourse)
        Dim BogeyMidLeft As GeoPoint, BogeyMidRight As GeoPoint
        ' Turns of 90 degrees or less add no bogey point. Right turns over 125 degrees add two.
        ' Any other turn over 90 degrees adds one.
        If Math.Abs(HeadingToVector) > 90 Then
            If HeadingToVector > 125 Then
                'Going to make too wide a right turn to intersect the reverse localizer course
                If TurnToIntersectionAngle < 0 Then
                    ' First point sits TransitionDistance abeam the first fix, on the side chosen
                    ' by TurnToIntersectionAngle.
                    BogeyMidRight = GetLatLonOfRadialDistanceNM(IWp, NormalizedHeading(MagCourse - 90), TransitionDistance)
                Else
                    BogeyMidRight = GetLatLonOfRadialDistanceNM(IWp, NormalizedHeading(MagCourse + 90), TransitionDistance)
                End If
                VectorWpt = New FPWpt("Bogey-R", BogeyMidRight, FPWaypointType.UserDefined) With {.MagVar = Airport.MagVar}
                tRtn.Add(VectorWpt)

                ' Half-distance point out along the reciprocal course. Bogey-L is then placed half
                ' the distance abeam it, so both bogeys stay on the same side.
                Dim TransitionMiddleRight As GeoPoint = GetLatLonOfRadialDistanceNM(IWp, MagCourse, TransitionDistance / 2)
                If TurnToIntersectionAngle < 0 Then
                    BogeyMidLeft = GetLatLonOfRadialDistanceNM(TransitionMiddleRight, NormalizedHeading(MagCourse - 90), TransitionDistance / 2)
                Else
                    BogeyMidLeft = GetLatLonOfRadialDistanceNM(TransitionMiddleRight, NormalizedHeading(MagCourse + 90), TransitionDistance / 2)
                End If

                VectorWpt = New FPWpt("Bogey-L", BogeyMidLeft, FPWaypointType.UserDefined) With {.MagVar = Airport.MagVar}
                tRtn.Add(VectorWpt)
            Else
                ' One point TransitionDistance out along the reciprocal course. Bogey-R is then
                ' placed the same distance abeam it.
                Dim TransitionMiddle As GeoPoint = GetLatLonOfRadialDistanceNM(IWp, MagCourse, TransitionDistance)
                If TurnToIntersectionAngle < 0 Then
                    BogeyMidRight = GetLatLonOfRadialDistanceNM(TransitionMiddle, NormalizedHeading(MagCourse - 90), TransitionDistance)
                Else
                    BogeyMidRight = GetLatLonOfRadialDistanceNM(TransitionMiddle, NormalizedHeading(MagCourse + 90), TransitionDistance)
                End If

                VectorWpt = New FPWpt("Bogey-R", BogeyMidRight, FPWaypointType.UserDefined) With {.MagVar = Airport.MagVar}
                tRtn.Add(VectorWpt)
            End If
        End If
        ' The first point gets terrain clearance of 1000 ft above the highest elevation along its
        ' first leg. That leg runs to the next vector point, or to the first fix when there is
        ' none.
        tRtn(0).TargetAltitude = GetMaxElevation(tRtn(0).Position, If(tRtn.Count > 1, tRtn(1).Position, FirstWpt.Position), 0.75, 100, 3) + 1000
        Dim HighestAlt As Integer = tRtn(0).TargetAltitude
        ' Forward pass: each point gets the track and distance from the point before it, a link
        ' back to it, and the higher of the first fix's altitude or terrain plus 1500.
        For Idx As Integer = 0 To tRtn.Count - 2
            Dim tMinAlt As Integer = GetMaxElevation(tRtn(Idx).Position, tRtn(Idx + 1).Position, 0.5, 100, 1)
            tRtn(Idx + 1).Track = GetMagneticCourseDegrees(tRtn(Idx).Position, tRtn(Idx + 1).Position, ApprMagVar)
            tRtn(Idx + 1).TrackDistance = GetDistanceNM(tRtn(Idx).Position, tRtn(Idx + 1).Position)
            tRtn(Idx + 1).TargetAltitude = Math.Max(FirstWpt.TargetAltitude, tMinAlt + 1500)
            tRtn(Idx + 1).PreviousWaypoint = tRtn(Idx)
        Next
        ' Backward pass raises each point to at least the next point's altitude, so altitudes
        ' never climb along the path. Example: 3000, 4500, 4000 becomes 4500, 4500, 4000.
        For Idx As Integer = tRtn.Count - 1 To 1 Step -1
            If tRtn(Idx).TargetAltitude > tRtn(Idx - 1).TargetAltitude Then tRtn(Idx - 1).TargetAltitude = tRtn(Idx).TargetAltitude
        Next

        Return tRtn
    End Function
    ''' <summary>
    ''' Rebuilds the active route from a transition (or none) plus TERP_Legs, and also sets
    ''' FinalApproachLegs, InitialFix, ActiveApproachLegs and the missed route. The Catch only reads
    ''' the message, so a failure part-way leaves whatever had already been built.
    ''' </summary>
    Public Sub SetActiveApproachRoute(Trans As APPRTransition)
        Try
            ActiveAPPRTransition = Trans        'We need to know what is active outside of the final Approach Route
            'We need to make sure legs removed from the route based on "active" vs "inactive" sequence numbers still offer some means
            '   to compute distance and ete from current pos to the runway threshold aiming point
            _ActiveApproachRoute = New List(Of FPWpt)
            FinalApproachRoute = New List(Of FPWpt)
            ' Only ActiveApproachLegs is cleared; TransitionApprLegs is not touched here.
            ActiveApproachLegs.Clear()
            _ActiveApproachRoute = New List(Of FPWpt)
            If Not Trans Is Nothing Then
                If Not Trans.TERP_Legs Is Nothing Then
                    If Trans.TERP_Legs.Count > 0 Then
                        Dim tWptList As List(Of FPWpt) = AddFPWaypoints(Trans.TERP_Legs.ToList, FPWptOwnerType.APPR, Trans.Name & "-" & FullName, Airport.MagVar, Trans.FINALApproach)
                        ' When the transition ends in a procedure turn followed by course-to-fix,
                        ' the approach's first fix is appended so the transition route reaches the
                        ' final.
                        If tWptList.Last.Tag.Type = WaypointType.PI_ProcedureTurnFollowedByCourseToFix Then
                            If TERP_Legs.Count > 0 Then
                                tWptList.Add(New FPWpt(TERP_Legs.First))     'FIX (INITIAL into FINAL APPROACH FIX)
                            End If
                        End If
                        _ActiveApproachRoute.AddRange(CreateFPRoute(tWptList, Airport, Trans.RunwayName, FPWptOwnerType.APPR))
                    End If
                End If
            End If
            Dim MissedIdx As Integer = -1
            If Not TERP_Legs Is Nothing Then
                If TERP_Legs.Count > 0 Then
                    ' Copied from TERP_Legs. Without MissedApproachStartIndex, every leg counts as
                    ' final and no missed route is built.
                    FinalApproachLegs = TERP_Legs.ToList
                    If MissedApproachStartIndex.HasValue Then
                        MissedIdx = MissedApproachStartIndex.Value
                        FinalApproachLegs.RemoveRange(MissedIdx, FinalApproachLegs.Count - MissedIdx)
                    End If

                    Dim ApproachActualWaypoints As List(Of FPWpt) = AddFPWaypoints(FinalApproachLegs, FPWptOwnerType.APPR, FullName, Airport.MagVar, Me)
                    Dim TransIsCircleToLand As Boolean = False
                    Dim RunwayWaypointsList As List(Of FPWpt)
                    If Not Runway Is Nothing Then
                        ' Appends a runway waypoint unless the last waypoint already carries the
                        ' runway's name. An empty waypoint list also gets one.
                        If ApproachActualWaypoints.Count = 0 OrElse ApproachActualWaypoints.Last.Identifier <> Runway.Name Then
                            Dim RunwayWpt As New FPWpt(Runway)
                            ApproachActualWaypoints.Add(RunwayWpt)
                        End If
                    End If
                    If Not Runway Is Nothing Then
                        If ApproachActualWaypoints.Count > 0 Then
                            ' Whether appended or already present, the final runway waypoint is
                            ' typed as Runway.
                            If ApproachActualWaypoints.Last.Identifier = Runway.Name Then ApproachActualWaypoints.Last.Type = FPWaypointType.Runway
                        End If
                    End If
                    ' Taken before CreateFPRoute, from the final-approach waypoints only;
                    ' transition waypoints are never used here.
                    InitialFix = ApproachActualWaypoints.First
                    FinalApproachRoute.AddRange(ApproachActualWaypoints)
                    Dim NextFPRoute As List(Of FPWpt) = CreateFPRoute(ApproachActualWaypoints, Airport, RunwayName, FPWptOwnerType.APPR)

                    ' Drops the joining waypoint when the transition ends where the final begins,
                    ' matched by position or by identifier, so it is not listed twice.
                    If Not _ActiveApproachRoute Is Nothing AndAlso _ActiveApproachRoute.Count > 0 AndAlso (_ActiveApproachRoute.Last.Position.Matches(NextFPRoute.First.Position) OrElse _ActiveApproachRoute.Last.Identifier = NextFPRoute.First.Identifier) Then NextFPRoute.RemoveAt(0)
                    _ActiveApproachRoute.AddRange(NextFPRoute)

                    ActiveApproachLegs.AddRange(FinalApproachLegs)
                    If MissedIdx > -1 Then
                        MissedApproachLegs = TERP_Legs.ToList
                        ' Same one-leg overlap as in Deserialize: the missed list starts with the
                        ' last final leg.
                        MissedApproachLegs.RemoveRange(0, MissedIdx - 1)
                        MissedApproachRoute = AddFPWaypoints(MissedApproachLegs, FPWptOwnerType.APPR, "MISSED APPR -" & FullName, Airport.MagVar, Me)
                        MissedApproachRoute = CreateFPRoute(MissedApproachRoute, Airport, RunwayName, FPWptOwnerType.APPR)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim msg As String = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Keeps PreviousWaypoint links consistent around the inserted waypoint. A negative index is
    ''' ignored, and an index equal to Count appends. A larger index makes List.Insert throw.
    ''' </summary>
    Public Sub InsertWptIntoActiveApproachRoute(Index As Integer, Wpt As FPWpt)
        If Index < 0 Then Return
        If Index < ActiveApproachRoute.Count Then ActiveApproachRoute(Index).PreviousWaypoint = Wpt
        If Index > 0 Then
            Wpt.PreviousWaypoint = ActiveApproachRoute(Index - 1)
        Else
            Wpt.PreviousWaypoint = Nothing
        End If
        ActiveApproachRoute.Insert(Index, Wpt)
    End Sub
    ''' <summary>
    ''' A Nothing position selects the first transition. Otherwise the nearest transition is chosen.
    ''' It is dropped, so the approach is flown without a transition, when Pos's default property
    ''' gives a larger value for the transition's first leg than for the approach's first leg.
    ''' </summary>
    Public Sub SetActiveApproachRoute(Pos As GeoPoint)
        Dim NewAppr As APPRTransition
        If Pos Is Nothing Then
            NewAppr = Transitions.FirstOrDefault
        Else
            NewAppr = GetNearestTransition(Pos)
            If Not NewAppr Is Nothing Then
                If Pos(NewAppr.TERP_Legs.First.Position) > Pos(TERP_Legs.First.Position) Then
                    NewAppr = Nothing
                End If
            End If
        End If
        SetActiveApproachRoute(NewAppr)
    End Sub
    Public Function GetTransition(TransName As String) As APPRTransition
        ' Exact, case-sensitive name match. Returns Nothing when no transition matches.
        Return Transitions.Where(Function(x) x.Name = TransName).Select(Function(x) x).FirstOrDefault
    End Function
    ''' <summary>
    ''' With two or more transitions and a position, picks the one whose first leg lies nearest,
    ''' skipping transitions with no legs. With one transition, or a Nothing position, returns the
    ''' first. With none, returns Nothing.
    ''' </summary>
    Public Function GetNearestTransition(Pos As GeoPoint) As APPRTransition
        Dim tRtn As APPRTransition = Nothing
        If Transitions.Count > 1 AndAlso Not Pos Is Nothing Then
            tRtn = Transitions.Where(Function(x) x.TERP_Legs.Count > 0).Select(Function(x) x).OrderBy(Function(x) x.TERP_Legs.First.Position.DistanceFromInNM(Pos)).FirstOrDefault
        ElseIf Transitions.Count > 0 Then
            tRtn = Transitions(0)
        End If
        Return tRtn
    End Function
    Public ReadOnly Property BearingNextPatternPtToSubsequent
        Get
            'NextWaypoint has already lined up on the landing rwy, find heading to SubsequentWaypoint ... the next waypoint beyond
            If SubsequentWaypoint Is Nothing Then Return -1
            ' Returns -1 when there is no following waypoint, so callers can tell "no next leg"
            ' apart from a real bearing.
            Return GetMagneticCourseDegrees(NextWaypoint.Position, SubsequentWaypoint.Position, Airport.MagVar)
        End Get
    End Property

    ''' <summary>
    ''' Default property. If no waypoint is set, the nearest one is chosen first. The course is then
    ''' measured from a point projected ahead on the current heading by the turn's lead distance, at
    ''' 3 degrees per second. A 60-degree turn at 240 kt projects 20 s × 240 / 3600 ≈ 1.33 NM ahead.
    ''' </summary>
    Default Public ReadOnly Property BearingToNextWayPoint(CurPosition As GeoPoint, Heading As Integer, Speed As Integer)
        Get
            If NextWaypoint Is Nothing Then SetNearestWaypoint(CurPosition)
            Dim OptimalCourse As Integer = GetMagneticCourseDegrees(CurPosition, NextWaypoint.Position, Airport.MagVar)
            Dim TurnToCurrentBearingAngle As Single = TurnToBearingDegrees(Heading, OptimalCourse)
            'Keep the aircraft on the optimal course (smallest fractional change to current bearing)
            OptimalCourse = GetMagneticCourseDegrees(GetLatLonOfRadialDistanceNM(CurPosition.Latitude, CurPosition.Longitude, Heading, ((Math.Abs(TurnToCurrentBearingAngle) / 3) * Speed) / 3600), NextWaypoint.Position, Airport.MagVar)
            Return OptimalCourse
        End Get
    End Property

    Public ReadOnly Property DistanceOffCourse(Pos As GeoPoint) As Single
        Get
            ' Zero when there is no current leg, that is, no NextWaypoint or no waypoint before
            ' it.
            If NextWaypoint Is Nothing OrElse NextWaypoint.PreviousWaypoint Is Nothing Then
                Return 0
            Else
                Return GetDistanceOffCourseNM(NextWaypoint.PreviousWaypoint.Position, NextWaypoint.Position, Pos)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Side effect: moves NextWaypoint to the route's first waypoint. Then returns "L" or "R" from
    ''' the sign of the turn between the bearing to it and the following leg's track. An empty route
    ''' gives "L".
    ''' </summary>
    Private ReadOnly Property BearingAndDistanceToActiveApproachRoute(Pos As GeoPoint) As String
        Get
            If ActiveApproachRoute.Count > 0 Then
                NextWaypoint = ActiveApproachRoute.First
                Return If(TurnToBearingDegrees(GetMagneticCourseDegrees(Pos, NextWaypoint.Position, Airport.MagVar), SubsequentWaypoint.Track) < 0, "L", "R")
            Else
                Return "L"
            End If
        End Get
    End Property

    Public ReadOnly Property NearestApprTransitionWaypoint(Pos As GeoPoint) As TERP_Leg
        Get
            Dim ApprLegs As New List(Of TERP_Leg)
            'Get the nearest waypoint in each transition
            For Each Trans In APPRTransitions
                ' For each transition, takes the leg ranked lowest by its position's default
                ' property for Pos. The outer query then picks the lowest of those across
                ' transitions.
                Dim WptDist = (From Wpt In Trans.TERP_Legs Order By Wpt.Position(Pos) Ascending Select Wpt).FirstOrDefault
                ApprLegs.Add(WptDist)   'Add the nearest waypoint in this transition to the list
            Next
            If Not ApprLegs Is Nothing AndAlso ApprLegs.Count > 0 Then
                Return (From Wpt In ApprLegs Order By Wpt.Position(Pos) Ascending Select Wpt).FirstOrDefault
            Else
                Return Nothing
            End If
        End Get
    End Property


    <Bindable(True)>
    Public ReadOnly Property FullName As String
        Get
            ' Enum name, runway name and approach name joined by spaces, with " - " collapsed to
            ' "-". For example, "RNAV" + "RWY 27" + "Z" gives "RNAV RWY 27 Z".
            Return CStr([Enum].GetName(GetType(ApproachType), ApprType) & " " & RunwayName & " " & ApprName).Replace(" - ", "-")
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            ' Same pieces as FullName but without the runway and with no separator.
            Return CStr([Enum].GetName(GetType(ApproachType), ApprType) & ApprName)
        End Get
    End Property
    Public ReadOnly Property Transitions As List(Of APPRTransition)
        Get
            ' Returns a new list on each read, so adding to or removing from it does not change
            ' APPRTransitions.
            Return APPRTransitions.ToList
        End Get
    End Property

    Public ReadOnly Property TransitionNames As List(Of String)
        Get
            Return APPRTransitions.Select(Function(x) x.Name).Distinct.ToList
        End Get
    End Property

    Public ReadOnly Property ApproachTypeName As String
        Get
            ' Short type codes. VORRNAV and DMERNAV share "VOR RNV", and both NDB variants share
            ' "NDB". Unlisted types give an empty string.
            Select Case ApprType
                Case ApproachType.ChartedVisualFlightProcedure
                    Return "V"
                Case ApproachType.CopterRNAV
                    Return "RNV"
                Case ApproachType.ILSorLOCTypeApproaches
                    Return "ILS"
                Case ApproachType.GLOBALNAVIGATIONSATELLITESYSTEM
                    Return "GNSS"
                Case ApproachType.VORorTACAndDMEorTACA
                    Return "VOR"
                Case ApproachType.VORDME
                    Return "VOR DME"
                Case ApproachType.VORRNAV, ApproachType.DMERNAV
                    Return "VOR RNV"
                Case ApproachType.NDBandorNDBandDME, ApproachType.NDBorNDBDMERNAV
                    Return "NDB"
                Case ApproachType.LOCBackcourse
                    Return "BC"
                Case ApproachType.PARALLELVORApproaches
                    Return "PAR"
                Case ApproachType.RNAV
                    Return "RNAV"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property ApproachScore As Integer
        Get
            ' Numeric rank per approach type, from 11 for charted visual down to 1 for NDB.
            ' LOCBackcourse and PARALLELVORApproaches tie at 9, and unlisted types score 0.
            Select Case ApprType
                Case ApproachType.ChartedVisualFlightProcedure
                    Return 11
                Case ApproachType.CopterRNAV
                    Return 10
                Case ApproachType.ILSorLOCTypeApproaches
                    Return 7
                Case ApproachType.GLOBALNAVIGATIONSATELLITESYSTEM
                    Return 8
                Case ApproachType.VORorTACAndDMEorTACA
                    Return 5
                Case ApproachType.VORDME
                    Return 6 'VOR DME
                Case ApproachType.VORRNAV
                    Return 3 'VOR RNV
                Case ApproachType.DMERNAV
                    Return 4 'DME RNV
                Case ApproachType.NDBandorNDBandDME
                    Return 1 'NDB
                Case ApproachType.NDBorNDBDMERNAV
                    Return 2 'NDB RNV
                Case ApproachType.LOCBackcourse
                    Return 9 'BC
                Case ApproachType.PARALLELVORApproaches
                    Return 9
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    Public ReadOnly Property SpokenName As String
        Get
            ' No space is inserted, so RNAV gives "RNAVAPPROACH". " VIA " and the runway's spoken
            ' name follow only when Runway is set.
            Dim tRtn As String = [Enum].GetName(ApprType.GetType, ApprType) & "APPROACH"
            If Not Runway Is Nothing Then
                tRtn &= " VIA " & Runway.SpokenName
            End If
            Return tRtn

        End Get
    End Property

    Private _FinalApproachWaypoints As List(Of TERP_Leg)
    ''' <summary>
    ''' Cached on first read and never reset. Holds the legs before MissedApproachStartIndex.
    ''' </summary>
    Public ReadOnly Property FinalApproachWaypoints As List(Of TERP_Leg)
        Get
            If _FinalApproachWaypoints Is Nothing Then
                _FinalApproachWaypoints = New List(Of TERP_Leg)
                _FinalApproachWaypoints.AddRange(TERP_Legs.ToArray)
                _FinalApproachWaypoints.RemoveRange(MissedApproachStartIndex, _FinalApproachWaypoints.Count - MissedApproachStartIndex)
            End If
            Return _FinalApproachWaypoints
        End Get
    End Property
    Private _MissedApproachWaypoints As List(Of TERP_Leg)
    ''' <summary>
    ''' Cached on first read and never reset. Starts one leg before MissedApproachStartIndex,
    ''' matching MissedApproachLegs.
    ''' </summary>
    Public ReadOnly Property MissedApproachWaypoints As List(Of TERP_Leg)
        Get
            If _MissedApproachWaypoints Is Nothing Then
                _MissedApproachWaypoints = New List(Of TERP_Leg)
                _MissedApproachWaypoints.AddRange(TERP_Legs.ToArray)
                _MissedApproachWaypoints.RemoveRange(0, MissedApproachStartIndex - 1)
            End If
            Return _MissedApproachWaypoints
        End Get
    End Property


    ''' <summary>
    ''' Advances the cursor one waypoint. Past the last waypoint, or when the cursor is not in the
    ''' route, it becomes Nothing, and the next call restarts at the first waypoint.
    ''' </summary>
    Public Sub SetNextWaypoint()
        If NextWaypoint Is Nothing Then
            NextWaypoint = ActiveApproachRoute.First
        Else
            Dim NextWptIdx As Integer = ActiveApproachRoute.IndexOf(NextWaypoint)
            If NextWptIdx > -1 Then
                If (NextWptIdx + 1) < ActiveApproachRoute.Count Then
                    NextWaypoint = ActiveApproachRoute(NextWptIdx + 1)
                Else
                    NextWaypoint = Nothing
                End If
            Else
                NextWaypoint = Nothing
            End If
        End If
    End Sub

    Public Sub SetNearestWaypoint(Pos As GeoPoint)
        ' Ranks waypoints by their position's default property for Pos. An empty route leaves
        ' NextWaypoint as Nothing.
        Dim NextWp As FPWpt = (From Wpt In ActiveApproachRoute Order By Wpt.Position(Pos)).Select(Function(x) x).FirstOrDefault
        If Not NextWp Is Nothing Then
            NextWaypoint = NextWp
        Else
            NextWaypoint = Nothing
        End If
    End Sub


    Private _NextWaypoint As FPWpt
    ''' <summary>
    ''' Lead distance needed to turn from the current heading onto the following leg's track, at 3
    ''' degrees per second. A 90-degree turn at 180 kt gives 30 s × 0.05 NM/s = 1.5 NM. Returns zero
    ''' when there is no following waypoint.
    ''' </summary>
    Public ReadOnly Property DistanceForNextTurn(Heading As Integer, Speed As Integer) As Single
        Get
            If NextWaypoint Is Nothing Then
                If ActiveApproachRoute.Count > 0 Then
                    NextWaypoint = ActiveApproachRoute(0)
                End If
            End If
            If Not SubsequentWaypoint Is Nothing AndAlso Not NextWaypoint Is Nothing Then
                If NextWaypoint.MagVar = 0 Then
                    If Not Airport Is Nothing Then
                        Dim AirportMagVar As Double = Airport.MagVar
                    End If
                End If
                Dim TurnAngle = SubsequentWaypoint.Track
                Return Math.Abs((Math.Abs(TurnToBearingDegrees(Heading, TurnAngle)) / 3 * Speed) / 3600)
            Else
                Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property DistanceForTurn(CurrentHeading As Integer, NewHeading As Integer, Speed As Integer) As Single
        Get
            ' Zero speed is replaced by 200 kt, so a stationary input still yields a usable lead
            ' distance.
            If Speed = 0 Then Speed = 200
            ' Abs makes left and right turns give the same positive distance.
            Return Math.Abs((TurnToBearingDegrees(CurrentHeading, NewHeading) / 3 * Speed) / 3600)
        End Get
    End Property
    ''' <summary>
    ''' Nothing means not yet computed; FinalTurnToRwy fills it once.
    ''' </summary>
    Private _FinalTurnToRunway As Nullable(Of Long)
    Private _IsCircling As Boolean? = Nothing
    ''' <summary>
    ''' Zero means not yet computed, so a route that sums to zero is recomputed on every read.
    ''' </summary>
    Private _TotalDistance As Single
    Private _ApproachLegList As New List(Of TERP_Leg)
    Private _LastPosition As GeoPoint

End Class
