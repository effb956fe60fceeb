' Models one chosen approach procedure at an airport. The names of the procedure, runway and
' transition are plain serializable values. The Airport, Runway, FINALApproach and APPRTransition
' links are XmlIgnore objects that InitApproach, Init and Deserialize rebuild from those names.
' ActiveWaypoints is the shared working route. The constructors, Init, SetTransition and the
' SetActiveApproachRoute overloads reload it from the procedure, while SetUpVectoredApproach edits
' it in place through SetStartPosIAP, GetVectorHelpWayt, AdjustDownwindDown and its terrain and
' descent steps. Airport must be set first, since its MagVar drives the magnetic-course
' calculations.
Imports System.Xml.Serialization

''' <summary>
''' With XmlSerializer, only the public read-write members without XmlIgnore travel:
''' AirportIdentifier, Name, Type, RunwayName, ApproachTransitionName, MinVectorStartAltitude,
''' VectorSetupComplete and ActiveWaypoints. Everything else is rebuilt from these after transfer.
''' </summary>
<Serializable>
Public Class ApproachPlan

  ''' <summary>
  ''' Runtime link only; Deserialize looks it up again from AirportIdentifier. Its MagVar feeds the
  ''' magnetic-course calculations below, so it must be set before routes or vectors are built.
  ''' </summary>
  <XmlIgnore> Public Airport As Airport

  ''' <summary>
  ''' Parameterless constructor needed by XmlSerializer. Clone and Serialized also start from it,
  ''' which leaves every link Nothing and ActiveWaypoints as an empty list.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' FINALApproach stays Nothing here, so FullName, Suffix and InitialFixWpt give empty results,
  ''' and Init exits at once for such a plan.
  ''' </summary>
  Public Sub New(Pattern As TrafficPattern)
    'used for flying patterns
    Me.Airport = Pattern.Airport
    Me.AirportIdentifier = Me.Airport.ICAO_Code
    Me.Runway = Pattern.Runway
    Me.RunwayName = Me.Runway.Name
    Me.Type = ApproachType.VFRPattern
    Me.Name = "Downwind"
    Me.ActiveWaypoints = Pattern.ActiveWaypoints
  End Sub

  ''' <summary>
  ''' A Nothing argument leaves an empty plan. For instrument types the procedure's active route is
  ''' set first, reusing its current transition or none. The transition, name and waypoints are then
  ''' read back from FINALApproach, so the plan mirrors whatever route that call left active. VFR
  ''' and visual types skip this and take the route as it stands.
  ''' </summary>
  Public Sub New(FinalAppr As FINALApproach)
    If FinalAppr IsNot Nothing Then
      Me.FINALApproach = FinalAppr
      Me.Airport = Me.FINALApproach.Airport
      Me.AirportIdentifier = Me.Airport.ICAO_Code
      Me.Runway = Me.FINALApproach.Runway
      Me.RunwayName = Me.Runway.Name
      Me.Type = Me.FINALApproach.ApprType
      'We should get the "Recommended" transition here, but if this approach plan (Me) gets
      'assigned to an fltplan then the transition MUST be recalculated based on that fltplan's
      'STAR and where it's currently at, so don't set the transition and name here. 
      If Not {ApproachType.VFROverheadPattern, ApproachType.VFRPattern, ApproachType.VisualStraightIn}.Contains(Me.Type) Then
        'Straight-in approach. We must at least set the recommended approach transition here
        'But caller will replace with the recommended approach transition
        If Me.FINALApproach.ActiveAPPRTransition Is Nothing Then
          Me.FINALApproach.SetActiveApproachRoute(CType(Nothing, APPRTransition))
        Else
          Me.FINALApproach.SetActiveApproachRoute(Me.FINALApproach.ActiveAPPRTransition)
        End If
        Me.ApproachTransition = Me.FINALApproach.ActiveAPPRTransition 'We must set both here!
        Me.ApproachTransitionName = Me.FINALApproach.ActiveApproachTransitionName
      End If
      Me.Name = Me.FINALApproach.ApprName
      ' ActiveWaypoints now refers to the list object returned by ActiveApproachRoute, so later
      ' in-place edits such as vector insertion act on that object.
      Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute
      Me.MissedApproachRoute = Me.FINALApproach.MissedApproachRoute
    End If
  End Sub

  <XmlIgnore> Public Property Runway As Runway

  Public Property AirportIdentifier As String
  Public Property Name As String
  Public Property Type As ApproachType
  Private _RunwayName As String
  ''' <summary>
  ''' Falls back to Runway.Name only while the stored value is Nothing. Once any value is stored,
  ''' even an empty string, that value wins, which is how a deserialized plan keeps the runway name
  ''' it was sent with.
  ''' </summary>
  Public Property RunwayName As String
    Get
      If _RunwayName Is Nothing Then
        If Me.Runway IsNot Nothing Then _RunwayName = Me.Runway.Name
      End If
      Return _RunwayName
    End Get
    Set(value As String)
      _RunwayName = value
    End Set
  End Property
  ''' <summary>
  ''' Removes every "RW" from the runway name, so "RW27L" becomes "27L". RunwayName must not be
  ''' Nothing here.
  ''' </summary>
  Public ReadOnly Property RwyName As String
    Get
      Return Me.RunwayName.Replace("RW", "")
    End Get
  End Property
  ''' <summary>
  ''' Runway number part: "27L" gives "27", and a plain "27" comes back unchanged.
  ''' </summary>
  Public ReadOnly Property RwyNumber As String
    Get
      If Me.RwyName.Length > 2 Then Return Me.RwyName.Substring(0, 2)
      Return Me.RwyName
    End Get
  End Property
  ''' <summary>
  ''' Spoken side designator taken from the last character of RwyName, with a leading space so it
  ''' can be appended directly: "27L" gives " Left" and "27" gives "".
  ''' </summary>
  Public ReadOnly Property RwyDesignator As String
    Get
      Select Case Me.RwyName.Last
        Case "L" : Return " Left"
        Case "C" : Return " Center"
        Case "R" : Return " Right"
        Case Else
          Return ""
      End Select
    End Get
  End Property


  ''' <summary>
  ''' Procedure that supplies the routes, name, type and initial fix. It is not serialized, so after
  ''' transfer it is found again by InitApproach or by the lookup in FinalApproachRoute. FullName,
  ''' Suffix and InitialFixWpt return empty values while it is Nothing.
  ''' </summary>
  <XmlIgnore> Public Property FINALApproach As FINALApproach
  ''' <summary>
  ''' Waypoint sequence actually flown, from any vector waypoints through the approach. It is
  ''' serialized, replaced wholesale by Init, the constructors and the route setters, and edited in
  ''' place by the vector setup.
  ''' </summary>
  Public Property ActiveWaypoints As New List(Of FPWpt)
  <XmlIgnore>
  Public ReadOnly Property FinalApproachRoute As List(Of FPWpt)
    Get
      ' Cached: the procedure's list is fetched only while the cache is empty. When FINALApproach
      ' is missing, it is found by Name among Airport.FINALApproaches, matching case-insensitively
      ' on equality or on either name being a prefix of the other, so a Name "AB" matches an
      ' ApprName "ABC". The procedure found is stored in FINALApproach as a side effect, and
      ' Airport must be set for the lookup.
      If _FinalApproachRoute.Count = 0 Then
        If Me.FINALApproach Is Nothing And Not String.IsNullOrEmpty(Me.Name) Then
          Me.FINALApproach = Me.Airport.FINALApproaches.Where(Function(z) z.ApprName.ToLower = Me.Name.ToLower OrElse z.ApprName.ToLower.StartsWith(Me.Name.ToLower) OrElse
                                                                                     Me.Name.ToLower.StartsWith(z.ApprName.ToLower)).FirstOrDefault
        End If
        ' If the procedure's list is empty the cache stays empty, and the next read tries again.
        If Me.FINALApproach IsNot Nothing Then _FinalApproachRoute = Me.FINALApproach.FinalApproachRoute
      End If
      Return _FinalApproachRoute
    End Get
  End Property
  ''' <summary>
  ''' Not serialized. The FINALApproach constructor, Init and the route setters copy it from the
  ''' procedure.
  ''' </summary>
  <XmlIgnore> Public Property MissedApproachRoute As New List(Of FPWpt)
  <XmlIgnore> Public Property VectoredApproachRoute As New List(Of FPWpt)

  Private _ApproachTransitionName As String
  ''' <summary>
  ''' Same lazy pattern as RunwayName: once a name is stored it wins; otherwise the transition
  ''' object's name is used. The name is what gets serialized, and InitApproach uses it to find the
  ''' transition object again.
  ''' </summary>
  Public Property ApproachTransitionName As String
    Get
      If _ApproachTransitionName Is Nothing Then
        If Me.ApproachTransition IsNot Nothing Then _ApproachTransitionName = Me.ApproachTransition.Name
      End If
      Return _ApproachTransitionName
    End Get
    Set(value As String)
      _ApproachTransitionName = value
    End Set
  End Property
  <XmlIgnore> Public Property ApproachTransition As APPRTransition
  ''' <summary>
  ''' Start altitude, tried in order: the first active waypoint's target when positive, then the
  ''' target of the procedure's initial fix when positive, then the first waypoint after Init.
  ''' Example: a first waypoint at 0 and an initial fix at 3000 return 3000. With both at 0 the
  ''' result is whatever Init leaves on the first waypoint, or 0 if Init leaves no waypoints.
  ''' </summary>
  Public ReadOnly Property InitialTargetAltitude As Integer
    Get
      Dim fp As FPWpt

      If Me.ActiveWaypoints.Count > 0 Then
        If Me.ActiveWaypoints.First.TargetAltitude > 0 Then Return Me.ActiveWaypoints.First.TargetAltitude
      End If

      fp = Me.InitialFixWpt

      If fp IsNot Nothing Then
        If fp.TargetAltitude > 0 Then Return fp.TargetAltitude
      End If

      ' Without Force, Init does nothing once ActiveWaypoints has two or more entries and the
      ' final-route cache is filled, so this call mainly fills a plan that has not been
      ' initialized yet.
      Me.Init()
      If Me.ActiveWaypoints Is Nothing OrElse Me.ActiveWaypoints.Count = 0 Then Return 0
      Return Me.ActiveWaypoints.First.TargetAltitude
    End Get
  End Property

  ''' <summary>
  ''' After SetUpVectoredApproach this can be a generated waypoint such as MYSTART, INTERCEPT1 or
  ''' IAF rather than the procedure's fix.
  ''' </summary>
  Public ReadOnly Property IAFWpt As FPWpt
    Get
      Return Me.ActiveWaypoints.FirstOrDefault
    End Get
  End Property

  ''' <summary>
  ''' Backing store for MinVectorStartAltitude, which SetUpVectoredApproach computes from terrain
  ''' and the first waypoint.
  ''' </summary>
  Private _MinVectorStartAltitude As Integer

  ''' <summary>
  ''' The procedure's initial fix. Init fills it with the first final-route waypoint when the
  ''' procedure has none.
  ''' </summary>
  Public ReadOnly Property InitialFixWpt As FPWpt
    Get
      If Me.FINALApproach IsNot Nothing Then
        Return Me.FINALApproach.InitialFix
      Else
        Return Nothing
      End If
    End Get
  End Property

  Public ReadOnly Property TypeName As String
    Get
      Return [Enum].GetName(Me.Type.GetType, Me.Type)
    End Get
  End Property

  ''' <summary>
  ''' Turn from the magnetic course toward the first active waypoint onto the final course. The
  ''' final course comes from ApproachEndCourse over ActiveWaypoints, so it reflects the second
  ''' waypoint's track, which after vector setup may belong to a generated leg. ActiveWaypoints must
  ''' hold at least one waypoint.
  ''' </summary>
  Public ReadOnly Property TurnToFinalDegrees(Pos As GeoPoint) As Integer
    Get
      Dim wpt As FPWpt = Me.ActiveWaypoints.First
      Dim d As Integer = Geo.GetMagneticCourseDegrees(Pos, wpt.Position, Me.Airport.MagVar)
      Dim finalCrs As Integer = ApproachEndCourse(Me.ActiveWaypoints)
      Return Geo.TurnToBearingDegrees(d, finalCrs)
    End Get
  End Property

  ''' <summary>
  ''' Turn needed at the start of the final route onto its last-segment course. Returns 0 when
  ''' either list has fewer than two waypoints or no final route exists. The Track of the final
  ''' route's first waypoint is rewritten here, so reading this property changes shared waypoint
  ''' data.
  ''' </summary>
  Public ReadOnly Property TurnToFinalDegrees(FP As FltPlan) As Integer
    Get
      If Me.ActiveWaypoints Is Nothing OrElse Me.ActiveWaypoints.Count < 2 OrElse FP Is Nothing OrElse FP.Route.Count < 2 Then Return 0
      If Me.FinalApproachRoute.Count = 0 Then Me.Init()
      Dim fpIAF As FPWpt = Me.FinalApproachRoute.FirstOrDefault

      If fpIAF IsNot Nothing Then
        ' Walks back over zero-length duplicates: while the waypoint has no track distance and its
        ' predecessor has the same identifier, the predecessor is used instead, so the inbound
        ' course is measured to the first copy.
        Do While fpIAF.TrackDistance = 0 AndAlso fpIAF.PreviousWaypoint IsNot Nothing AndAlso fpIAF.PreviousWaypoint.Identifier = fpIAF.Identifier
          fpIAF = fpIAF.PreviousWaypoint
        Loop

        Dim ix As Integer
        ' The inbound course is taken from the waypoint before it. That waypoint is searched first
        ' in ActiveWaypoints, then by reference in the flight plan route, then by identifier in
        ' that route, and finally the route's second-to-last waypoint is used. The guard above
        ' ensures the route has at least two entries, so Count - 2 is a valid index.
        ix = Me.ActiveWaypoints.IndexOf(fpIAF)
        If ix > 0 Then
          fpIAF.Track = Geo.GetMagneticCourseDegrees(Me.ActiveWaypoints.Item(ix - 1).Position, fpIAF.Position, Me.Airport.MagVar)
        Else
          ix = FP.Route.IndexOf(fpIAF)
          If ix > 0 Then
            fpIAF.Track = Geo.GetMagneticCourseDegrees(FP.Route.Item(ix - 1).Position, fpIAF.Position, Me.Airport.MagVar)
          Else
            ix = FP.Route.FindIndex(Function(z) z.Identifier = fpIAF.Identifier)
            If ix < 0 Then ix = FP.Route.Count - 2
            fpIAF.Track = Geo.GetMagneticCourseDegrees(FP.Route(ix).Position, fpIAF.Position, Me.Airport.MagVar)
          End If
        End If

        Dim finalCrs As Integer = ApproachEndCourse(Me.FinalApproachRoute)
        Return Geo.TurnToBearingDegrees(fpIAF.Track, finalCrs)
      Else
        Return 0
      End If

    End Get
  End Property

  ''' <summary>
  ''' Phrase used when the approach type is spoken. Types not listed fall back to their enum name,
  ''' so VFRPattern is spoken as "VFRPattern".
  ''' </summary>
  Public ReadOnly Property ApproachTypeName As String
    Get
      Dim retval As String
      Select Case Me.Type
        Case ApproachType.ILS : retval = "instrument landing system"
        Case ApproachType.IGS : retval = "image guidance system"
        Case ApproachType.LDA : retval = "localizer directional aid"
        Case ApproachType.SDF : retval = "simplified directional facility"
        Case ApproachType.Localizer_Backcourse, ApproachType.LocalizerOnly : retval = "localizer"
        Case ApproachType.VOR_DME, ApproachType.VOR : retval = "VOR"
        Case ApproachType.VORTAC : retval = "VORTAC"
        Case ApproachType.NDB, ApproachType.NDB_DME : retval = "NDB"
        Case ApproachType.RNAV : retval = "RNAV"
        Case ApproachType.GPS : retval = "GPS"
        Case ApproachType.VisualStraightIn : retval = "visual approach"
        Case Else
          retval = [Enum].GetName(GetType(ApproachType), Me.Type)
      End Select
      Return retval
    End Get
  End Property

  ''' <summary>
  ''' Empty without a procedure. SetTransition matches transitions against this value.
  ''' </summary>
  Public ReadOnly Property FullName As String
    Get
      If Me.FINALApproach IsNot Nothing Then
        Return Me.FINALApproach.FullName
      Else
        Return ""
      End If
    End Get
  End Property

  'Spoken name of the approach, including full approach type and suffix designator if appropriate
  Public ReadOnly Property SpokenName As String
    Get
      ' Each suffix character is spoken separately: digits through GenerateSmallNumberPhonetic,
      ' other characters through GeneratePhonetic, each followed by a space, so a name with a
      ' suffix ends in a space. Without a procedure only the type phrase is returned.
      Dim retval As String

      retval = Me.ApproachTypeName

      If Me.FINALApproach Is Nothing Then Return retval

      If Not String.IsNullOrEmpty(Me.Suffix) Then
        Dim phs As String = ""
        For i As Integer = 0 To Me.Suffix.Length - 1
          If IsNumeric(Me.Suffix.Chars(i)) Then
            phs &= GenerateSmallNumberPhonetic(CSng(Me.Suffix.Substring(i, 1))) & " "
          Else
            phs &= GeneratePhonetic(Me.Suffix.Substring(i, 1)) & " "
          End If
        Next
        retval &= " " & phs
      End If
      Return retval
    End Get
  End Property

  'Return the single-character suffix of this approach
  Public ReadOnly Property Suffix As String
    Get
      ' A suffix exists only for non-visual, non-pattern procedures whose ApprName is at least two
      ' characters longer than the runway name without "RW". Example: runway "RW27L" gives length
      ' 3, so a five-character ApprName yields its last character and a four-character one yields
      ' "".
      If Me.FINALApproach IsNot Nothing Then
        Dim apprRwyName As String = Me.FINALApproach.Runway.Name.Replace("RW", "")
        If Not {ApproachType.VisualStraightIn, ApproachType.VFROverheadPattern, ApproachType.VFRPattern}.Contains(Me.FINALApproach.ApprType.Value) Then
          If Me.FINALApproach.ApprName.Length > apprRwyName.Length + 1 Then
            Return Me.FINALApproach.ApprName.Last.ToString
          End If
        End If
        Return ""  'no suffix
      Else
        Return ""  'approach not set
      End If
    End Get
  End Property

  'Highest altitude restriction in the active waypoint list for this approach (-1 if there are none).
  Public ReadOnly Property MaxAltConstraint As Integer
    Get
      Dim retval As Integer?
      ' Sorting ascending by FirstAltitude means LastOrDefault picks the highest value. Only
      ' constraint values above 1 take part, and an empty result gives Nothing, which maps to -1.
      retval = (From fpW In Me.ActiveWaypoints Order By fpW.FirstAltitude Where fpW.AltitudeConstraint > 1 Select fpW.FirstAltitude).LastOrDefault
      If retval Is Nothing Then Return -1
      Return retval
    End Get
  End Property

  <XmlIgnore>
  Public ReadOnly Property AltitudeConstrainedWaypoints As List(Of FPWpt)
    Get
      ' The constraint enum is converted to Boolean here, so every waypoint with a nonzero
      ' constraint value is kept.
      Return (From fpW In Me.ActiveWaypoints Where fpW.AltitudeConstraint Select fpW).ToList
    End Get
  End Property

  <XmlIgnore>
  Public ReadOnly Property AtOrAboveAltitudeConstrainedWaypoints As List(Of FPWpt)
    Get
      ' Waypoints whose constraint sets a floor (at, above, or their ATC forms); arc segments are
      ' left out.
      Return (From fpW In Me.ActiveWaypoints Where fpW.Type <> FPWaypointType.ArcSegment AndAlso
              {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_AboveAltitude}.Contains(fpW.AltitudeConstraint) Select fpW).ToList
    End Get
  End Property

  <XmlIgnore>
  Public ReadOnly Property AtOrAboveAltitudeConstraints As List(Of Integer)
    Get
      ' FirstAltitude values of the AtAltitude1, AboveAltitude1 and ATC_AboveAltitude waypoints,
      ' in route order. Each such waypoint must carry a FirstAltitude, since .Value is read.
      Return (From fpW In Me.ActiveWaypoints Where {AltitudeConstraint.AtAltitude1, AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude}.Contains(fpW.AltitudeConstraint) Select CInt(fpW.FirstAltitude.Value)).ToList
    End Get
  End Property

  <XmlIgnore>
  Public ReadOnly Property AtOrBelowAltitudeConstrainedWaypoints As List(Of FPWpt)
    Get
      ' Waypoints whose constraint sets a ceiling: at, below, between, and their ATC forms.
      Return (From fpW In Me.ActiveWaypoints Where {AltitudeConstraint.AtAltitude1, AltitudeConstraint.BelowAltitude1, AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BelowAltitude, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(fpW.AltitudeConstraint) Select fpW).ToList
    End Get
  End Property

  <XmlIgnore>
  Public ReadOnly Property AtOrBelowAltitudeConstraints As List(Of Integer)
    Get
      ' Same filter as AtOrBelowAltitudeConstrainedWaypoints, returning each waypoint's
      ' FirstAltitude as an integer.
      Return (From fpW In Me.ActiveWaypoints Where {AltitudeConstraint.AtAltitude1, AltitudeConstraint.BelowAltitude1, AltitudeConstraint.BetweenAlt1AndAlt2, AltitudeConstraint.ATC_AtAltitude, AltitudeConstraint.ATC_BelowAltitude, AltitudeConstraint.ATC_BetweenAlt1AndAlt2}.Contains(fpW.AltitudeConstraint) Select CInt(fpW.FirstAltitude.Value)).ToList
    End Get
  End Property

  <XmlIgnore>
  Public ReadOnly Property ApproachAltitudeConstraints As List(Of Integer)
    Get
      ' TargetAltitude of every waypoint except those with no restriction or with an above-only
      ' constraint.
      Return (From fpW In Me.ActiveWaypoints Where Not {AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.NoRestriction}.Contains(fpW.AltitudeConstraint) Select (fpW.TargetAltitude)).ToList
    End Get
  End Property

  ''' <summary>
  ''' Returns the first floor-constrained waypoint at or after NextWpt's position in
  ''' ActiveWaypoints. Example: NextWpt at index 3 with constrained waypoints at indexes 1 and 5
  ''' returns the one at 5. Returns Nothing when NextWpt is not in the list or no such waypoint
  ''' follows.
  ''' </summary>
  Public Function GetNextAtOrAboveAltConstrainedWpt(NextWpt As FPWpt) As FPWpt
    'find the next AtOrAbove altitude constrained waypoint based on the current waypoint
    Dim colWpts As List(Of FPWpt) = Me.AtOrAboveAltitudeConstrainedWaypoints
    Dim NextNdx As Integer = Me.ActiveWaypoints.IndexOf(NextWpt)
    If NextNdx > -1 Then
      For Each fpW In colWpts
        If Me.ActiveWaypoints.IndexOf(fpW) >= NextNdx Then Return fpW
      Next
      Return Nothing
    Else
      Return Nothing
    End If
  End Function
  <XmlIgnore>
  Public ReadOnly Property SpeedConstrainedWaypoints As List(Of FPWpt)
    Get
      ' Returns Nothing rather than an empty list when there are no active waypoints. Only
      ' AllAircraft speed constraints count.
      If Me.ActiveWaypoints Is Nothing OrElse Me.ActiveWaypoints.Count = 0 Then Return Nothing
      Return (From fpW In Me.ActiveWaypoints Where fpW.SpeedConstraint = SpeedConstraint.AllAircraft Select fpW).ToList
    End Get
  End Property

  ''' <summary>
  ''' Returns the last speed-constrained waypoint before NextWpt. Nothing from a Single function
  ''' yields 0, so 0 means no constraint. An empty list gives index -1, so the loop never sees a
  ''' Nothing list.
  ''' </summary>
  Public Function GetSpeedConstraintToNextWpt(NextWpt As FPWpt) As Single
    'find the speed constraint based on the current waypoint
    Dim colSpeedConstr As List(Of FPWpt) = Me.SpeedConstrainedWaypoints
    Dim NextNdx As Integer = Me.ActiveWaypoints.IndexOf(NextWpt)
    If NextNdx > -1 Then
      Dim fpNdx As Integer = -1
      Dim Speed As Single = 0
      ' Each constrained waypoint before NextWpt overwrites Speed, so the last one wins. Example:
      ' 250 at index 1 and 210 at index 2, with NextWpt at index 4, returns 210. A constraint on
      ' NextWpt itself is not counted.
      For Each fpW In colSpeedConstr
        fpNdx = Me.ActiveWaypoints.IndexOf(fpW)
        If fpNdx > -1 AndAlso fpNdx < NextNdx Then Speed = fpW.FirstSpeed.Value
      Next
      Return Speed
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Lets the procedure choose its route from a position, then copies the transition, name, type,
  ''' waypoints and missed route back. It then recomputes the magnetic Track of each leg in the
  ''' three lists from the previous waypoint, so the first waypoint of each list keeps its old
  ''' Track. FINALApproach must be set and Airport.MagVar must have a value.
  ''' </summary>
  Public Sub SetActiveApproachRoute(Pos As GeoPoint)
    Me.FINALApproach.SetActiveApproachRoute(Pos)
    Me.ApproachTransition = Me.FINALApproach.ActiveAPPRTransition
    Me.ApproachTransitionName = Me.FINALApproach.ActiveApproachTransitionName
    Me.Name = Me.FINALApproach.ApprName
    Me.Type = Me.FINALApproach.ApprType.Value
    Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute
    For i As Integer = 1 To Me.ActiveWaypoints.Count - 1
      Me.ActiveWaypoints(i).Track = Geo.GetMagneticCourseDegrees(Me.ActiveWaypoints(i - 1).Position, Me.ActiveWaypoints(i).Position, Me.Airport.MagVar.Value)
    Next
    Me.MissedApproachRoute = Me.FINALApproach.MissedApproachRoute
    For i As Integer = 1 To Me.MissedApproachRoute.Count - 1
      Me.MissedApproachRoute(i).Track = Geo.GetMagneticCourseDegrees(Me.MissedApproachRoute(i - 1).Position, Me.MissedApproachRoute(i).Position, Me.Airport.MagVar.Value)
    Next
    For i As Integer = 1 To Me.FinalApproachRoute.Count - 1
      Me.FinalApproachRoute(i).Track = Geo.GetMagneticCourseDegrees(Me.FinalApproachRoute(i - 1).Position, Me.FinalApproachRoute(i).Position, Me.Airport.MagVar.Value)
    Next
  End Sub

  ''' <summary>
  ''' Same copy-back as the position overload, but tracks are not recomputed. GetVectorHelpWayt
  ''' calls it with Nothing to drop the transition, which also reloads ActiveWaypoints from the
  ''' procedure before the generated waypoints are stripped.
  ''' </summary>
  Public Sub SetActiveApproachRoute(Trans As APPRTransition)
    Me.FINALApproach.SetActiveApproachRoute(Trans)
    Me.ApproachTransition = Me.FINALApproach.ActiveAPPRTransition
    Me.ApproachTransitionName = Me.FINALApproach.ActiveApproachTransitionName
    Me.Name = Me.FINALApproach.ApprName
    Me.Type = Me.FINALApproach.ApprType
    Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute
    Me.MissedApproachRoute = Me.FINALApproach.MissedApproachRoute
  End Sub

  Public Property MinVectorStartAltitude As Integer
    Get
      Return _MinVectorStartAltitude
    End Get
    Set(value As Integer)
      _MinVectorStartAltitude = value
    End Set
  End Property


  Private WptNdxsToRemove As New List(Of Integer)


  Public VectorSetupComplete As Boolean

  ''' <summary>
  ''' Cache for TotalDistance; 0 means not yet computed.
  ''' </summary>
  Private _TotalDistance As Single

  'This is called when actually vectoring to the approach.
  Public Function SetUpVectoredApproach(StartPos As GeoPoint, StartTrack As Integer, fltPlan As FltPlan) As Boolean

    ' Flight plan source in priority order: the argument, then gATCFlightPlan, then
    ' gGPSFlightPlan.
    Dim pFP As FltPlan

    If fltPlan IsNot Nothing Then
      pFP = fltPlan
    ElseIf gATCFlightPlan IsNot Nothing Then
      pFP = gATCFlightPlan
    Else
      pFP = gGPSFlightPlan
    End If

    ' Fails early without a flight plan or waypoints. Any later exception is traced and also
    ' returns False, and edits already made to ActiveWaypoints are not undone.
    If pFP Is Nothing OrElse Me.ActiveWaypoints Is Nothing OrElse Me.ActiveWaypoints.Count = 0 Then Return False

    Try

      ' Computes the vector start point while its lead time is still 0, because pFP.VectorStartWpt
      ' is read further down.
      If pFP.VectorStartLeadSeconds = 0 Then pFP.SetVectorStartPoint(True)

      Dim pApt As Airport = Me.Airport

      'Without a start position, use the end of a manually terminated STAR or the top-of-descent waypoint.

      If StartPos Is Nothing OrElse StartPos.IsEmpty Then
        ' When ATC has an assigned STAR, only its manually terminated end is used. The flight
        ' plan's STAR end and its TOD are consulted only when no ATC STAR exists.
        If gATC IsNot Nothing AndAlso gATC.AssignedSTAR IsNot Nothing Then
          If gATC.AssignedSTAR.ActiveWaypoints.Last.ManualTermination Then
            StartPos = gATC.AssignedSTAR.ActiveWaypoints.Last.Position   'no matter what
          End If
        ElseIf pFP IsNot Nothing Then
          If pFP.ActiveSTARPlan IsNot Nothing AndAlso pFP.ActiveSTARPlan.ActiveWaypoints.Last.ManualTermination Then
            StartPos = pFP.ActiveSTARPlan.ActiveWaypoints.Last.Position
          ElseIf pFP.TODWaypoint IsNot Nothing Then
            StartPos = pFP.TODWaypoint.Position
          End If
        End If
      End If

      ' Without a usable start position no vectors can be laid out.
      If StartPos Is Nothing Then Return False
      Dim AcftAlt As Integer = 0
      Dim PlanAlt As Integer = 0

      ' Altitude reference: the aircraft's indicated altitude when airborne; otherwise the last
      ' target of the ATC STAR; otherwise, for a flight plan already flying, its STAR end, TOD or
      ' cruise altitude.
      If gAcft IsNot Nothing AndAlso Not gAcft.OnGround Then
        AcftAlt = gAcft.IndicatedAltitudeMSL
      ElseIf gATC IsNot Nothing AndAlso gATC.AssignedSTAR IsNot Nothing AndAlso gATC.AssignedSTAR.ActiveWaypoints.Count > 0 Then
        PlanAlt = gATC.AssignedSTAR.ActiveWaypoints.Last.TargetAltitude
      ElseIf pFP IsNot Nothing Then
        If pFP.Status >= FlightPlanStatus.Flying Then
          If pFP.ActiveSTARPlan IsNot Nothing AndAlso pFP.ActiveSTARPlan.ActiveWaypoints.Last.ManualTermination Then
            PlanAlt = pFP.ActiveSTARPlan.ActiveWaypoints.Last.TargetAltitude
          ElseIf pFP.TODWaypoint IsNot Nothing Then
            PlanAlt = pFP.TODWaypoint.TargetAltitude
          Else
            PlanAlt = pFP.CruiseAltitude
          End If
        End If
      End If

      ' Intercept setup runs only for these GPS, RNAV, visual straight-in, localizer-family, VOR
      ' and NDB types. All other types go straight to the terrain and descent handling.
      If {ApproachType.GPS, ApproachType.RNAV, ApproachType.VisualStraightIn}.Contains(Me.Type) OrElse
         {ApproachType.ILS, ApproachType.LDA, ApproachType.Localizer_Backcourse, ApproachType.LocalizerOnly}.Contains(Me.Type) OrElse
         {ApproachType.VOR, ApproachType.VOR_DME, ApproachType.VORTAC, ApproachType.NDB, ApproachType.NDB_DME}.Contains(Me.Type) Then

        Dim StarEndWpt As FPWpt = Me.ActiveWaypoints.First 'usually but not always the initial fix.
        Dim fixWpt As FPWpt = Me.InitialFixWpt

        ' The ATC STAR is used when ATC exists and the first approach waypoint is not yet passed;
        ' otherwise the flight plan's own STAR is used. Every inner path calls SetStartPosIAP with
        ' the same arguments. The only difference is that ApproachTransition is dropped when the
        ' start lies within 60 degrees of the way to the first waypoint and is nearer that
        ' waypoint than the initial fix.
        If StarEndWpt IsNot Nothing AndAlso Not StarEndWpt.Passed AndAlso gATC IsNot Nothing Then
          'probably the STARPlan just got assigned to us.
          If StarEndWpt IsNot Nothing AndAlso StarEndWpt.Identifier <> "iaf" AndAlso Not StarEndWpt.Equals(fixWpt) Then
            ' Compares the bearing from the start to the first approach waypoint with the course
            ' from that waypoint on to the initial fix.
            Dim starRelBear As Object = StartPos.BearingToMag(StarEndWpt.Position, pApt.MagVar)
            Dim IAPRelBear As Integer = Geo.GetMagneticCourseDegrees(StarEndWpt.Position, fixWpt.Position, Me.Airport.MagVar)
            Dim deltBear As Double = Geo.TurnToBearingDegrees(starRelBear, IAPRelBear)
            If Math.Abs(deltBear) < 60 Then
              ' A GeoPoint called with another point gives the distance between them, as elsewhere
              ' in this class. Here it tests whether the first approach waypoint is nearer the
              ' start than the initial fix.
              If StartPos(StarEndWpt.Position) < StartPos(fixWpt.Position) Then
                If Me.ApproachTransition IsNot Nothing Then
                  Me.ApproachTransition = Nothing
                  Me.SetStartPosIAP(StartPos, gATC.AssignedSTAR, StartTrack)
                Else
                  Me.SetStartPosIAP(StartPos, gATC.AssignedSTAR, StartTrack)
                End If
              Else
                Me.SetStartPosIAP(StartPos, gATC.AssignedSTAR, StartTrack)
              End If
            Else
              Me.SetStartPosIAP(StartPos, gATC.AssignedSTAR, StartTrack)
            End If
          Else 'equals initial fix
            Me.SetStartPosIAP(StartPos, gATC.AssignedSTAR, StartTrack)
          End If
        Else
          Me.SetStartPosIAP(StartPos, pFP.ActiveSTARPlan, StartTrack)
        End If

        ' Skips a generated IAF at the head of the list so the next waypoint is used. The flight
        ' plan route waypoint nearest that waypoint is then taken as the point where the route
        ' meets the approach.
        Dim IAFWay As FPWpt = Me.ActiveWaypoints.First
        If IAFWay.Identifier.ToLower = "iaf" Then IAFWay = Me.ActiveWaypoints.Item(1)

        Dim AssignedToSTARWpt As FPWpt = (From fpW In pFP.Route Order By IAFWay.Position(fpW.Position) Select fpW).FirstOrDefault

        ' Finds INTERCEPT1 and the first INTERCEPT-prefixed waypoint, which is INTERCEPT1 itself
        ' when that comes first, plus the first IAF-prefixed waypoint. Any of them may be Nothing.
        Dim FinalStarWayt As FPWpt = (From fpW In ActiveWaypoints Where fpW.Identifier.StartsWith("INTERCEPT1") Select fpW).FirstOrDefault
        Dim finalAIFWayt As FPWpt = (From fpW In ActiveWaypoints Where fpW.Identifier.StartsWith("INTERCEPT") Select fpW).FirstOrDefault
        Dim fixWayt As FPWpt = (From fpW In ActiveWaypoints Where fpW.Identifier.StartsWith("IAF") Select fpW).FirstOrDefault

        ' Applies when the start track and the last leg differ by more than 135 degrees and the
        ' vector start is farther from the last active waypoint than the IAF. INTERCEPT1's track
        ' is then set to the bearing toward the route waypoint found above, and every waypoint up
        ' to the first INTERCEPT takes that waypoint's altitude. With no INTERCEPT waypoint,
        ' IndexOf gives -1 and the loop does not run.
        Dim MoreThan135 As Boolean = (Math.Abs(Geo.TurnToBearingDegrees(StartTrack, Me.ActiveWaypoints.Last.Track)) > 135)
        If MoreThan135 Then
          If pFP.VectorStartWpt.Position(Me.ActiveWaypoints.Last.Position) > IAFWay.Position(Me.ActiveWaypoints.Last.Position) Then
            If FinalStarWayt IsNot Nothing AndAlso FinalStarWayt IsNot AssignedToSTARWpt Then
              FinalStarWayt.Track = FinalStarWayt.Position.BearingToMag(AssignedToSTARWpt.Position, pApt.MagVar)
            End If
            For ii As Integer = 0 To ActiveWaypoints.IndexOf(finalAIFWayt)
              ActiveWaypoints(ii).TargetAltitude = finalAIFWayt.TargetAltitude
            Next
          End If
        End If

        ' When vectoring starts on a STAR, INTERCEPT1 is dropped if the IAF track is within 30
        ' degrees of the course from the STAR end to the IAF. With 5 NM vector legs, a second test
        ' applies when INTERCEPT1 lies more than 5.5 NM off the last leg, the STAR end reverses
        ' more than 150 degrees onto final and lies within 7.5 NM of the final route's end. In
        ' that case INTERCEPT1 is also dropped when INTERCEPT is under 4 NM from it.
        If pFP.VectorStartWpt IsNot Nothing AndAlso pFP.VectorStartWpt.OwnerType = FPWptOwnerType.STAR AndAlso FinalStarWayt IsNot Nothing Then
          Dim delta As Integer = Math.Abs(Geo.GetMagneticCourseDegrees(pFP.ActiveSTARPlan.ActiveWaypoints.Last.Position, fixWayt.Position, pApt.MagVar))
          If Math.Abs(Geo.GetTurnToCourseDegrees(fixWayt.Track, delta)) < 30 AndAlso FinalStarWayt IsNot Nothing Then ActiveWaypoints.Remove(FinalStarWayt)
          If Math.Abs(Geo.GetDistanceOffCourseNM(ActiveWaypoints.Item(ActiveWaypoints.Count - 2).Position, ActiveWaypoints.Item(ActiveWaypoints.Count - 1).Position, FinalStarWayt.Position)) > gVectorLegDistance * 1.1 Then
            finalAIFWayt.TrackDistance = finalAIFWayt.Position(FinalStarWayt.Position)
            If pFP.ActiveSTARPlan IsNot Nothing Then
              If Math.Abs(Geo.GetTurnToCourseDegrees(pFP.ActiveSTARPlan.ActiveWaypoints.Last.Track, FinalApproachRoute.Last.Track)) > 150 Then
                If pFP.ActiveSTARPlan.ActiveWaypoints.Last.Position(FinalApproachRoute.Last.Position) < gVectorLegDistance * 1.5 Then
                  If finalAIFWayt.TrackDistance > 0 AndAlso
                       finalAIFWayt.TrackDistance < gVectorLegDistance * 0.8 AndAlso FinalStarWayt IsNot Nothing Then ActiveWaypoints.Remove(FinalStarWayt)
                End If
              End If
            End If
          End If
        End If

      End If

      ' Runs before the terrain scan, so the first waypoint's target already reflects the
      ' altitudes of later legs.
      AdjustDownwindDown(Me)

      'Figure out a minimum altitude based on the maximum terrain between the start point and the first waypoint.

      Dim pos As GeoPoint = StartPos
      Dim wpt As FPWpt = Me.ActiveWaypoints.First
      Dim altWpts As New List(Of FPWpt)

      ' MinVectorStartAltitude is the higher of terrain plus gIFRPatternAGL and the first
      ' waypoint's target, plus 1000. Example: terrain 1000, a pattern height of 1000 and a target
      ' of 3000 give 4000. An aircraft already at 3500 lowers it to max(3500, 3000) = 3500.
      Dim PMaxElev As Integer = Geo.GetMaxElevation(pos, wpt.Position, 0.25, 100)
      MinVectorStartAltitude = Math.Max(PMaxElev + gIFRPatternAGL, wpt.TargetAltitude) + 1000
      If gAcft IsNot Nothing AndAlso gAcft.IndicatedAltitudeMSL < MinVectorStartAltitude Then MinVectorStartAltitude = Math.Max(gAcft.IndicatedAltitudeMSL, PMaxElev + gIFRPatternAGL + 1000)

      Dim wptAltChg As Object
      If gGPSFlightPlan IsNot Nothing Then
        ' Altitude step between descent waypoints: three times the GPS plan's descent rate,
        ' rounded to whole thousands. For example, 1800 fpm gives 5400, which rounds to 5000.
        ' Without that plan the step is 4000 ft.
        wptAltChg = Math.Round(3 * gGPSFlightPlan.DescentRate / 1000, 0) * 1000
      Else
        wptAltChg = 4000
      End If

      ' While terrain on the remaining leg exceeds the first waypoint's target by more than one
      ' step, a MYALT waypoint is placed at the highest point with gMinApproachAGL clearance. The
      ' scan then restarts 1 NM past that point toward the waypoint and repeats.
      If wpt.TargetAltitude > 0 Then
        If PMaxElev > wpt.TargetAltitude + wptAltChg Then
          Do While PMaxElev > 0 AndAlso PMaxElev > wpt.TargetAltitude + wptAltChg
            Dim maxElevLoc As GeoPoint = Geo.GetLocationOfMaxElevation(pos, wpt.Position, 0.5, 0.25, PMaxElev)
            Dim tWpt As New FPWpt With {.Position = maxElevLoc, .TargetAltitude = PMaxElev + gMinApproachAGL, .Identifier = "MYALT" & PMaxElev}
            altWpts.Add(tWpt)
            pos = Geo.GetLatLonOfRadialDistanceNM(maxElevLoc, Geo.GetTrueCourseDegrees(maxElevLoc, wpt.Position), 1)
            PMaxElev = Geo.GetMaxElevation(pos, wpt.Position, 0.25, 100)
          Loop
          If altWpts.Count > 0 Then
            ' Thinning from the end keeps a terrain waypoint only if it is at least 1000 ft below
            ' the one before it; for example, 9000, 8500, 7000 keeps 9000 and 7000. The last one
            ' is then dropped if it is under 1000 ft above the first waypoint, and the rest go in
            ' front in scan order.
            For ii = altWpts.Count - 1 To 1 Step -1
              If altWpts(ii).TargetAltitude > altWpts(ii - 1).TargetAltitude - 1000 Then altWpts.RemoveAt(ii)
            Next
            If altWpts.Last.TargetAltitude < ActiveWaypoints.First.TargetAltitude + 1000 Then altWpts.RemoveAt(altWpts.Count - 1)
            ActiveWaypoints.InsertRange(0, altWpts)
          End If
        End If
      End If

      ' Defaults are 1500 fpm and 200 kt. Only when the aircraft is above the first waypoint's
      ' target are the plan's rates used and a MYSTART waypoint inserted at the start position, at
      ' MinVectorStartAltitude rounded by RoundToNearest to a thousand.
      Dim VS As Integer = 1500
      Dim KTS As Integer = 200
      If gAcft IsNot Nothing AndAlso gAcft.IndicatedAltitudeMSL > ActiveWaypoints.First.TargetAltitude Then
        If pFP IsNot Nothing Then
          VS = pFP.DescentRate
          KTS = pFP.PlanGrndSpeed
        ElseIf gGPSFlightPlan IsNot Nothing Then
          VS = gGPSFlightPlan.DescentRate
          KTS = gGPSFlightPlan.PlanGrndSpeed
        End If

        Dim DesTime As Single = StartPos(ActiveWaypoints.First.Position) / KTS * 60
        Dim VDistance As Single = VS
        Dim nStartWayt As FPWpt = New FPWpt With {.Position = StartPos, .TargetAltitude = RoundToNearest(MinVectorStartAltitude, 1000, True), .Identifier = "MYSTART", .Via = "VectoredApproach"}

        ActiveWaypoints.Insert(0, nStartWayt)
      End If

      'If the start is higher than the next waypoint, add descent waypoints along the leg.

      If ActiveWaypoints(0).TargetAltitude > ActiveWaypoints(1).TargetAltitude Then
        ' Needs at least two waypoints. The second waypoint gets the true course and distance from
        ' the first, and the descent points below are laid along this leg.
        ActiveWaypoints(1).Track = Geo.GetTrueCourseDegrees(ActiveWaypoints(0).Position, ActiveWaypoints(1).Position)
        ActiveWaypoints(1).TrackDistance = ActiveWaypoints(0).Position(ActiveWaypoints(1).Position)

        Dim AltDif As Integer = ActiveWaypoints(0).TargetAltitude - ActiveWaypoints(1).TargetAltitude
        ' A drop of more than 500 ft gets a VECTOR1 point that holds the upper altitude, placed
        ' back from the second waypoint so the descent at VS and KTS just fits. Example: 3000 ft
        ' at 1500 fpm takes 2 minutes, or 6.67 NM at 200 kt. On a 20 NM leg with 5 NM vector legs
        ' that is min(6.67, 15). If the leg is shorter than a vector leg, a third of it is used.
        If AltDif > 500 Then
          Dim tWpt As New FPWpt With {.Identifier = "VECTOR1", .Via = "VectorTransition"}
          tWpt.Name = tWpt.Identifier
          tWpt.TargetAltitudeCalculated = False
          tWpt.TargetAltitude = ActiveWaypoints(0).TargetAltitude
          tWpt.AltitudeConstraint = AltitudeConstraint.AtAltitude1
          tWpt.FirstAltitude = ActiveWaypoints(0).TargetAltitude
          tWpt.MagVar = Me.Airport.MagVar
          tWpt.Track = ActiveWaypoints(1).Track


          Dim tVS As Double = AltDif / VS
          Dim ffpd As Double = Math.Min(KTS * (tVS / 60), ActiveWaypoints(1).TrackDistance - gVectorLegDistance)
          If ffpd < 0 Then ffpd = ActiveWaypoints(1).TrackDistance / 3

          tWpt.Position = Geo.GetLatLonOfRadialDistanceNM(ActiveWaypoints(1).Position, (tWpt.Track + 180) Mod 360, ffpd)
          ' Links are set by hand before the insert because InsertWptIntoActiveApproachRoute
          ' maintains only PreviousWaypoint, and the descent steps below read SubsequentWaypoint.
          ActiveWaypoints.First.SubsequentWaypoint = tWpt
          ActiveWaypoints(1).PreviousWaypoint = tWpt
          tWpt.PreviousWaypoint = ActiveWaypoints.First
          tWpt.SubsequentWaypoint = ActiveWaypoints(1)
          ActiveWaypoints.Insert(1, tWpt)
          ' Drops larger than one altitude step add intermediate VECTOR1n points, each one step
          ' lower and one leg fraction further along the track. Example: 12000 ft with 4000 ft
          ' steps gives 2 steps, VECTOR11 and VECTOR12, with the leg split in thirds. Stepping
          ' stops once a point would reach or pass the next waypoint.
          If AltDif > wptAltChg Then
            Dim nSteps As Object = Math.Max(1, Math.Abs(AltDif / wptAltChg) - 1)
            Dim prevWpt As FPWpt = ActiveWaypoints(1)
            Dim firstWpt As FPWpt = ActiveWaypoints(1)
            Dim nextWpt As FPWpt = ActiveWaypoints(2)
            Dim legDist As Object = nextWpt.TrackDistance / (nSteps + 1)
            For i As Object = 1 To nSteps
              Dim kWpt As New FPWpt With {.Identifier = "VECTOR1" & i, .Via = "VectorTransition"}
              kWpt.Name = kWpt.Identifier
              kWpt.TargetAltitudeCalculated = False
              kWpt.TargetAltitude = prevWpt.TargetAltitude - wptAltChg
              kWpt.AltitudeConstraint = AltitudeConstraint.AtAltitude1
              kWpt.FirstAltitude = kWpt.TargetAltitude
              kWpt.MagVar = Me.Airport.MagVar
              kWpt.Track = prevWpt.Track

              kWpt.Position = Geo.GetLatLonOfRadialDistanceNM(prevWpt.Position, prevWpt.Track, legDist)
              If firstWpt.Position(kWpt.Position) >= firstWpt.Position(nextWpt.Position) Then Exit For
              kWpt.PreviousWaypoint = prevWpt
              kWpt.SubsequentWaypoint = prevWpt.SubsequentWaypoint
              prevWpt.SubsequentWaypoint = kWpt
              kWpt.SubsequentWaypoint.PreviousWaypoint = kWpt
              ActiveWaypoints.Insert(i + 1, kWpt) 'insert this waypoint after the previous vector waypoint
              prevWpt = kWpt
            Next
          End If
        End If
      End If

      ' With ATC active, the flight plan is made IFR, given this plan as its approach and
      ' revalidated.
      If gATC IsNot Nothing Then
        If pFP Is Nothing Then pFP = New FltPlan
        pFP.Type = FlightPlanType.IFR
        pFP.ActiveApproachPlan = Me
        pFP.Validate(True)
      End If

      Return True
    Catch ex As Exception
      TraceMessage("SetUpVectoredApproach: " & ex.ToString, "ApproachPlan")
      Return False
    End Try

  End Function


  ''' <summary>
  ''' Walks from the second-to-last waypoint back to the first, so each raise carries forward to the
  ''' earlier waypoints. Example: targets 3000, 2000, 4000 over low terrain become 4000, 4000, 4000.
  ''' Terrain is taken with no clearance added, and the edits go to Me's ActiveWaypoints.
  ''' </summary>
  Private Sub AdjustDownwindDown(ByRef Plan As ApproachPlan)

    'Raise each waypoint to clear the terrain to the next waypoint and stay at or above the next waypoint's altitude.
    For i As Integer = ActiveWaypoints.Count - 2 To 0 Step -1
      Dim cFPWpt As FPWpt = ActiveWaypoints.Item(i)
      Dim tElev As Integer = Geo.GetMaxElevation(ActiveWaypoints.Item(i + 1).Position, cFPWpt.Position, 0.25, 0)
      cFPWpt.TargetAltitude = Math.Max(Math.Max(tElev, cFPWpt.TargetAltitude), ActiveWaypoints.Item(i + 1).TargetAltitude)
    Next
  End Sub

#Region "Sub used while in vector mode"

  ''' <summary>
  ''' Chooses the STAR waypoint from which to leave the STAR for the first final-route waypoint. The
  ''' STAR's ApproachTransitionWaypoint is cleared first, and SetStartPosIAP later sets it to the
  ''' result. The reference waypoint is the STAR's last, or its second-to-last when the last is the
  ''' start of the final route. Missing STAR tracks are computed when the STAR has more than two
  ''' waypoints.
  ''' </summary>
  Private Function FindTransitionFinalTurnToFinal(cSTAR As STARPlan) As FPWpt
    cSTAR.ApproachTransitionWaypoint = Nothing
    Dim pWpt As FPWpt = FinalApproachRoute(0)
    Dim pTrack As Integer = ApproachEndCourse(FinalApproachRoute)
    Dim tmpWpt As FPWpt = cSTAR.ActiveWaypoints.Last
    If cSTAR.ActiveWaypoints.Count > 1 AndAlso tmpWpt.Identifier = pWpt.Identifier Then tmpWpt = cSTAR.ActiveWaypoints.Item(cSTAR.ActiveWaypoints.Count - 2)
    If tmpWpt.Track = 0 Then
      If cSTAR.ActiveWaypoints.Count > 2 Then
        For i = 1 To cSTAR.ActiveWaypoints.Count - 1
          'Set the course to each wpt from the previous wpt
          cSTAR.ActiveWaypoints(i).Track = Geo.GetMagneticCourseDegrees(cSTAR.ActiveWaypoints(i - 1).Position, cSTAR.ActiveWaypoints(i).Position, Me.Airport.MagVar)
        Next
      End If
    End If

    Dim tMinC As Single = 0 'maximum allowed turn

    ' The allowed turn is 45 degrees when both the reference waypoint's track and the direct
    ' course to final are within 90 degrees of the final course; otherwise it is 100.
    If Math.Abs(Geo.TurnToBearingDegrees(tmpWpt.Track, pTrack)) < 90 AndAlso
       Math.Abs(Geo.TurnToBearingDegrees(Geo.GetTrueCourseDegrees(tmpWpt.Position, FinalApproachRoute(0).Position), pTrack)) < 90 Then
      tMinC = 45
    Else
      tMinC = 100
    End If

    Dim retvalWpt As FPWpt = Nothing

    If cSTAR.ActiveWaypoints.Count > 1 Then
      ' The search runs backward from the STAR's last waypoint to the ATC flight's next waypoint,
      ' or to index 1. It stops at the first non-TOD waypoint whose turn toward final and whose
      ' course relative to the final course are both within the limit. Without a match it ends on
      ' the start index, and a turn of over 100 degrees then falls back to the second-to-last
      ' waypoint unless that waypoint is passed.
      Dim fNdx As Integer = cSTAR.ActiveWaypoints.IndexOf(gATCFlt.NextWaypoint)
      If fNdx = -1 Then fNdx = 1
      'Try to keep to the STAR Wpts as much as possible.
      Dim pDelt As Single = 0
      For i = cSTAR.ActiveWaypoints.Count - 1 To fNdx Step -1
        retvalWpt = cSTAR.ActiveWaypoints(i)
        Dim ptoFinal As Integer = Geo.GetMagneticCourseDegrees(retvalWpt.Position, pWpt.Position, Me.Airport.MagVar)
        pDelt = Geo.TurnToBearingDegrees(retvalWpt.Track, ptoFinal)
        If Math.Abs(pDelt) < tMinC AndAlso retvalWpt.Identifier <> "TOD" AndAlso Math.Abs(Geo.TurnToBearingDegrees(ptoFinal, pTrack)) < tMinC Then
          Exit For
        End If
      Next
      If retvalWpt Is Nothing OrElse Math.Abs(pDelt) > 100 Then
        'Didn't find an acceptable waypoint. If the next to last waypoint in the route is not passed, select it
        If Not cSTAR.ActiveWaypoints(cSTAR.ActiveWaypoints.Count - 2).Passed Then retvalWpt = cSTAR.ActiveWaypoints(cSTAR.ActiveWaypoints.Count - 2)
      End If
    ElseIf cSTAR.ActiveWaypoints.Count > 0 Then
      ' A single-waypoint STAR is left from that waypoint.
      retvalWpt = tmpWpt
    End If

    Return retvalWpt

  End Function


  ''' <summary>
  ''' Resets the approach and lays out intercept waypoints from StartPos. For non-visual types Init
  ''' is forced, which reloads ActiveWaypoints from the procedure before GetVectorHelpWayt adds the
  ''' generated points. StartPos is ByRef and GetVectorHelpWayt may move it, which also changes the
  ''' caller's start position.
  ''' </summary>
  Private Sub SetStartPosIAP(ByRef StartPos As GeoPoint, cSTAR As STARPlan, StartTrack As Integer)
    Dim traceTitle As String = "SetStartPosIAP: "
    Dim apprFullName As String = Me.FullName
    Dim sep As String = " "
    Dim traceTime As Date

    traceTime = Now
    Trace.WriteLine(traceTitle & apprFullName & sep & traceTime.ToLongTimeString)

    If Me.Type <> ApproachType.VisualStraightIn Then Me.Init(Nothing, True)

    Dim mAlt As Integer = 0 'the altitude of the transition to meet the IAP
    Dim mcrs As Integer = 0 'the course on the final approach segment
    ' The intercept altitude is 1000 ft above the final route's first target, or airport elevation
    ' plus gIFRPatternAGL plus 1000, capped at the ATC assigned altitude. Example: a target of
    ' 2000 gives 3000, lowered to 2500 if ATC assigned 2500.
    If Me.FinalApproachRoute IsNot Nothing AndAlso Me.FinalApproachRoute.Count > 0 Then
      mAlt = Me.FinalApproachRoute.First.TargetAltitude + 1000
    Else
      mAlt = Me.Airport.ElevationFt + gIFRPatternAGL + 1000
    End If
    If gATC IsNot Nothing Then mAlt = Math.Min(mAlt, gATC.AssignedAltitude)
    If Me.FinalApproachRoute IsNot Nothing AndAlso Me.FinalApproachRoute.Count > 1 Then
      ' Tracks and distances of the final route are filled only while the second waypoint's track
      ' is still 0.
      If Me.FinalApproachRoute.Item(1).Track = 0 Then
        'Set the tracks and distances from each waypoint
        For i = 1 To Me.FinalApproachRoute.Count - 1
          Me.FinalApproachRoute(i).Track = Geo.GetMagneticCourseDegrees(Me.FinalApproachRoute(i - 1).Position, Me.FinalApproachRoute(i).Position, Me.Airport.MagVar)
          Me.FinalApproachRoute(i).TrackDistance = Me.FinalApproachRoute(i - 1).Position(Me.FinalApproachRoute(i).Position)
        Next
      End If
      mcrs = ApproachEndCourse(Me.FinalApproachRoute)
    End If

    ' Without a start position, the STAR exit waypoint from FindTransitionFinalTurnToFinal becomes
    ' the vector origin and is recorded on the STAR.
    If StartPos Is Nothing Then
      If cSTAR IsNot Nothing AndAlso cSTAR.ActiveWaypoints IsNot Nothing AndAlso cSTAR.ActiveWaypoints.Count > 0 Then
        Dim nStartWayt As FPWpt = FindTransitionFinalTurnToFinal(cSTAR)
        If nStartWayt IsNot Nothing Then

          GetVectorHelpWayt(nStartWayt.Position, mAlt, CInt(Math.Abs(Geo.TurnToBearingDegrees(nStartWayt.Track, mcrs)) > 110), False)

          cSTAR.ApproachTransitionWaypoint = nStartWayt
          Dim cFPWpt As FPWpt = Me.ActiveWaypoints(0)
          ' If a generated IAF lies more than 35 degrees off the final course as seen from that
          ' exit, an INTERCEPT is placed on the aircraft's line to the IAF. It sits one vector leg
          ' short of the IAF, or halfway when the aircraft is closer than a leg. Example: 12 NM to
          ' the IAF with 5 NM legs puts INTERCEPT 7 NM from the aircraft.
          If cFPWpt.Identifier = "IAF" Then
            If Math.Abs(Geo.TurnToBearingDegrees(nStartWayt.Position.BearingToTrue(cFPWpt.Position), mcrs)) > 35 Then
              Dim nWpt As New FPWpt With {.Identifier = "INTERCEPT", .Via = "VectorTransition"}
              nWpt.Name = nWpt.Identifier
              nWpt.TargetAltitudeCalculated = False
              nWpt.TargetAltitude = cFPWpt.TargetAltitude
              nWpt.AltitudeConstraint = cFPWpt.AltitudeConstraint
              nWpt.FirstAltitude = cFPWpt.FirstAltitude
              nWpt.MagVar = Me.Airport.MagVar
              Dim fDst As Single = gAcft.Position(cFPWpt.Position)
              If fDst > gVectorLegDistance Then
                fDst -= gVectorLegDistance
              Else
                fDst = fDst / 2
              End If
              nWpt.Position = Geo.GetLatLonOfRadialDistanceNM(gAcft.Position, Geo.GetTrueCourseDegrees(gAcft.Position, cFPWpt.Position), fDst)
              ActiveWaypoints.Insert(0, nWpt)
              cFPWpt = nWpt
            End If
          End If
        End If
      End If
    Else
      GetVectorHelpWayt(StartPos, mAlt, StartTrack, False)
    End If

    Dim nWpt0 As FPWpt = ActiveWaypoints(0)
    If nWpt0.Identifier = "IAF" Then 'insert an intercept waypoint if the course to the first waypoint differs too much from the final course
      ' Same rule measured from StartPos: with 3 NM to go and 5 NM legs, INTERCEPT lands 1.5 NM
      ' out.
      If Math.Abs(Geo.TurnToBearingDegrees(StartPos.BearingToTrue(nWpt0.Position), mcrs)) > 35 Then
        Dim nWayt As New FPWpt With {.Identifier = "INTERCEPT", .Via = "VectorTransition"}
        nWayt.Name = nWayt.Identifier
        nWayt.TargetAltitudeCalculated = False
        nWayt.TargetAltitude = nWpt0.TargetAltitude
        nWayt.AltitudeConstraint = nWpt0.AltitudeConstraint
        nWayt.FirstAltitude = nWpt0.FirstAltitude
        nWayt.MagVar = Me.Airport.MagVar
        Dim fDst As Single = StartPos(nWpt0.Position)
        If fDst > gVectorLegDistance Then
          fDst -= gVectorLegDistance
        Else
          fDst = fDst / 2
        End If
        nWayt.Position = Geo.GetLatLonOfRadialDistanceNM(StartPos, Geo.GetTrueCourseDegrees(StartPos, nWpt0.Position), fDst)
        ActiveWaypoints.Insert(0, nWayt)
        nWpt0 = nWayt
      End If
    End If

    ' Clears Passed on all waypoints, including reused procedure waypoints, so guidance starts
    ' from the first one.
    For Each wpx As FPWpt In Me.ActiveWaypoints
      wpx.Passed = False
    Next

  End Sub


#End Region

#Region "Adding vectoring functions"

  Private Function ApproachEndCourse(rte As List(Of FPWpt)) As Integer  'the course to fly on the last approach segment.
    ' Fewer than two waypoints gives 0, which GetVectorHelpWayt treats as no course. A stored
    ' Track of 0 on the second waypoint is treated as unset. The course is then computed from the
    ' first waypoint to the second, or to the third when the second is a circle-to-land leg, which
    ' then needs three waypoints.
    If rte Is Nothing OrElse rte.Count < 2 Then Return 0
    Dim fltTrk As Integer = rte.Item(1).Track
    If fltTrk = 0 Then 'Track not set yet. Calculate it here
      If rte.Item(1).Via.ToLower.Contains("circle to land") Then
        fltTrk = Geo.GetMagneticCourseDegrees(rte.Item(0).Position, rte.Item(2).Position, Me.Airport.MagVar)
      Else
        fltTrk = Geo.GetMagneticCourseDegrees(rte.Item(0).Position, rte.Item(1).Position, Me.Airport.MagVar)
      End If
    End If
    Return fltTrk
  End Function

  ''' <summary>
  ''' Rebuilds the generated lead-in from StartPos. It drops the transition and strips TOD, IAF,
  ''' INTERCEPT, INTERCEPT1, MYSTART and any identifier starting with "vector". It then adds a fresh
  ''' IAF on the extended final and INTERCEPT or INTERCEPT1 points, depending on how far the start
  ''' lies from the final course.
  ''' </summary>
  Private Sub GetVectorHelpWayt(ByRef StartPos As GeoPoint, PtAltitude As Integer, StartCourse As Integer, Optional AddIntercept As Boolean = False)

    If Me.ApproachTransition IsNot Nothing Then
      Me.SetActiveApproachRoute(CType(Nothing, APPRTransition))
    End If

    If Me.ActiveWaypoints IsNot Nothing Then
      Me.ActiveWaypoints.RemoveAll(Function(z) z.Identifier = "TOD")
      Me.ActiveWaypoints.RemoveAll(Function(z) z.Identifier = "VECTOR1")
      Me.ActiveWaypoints.RemoveAll(Function(z) z.Identifier.ToLower.StartsWith("vector"))
      Me.ActiveWaypoints.RemoveAll(Function(z) z.Identifier = "IAF")
      Me.ActiveWaypoints.RemoveAll(Function(z) z.Identifier = "INTERCEPT1")
      Me.ActiveWaypoints.RemoveAll(Function(z) z.Identifier = "MYSTART")
      Me.ActiveWaypoints.RemoveAll(Function(z) z.Identifier = "INTERCEPT")

      ' A visual straight-in reduced to one waypoint is rebuilt by a forced Init from the ATC
      ' route's second-to-last waypoint.
      If Me.ActiveWaypoints.Count = 1 AndAlso Me.Type = ApproachType.VisualStraightIn Then
        If gATCFlightPlan.Route.Count > 1 Then
          Me.Init(gATCFlightPlan.Route(gATCFlightPlan.Route.Count - 2), True)
        End If

      End If

    End If

    If Me.ActiveWaypoints Is Nothing OrElse Me.ActiveWaypoints.Count < 2 Then Exit Sub

    Dim ApprCrs As Integer = ApproachEndCourse(Me.ActiveWaypoints)
    ' A final course of 0 is taken as unknown, and no waypoints are added.
    If ApprCrs <> 0 Then

      Dim StartTrack As Integer
      Dim lWpt As FPWpt
      Dim oWpt As FPWpt
      Dim vLegDistance As Double = gVectorLegDistance

      ' A first waypoint without a target altitude takes 500 ft above the second waypoint's
      ' FirstAltitude, or above its target. Example: 2500 gives 3000.
      If Me.ActiveWaypoints(0).TargetAltitude = 0 Then
        If Me.ActiveWaypoints(0).FirstAltitude Is Nothing AndAlso Me.ActiveWaypoints(1).FirstAltitude IsNot Nothing Then
          Me.ActiveWaypoints(0).FirstAltitude = Me.ActiveWaypoints(1).FirstAltitude + 500
        ElseIf Me.ActiveWaypoints(1).TargetAltitude > 0 Then
          Me.ActiveWaypoints(0).FirstAltitude = Me.ActiveWaypoints(1).TargetAltitude + 500
        End If
        Me.ActiveWaypoints(0).TargetAltitude = Me.ActiveWaypoints(0).FirstAltitude
      End If

      ' Outbound course, the reciprocal of the final course: 270 gives 90.
      StartTrack = (ApprCrs + 180) Mod 360
      Dim jAlt As Integer = Me.ActiveWaypoints(0).TargetAltitude

      lWpt = New FPWpt With {.Identifier = "IAF", .Via = "VectorTransition"}
      lWpt.Name = lWpt.Identifier
      lWpt.AltitudeConstraint = Me.ActiveWaypoints(0).AltitudeConstraint
      lWpt.FirstAltitude = Me.ActiveWaypoints(0).FirstAltitude
      lWpt.TargetAltitude = lWpt.FirstAltitude
      lWpt.TargetAltitudeCalculated = False
      lWpt.MagVar = Me.Airport.MagVar
      oWpt = lWpt
      ' The IAF sits gVectorExtFinalDist out along the extended final. Adding MagVar turns the
      ' magnetic bearing into the true bearing that GetLatLonOfRadialDistanceNM receives. lWpt and
      ' oWpt are the same object.
      oWpt.Position = Geo.GetLatLonOfRadialDistanceNM(Me.ActiveWaypoints(0).Position, CType(StartTrack + Me.Airport.MagVar, Single), gVectorExtFinalDist)
      Me.InsertWptIntoActiveApproachRoute(0, oWpt)
      Dim iPt2 As FPWpt = Nothing
      Dim iPt0 As FPWpt = Nothing

      'Only insert an intercept point if the planned course is 35 degrees or more different from the course to the IAF

      Dim ibrg As Single = Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(StartPos, oWpt.Position, Me.Airport.MagVar), ApprCrs)
      ' ibrg is the turn from the course toward the new IAF onto the final course. When that turn
      ' exceeds 90 degrees but the course to the original first waypoint is within 45 degrees of
      ' final, the IAF is taken out again. oWpt still serves as the reference below.
      If Math.Abs(ibrg) > 90 AndAlso
         Math.Abs(Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(StartPos, Me.ActiveWaypoints(0).Position, Me.Airport.MagVar), ApprCrs)) < 45 Then
        Me.ActiveWaypoints.RemoveAt(0)
      End If

      ' INTERCEPT goes one vector leg from the IAF on a bearing 30 degrees off the outbound
      ' course, on the side given by the sign of ibrg; outbound 90 with a positive ibrg gives 60.
      ' The IAF's track then becomes the course from INTERCEPT.
      If Math.Abs(ibrg) >= 35 Then 'insert the intercept point

        iPt2 = New FPWpt With {.Identifier = "INTERCEPT", .Via = "VectorTransition"}
        iPt2.Name = iPt2.Identifier
        iPt2.TargetAltitudeCalculated = False
        iPt2.TargetAltitude = oWpt.TargetAltitude
        iPt2.AltitudeConstraint = oWpt.AltitudeConstraint
        iPt2.FirstAltitude = oWpt.FirstAltitude
        iPt2.MagVar = Me.Airport.MagVar
        Dim d As Integer = 30
        If ibrg > 0 Then d = -30
        Dim nTrack2 As Integer = (StartTrack + d + 360) Mod 360
        iPt2.Position = Geo.GetLatLonOfRadialDistanceNM(oWpt.Position, CType(nTrack2 + Me.Airport.MagVar, Single), vLegDistance)
        oWpt.Track = Geo.GetMagneticCourseDegrees(iPt2.Position, oWpt.Position, Me.Airport.MagVar)

        StartTrack = (oWpt.Track + 180) Mod 360
        Dim nTrack3 As Integer = (StartTrack + 2 * d + 360) Mod 360
        oWpt.TargetAltitude = Math.Max(oWpt.TargetAltitude, Geo.GetMaxElevationAlongPath(iPt2.Position, oWpt.Track, gVectorLegDistance, 0.5) + gIFRPatternAGL)
        ' The rounding always adds at least one 500 ft step: 3200 becomes 3500, and 3000 also
        ' becomes 3500.
        oWpt.TargetAltitude = Math.Truncate(oWpt.TargetAltitude / 500) * 500 + 500
        oWpt.FirstAltitude = oWpt.TargetAltitude 'So it comes out on the wpt list and the label
        ibrg = Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(StartPos, iPt2.Position, Me.Airport.MagVar), oWpt.Track)

        ' If the start would still need a turn of over 90 degrees onto the INTERCEPT leg, or
        ' AddIntercept is set, INTERCEPT1 goes another leg out at twice the offset, 500 ft above
        ' INTERCEPT.
        If Math.Abs(ibrg) > 90 OrElse AddIntercept Then 'add an "INTERCEPT1" leg
          Dim intcpt2 As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(iPt2.Position, CType(nTrack3 + Me.Airport.MagVar, Single), vLegDistance)
          iPt2.Track = Geo.GetMagneticCourseDegrees(intcpt2, iPt2.Position, Me.Airport.MagVar)
          iPt2.TargetAltitude = Math.Max(oWpt.TargetAltitude, Geo.GetMaxElevationAlongPath(intcpt2, iPt2.Track, gVectorLegDistance, 0.5) + gIFRPatternAGL)
          iPt0 = New FPWpt With {.Position = intcpt2}
          iPt0.Identifier = "INTERCEPT1"
          iPt0.Via = "VectorTransition"
          iPt0.Name = iPt0.Identifier
          iPt0.TargetAltitudeCalculated = False
          iPt0.TargetAltitude = iPt2.TargetAltitude + 500
          iPt0.AltitudeConstraint = AltitudeConstraint.AtAltitude1
          iPt0.FirstAltitude = iPt0.TargetAltitude
          iPt0.MagVar = Me.Airport.MagVar
          iPt0.Track = Geo.GetMagneticCourseDegrees(StartPos, iPt0.Position, Me.Airport.MagVar)

          iPt2.TargetAltitude = Math.Truncate(iPt2.TargetAltitude / 500) * 500 + 500
          iPt2.FirstAltitude = iPt2.TargetAltitude

        End If

        ' Inserting at index 0 in this order puts INTERCEPT1, when present, ahead of INTERCEPT,
        ' which in turn is ahead of the IAF.
        Me.InsertWptIntoActiveApproachRoute(0, iPt2)
        If iPt0 Is Nothing Then
          iPt2.Track = Geo.GetMagneticCourseDegrees(StartPos, iPt2.Position, Me.Airport.MagVar)
        Else
          iPt2.Track = Geo.GetMagneticCourseDegrees(iPt0.Position, iPt2.Position, Me.Airport.MagVar)
          ' INTERCEPT1's terrain check starts two thirds of the way from the start and covers the
          ' full start distance. Its altitude is then raised to the next whole thousand, so 4200
          ' and 4000 both become 5000.
          Dim iPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(StartPos, iPt0.Track, StartPos(iPt0.Position) / 3 * 2)

          iPt0.TargetAltitude = Math.Max(iPt2.TargetAltitude, Geo.GetMaxElevationAlongPath(iPos, iPt0.Track, StartPos(iPt0.Position), 0.5) + gIFRPatternAGL)
          iPt0.TargetAltitude = Math.Truncate(iPt0.TargetAltitude / 1000) * 1000 + 1000
          iPt0.FirstAltitude = iPt0.TargetAltitude
          iPt0.Track = Geo.GetMagneticCourseDegrees(StartPos, iPt0.Position, Me.Airport.MagVar)
          Me.InsertWptIntoActiveApproachRoute(0, iPt0)
        End If
      Else

        ' For a small intercept angle (under 35 degrees), vCrs compares StartCourse with the final
        ' course to choose how to join.
        Dim vCrs As Single = Geo.TurnToBearingDegrees(StartCourse, ApprCrs)
        Dim VP As New FPWpt With {.Identifier = "INTERCEPT"}
        VP.Via = "VectorTransition"
        VP.Name = VP.Identifier
        VP.TargetAltitudeCalculated = False
        VP.TargetAltitude = oWpt.TargetAltitude
        VP.AltitudeConstraint = oWpt.AltitudeConstraint
        VP.FirstAltitude = oWpt.FirstAltitude
        VP.MagVar = Me.Airport.MagVar
        iPt2 = VP

        If Math.Abs(vCrs) > 60 Then  'case when start course differs by more than 60 degrees
          Dim oDst As Double = Geo.GetDistanceOffCourseNM(Me.ActiveWaypoints(0).Position, Me.ActiveWaypoints(1).Position, StartPos)
          ' Bearings perpendicular to the final course and 45 degrees off it, on the start
          ' position's side. For a 270 final they are 0 and 315, or 180 and 135 when oDst is
          ' positive.
          Dim oBrg1 As Integer = (ApprCrs + 90) Mod 360
          Dim oBrg2 As Integer = (ApprCrs + 45) Mod 360
          If oDst > 0 Then 'start position is on the other side of the inbound course
            oBrg1 = (ApprCrs + 270) Mod 360
            oBrg2 = (ApprCrs + 225) Mod 360
          End If

          Dim oBrg3 As Integer = (oBrg2 + 180) Mod 360
          Dim nBrg4 As Integer = (oBrg1 + 180) Mod 360  'opposite of oBrg1
          Dim AdditionalInterceptPt1 As GeoPoint = Nothing
          ' A start more than one leg farther from the final route's end than the IAF gets an
          ' INTERCEPT offset from a point one leg beyond the IAF, plus an INTERCEPT1 further
          ' toward the start. Each offset is the lesser of one leg and half the off-course
          ' distance, and INTERCEPT1 rounds up to the next thousand.
          If StartPos(Me.FinalApproachRoute.Last.Position) - gVectorLegDistance > oWpt.Position(Me.FinalApproachRoute.Last.Position) Then
            AdditionalInterceptPt1 = Geo.GetLatLonOfRadialDistanceNM(oWpt.Position, StartTrack, gVectorLegDistance)
            iPt2.Position = Geo.GetLatLonOfRadialDistanceNM(AdditionalInterceptPt1, oBrg3, CType(Math.Min(gVectorLegDistance, Math.Abs(oDst) / 2), Single))
            iPt2.TargetAltitude = oWpt.TargetAltitude
            InsertWptIntoActiveApproachRoute(0, iPt2)
            Dim intcpt2 As FPWpt = New FPWpt With {.Identifier = "INTERCEPT1", .Via = "VectorTransition"}
            intcpt2.Name = intcpt2.Identifier
            intcpt2.TargetAltitudeCalculated = False
            intcpt2.TargetAltitude = iPt2.TargetAltitude + 100 * 5
            intcpt2.AltitudeConstraint = AltitudeConstraint.AtAltitude1
            intcpt2.FirstAltitude = intcpt2.TargetAltitude
            intcpt2.MagVar = Me.Airport.MagVar
            intcpt2.Position = Geo.GetLatLonOfRadialDistanceNM(iPt2.Position, nBrg4, CType(Math.Min(gVectorLegDistance, Math.Abs(oDst) / 2), Single))
            intcpt2.Track = Geo.GetMagneticCourseDegrees(StartPos, intcpt2.Position, Me.Airport.MagVar)
            intcpt2.TargetAltitude = Math.Max(iPt2.TargetAltitude, Geo.GetMaxElevationAlongPath(StartPos, intcpt2.Track, StartPos(intcpt2.Position), 0.5) + gIFRPatternAGL)
            intcpt2.TargetAltitude = Math.Truncate(intcpt2.TargetAltitude / 1000) * 1000 + 1000
            intcpt2.FirstAltitude = intcpt2.TargetAltitude
            InsertWptIntoActiveApproachRoute(0, intcpt2)
            Exit Sub
          Else
            'Case an initial turn to the final will stay within 60 degrees of the inbound course
            AdditionalInterceptPt1 = Geo.GetIntersectionOfRadialsDeg(StartPos, oBrg1, Me.ActiveWaypoints(0).Position, CDbl(StartTrack))
            iPt2.Position = Geo.GetLatLonOfRadialDistanceNM(AdditionalInterceptPt1, oBrg3, CType(Math.Min(gVectorLegDistance, Math.Abs(oDst) / 2), Single))
            ' StartPos is replaced by a point beyond INTERCEPT. Because it is ByRef, this moves
            ' the start position seen by SetStartPosIAP and SetUpVectoredApproach.
            StartPos = Geo.GetLatLonOfRadialDistanceNM(iPt2.Position, nBrg4, CType(Math.Min(gVectorLegDistance, Math.Abs(oDst) / 2), Single))
            iPt2.Track = Geo.GetMagneticCourseDegrees(StartPos, iPt2.Position, Me.Airport.MagVar)
            oWpt.Track = Geo.GetMagneticCourseDegrees(iPt2.Position, oWpt.Position, Me.Airport.MagVar)
            iPt2.TargetAltitude = oWpt.TargetAltitude
            InsertWptIntoActiveApproachRoute(0, iPt2)
          End If
        Else
          'extend the final approach course
          Dim rBearingTo As Double = Me.Runway.Heading
          oWpt.Track = Geo.GetMagneticCourseDegrees(StartPos, oWpt.Position, Me.Airport.MagVar)
          Dim ntrck As Integer = (oWpt.Track + 180) Mod 360
          ' INTERCEPT goes half a leg beyond the IAF on the line from the start through the IAF,
          ' so the join is nearly straight.
          iPt2.Position = Geo.GetLatLonOfRadialDistanceNM(oWpt.Position, CType(ntrck + Me.Airport.MagVar, Single), gVectorLegDistance / 2)
          iPt2.Track = oWpt.Track
          iPt2.TargetAltitude = oWpt.TargetAltitude
          InsertWptIntoActiveApproachRoute(0, iPt2)
        End If
      End If

    End If
  End Sub

  ''' <summary>
  ''' Shallow copy: the clone shares FINALApproach, the transition, and the same ActiveWaypoints and
  ''' MissedApproachRoute list objects, so waypoint edits on either plan show on both. Reading
  ''' FinalApproachRoute may itself look up FINALApproach. A clone without waypoints is initialized
  ''' from its names.
  ''' </summary>
  Public Function Clone() As Object
    Dim ap As New ApproachPlan
    ap.FINALApproach = Me.FINALApproach
    ap.AirportIdentifier = Me.AirportIdentifier
    ap.Airport = Me.Airport
    ap.ApproachTransition = Me.ApproachTransition
    ap.ApproachTransitionName = Me.ApproachTransitionName
    ap.Runway = Me.Runway
    If Me.Runway IsNot Nothing Then ap.RunwayName = Me.Runway.Name
    ap.Type = Me.Type
    If Me.FINALApproach IsNot Nothing Then
      ap.Name = Me.FINALApproach.ApprName
      ap.FINALApproach = Me.FINALApproach
    End If
    ap.ActiveWaypoints = Me.ActiveWaypoints
    ap.MissedApproachRoute = Me.MissedApproachRoute
    ap._FinalApproachRoute = Me.FinalApproachRoute
    If ap.ActiveWaypoints Is Nothing OrElse ap.ActiveWaypoints.Count = 0 Then ap.InitApproach(ap.Airport)
    Return ap
  End Function


  ''' <summary>
  ''' Cache behind FinalApproachRoute. Init's early exit also depends on it being non-empty.
  ''' </summary>
  Private _FinalApproachRoute As New List(Of FPWpt)


#End Region

#Region "Serialization and deserialization for transmission to and from main app to tcp/ip class"

  ''' <summary>
  ''' Needs both Name and RunwayName. The stored transition name is passed on so the transition can
  ''' be found again.
  ''' </summary>
  Public Sub InitApproach(Apt As Airport)
    If String.IsNullOrEmpty(Me.Name) Then Exit Sub
    If String.IsNullOrEmpty(Me.RunwayName) Then Exit Sub
    InitApproach(Apt, Me.Name, Me.ApproachTransitionName, Me.RunwayName)
  End Sub

  Public Sub SetRecommendedTransition(FP As FltPlan, ActiveSTARPlan As STARPlan)
    'if there's a STAR, the suitable transition to the approach is the last entry fix
    If FP IsNot Nothing Then
      If Not {ApproachType.VisualStraightIn, ApproachType.VFROverheadPattern, ApproachType.VFRPattern}.Contains(Me.Type) Then
        'find the recommended STAR approach transition. 
        Dim rTans As APPRTransition
        ' Source fix for the recommended transition, in order: the STAR's last waypoint, the
        ' route's last waypoint unless it is TOD, the waypoint before a final TOD, the SID's last
        ' waypoint, else none. A Nothing result clears the transition but leaves the old name in
        ' place.
        If ActiveSTARPlan IsNot Nothing Then
          'match STAR here to approach for transition
          rTans = Me.Airport.AddRecommendedApprTransition(Me.FINALApproach, ActiveSTARPlan.ActiveWaypoints.Last)
        ElseIf FP.ActiveRouteWpts.Count > 0 AndAlso FP.ActiveRouteWpts.Last.Identifier <> "TOD" Then
          'match the route here to approach for transition
          rTans = Me.Airport.AddRecommendedApprTransition(Me.FINALApproach, FP.ActiveRouteWpts.Last)
        ElseIf FP.ActiveRouteWpts.Count > 1 Then
          rTans = Me.Airport.AddRecommendedApprTransition(Me.FINALApproach, FP.ActiveRouteWpts(FP.ActiveRouteWpts.Count - 2))
        ElseIf FP.ActiveSIDPlan IsNot Nothing Then
          rTans = Me.Airport.AddRecommendedApprTransition(Me.FINALApproach, FP.ActiveSIDPlan.ActiveWaypoints.Last)
        Else
          rTans = Nothing
        End If
        Me.ApproachTransition = rTans
        If rTans IsNot Nothing Then Me.ApproachTransitionName = rTans.Name
        ' The procedure route is rebuilt for the chosen transition, and ActiveWaypoints is
        ' reloaded from it.
        Me.FINALApproach.SetActiveApproachRoute(Me.ApproachTransition)
        Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute
      End If
    End If
  End Sub

  ''' <summary>
  ''' Sum of leg distances, skipping legs where either end lacks a position. The total is cached
  ''' while non-zero, so later changes to ActiveWaypoints are not reflected. A zero total is
  ''' recomputed on every read.
  ''' </summary>
  Public ReadOnly Property TotalDistance As Single
    Get
      If _TotalDistance = 0 Then
        If Me.ActiveWaypoints.Count > 1 Then
          For i = 1 To Me.ActiveWaypoints.Count - 1
            If Me.ActiveWaypoints.Item(i).Position IsNot Nothing AndAlso
               Me.ActiveWaypoints(i - 1).Position IsNot Nothing AndAlso
               Not Me.ActiveWaypoints.Item(i).Position.IsEmpty AndAlso
               Not Me.ActiveWaypoints(i - 1).Position.IsEmpty Then _
              _TotalDistance += Me.ActiveWaypoints.Item(i).Position(Me.ActiveWaypoints.Item(i - 1).Position)
          Next
        End If
      End If
      Return _TotalDistance
    End Get
  End Property

  Public Sub SetTransition(TransName As String)
    ' Matches on this plan's FullName and the exact transition name. With no match, both
    ' transition and name are cleared and the procedure route is set with Nothing.
    Me.ApproachTransition = (From z In Me.Airport.APPRTransitions Where (z.FINALApproach.FullName = Me.FullName) AndAlso (z.Name = TransName)).Select(Function(z) z).FirstOrDefault
    If Me.ApproachTransition IsNot Nothing Then
      Me.ApproachTransitionName = Me.ApproachTransition.Name
    Else
      Me.ApproachTransition = Nothing
      Me.ApproachTransitionName = ""
    End If
    Me.FINALApproach.SetActiveApproachRoute(Me.ApproachTransition)
    Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute
  End Sub

  ''' <summary>
  ''' Call this when setting an approach plan, or serializing one
  ''' </summary>
  Public Sub InitApproach(Apt As Airport, ApprName As String, ApprTransName As String, RWName As String) 'user picks an approach and transition.

    ' The runway is matched by exact name, so Airport must already hold it.
    Me.Airport = Apt
    Me.Runway = (From rW In Me.Airport.Runways Where rW.Name = RWName).FirstOrDefault

    ' Any name containing "visual straight in" builds a visual approach from the airport position
    ' and empties ActiveWaypoints, so that Init refills it.
    If ApprName.Trim.ToLower.Contains("visual straight in") Then
      Me.Type = ApproachType.VisualStraightIn
      Dim rWay As Runway = Apt.GetRunway(RWName)
      Me.FINALApproach = Apt.CreateVFRApproach(Apt.Position, rWay, ApproachType.VisualStraightIn)
      Me.ActiveWaypoints.Clear()
    Else
      'Presumably an instrument approach
      Me.FINALApproach = (From FinAp In Apt.FINALApproaches Where FinAp.RunwayName = RWName AndAlso (FinAp.ApprName.ToLower = ApprName.ToLower OrElse FinAp.Name.ToLower = ApprName.ToLower) Select FinAp).FirstOrDefault

      ' When the search on runway and name fails, the fallback uses the stored Name rather than
      ' ApprName, matches by prefix either way and ignores the runway.
      If Me.FINALApproach Is Nothing AndAlso Not String.IsNullOrEmpty(Me.Name) Then
        Me.FINALApproach = (From FinAp In Apt.FINALApproaches Where FinAp.ApprName.ToLower.StartsWith(Me.Name.ToLower) OrElse Me.Name.ToLower.StartsWith(FinAp.ApprName.ToLower)
                            Select FinAp).FirstOrDefault
      End If
      ' The transition is looked up by exact name only when a procedure and a runway name exist;
      ' otherwise any earlier ApproachTransition is kept.
      If Me.FINALApproach IsNot Nothing AndAlso Not String.IsNullOrEmpty(RWName) Then
        If Not String.IsNullOrEmpty(ApprTransName) Then
          Me.ApproachTransition = (From Trans In Me.FINALApproach.APPRTransitions Where Trans.Name = ApprTransName Select Trans).FirstOrDefault
        End If
      End If

    End If
    ' Not forced, so a plan that is already populated keeps its waypoints.
    Me.Init()
  End Sub

  ''' <summary>
  ''' Aligns the plan with FINALApproach. Airport, runway and type come from the procedure, then the
  ''' waypoints are set according to type, then the PreviousWaypoint links, magnetic tracks and
  ''' distances of every leg. Exceptions are caught and dropped, leaving whatever was set before the
  ''' failure.
  ''' </summary>
  Public Sub Init(Optional LastRteWpt As FPWpt = Nothing, Optional Force As Boolean = False)

    Try

      If Me.FINALApproach Is Nothing Then Exit Sub
      If Me.ActiveWaypoints IsNot Nothing AndAlso Me.ActiveWaypoints.Count > 1 AndAlso Me._FinalApproachRoute.Count > 0 Then
        'never allow this update more than once per selected approach.
        If Not Force Then Exit Sub
      End If

      Me.Airport = Me.FINALApproach.Airport
      Me.Runway = Me.FINALApproach.Runway
      Me.Type = Me.FINALApproach.ApprType.Value

      If Not {ApproachType.VisualStraightIn, ApproachType.VFROverheadPattern, ApproachType.VFRPattern}.Contains(Me.Type) Then
        'Straight-in approach. We must at least set the recommended approach transition here
        'But caller will replace with the recommended approach transition

        If Me.ApproachTransition Is Nothing Then
          Me.FINALApproach.SetActiveApproachRoute(CType(Nothing, APPRTransition))
        Else
          Me.FINALApproach.SetActiveApproachRoute(Me.ApproachTransition)
        End If
        Me.ApproachTransition = Me.FINALApproach.ActiveAPPRTransition
        Me.ApproachTransitionName = Me.FINALApproach.ActiveApproachTransitionName
        Me.Name = Me.FINALApproach.ApprName
        Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute
        Me.MissedApproachRoute = Me.FINALApproach.MissedApproachRoute
        If Me.FINALApproach.InitialFix Is Nothing AndAlso Me.FinalApproachRoute IsNot Nothing AndAlso Me.FinalApproachRoute.Count > 0 Then
          Me.FINALApproach.InitialFix = Me.FinalApproachRoute.First
        End If
      ElseIf Me.Type = ApproachType.VisualStraightIn Then
        ' A visual straight-in is rebuilt from the aircraft position, or from LastRteWpt when
        ' given, so gAcft must exist when no waypoint is passed.
        Dim startPos As GeoPoint = gAcft.Position
        If LastRteWpt IsNot Nothing Then startPos = LastRteWpt.Position
        Me.FINALApproach = Me.Airport.CreateVFRApproach(startPos, Me.Runway, ApproachType.VisualStraightIn)
        Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute
        Me.FINALApproach.InitialFix = Me.FinalApproachRoute.First
      Else 'must be VFR pattern (or overhead-pattern)

        Me.ActiveWaypoints = Me.FINALApproach.ActiveApproachRoute

        Me.FINALApproach.InitialFix = Me.FinalApproachRoute.First
      End If


      ' Links and leg data are refreshed for every approach type. A waypoint without a position
      ' leaves the next leg's track and distance as they were.
      For i = 1 To Me.ActiveWaypoints.Count - 1
        Me.ActiveWaypoints(i).PreviousWaypoint = Me.ActiveWaypoints.Item(i - 1)
        If Me.ActiveWaypoints(i - 1).Position IsNot Nothing Then
          Me.ActiveWaypoints(i).Track = CType(Me.ActiveWaypoints(i - 1).Position.BearingToMag(Me.ActiveWaypoints(i).Position, Me.Airport.MagVar), Integer)
          Me.ActiveWaypoints(i).TrackDistance = Me.ActiveWaypoints(i - 1).Position(Me.ActiveWaypoints(i).Position)
        End If
      Next

    Catch ex As Exception
      Dim m As String = ex.Message
    End Try
  End Sub

  Public Sub InsertWptIntoActiveApproachRoute(Index As Integer, Wpt As FPWpt) 'Properly inserts this waypoint into the active waypoints
    ' Only PreviousWaypoint links are maintained: the waypoint now at Index points back to Wpt,
    ' and Wpt points back to the one before it, or to Nothing at the head. SubsequentWaypoint is
    ' untouched, and a negative index is logged and ignored.
    If Index < 0 Then
      Debug.Print("invalid Index passed InsertWptIntoActiveAprchRte")
      Exit Sub
    End If
    If Index < Me.ActiveWaypoints.Count Then
      Me.ActiveWaypoints.Item(Index).PreviousWaypoint = Wpt
    End If
    If Index > 0 Then
      Wpt.PreviousWaypoint = Me.ActiveWaypoints.Item(Index - 1)
    Else
      Wpt.PreviousWaypoint = Nothing
    End If
    Me.ActiveWaypoints.Insert(Index, Wpt)
  End Sub

  'The reverse of the Serialized method.
  Public Sub Deserialize()
    ' Reverses Serialized: the airport is fetched by identifier, InitApproach rebuilds the object
    ' links from the names, and the received waypoints are then restored. Copying them into
    ' ApprRte keeps them intact while InitApproach may replace the list and Clear empties it.
    If Me.Airport Is Nothing AndAlso Not String.IsNullOrEmpty(Me.AirportIdentifier) Then Me.Airport = FlightData.GetAirport(Me.AirportIdentifier, True, True)

    Dim ApprRte As New List(Of FPWpt)
    ApprRte.AddRange(Me.ActiveWaypoints)

    Me.InitApproach(Me.Airport, Me.Name, Me.ApproachTransitionName, Me.RunwayName)

    If ApprRte.Count > 0 Then
      Me.ActiveWaypoints.Clear()
      Me.ActiveWaypoints.AddRange(ApprRte)
    End If

  End Sub

  ''' <summary>
  ''' Basic values only. Used when sending to a remote TCP/IP client.
  ''' </summary>
  ''' <returns></returns>
  Public Function Serialized() As ApproachPlan
    ' Copies only the names and type, plus the same ActiveWaypoints list object when
    ' gExportSIDSTARWaypoints is set; otherwise the copy has an empty list. Airport and Runway
    ' must be set.
    Dim retApp As New ApproachPlan
    retApp.Name = Me.Name
    retApp.AirportIdentifier = Me.Airport.ICAO_Code
    retApp.ApproachTransitionName = Me.ApproachTransitionName  'Just push the transition name over.

    retApp.RunwayName = Me.Runway.Name
    retApp.Type = Me.Type

    If gExportSIDSTARWaypoints Then
      retApp.ActiveWaypoints = Me.ActiveWaypoints
    End If

    Return retApp

  End Function

#End Region

End Class
