' Holds a flight plan's arrival procedure, approach, speed, distance, timing and cruise altitude,
' and keeps the route in step when these change. The STAR, approach, transition, ground speed and
' cruise altitude setters usually rebuild the route with BuildFPRoute and then call SetPlanSpeed.
' The CloningFlightPlan, gFlightPlanLoading and gApproachIsVectored flags hold back that work.
' ReCalcPlanDataWithSpeed walks Route to total PlanETE and PlanDistance, and SetPlanSpeedAverage
' turns those legs into a distance-weighted ground speed. MakeRouteInterpolated rebuilds Route
' with great-circle points whenever a leg is longer than three times GCRLegDistance.
Option Explicit On

Imports System.Xml.Serialization
Imports System.ComponentModel

Partial Public Class FltPlan

    Private p_ActiveSTARPlan As STARPlan
    Private p_InactiveSTARPlan As STARPlan
    Private p_ActiveApproachPlan As ApproachPlan
    Private p_ActiveApproachTransition As APPRTransition
    ''' <summary>
    ''' The approach ID, name, transition name and ICAO fields are plain stored values; their
    ''' setters never read or update p_ActiveApproachPlan.
    ''' </summary>
    Private p_ActiveApproachID As Integer
    Private p_ActiveApprTransitionID As Integer
    Private p_ActiveApproach_Name As String
    Private p_ActiveApproach_TransitionName As String
    Private p_ActiveApproach_AirportICAO As String
    Private p_ActiveApproachRoute As List(Of FPWpt)
    Private p_Name As String
    Private p_Descr As String
    Private p_ACCallSign As String
    ''' <summary>
    ''' SetPlanSpeedAverage and the CruiseAltitude setter write this field directly, so they skip
    ''' the route rebuild that the PlanGrndSpeed setter would start.
    ''' </summary>
    Private p_PlanGrndSpeed As Single
    Private p_PlanETE As TimeSpan
    Private p_PlanETESeconds As Integer
    Private p_PlanDistance As Single
    Private p_MinSafeAltitude As Integer
    Private p_GCRLegDistance As Integer
    Private p_CruiseAltitude As Integer

#Region "Properties"
    ''' <summary>
    ''' Raised with PropertyChangedEventArgs naming the member that changed. ActiveSTARPlan raises
    ''' it on every set, while ActiveApproachPlan raises it only when not cloning and not vectored.
    ''' </summary>
    Event FlightPlanChanged As FltPlanChangedEventHandler

    ' ---- The enroute, published STAR
    <XmlIgnore()>
    Public Property ActiveSTARPlan As STARPlan
        Get
            Return p_ActiveSTARPlan
        End Get
        Set(value As STARPlan)
            ' Three cases: Nothing is stored as is, and a plan with the same FullName simply
            ' replaces the reference. Only a plan with a different FullName prepares its
            ' waypoints, reconciles with the destination airport and rebuilds the route.
            If Not value Is Nothing Then
                If p_ActiveSTARPlan Is Nothing OrElse value.FullName <> p_ActiveSTARPlan.FullName Then
                    'Things changed, modify and trigger a FP change event
                    p_ActiveSTARPlan = value
                    If Not p_ActiveSTARPlan Is Nothing Then
                        ' Waypoints are initialised only when the list exists and is empty; a
                        ' Nothing list is left alone here.
                        If Not p_ActiveSTARPlan.ActiveWaypoints Is Nothing AndAlso p_ActiveSTARPlan.ActiveWaypoints.Count = 0 Then
                            If Not DestinationAirport Is Nothing Then
                                p_ActiveSTARPlan.InitSTAR(DestinationAirport)
                            End If
                        End If
                    End If

                    If Not CloningFlightPlan Then
                        'Adjust Active runway
                        If Not Me.DestinationAirport Is Nothing Then
                            ' Reconciliation runs only when the destination airport already has a
                            ' recommended approach plan.
                            If Not DestinationAirport.RecommendedApproachPlan Is Nothing Then
                                DestinationAirport.ReconcileSTAR(Me, p_ActiveSTARPlan)
                                ' This assignment re-enters the setter. If the recommended STAR
                                ' has the same FullName as the one just stored, the nested call
                                ' takes the simple store branch and the recursion stops. Otherwise
                                ' the nested call reconciles and rebuilds again, and also raises
                                ' its own FlightPlanChanged.
                                Me.ActiveSTARPlan = DestinationAirport.RecommendedSTARPlan
                            End If

                            ' Runs after the nested assignment, so the route and speed reflect
                            ' whichever STAR the airport left active.
                            Me.BuildFPRoute(False)
                            Me.SetPlanSpeed()
                            If Not value Is Nothing Then
                                Trace.WriteLine("New STAR: " & value.FullName & vbTab)
                            End If
                        End If
                    End If
                Else
                    p_ActiveSTARPlan = value
                End If
            Else
                p_ActiveSTARPlan = value
            End If
            ' Raised on every assignment, including Nothing and an unchanged name.
            RaiseEvent FlightPlanChanged(Me, New PropertyChangedEventArgs("ActiveSTARPlan"))
        End Set
    End Property

    <XmlIgnore()>
    Public Property InactiveSTARPlan As STARPlan
        Get
            Return p_InactiveSTARPlan
        End Get
        Set(value As STARPlan)
            ' No rebuild, event or initialisation, unlike ActiveSTARPlan.
            p_InactiveSTARPlan = value
        End Set
    End Property

    ''' <summary>
    ''' Tab-separated name, runway and enroute transition; for example "ABC", "09L" and "XYZ" give
    ''' "ABC&lt;tab&gt;09L&lt;tab&gt;XYZ". ActiveSTARNameFull below joins the same three parts with
    ''' line breaks. Both give "" without a STAR.
    ''' </summary>
    ReadOnly Property ActiveSTARName
        Get
            If ActiveSTARPlan Is Nothing Then
                Return ""
            Else
                Return ActiveSTARPlan.Name & vbTab & ActiveSTARPlan.RunwayName & vbTab & ActiveSTARPlan.EnrouteTransitionName
            End If
        End Get
    End Property
    ReadOnly Property ActiveSTARNameFull
        Get
            If ActiveSTARPlan Is Nothing Then
                Return ""
            Else
                Return ActiveSTARPlan.Name & vbNewLine & ActiveSTARPlan.RunwayName & vbNewLine & ActiveSTARPlan.EnrouteTransitionName
            End If
        End Get
    End Property


    ''' <summary>
    ''' The new ApproachPlan is never the same reference as the current one, so the setter always
    ''' prepares its waypoints and, when allowed, builds with False. BuildFPRoute(True) then runs a
    ''' second time.
    ''' </summary>
    Public Sub ActivateApproach(ByVal Approach As FINALApproach)
        Me.ActiveApproachPlan = New ApproachPlan(Approach)

        Me.BuildFPRoute(True)

    End Sub

    ''' <summary>
    ''' Stores the plan without rebuilding the route, raising FlightPlanChanged or tracing, for
    ''' callers that must not start those side effects.
    ''' </summary>
    Public Sub SetActiveApproachPlan(ByVal Appr As ApproachPlan)
        p_ActiveApproachPlan = Appr
        ' Transition may not load yet!
        If Not p_ActiveApproachPlan Is Nothing Then
            ' Unlike the ActiveApproachPlan setter, a plan whose ActiveWaypoints is Nothing is not
            ' initialised here.
            If Not p_ActiveApproachPlan.ActiveWaypoints Is Nothing AndAlso p_ActiveApproachPlan.ActiveWaypoints.Count = 0 Then
                If Not DestinationAirport Is Nothing Then
                    p_ActiveApproachPlan.InitApproach(DestinationAirport)
                End If
            End If
        End If
    End Sub

    ' ---- The active approach for the airport arrival runway selected
    <XmlIgnore()>
    Public Property ActiveApproachPlan As ApproachPlan
        Get
            Return p_ActiveApproachPlan
        End Get
        Set(value As ApproachPlan)
            ' Change is judged by identity, so a different instance with identical content still
            ' counts as new and gets its waypoints prepared.
            If Not Object.ReferenceEquals(value, p_ActiveApproachPlan) Then
                'Value has changed, modify and trigger a FP changed event
                p_ActiveApproachPlan = value
                If Not p_ActiveApproachPlan Is Nothing Then
                    If p_ActiveApproachPlan.ActiveWaypoints Is Nothing OrElse p_ActiveApproachPlan.ActiveWaypoints.Count = 0 Then
                        If Not DestinationAirport Is Nothing Then
                            p_ActiveApproachPlan.InitApproach(DestinationAirport)
                        End If
                    End If
                End If
            End If

            ' The rebuild, speed update and event run even when the same reference is assigned
            ' again, as long as neither cloning nor a vectored approach is in effect.
            If Not CloningFlightPlan Then
                'Bug-> Set by approach clearance deserialization
                If gApproachIsVectored = False Then

                    Me.BuildFPRoute(False)
                    Me.SetPlanSpeed()

                    RaiseEvent FlightPlanChanged(Me, New PropertyChangedEventArgs("ActiveApproachPlan"))

                    If Not value Is Nothing Then
                        Trace.WriteLine("New approach: " & value.FullName & vbTab)
                    End If
                End If
            End If

        End Set
    End Property

    <XmlIgnore()>
    Public Property ActiveApproachTransition As APPRTransition
        Get
            Return p_ActiveApproachTransition
        End Get
        Set(value As APPRTransition)
            p_ActiveApproachTransition = value
            ' Rebuilds on every assignment, with no cloning or loading check and no event.
            Me.BuildFPRoute(False)
        End Set
    End Property

    Public Property ActiveApproachID As Integer
        Get
            Return p_ActiveApproachID
        End Get
        Set(value As Integer)
            p_ActiveApproachID = value
        End Set
    End Property
    Public Property ActiveApprTransitionID As Integer
        Get
            Return p_ActiveApprTransitionID
        End Get
        Set(value As Integer)
            p_ActiveApprTransitionID = value
        End Set
    End Property

    Public Property ActiveApproach_Name As String
        Get
            Return p_ActiveApproach_Name
        End Get
        Set(value As String)
            p_ActiveApproach_Name = value
        End Set
    End Property
    Public Property ActiveApproach_TransitionName As String
        Get
            Return p_ActiveApproach_TransitionName
        End Get
        Set(value As String)
            p_ActiveApproach_TransitionName = value
        End Set
    End Property
    Public Property ActiveApproach_AirportICAO As String
        Get
            Return p_ActiveApproach_AirportICAO
        End Get
        Set(value As String)
            p_ActiveApproach_AirportICAO = value
        End Set
    End Property

    <XmlIgnore()>
    Public Property ActiveApproachRoute As List(Of FPWpt)
        Get
            Return p_ActiveApproachRoute
        End Get
        Set(value As List(Of FPWpt))
            p_ActiveApproachRoute = value
        End Set
    End Property

    ReadOnly Property ActiveApproachName As String
        Get
            If ActiveApproachPlan Is Nothing Then
                ' With no approach plan, the display falls back to the arrival runway name, or ""
                ' when there is no airport or runway.
                If DestinationAirport Is Nothing OrElse DestinationAirport.ActiveArrivalRunway Is Nothing Then
                    Return ""
                Else
                    Return DestinationAirport.ActiveArrivalRunway.Name
                End If
            Else
                Dim ApprStr As String = ActiveApproachPlan.FullName & vbNewLine
                If ApprStr.StartsWith(" -") Then
                    ' Replace removes every " - ", not only the leading one; for example " - ILS
                    ' 27" becomes "ILS 27".
                    ApprStr = ApprStr.Replace(" - ", "")
                End If
                If Not ActiveApproachPlan.ApproachTransition Is Nothing Then
                    ApprStr += ActiveApproachPlan.ApproachTransition.Name
                End If
                Return ApprStr
            End If
        End Get
    End Property

    Public Property Name As String
        Get
            Return p_Name
        End Get
        Set(value As String)
            p_Name = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return p_Descr
        End Get
        Set(value As String)
            p_Descr = value
        End Set
    End Property

    Public Property AircraftCallSign As String
        Get
            Return p_ACCallSign
        End Get
        Set(value As String)
            p_ACCallSign = value
        End Set
    End Property

    <Bindable(True)>
    Public Property PlanGrndSpeed As Single
        Get
            Return p_PlanGrndSpeed
        End Get
        Set(value As Single)
            ' While gFlightPlanLoading is set the speed is only stored, so loading a plan does not
            ' rebuild the route for each property.
            If value <> p_PlanGrndSpeed Then
                p_PlanGrndSpeed = value
                If Not gFlightPlanLoading Then
                    If Me.CruiseAltitude = 0 Then
                        ' This goes through the CruiseAltitude setter, which itself rebuilds the
                        ' route and sets speed, so in this case the route is built twice.
                        CruiseAltitude = 10000
                    End If
                    BuildFPRoute(True)
                    SetPlanSpeed()
                End If
            End If
        End Set
    End Property

    <Bindable(True)>
    Public Property PlanETE As TimeSpan
        Get
            Return p_PlanETE
        End Get
        Set(value As TimeSpan)
            'Reserved!
            p_PlanETE = value
        End Set
    End Property

    Public Property PlanETESeconds As Integer
        Get
            Return p_PlanETESeconds
        End Get
        Set(value As Integer)
            'Reserved!
            p_PlanETESeconds = value
        End Set
    End Property

    ''' <summary>
    '''  GreatCircleRoute/ Rhumb-line, regardless of waypoints density
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    '''  Distance in Nautical Miles
    ''' </returns>
    ''' <remarks></remarks>
    <Bindable(True)>
    Public Property PlanDistance As Single
        Get
            Return p_PlanDistance
        End Get
        Set(value As Single)
            'Restricted: Reserved!
            p_PlanDistance = value
        End Set
    End Property

    Public ReadOnly Property PlanDistanceString() As Object
        Get
            If PlanDistance > 0 Then
                ' For example 1234.56 becomes "1,234.6 NM", with separators from the current
                ' culture; zero or less gives "".
                Return Format(PlanDistance, "##,##0.0") & " NM"
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property PlanETEString As String
        Get
            ' "hh" is the hours component (0 to 23), so days are dropped; 26 hours shows as
            ' "02:00:00".
            Return Me.PlanETE.ToString("hh\:mm\:ss")
        End Get
    End Property

    ''' <summary>
    ''' Default property, so plan("27") returns the airport's recommended STAR for that runway name,
    ''' or Nothing without a destination airport.
    ''' </summary>
    Default ReadOnly Property RecommendedSTARPlan(ByVal RWName As String) As STARPlan
        Get
            If DestinationAirport Is Nothing Then
                Return Nothing
            Else
                Return DestinationAirport.GetRecommendedSTARPlan(Me, RWName)
            End If
        End Get
    End Property

    ReadOnly Property RecommendedSIDPlan(ByVal RWName As String) As SIDPlan
        Get
            If DepartureAirport Is Nothing Then
                Return Nothing
            Else
                Return DepartureAirport.GetRecommendedSIDPlan(RWName, Me)
            End If
        End Get
    End Property

    ReadOnly Property RecommendedApproachPlan(ApprType As String) As ApproachPlan
        Get
            If DestinationAirport Is Nothing Then
                Return Nothing
            ElseIf ActiveSTARPlan Is Nothing Then
                ' The last argument tells the airport whether a STAR is active.
                Return DestinationAirport.GetRecommendedApproachPlan(ApprType, Me, False)
            Else
                Return DestinationAirport.GetRecommendedApproachPlan(ApprType, Me, True)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Weights each leg's target speed by its share of PlanDistance. Legs of 60 NM at 300 kt and 40
    ''' NM at 200 kt with PlanDistance 100 give 0.6*300 + 0.4*200 = 260. PlanDistance must already
    ''' be current and above zero. Legs without a positive distance and speed add nothing, which
    ''' lowers the result.
    ''' </summary>
    Private Sub SetPlanSpeedAverage()
        Dim TotalWeightedSpeed As Single = 0
        For Each FP As FPWpt In Route
            If FP.TrackDistance > 0 Then
                If FP.TargetSpeed > 0 Then
                    TotalWeightedSpeed += (FP.TrackDistance / PlanDistance) * FP.TargetSpeed
                End If
            End If
        Next
        p_PlanGrndSpeed = Math.Round(TotalWeightedSpeed, 0)
    End Sub

    Private Sub ReCalcPlanDataWithSpeed()
        PlanETE = New TimeSpan(0)
        PlanDistance = 0.0
        ' Each leg is counted at the waypoint that ends it, so index 0 adds no distance or time.
        For i As Integer = 1 To Route.Count - 1 'Not the first wayppoint
            ' Non-finite leg distances are skipped so they cannot poison the totals.
            If Double.IsNaN(Route(i).TrackDistance) Then Continue For
            If Double.IsInfinity(Route(i).TrackDistance) Then Continue For

            If Route(i).TargetSpeed > 0 Then
                With Route(i)
                    ' Speeds filled in earlier (TargetSpeedCalculated) are refreshed from
                    ' PlanGrndSpeed, but the last waypoint keeps its own.
                    If .TargetSpeed = 0 OrElse .TargetSpeedCalculated = True Then
                        If i > 0 Then
                            If i < Route.Count - 1 Then
                                .TargetSpeed = Me.PlanGrndSpeed
                                .TargetSpeedCalculated = True
                            End If
                        End If
                    End If

                    ' Below 10000 ft, only calculated speeds are capped at 250 kt (280 becomes
                    ' 250); published speeds are left as given.
                    If .TargetAltitude < 10000 Then
                        If .TargetSpeedCalculated Then
                            If .TargetSpeed > 0 Then
                                .TargetSpeed = Math.Min(250, .TargetSpeed)
                            Else

                                .TargetSpeed = 250
                            End If
                        End If
                    ElseIf .TargetAltitude >= 10000 Then
                        ' On the last waypoint above 10000 ft before a lower one, the speed comes
                        ' from CalcSpeedForAltitudeTransition, whether it was calculated or
                        ' published.
                        If i < Route.Count - 1 AndAlso Route(i + 1).TargetAltitude < 10000 Then
                            'Last waypoint above 10000 to current waypoint
                            .TargetSpeed = CalcSpeedForAltitudeTransition(Route(i), Route(i + 1))
                        End If
                    End If
                    ' Distance / speed gives hours, and 600000000 * 60 is the number of 100 ns
                    ' ticks in an hour. For example 50 NM at 200 kt is 0.25 h, which is
                    ' 9,000,000,000 ticks or 15 minutes.
                    .TrackETE = New TimeSpan(CLng(600000000 * .TrackDistance / .TargetSpeed * 60))
                    PlanETE = PlanETE.Add(.TrackETE)
                    PlanDistance += .TrackDistance
                End With
            End If
        Next
    End Sub

    '------ Cross-cutting behavior ------
    '
    Public ReadOnly Property MinSafeAltitude As Integer
        Get
            ' Read-only and separate from the MinimumSafeAltitude member that the CruiseAltitude
            ' setter uses as its floor.
            Return p_MinSafeAltitude
        End Get
    End Property
#End Region

#Region "Derived Variables"

    'Next leg Distance: if zero, it's MaxDist, so any wayppoint following a regular one 
    ''' <summary>
    ''' Leg distance for GCR, in Nautical miles
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Bindable(True)>
    Public Property GCRLegDistance As Integer
        Get
            Return p_GCRLegDistance
        End Get
        Set(value As Integer)
            ' A change from zero only stores the spacing. A change from a non-zero spacing stores
            ' it first, so MakeRouteInterpolated uses the new value. Setting zero from a non-zero
            ' value only strips the unnamed points.
            If value <> p_GCRLegDistance Then
                'Value has changed, but does existing FP need rebuilding?
                If GCRLegDistance <> 0 Then
                    'A valid route exists, rebuild route

                    p_GCRLegDistance = value
                    MakeRouteInterpolated()
                End If
            End If
            p_GCRLegDistance = value
        End Set
    End Property

    Private Sub MakeRouteInterpolated()
        ' Points from earlier interpolation are removed first, so rebuilding never stacks them;
        ' this also runs when the spacing is zero.
        Route.RemoveAll(Function(FPW) FPW.Type = FPWaypointType.UnNamed)

        If GCRLegDistance > 0 Then
            Dim NewRoute As New List(Of FPWpt)
            Dim WptIndex As Integer = 0
            Dim GCRCount As Integer = 1
            For Each Wpt As FPWpt In Route
                ' Waypoints without a Position are left out of the new route.
                If Not Wpt.Position Is Nothing Then
                    If WptIndex > 0 Then
                        ' An unknown leg length (Single.MaxValue or infinity) is measured from the
                        ' previous position, and the two waypoints are linked to each other.
                        If Wpt.TrackDistance = Single.MaxValue OrElse Single.IsInfinity(Wpt.TrackDistance) Then
                            Wpt.TrackDistance = CSng(Geo.GetDistanceNM(Route(WptIndex - 1).Position, Route(WptIndex).Position))
                            Wpt.PreviousWaypoint = Route(WptIndex - 1)
                            Route(WptIndex - 1).SubsequentWaypoint = Wpt
                        End If
                    End If
                    WptIndex += 1

                    ' Only legs longer than three times the spacing are split. With a spacing of
                    ' 100, a 450 NM leg gives Math.Round(4.5) = 4 legs (round-half-even), and a
                    ' 250 NM leg stays whole.
                    If Wpt.TrackDistance > GCRLegDistance * 3 Then
                        Dim LegCount As Double = Math.Round(Wpt.TrackDistance / GCRLegDistance, 0)
                        Dim Segments As List(Of List(Of GeoPoint)) = Geo.GetGreatCircleRoute(Wpt.PreviousWaypoint.Position, Wpt.Position, CInt(LegCount))
                        For SegIndex As Integer = 0 To Segments.Count - 1
                            Dim Segment As List(Of GeoPoint) = Segments(SegIndex)
                            Dim FixWpt As FPWpt
                            For PtIndex As Integer = 0 To Segment.Count - 1
                                Dim Lat As Double
                                Dim Lon As Double
                                ' Candidates are snapped to a grid: latitude to a whole degree,
                                ' with each segment's first point pushed one degree away from the
                                ' equator (zero goes to -1), and longitude to the nearest 10
                                ' degrees. For example 45.6/123.4 becomes 47/120 for a first
                                ' point.
                                Lat = Math.Round(Segment(PtIndex).Latitude.Value, 0)
                                If PtIndex = 0 Then
                                    If Lat > 0 Then
                                        Lat += 1
                                    Else
                                        Lat -= 1
                                    End If
                                End If
                                Lon = Math.Round((Segment(PtIndex).Longitude / 10).Value, 0) * 10

                                If NewRoute.Count > 0 Then
                                    ' A candidate is dropped if it shares either latitude or
                                    ' longitude with the last added point, so the grid does not
                                    ' repeat along a row or column.
                                    If Lat = NewRoute.Last().Position.Latitude Then Continue For
                                    If Lon = NewRoute.Last().Position.Longitude Then Continue For
                                End If

                                ' Keeps only snapped points within 90 degrees of the leg's course.
                                ' The Mod sequence folds the difference into -180..180; courses
                                ' 350 and 10 give (340 + 540) Mod 360 - 180 = -20, and 20 is under
                                ' 90.
                                If Math.Abs(((Geo.GetTrueCourseDegrees(Wpt.PreviousWaypoint.Position, Wpt.Position) - Geo.GetTrueCourseDegrees(Wpt.PreviousWaypoint.Position, New GeoPoint(CSng(Lat), CSng(Lon)))) Mod 360 + 540) Mod 360 - 180) < 90 Then
                                    Dim FoundFix As NavFix = FlightData.GetNavFix(New GeoPoint(CSng(Lat), CSng(Lon)))
                                    ' A nav fix found at the snapped position is used only if its
                                    ' identifier starts with a digit. Otherwise an unnamed point
                                    ' at the unsnapped great-circle position is added, but only
                                    ' when it lies more than half the spacing from the leg start.
                                    If Not FoundFix Is Nothing AndAlso IsNumeric(FoundFix.Identifier.First()) Then
                                        FixWpt = New FPWpt(FoundFix)
                                        FixWpt.Via = ""
                                        NewRoute.Add(FixWpt)
                                    ElseIf Segment(PtIndex)(Wpt.PreviousWaypoint.Position) > GCRLegDistance / 2 Then
                                        ' GCRCount is not reset per leg, so unnamed points are
                                        ' numbered "1", "2" and so on across the whole route.
                                        Dim GCRWpt As New FPWpt With {.Identifier = "" & GCRCount, .Position = Segment(PtIndex), .Type = FPWaypointType.UnNamed, .Via = ""}
                                        GCRCount += 1
                                        NewRoute.Add(GCRWpt)
                                    End If
                                End If
                            Next
                        Next
                        ' The original waypoint's distance is re-measured from the last added
                        ' point. If no point was added, that point is the previous waypoint.
                        Wpt.TrackDistance = NewRoute.Last().Position(Wpt.Position)
                        NewRoute.Add(Wpt)
                    ElseIf NewRoute.Count > 0 Then
                        Wpt.TrackDistance = NewRoute.Last().Position(Wpt.Position)
                        NewRoute.Add(Wpt)
                    Else
                        NewRoute.Add(Wpt)
                    End If
                End If
            Next
            ' Route is replaced with a new list, so a caller still holding the old list keeps the
            ' old waypoints.
            Route = NewRoute
        End If
    End Sub

#End Region

#Region "Store Selected Plan variables by reference"

#End Region

#Region "Flight Trajectory"
    <Bindable(True)>
    Public Property CruiseAltitude As Integer
        Get
            Return p_CruiseAltitude
        End Get
        Set(value As Integer)
            ' Values up to 610 are taken as hundreds of feet, so 350 becomes 35000; zero stays
            ' zero.
            If value <= 610 Then value *= 100

            ' While loading, or when the value is unchanged, the setter only stores the value.
            ' Otherwise it adjusts the altitude, rebuilds and returns early.
            If gFlightPlanLoading = False AndAlso value <> p_CruiseAltitude Then
                p_CruiseAltitude = value
                ' Skipped when RouteBearing equals Nothing, its default value. Otherwise the
                ' altitude is fitted to the route bearing, with MinimumSafeAltitude as the floor.
                If Not RouteBearing = Nothing Then
                    If value > MinimumSafeAltitude Then
                        p_CruiseAltitude = CalculateBearingBasedAltitude(value, RouteBearing, Me.Type = FlightPlanType.VFR, True)
                    Else
                        p_CruiseAltitude = CalculateBearingBasedAltitude(MinimumSafeAltitude, RouteBearing, Me.Type = FlightPlanType.VFR, True)
                    End If
                End If
                If Not ActiveSIDPlan Is Nothing Then
                    Dim SIDWpts = ActiveSIDPlan.AtOrAboveAltitudeConstrainedWaypoints
                    If SIDWpts.Count > 0 Then
                        ' OrderBy followed by LastOrDefault picks the SID waypoint with the
                        ' highest at-or-above constraint.
                        Dim MaxFirstAltWpt As FPWpt = SIDWpts.OrderBy(Function(FPW) FPW.FirstAltitude).LastOrDefault()
                        If MaxFirstAltWpt.FirstAltitude > p_CruiseAltitude Then
                            p_CruiseAltitude = Math.Max(p_CruiseAltitude, MaxFirstAltWpt.FirstAltitude.Value)
                            ' Shows a modal message from inside the setter, so this path needs a
                            ' UI thread.
                            MessageBox.Show("Cruise Alt has been raised to match SID: " & MaxFirstAltWpt.Identifier, "Cruise Alt Lower Than SID", MessageBoxButtons.OK)
                        End If
                    End If
                End If
                ' Written to the field so that the PlanGrndSpeed setter does not start a second
                ' rebuild.
                If PlanGrndSpeed = 0 Then p_PlanGrndSpeed = 250

                BuildFPRoute(True)
                Me.SetPlanSpeed()
                Return
            End If
            p_CruiseAltitude = value
        End Set
    End Property

    ReadOnly Property CruiseAltitudeString As Object
        Get
            ' At or above the departure airport's transition altitude the result is shown as
            ' "FL..." (metric converted first). Below it, the result is plain metres or feet.
            ' Without a departure airport or transition altitude, it is always plain.
            If DepartureAirport IsNot Nothing AndAlso DepartureAirport.TransitionAltitude IsNot Nothing AndAlso p_CruiseAltitude >= DepartureAirport.TransitionAltitude Then
                If gUnitsOfMeasure = InternationalUnitValue.Metric Then
                    Return "FL" & ConvertToFlightLevel(GetConvertedAltitude(p_CruiseAltitude), DepartureAirport.TransitionAltitude, True)
                Else
                    Return "FL" & ConvertToFlightLevel(p_CruiseAltitude, DepartureAirport.TransitionAltitude, False)
                End If
            Else
                If gUnitsOfMeasure = InternationalUnitValue.Metric Then
                    Return GetConvertedAltitude(p_CruiseAltitude).ToString & " m"
                Else
                    Return p_CruiseAltitude.ToString & " ft"
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sets the altitude with no rebuild, no bearing or SID adjustment and no loading check. Its
    ''' threshold is 500, not 610, so 550 stays 550 here but becomes 55000 through CruiseAltitude.
    ''' </summary>
    Public Sub SetCruiseAltitudeDirectly(ByVal NewAlt As Integer)
        If NewAlt <= 500 Then NewAlt *= 100
        p_CruiseAltitude = NewAlt
    End Sub
#End Region

End Class
