' Builds an arrival route to one runway from up to three STAR segments of an airport: the enroute
' transition, the common route and the runway transition. InitSTAR looks each segment up by name
' and then calls Init. Init joins the segments' legs, in flying order, into the ActiveWaypoints
' list, and does so only when that list is empty or when Force is set. The read-only properties
' then query ActiveWaypoints for distance, altitude and speed constraints. For XML, Serialized
' copies names and segment Ids into a new instance, and Deserialize reloads the Airport, runs
' InitSTAR again and puts back the saved waypoints.
Imports System.ComponentModel
Imports System.ServiceModel.Description
Imports System.Web.UI.WebControls.Expressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.Serialization

<Serializable()>
Public Class STARPlan
    Implements ICloneable
    ''' <summary>
    ''' This is not written to XML; Deserialize finds it again through AirportIdentifier.
    ''' </summary>
    <XmlIgnore>
    Public Airport As Airport

    Public Property AirportIdentifier As String

    Public Property Name As String
    Public Property RunwayName As String
    Public Property EnrouteTransitionName As String
    <XmlIgnore>
    Public Property ApproachTransitionWaypoint As FPWpt

    <XmlIgnore>
    Public Property RunwayTransitionSTAR As STAR

    ''' <summary>
    ''' Serialized fills these Ids and leaves them at zero when a segment is absent; InitSTAR finds
    ''' segments by name, not by these Ids.
    ''' </summary>
    Public Property RunwayTransitionSTARId As Integer

    <XmlIgnore>
    Public Property CommonRouteSTAR As STAR

    Public Property CommonRouteSTARId As Integer

    <XmlIgnore>
    Public Property EnrouteTransitionSTAR As STAR

    Public Property EnrouteTransitionSTARId As Integer


    <XmlIgnore>
    Public Property ActiveLegs As New List(Of TERP_Leg)
    ''' <summary>
    ''' This is serialized, unlike ActiveLegs, so a saved route can be restored by Deserialize.
    ''' </summary>
    Public Property ActiveWaypoints As New List(Of FPWpt)
    Public ReadOnly Property Runway As Runway
        Get
            ' Returns Nothing when no runway name is set; otherwise Airport must already be
            ' assigned.
            If String.IsNullOrEmpty(RunwayName) Then Return Nothing
            Return Airport.GetRunway(Me.RunwayName)
        End Get
    End Property
    Public ReadOnly Property RwyName As String
        Get
            'This may need to be expanded. What if there is no "RW" to begin with?
            Return RunwayName.Replace(c_RWY_Default, "")
        End Get
    End Property
    Public ReadOnly Property RwyNumber As String
        Get
            ' For example, "27L" gives "27", while a name of two characters or fewer is returned
            ' whole.
            Return If(RwyName.Length > 2, RwyName.Substring(0, 2), RwyName)
        End Get
    End Property
    Public ReadOnly Property RwyDesignator As String
        Get
            Select Case RwyName.Last
                Case "L"c  'does not work for some airports in Hawaii
                    Return "Left"
                Case "R"c
                    Return "Right"
                Case "C"c
                    Return "Center"
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property FullName As String
        Get
            ' For example, runway "RW27L", STAR "ABC" and transition "XYZ" give "RW27L.ABC.XYZ".
            Return RunwayName & "." & Name & "." & EnrouteTransitionName
        End Get
    End Property
    ''' <summary>
    ''' The total is cached and is worked out only while it is still zero, so changes to the route
    ''' after the first nonzero read do not show up.
    ''' </summary>
    Private _TotalDistance As Single
    Private WptNdxsToRemove As New List(Of Integer)
    Public ReadOnly Property TotalDistance As Single
        Get
            If _TotalDistance = 0 Then
                ' Adds one term for each consecutive pair of waypoints; a pair is skipped when
                ' either position is Nothing or empty, so gaps in the route add nothing.
                For i = 1 To Me.ActiveWaypoints.Count - 1
                    If Not ActiveWaypoints(i).Position Is Nothing Then
                        If Not ActiveWaypoints(i - 1).Position Is Nothing Then
                            If Not ActiveWaypoints(i).Position.IsEmpty Then
                                If Not ActiveWaypoints(i - 1).Position.IsEmpty Then
                                    _TotalDistance += ActiveWaypoints(i).Position(ActiveWaypoints(i - 1).Position)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            Return _TotalDistance
        End Get
    End Property
    ''' <summary>
    ''' Returns a List of those FPWpts in the ActiveWaypoints List that have Altitude Constraints.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AltitudeConstrainedWaypoints As List(Of FPWpt)
        Get
            ' Keeps every kind of altitude constraint except NoConstraint.
            Return (From wpt In ActiveWaypoints Where wpt.AltitudeConstraint <> AltitudeConstraint.NoConstraint Select wpt).ToList
        End Get
    End Property
    ''' <summary>
    ''' Leaves out only NoConstraint and AboveAltitude1, so the ATC above-altitude variant is still
    ''' included.
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AtOrBelowAltitudeConstrainedWaypoints As List(Of FPWpt)
        Get
            'Only At or Below!
            Return (From wpt In ActiveWaypoints Where wpt.AltitudeConstraint <> AltitudeConstraint.AboveAltitude1 AndAlso wpt.AltitudeConstraint <> AltitudeConstraint.NoConstraint Select wpt).ToList
        End Get
    End Property
    ''' <summary>
    ''' Returns a List of Ints (the Altitudes) of those FPWpts in the ActiveWaypoints List that have
    ''' At or At-or-Above Altitude Constraints
    ''' </summary>
    <XmlIgnore>
    Public ReadOnly Property AtOrAboveAltitudeConstraints As List(Of Integer)
        Get
            '  At or above said.
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then
                Return New List(Of Integer)
            Else
                Dim constraints As List(Of Integer) = (From wpt In ActiveWaypoints Where {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude}.Contains(wpt.AltitudeConstraint) _
                                                      Select wpt.FirstAltitude.Value).ToList


                ' A single 0 is added when nothing matches, so a non-empty route never returns an
                ' empty list here.
                If constraints.Count = 0 Then constraints.Add(0)
                Return constraints
            End If
        End Get
    End Property

    <XmlIgnore>
    Public ReadOnly Property AtOrAboveAltitudeConstraintedWpts As List(Of FPWpt)
        Get
            '  At or above said.
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then
                Return New List(Of FPWpt)
            Else
                Return (From wpt In ActiveWaypoints Where {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.ATC_AtAltitude}.Contains(wpt.AltitudeConstraint) Select wpt).ToList
            End If
        End Get
    End Property
    ''' <summary>
    ''' The constrained list is in route order, so the first entry at or after NextWpt's index is
    ''' the nearest one, and NextWpt itself can be the answer. The result is Nothing when NextWpt is
    ''' not on the route or no constrained waypoint follows it.
    ''' </summary>
    Public Function GetNextAtOrAboveAltConstrainedWpt(NextWpt As FPWpt) As FPWpt
        Dim AltConWpts As List(Of FPWpt) = Me.AtOrAboveAltitudeConstraintedWpts()
        Dim NextWptNdx As Integer = Me.ActiveWaypoints.IndexOf(NextWpt)
        If NextWptNdx > -1 Then
            For Each Wpt In AltConWpts
                If Me.ActiveWaypoints.IndexOf(Wpt) >= NextWptNdx Then
                    Return Wpt
                End If
            Next
            Return Nothing
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' This is the default property, so plan(5000) returns the last waypoint whose FirstAltitude
    ''' equals 5000; a waypoint whose FirstAltitude is Nothing never matches.
    ''' </summary>
    <XmlIgnore>
    Default Public ReadOnly Property LastWaypointWithAltitudeConstraintOf(Altitude As Integer) As FPWpt
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then
                Return Nothing
            Else
                Return (From wpt In ActiveWaypoints Where wpt.FirstAltitude = Altitude Select wpt).LastOrDefault
            End If
        End Get
    End Property
    <XmlIgnore>
    Public ReadOnly Property SpeedConstrainedWaypoints As List(Of FPWpt)
        Get
            ' With no waypoints this returns Nothing, not an empty list as the altitude lists do.
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then
                Return Nothing
            Else
                Return (From wpt In ActiveWaypoints Where wpt.SpeedConstraint = SpeedConstraint.AllAircraft Select wpt).ToList
            End If
        End Get
    End Property
    Public Function GetSpeedConstraintToNextWpt(NextWpt As FPWpt) As Single
        Dim SpeedWpts As List(Of FPWpt) = Me.SpeedConstrainedWaypoints
        Dim NextWptNdx As Integer = Me.ActiveWaypoints.IndexOf(NextWpt)
        ' When ActiveWaypoints is empty, IndexOf returns -1 first, so the Nothing list from
        ' SpeedConstrainedWaypoints is never iterated.
        If NextWptNdx > -1 Then
            Dim SpeedWptNdx As Integer = -1
            Dim Speed As Single = 0
            For Each Wpt In SpeedWpts
                SpeedWptNdx = Me.ActiveWaypoints.IndexOf(Wpt)
                ' This returns the speed of the last speed-constrained waypoint in route order
                ' that lies before NextWpt, the one nearest to it.
                If SpeedWptNdx < NextWptNdx AndAlso SpeedWptNdx > -1 Then
                    Speed = Wpt.FirstSpeed.Value
                End If
            Next
            Return Speed
        Else
            ' Nothing converts to 0 for a Single, so a NextWpt that is not on the route looks the
            ' same as a route with no earlier speed constraint.
            Return Nothing
        End If

    End Function
    Public ReadOnly Property SpokenName As String
        Get
            Dim ndx As Integer = -1
            ' Finds the first character whose Val is above zero; letters and the digit 0 both give
            ' 0, so they are passed over.
            For i As Integer = 0 To Me.Name.Length - 1
                If Val(Me.Name(i)) > 0 Then
                    ndx = i
                    Exit For
                End If
            Next
            If ndx > -1 Then
                ' For "ABCDE3", ndx is 5: "ABCDE " is kept as written and "3" is then spoken as a
                ' number. Each character from ndx on is spoken on its own and followed by a space,
                ' so the result ends with a space.
                Dim s As String = Me.Name.Substring(0, ndx) & " "
                For i As Integer = ndx To Name.Length - 1
                    If IsNumeric(Name(i)) Then
                        s &= GenerateSmallNumberPhonetic(CSng(Name.Substring(i, 1))) & " "
                    Else
                        s &= GeneratePhonetic(Name.Substring(i, 1)) & " "
                    End If
                Next
                Return s
            Else
                ' When the name has no nonzero digit, it is returned unchanged.
                Return Me.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the copy through the full constructor, so its segments and waypoints are looked up
    ''' and built again rather than copied.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim spln As New STARPlan(Me.Airport, Me.RunwayName, Me.Name, Me.EnrouteTransitionName)
        Return spln
    End Function

    ''' <summary>
    ''' XmlSerializer and Serialized need this empty constructor; it leaves Airport and the segments
    ''' unset until InitSTAR or Deserialize runs.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(Apt As Airport, RwyName As String, STARName As String, TransitionName As String)
        InitSTAR(Apt, STARName, TransitionName, RwyName)

    End Sub

    Public Sub InitSTAR(Apt As Airport)
        InitSTAR(Apt, Me.Name, Me.EnrouteTransitionName, Me.RunwayName)

    End Sub
    Public Sub InitSTAR(Apt As Airport, STARName As String, TransitionName As String, RwyName As String)
        Me.RunwayName = RwyName
        ' Adds the default prefix when it is missing, so a stored name is always prefixed; the
        ' runway transition lookup below still compares against the RwyName argument as passed in.
        If Not Me.RunwayName.StartsWith(c_RWY_Default) Then
            Me.RunwayName = c_RWY_Default & Me.RunwayName
        End If
        Me.Name = STARName
        Me.EnrouteTransitionName = TransitionName
        Me.Airport = Apt
        ' Apt must not be Nothing, since its code and STAR list are read directly.
        Me.AirportIdentifier = Apt.ICAO_Code


        ' Each lookup takes the first match or Nothing, and Init skips any segment that stays
        ' Nothing.
        Me.RunwayTransitionSTAR = (From s In Apt.STARs Where s.Name = STARName AndAlso s.TransitionName = RwyName AndAlso
                                    {STARSegmentType.RNAVRunwayTransition, STARSegmentType.RunwayTransition}.Contains(s.STARSegmentType.Value) Select s).FirstOrDefault
        Me.CommonRouteSTAR = (From s In Apt.STARs Where s.Name = STARName AndAlso
                              {STARSegmentType.RNAVCommonRoute, STARSegmentType.CommonRoute}.Contains(s.STARSegmentType.Value) Select s).FirstOrDefault
        ' The enroute transition is matched on its transition waypoint's identifier, not on a
        ' transition name field.
        Me.EnrouteTransitionSTAR = (From s In Apt.STARs Where s.Name = STARName AndAlso s.TransitionWaypoint IsNot Nothing AndAlso s.TransitionWaypoint.Identifier = TransitionName AndAlso
                                    {STARSegmentType.RNAVEnrouteTransition, STARSegmentType.EnrouteTransition}.Contains(s.STARSegmentType.Value) Select s).FirstOrDefault

        ' Init rebuilds nothing when ActiveWaypoints already has entries, so calling InitSTAR
        ' again keeps the existing route.
        Init()
    End Sub
    Public Sub Init(Optional ByVal Force As Boolean = False)
        If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count <= 0 OrElse Force Then
            ActiveWaypoints = New List(Of FPWpt)
            Dim rwy As Runway = (From r In Me.Airport.Runways Where r.Name = Me.RunwayName Select r).FirstOrDefault
            ' Segments are appended as enroute, then common, then runway transition. Name is
            ' overwritten by each segment that is present, and the route label passed on uses Name
            ' as it stands at that moment.
            If Not EnrouteTransitionSTAR Is Nothing Then ActiveWaypoints.AddRange(AddFPWaypoints(EnrouteTransitionSTAR.TERP_Legs.ToList, FPWptOwnerType.STAR, c_RTE_Default & Me.Name & " " & Me.RunwayName, Airport.MagVar, EnrouteTransitionSTAR)) : Me.Name = EnrouteTransitionSTAR.Name
            If Not CommonRouteSTAR Is Nothing Then ActiveWaypoints.AddRange(AddFPWaypoints(CommonRouteSTAR.TERP_Legs.ToList, FPWptOwnerType.STAR, c_RTE_Default & Me.Name & " " & Me.RunwayName, Airport.MagVar, CommonRouteSTAR)) : Me.Name = CommonRouteSTAR.Name
            ' The runway transition sets Name only when it is still empty, so the names of the
            ' earlier segments win.
            If Not RunwayTransitionSTAR Is Nothing Then ActiveWaypoints.AddRange(AddFPWaypoints(RunwayTransitionSTAR.TERP_Legs.ToList, FPWptOwnerType.STAR, c_RTE_Default & Me.Name & " " & Me.RunwayName, Airport.MagVar, RunwayTransitionSTAR)) : If String.IsNullOrEmpty(Me.Name) Then Me.Name = RunwayTransitionSTAR.Name

            If ActiveWaypoints.Count > 0 Then
                ' The list built by CreateFPRoute replaces the raw one. Waypoints with a negative
                ' or NaN TrackDistance are then dropped before target speeds are set.
                ActiveWaypoints = CreateFPRoute(ActiveWaypoints, Airport, RunwayName, FPWptOwnerType.STAR)
                Dim r = ActiveWaypoints.RemoveAll(Function(w) w.TrackDistance < 0 OrElse Single.IsNaN(w.TrackDistance))
                UpdateTargetSpeeds()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Speeds are chosen in order for each waypoint. With an AllAircraft constraint, FirstSpeed is
    ''' used. Otherwise, when SecondSpeed is Nothing or zero, the target is 0 and
    ''' TargetSpeedCalculated is set to True. In the remaining case SecondSpeed is used.
    ''' </summary>
    Private Sub UpdateTargetSpeeds()


        For i As Integer = 0 To Me.ActiveWaypoints.Count - 1
            If Me.ActiveWaypoints(i).SpeedConstraint = SpeedConstraint.AllAircraft Then
                Me.ActiveWaypoints(i).TargetSpeed = Me.ActiveWaypoints(i).FirstSpeed
                Me.ActiveWaypoints(i).TargetSpeedCalculated = False
            ElseIf Me.ActiveWaypoints(i).SecondSpeed Is Nothing OrElse Not CBool(Me.ActiveWaypoints(i).SecondSpeed) Then
                Me.ActiveWaypoints(i).TargetSpeed = 0
                Me.ActiveWaypoints(i).TargetSpeedCalculated = True
            Else
                Me.ActiveWaypoints(i).TargetSpeed = Me.ActiveWaypoints(i).SecondSpeed
                Me.ActiveWaypoints(i).TargetSpeedCalculated = False
            End If
        Next
    End Sub
    Public Sub Deserialize()
        ' The Airport is needed before InitSTAR, which reads its code and STARs.
        If Me.Airport Is Nothing Then
            If Not String.IsNullOrEmpty(Me.AirportIdentifier) Then
                Me.Airport = FlightData.GetAirport(Me.AirportIdentifier, True, True)
            End If
        End If
        Dim RouteWaypoints As New List(Of FPWpt)
        ' The deserialized waypoints are copied first, so they survive InitSTAR and take priority
        ' over any route it builds.
        RouteWaypoints.AddRange(Me.ActiveWaypoints)

        InitSTAR(Me.Airport, Me.Name, Me.EnrouteTransitionName, Me.RunwayName)
        If RouteWaypoints.Count > 0 Then
            Me.ActiveWaypoints.Clear()
            Me.ActiveWaypoints.AddRange(RouteWaypoints)
        End If

    End Sub
    ''' <summary>
    ''' Returns a light copy that carries names, the airport code and segment Ids for XML. It also
    ''' adds the runway prefix to this instance's own RunwayName when it is missing.
    ''' </summary>
    Public Function Serialized() As STARPlan
        Dim STARPlan As New STARPlan
        STARPlan.Name = Me.Name
        STARPlan.EnrouteTransitionName = Me.EnrouteTransitionName
        If Not Me.RunwayName.StartsWith(c_RWY_Default) Then
            Me.RunwayName = c_RWY_Default & Me.RunwayName
        End If
        STARPlan.RunwayName = Me.RunwayName
        STARPlan.AirportIdentifier = Me.Airport.ICAO_Code

        If Not RunwayTransitionSTAR Is Nothing Then
            STARPlan.RunwayTransitionSTARId = Me.RunwayTransitionSTAR.Id
        End If
        If Not CommonRouteSTAR Is Nothing Then
            STARPlan.CommonRouteSTARId = Me.CommonRouteSTAR.Id
        End If
        If Not EnrouteTransitionSTAR Is Nothing Then
            STARPlan.EnrouteTransitionSTARId = Me.EnrouteTransitionSTAR.Id
        End If

        If gExportSIDSTARWaypoints Then
            ' Waypoints are exported only when this setting is on, and the list is shared by
            ' reference with this plan, not copied.
            STARPlan.ActiveWaypoints = Me.ActiveWaypoints
        End If
        Return STARPlan
    End Function
End Class
