' Models one departure procedure picked for a runway and an enroute transition. InitSID chooses
' the runway-transition, common-route and enroute-transition segments from the airport's SID list.
' Init then joins their legs into ActiveWaypoints, puts a runway departure waypoint first, passes
' the list through CreateFPRoute and has FixSpeeds set target speeds. The read-only queries and
' the GetNext functions filter or walk ActiveWaypoints by altitude or speed constraint. The SID
' objects and Airport are left out of XML, so Serialized keeps names, segment Ids and optionally
' waypoints, and Deserialize rebuilds the segments from the names.
Imports System.Xml.Serialization

<Serializable()>
 Public Class SIDPlan
    Implements ICloneable


    ''' <summary>
    ''' Not serialized; Init and Deserialize look it up again from AirportIdentifier when it is
    ''' Nothing.
    ''' </summary>
    <XmlIgnore()>
    Public Airport As Airport
    Private _AirportIdentifier As String
    Private _Name As String
    Private _RunwayName As String
    Private _EnrouteTransitionName As String
    ''' <summary>
    ''' Each SID segment object is XML-ignored and paired with an Id field that Serialized fills;
    ''' Deserialize resolves segments by name, not by these Ids.
    ''' </summary>
    Private _RunwayTransitionSID As SID
    Private _RunwayTransitionSIDId As Integer
    Private _CommonRouteSID As SID
    Private _CommonRouteSIDId As Integer
    Private _EnrouteTransitionSID As SID
    Private _EnrouteTransitionSIDId As Integer


    ''' <summary>
    ''' Replaced wholesale by Init and by CreateFPRoute's result, so callers holding the old list
    ''' reference will not see rebuilt waypoints.
    ''' </summary>
    Private _ActiveWaypoints As New List(Of FPWpt)
    ''' <summary>
    ''' Lazy cache for TotalDistance; zero means not yet computed.
    ''' </summary>
    Private _TotalDistance As Single
    Private WptNdxsToRemove As New List(Of Integer)

    Public Sub New()

    End Sub

    Property AirportIdentifier() As String
        Get
            Return _AirportIdentifier
        End Get
        Set(value As String)
            _AirportIdentifier = value
        End Set
    End Property

    Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Property RunwayName() As String
        Get
            Return _RunwayName
        End Get
        Set(value As String)
            ' Stores the name with an "RW" prefix whatever form is given, so "04R" and "RW04R"
            ' both become "RW04R".
            If value.StartsWith("RW") Then
                _RunwayName = value
            Else
                _RunwayName = "RW" & value
            End If
        End Set
    End Property

    Property EnrouteTransitionName() As String
        Get
            Return _EnrouteTransitionName
        End Get
        Set(value As String)
            _EnrouteTransitionName = value
        End Set
    End Property

    <XmlIgnore()>
    Property RunwayTransitionSID() As SID
        Get
            Return _RunwayTransitionSID
        End Get
        Set(value As SID)
            _RunwayTransitionSID = value
        End Set
    End Property

    Property RunwayTransitionSIDId() As Integer
        Get
            Return _RunwayTransitionSIDId
        End Get
        Set(value As Integer)
            _RunwayTransitionSIDId = value
        End Set
    End Property

    <XmlIgnore()>
    Property CommonRouteSID() As SID
        Get
            Return _CommonRouteSID
        End Get
        Set(value As SID)
            _CommonRouteSID = value
        End Set
    End Property

    Property CommonRouteSIDId() As Integer
        Get
            Return _CommonRouteSIDId
        End Get
        Set(value As Integer)
            _CommonRouteSIDId = value
        End Set
    End Property

    <XmlIgnore()>
    Property EnrouteTransitionSID() As SID
        Get
            Return _EnrouteTransitionSID
        End Get
        Set(value As SID)
            _EnrouteTransitionSID = value
        End Set
    End Property

    Property EnrouteTransitionSIDId() As Integer
        Get
            Return _EnrouteTransitionSIDId
        End Get
        Set(value As Integer)
            _EnrouteTransitionSIDId = value
        End Set
    End Property

    Property ActiveWaypoints() As List(Of FPWpt)
        Get
            Return _ActiveWaypoints
        End Get
        Set(value As List(Of FPWpt))
            _ActiveWaypoints = value
        End Set
    End Property

    ReadOnly Property FullName() As String
        Get
            ' Joins runway, SID name and transition with dots, e.g. "RW04R.NAME.TRANS".
            Return RunwayName & "." & Name & "." & EnrouteTransitionName
        End Get
    End Property

    ReadOnly Property RwyName() As String 'e.g. 04R
        Get
            ' Strips every "RW" occurrence, so "RW04R" gives "04R".
            Return RunwayName.Replace("RW", "")
        End Get
    End Property

    ReadOnly Property RwyNumber() As String 'e.g. 04
        Get
            Dim tRwyNum As String
            ' Takes the first two characters as the number; "04R" gives "04", while a
            ' one-character name such as "4" is returned whole.
            If RwyName.Length > 2 Then
                tRwyNum = RwyName.Substring(0, 2)
            Else
                tRwyNum = RwyName
            End If
            Return tRwyNum
        End Get
    End Property

    ReadOnly Property RwyDesignator() As String ' e.g. R
        Get
            ' Only the last character decides, so "04R" gives "Right" and "04" falls to the empty
            ' case.
            Select Case RwyName.Last()
                Case "L"c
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

    ReadOnly Property MaxAltConstraint() As Integer
        Get
            ' Sorting ascending by FirstAltitude and taking the last match yields the highest
            ' altitude among waypoints whose constraint code exceeds 1; with 3000, 7000 and 5000
            ' it returns 7000. If nothing matches, LastOrDefault gives Nothing and the If turns it
            ' into -1.
            Return If(ActiveWaypoints.OrderBy(Function(x) x.FirstAltitude).Where(Function(x) CInt(x.AltitudeConstraint) > 1).Select(Function(y) y.FirstAltitude).LastOrDefault, -1)
        End Get
    End Property

    Public Function GetNextAtOrBelowAltConstrainedWpt(ByVal NextWpt As FPWpt) As FPWpt
        ' The identifier list covers AtAltitude1 plus every constraint code above 2, and waypoints
        ' are matched by Identifier rather than by object reference.
        Dim AOBIdents As List(Of String) = AtOrBelowAltitudeConstrainedWaypointIdentifiers
        If AOBIdents.Count = 0 Then Return Nothing
        If NextWpt Is Nothing Then Return Nothing
        'needs to return the Next Wpt after Next Wpt
        ' 1.  find NextWpt index in ActiveWaypoints
        Dim NWIndex As Integer = ActiveWaypoints.FindIndex(Function(x) x.Identifier = NextWpt.Identifier)
        ' When NextWpt is not on this route, the function falls back to the first unpassed
        ' constrained waypoint, unless the first constrained identifier is the route's very first
        ' waypoint. A FindIndex result of -1 counts as "not first", so the fallback also runs
        ' then.
        If NWIndex < 0 Then
            'NextWpt not in list check to see if it's one of the Constrained WPts in list
            If ActiveWaypoints.FindIndex(Function(x) x.Identifier = AOBIdents(0)) <> 0 Then
                NWIndex = ActiveWaypoints.FindIndex(Function(x) AOBIdents.Contains(x.Identifier) AndAlso Not x.Passed)
                If NWIndex > -1 AndAlso NWIndex < ActiveWaypoints.Count Then
                    Return ActiveWaypoints(NWIndex)
                Else
                    Return Nothing
                End If
            Else
                'must have already passed this wpt
                Return Nothing
            End If
        End If
        ' 2. if found need to find next AltitudeConstrained WPt in list if not last
        Dim NWNxtIndex As Integer
        If NWIndex < ActiveWaypoints.Count - 1 Then
            ' The search starts after NWIndex, so NextWpt itself is never returned.
            ' If NextWpt is the last waypoint, the result is Nothing.
            NWNxtIndex = ActiveWaypoints.FindIndex(NWIndex + 1, Function(x) AOBIdents.Contains(x.Identifier) AndAlso Not x.Passed)
        Else
            NWNxtIndex = -1
        End If
        If NWNxtIndex > -1 AndAlso NWNxtIndex < ActiveWaypoints.Count Then
            'found it
            Return ActiveWaypoints(NWNxtIndex)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetNextSpeedConstrainedWpt(NextWpt As FPWpt) As FPWpt
        ' 1.  find NextWpt index in SpeedConstrainedWaypoints
        Dim SpdWpts As List(Of FPWpt) = SpeedConstrainedWaypoints
        ' NextWpt is found by IndexOf, not by identifier. An empty route gives -1, so the Nothing
        ' returned by SpeedConstrainedWaypoints for an empty route is never iterated.
        Dim NWIndex As Integer = ActiveWaypoints.IndexOf(NextWpt)
        If NWIndex > -1 Then
            For Each swpt In SpdWpts
                ' The comparison is >=, so NextWpt itself is returned when it carries a speed
                ' constraint. Otherwise the first constrained waypoint at a later index is
                ' returned.
                If ActiveWaypoints.IndexOf(swpt) >= NWIndex Then Return swpt
            Next
        End If


        Return Nothing

    End Function

    <XmlIgnore()>
    Public ReadOnly Property AltitudeConstrainedWaypoints() As List(Of FPWpt)
        Get
            Return ActiveWaypoints.Where(Function(x) x.AltitudeConstraint <> AltitudeConstraint.NoRestriction).Select(Function(y) y).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AboveAltitudeConstrainedWaypoints() As List(Of FPWpt)
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return New List(Of FPWpt)
            Return ActiveWaypoints.Where(Function(x) {AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude}.Contains(x.AltitudeConstraint)).Select(Function(y) y).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AtOrAboveAltitudeConstrainedWaypoints() As List(Of FPWpt)
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return New List(Of FPWpt)
            Return ActiveWaypoints.Where(Function(x) {1, 2}.Contains(CInt(x.AltitudeConstraint))).Select(Function(y) y).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AtOrAboveAltitudeConstraints() As List(Of Integer)
        Get
            Dim AtOrAboveCWpts As List(Of FPWpt) = AtOrAboveAltitudeConstrainedWaypoints
            ' Uses .Value, so an at-or-above waypoint with no FirstAltitude raises an exception
            ' here.
            If AtOrAboveCWpts.Count > 0 Then Return AtOrAboveCWpts.Select(Function(y) y.FirstAltitude.Value).ToList
            Return New List(Of Integer)
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AtAboveOrBetweenAltitudeConstrainedWaypoints() As List(Of FPWpt)
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return New List(Of FPWpt)
            Return ActiveWaypoints.Where(Function(x) {1, 2, 4}.Contains(CInt(x.AltitudeConstraint))).Select(Function(y) y).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AtOrBelowAltitudeConstrainedWaypoints() As List(Of FPWpt)
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return New List(Of FPWpt)
            Return ActiveWaypoints.Where(Function(x) {1, 3}.Contains(CInt(x.AltitudeConstraint))).Select(Function(y) y).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AtBelowOrBetweenAltitudeConstrainedWaypoints() As List(Of FPWpt)
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return New List(Of FPWpt)
            Return ActiveWaypoints.Where(Function(x) {1, 3, 4, 5, 7, 8}.Contains(CInt(x.AltitudeConstraint))).Select(Function(y) y).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AtOrBelowAltitudeConstrainedWaypointIdentifiers() As List(Of String)
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return New List(Of String)
            ' Same codes as AtOrBelowAltitudeConstraints excludes by name only if the enum values
            ' line up; this list filters numerically and returns identifiers for
            ' GetNextAtOrBelowAltConstrainedWpt.
            Return ActiveWaypoints.Where(Function(x) x.AltitudeConstraint = AltitudeConstraint.AtAltitude1 OrElse CInt(x.AltitudeConstraint) > 2).Select(Function(y) y.Identifier).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property AtOrBelowAltitudeConstraints() As List(Of Integer)
        Get
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return New List(Of Integer)
            ' Besides the constraint type, only waypoints with a FirstAltitude greater than zero
            ' contribute.
            Return ActiveWaypoints.Where(Function(x) Not {AltitudeConstraint.AboveAltitude1, AltitudeConstraint.ATC_AboveAltitude, AltitudeConstraint.NoRestriction}.Contains(x.AltitudeConstraint) AndAlso x.FirstAltitude.HasValue AndAlso x.FirstAltitude > 0).Select(Function(y) y.FirstAltitude.Value).ToList
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property SpeedConstrainedWaypoints() As List(Of FPWpt)
        Get
            ' Unlike the sibling queries, an empty route returns Nothing rather than an empty
            ' list.
            If ActiveWaypoints Is Nothing OrElse ActiveWaypoints.Count = 0 Then Return Nothing
            Return ActiveWaypoints.Where(Function(x) x.SpeedConstraint = SpeedConstraint.AllAircraft).Select(Function(y) y).ToList
        End Get
    End Property

    ReadOnly Property TotalDistance() As Single
        Get
            ' Sums distances between consecutive positioned waypoints on first use and caches the
            ' total. A route whose total is zero is recomputed on every call.
            If _TotalDistance = 0 Then
                For n = 1 To ActiveWaypoints.Count - 1
                    ' A pair is skipped if either end has no position or an empty position, so
                    ' with A, B (no position), C neither A-B nor B-C adds anything.
                    If ActiveWaypoints(n).Position IsNot Nothing AndAlso _
                    ActiveWaypoints(n - 1).Position IsNot Nothing Then
                        If Not ActiveWaypoints(n).Position.IsEmpty AndAlso Not ActiveWaypoints(n - 1).Position.IsEmpty Then
                            _TotalDistance += ActiveWaypoints(n).Position(ActiveWaypoints(n - 1).Position)
                        End If
                    End If
                Next
            End If
            Return _TotalDistance
        End Get
    End Property

    ReadOnly Property SpokenName() As String
        Get
            Dim n As Integer = -1
            For i = 0 To Name.Length - 1
                ' Val returns 0 for letters and for "0", so the spelled-out part starts at the
                ' first digit 1 to 9; a name such as "AB0" is returned unchanged.
                If Val(Name(i)) > 0 Then
                    n = i
                    Exit For
                End If
            Next
            If n > -1 Then
                ' From that character on, digits and letters are each replaced by their phonetic
                ' form and every piece ends with "_". "ABC1D" becomes "ABC_" followed by the
                ' phonetic for 1 and for D, each with a trailing "_".
                Dim tStr As String = Name.Substring(0, n) & "_"
                For i = n To Name.Length - 1
                    If IsNumeric(Name(i)) Then
                        tStr &= GenerateSmallNumberPhonetic(Name.Substring(i, 1)) & "_"
                    Else
                        tStr &= GeneratePhonetic(Name.Substring(i, 1)) & "_"
                    End If
                Next
                Return tStr
            Else
                Return Name
            End If
        End Get
    End Property

    Sub InitSID(Apt As Airport)
        ' Needs both a SID name and a runway; otherwise the current segments and waypoints are
        ' left untouched.
        If String.IsNullOrEmpty(Name) Then Exit Sub
        If String.IsNullOrEmpty(RunwayName) Then Exit Sub
        ' Passes RwyName without the "RW" prefix, and that form is what runway transitions are
        ' matched against; the RunwayName setter adds the prefix back.
        InitSID(Apt, Name, EnrouteTransitionName, RwyName)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Copying Airport lets the clone's Init skip the airport lookup.
        Dim nSIDPln As New SIDPlan With {.AirportIdentifier = Me.AirportIdentifier, .Airport = Me.Airport}
        nSIDPln.CommonRouteSID = Me.CommonRouteSID
        nSIDPln.EnrouteTransitionSID = Me.EnrouteTransitionSID
        nSIDPln.EnrouteTransitionName = Me.EnrouteTransitionName
        nSIDPln.RunwayName = Me.RunwayName
        nSIDPln.RunwayTransitionSID = Me.RunwayTransitionSID
        nSIDPln.Name = Me.Name
        ' The clone builds its own waypoint list from the copied segments instead of sharing this
        ' instance's list.
        nSIDPln.Init(True)
        Return nSIDPln
    End Function

    Sub InitSID(Apt As Airport, tSIDName As String, tSIDTransName As String, tRWName As String)
        Airport = Apt
        RunwayName = tRWName
        Name = tSIDName
        ' Every segment below is chosen only among SIDs whose Name equals tSIDName exactly.
        Dim SIDsWithNames As List(Of SID) = (From x In Apt.SIDs Where x.Name = tSIDName Select x).ToList
        If Not String.IsNullOrEmpty(tRWName) Then
            Dim SIDsWithRWY As List(Of SID) = (From x In SIDsWithNames Where x.TransitionName = tRWName AndAlso {SIDSegmentType.RNAVRunwayTransition, SIDSegmentType.RunwayTransition}.Contains(x.SIDSegmentType.Value) Select x).ToList
            ' When several runway transitions match, the one with the shortest TotalDistance wins.
            If SIDsWithRWY.Count > 1 Then
                RunwayTransitionSID = (From x In SIDsWithRWY Order By x.TotalDistance Select x).FirstOrDefault
            ElseIf SIDsWithRWY.Count = 1 Then
                RunwayTransitionSID = (From x In SIDsWithRWY Select x).First
            End If
            ' With no runway-specific transition, a transition named "ALL" is used if one exists.
            If RunwayTransitionSID Is Nothing Then RunwayTransitionSID = SIDsWithNames.Where(Function(x) x.TransitionName = "ALL" AndAlso {SIDSegmentType.RNAVRunwayTransition, SIDSegmentType.RunwayTransition}.Contains(x.SIDSegmentType.Value)).Select(Function(y) y).FirstOrDefault
        End If
        ' Takes the first common-route segment whose transition is the runway, the enroute
        ' transition, "ALL" or blank, in list order.
        CommonRouteSID = (From x In SIDsWithNames Where {SIDSegmentType.RNAVCommonRoute, SIDSegmentType.CommonRoute}.Contains(x.SIDSegmentType.Value) AndAlso (x.TransitionName = tRWName OrElse x.TransitionName = tSIDTransName OrElse x.TransitionName = "ALL" OrElse String.IsNullOrEmpty(x.TransitionName)) Select x).FirstOrDefault
        ' An enroute transition also matches when its last leg's identifier equals the requested
        ' transition name.
        EnrouteTransitionSID = (From x In SIDsWithNames Where {SIDSegmentType.RNAVEnrouteTransition, SIDSegmentType.EnrouteTransition}.Contains(x.SIDSegmentType.Value) AndAlso (x.TransitionName = tSIDTransName OrElse x.TransitionName = "ALL" OrElse String.IsNullOrEmpty(x.TransitionName) OrElse (x.TERP_Legs.Count > 0 AndAlso x.TERP_Legs.Last.Identifier = tSIDTransName)) Select x).FirstOrDefault
        ' Without a matching segment the requested name is still kept, so FullName shows it; when
        ' a segment is found, Init overwrites the name with the segment's own TransitionName.
        If EnrouteTransitionSID Is Nothing Then
            If Not String.IsNullOrEmpty(tSIDTransName) Then
                EnrouteTransitionName = tSIDTransName
            End If
        End If
        Init(True)
    End Sub

    Public Sub Init(Optional ByVal Force As Boolean = False)
        ' Without Force, an existing non-empty route is kept, so InitSID, Clone and Deserialize
        ' pass True to rebuild.
        If _ActiveWaypoints IsNot Nothing AndAlso _ActiveWaypoints.Count > 0 AndAlso Not Force Then
            Exit Sub
        End If
        ' The list is reset before the airport check, so with no resolvable Airport the route ends
        ' up empty.
        ActiveWaypoints = New List(Of FPWpt)
        If Airport Is Nothing AndAlso Not String.IsNullOrEmpty(AirportIdentifier) Then
            Airport = FlightData.GetAirport(AirportIdentifier, True, True)
        End If
        If Airport IsNot Nothing Then
            ' Accepts a runway matching either the full "RW" name or the stripped name.
            Dim tRwy As Runway = (From ccc In Airport.Runways Where ccc.Name = RunwayName OrElse ccc.RwyName = RwyName Select ccc).FirstOrDefault
            Dim DepWpt As FPWpt = Nothing
            If tRwy IsNot Nothing Then
                Dim TPos As GeoPoint
                ' The opposite runway's position is used for the departure point when one exists.
                If tRwy.OppositeRunway IsNot Nothing Then
                    TPos = tRwy.OppositeRunway.Position
                Else
                    ' With no opposite runway, the point is projected from the runway position on
                    ' the runway bearing. LengthFt / 6000 sets the distance, so 9000 ft gives
                    ' 1.5. Mod 360 keeps the bearing within 0 to 359.
                    TPos = Geo.GetLatLonOfRadialDistanceNM(tRwy.Position, (tRwy.Heading + 360 + Airport.MagVar) Mod 360, tRwy.LengthFt / 6000)
                End If
                ' The departure waypoint uses the airport's ICAO code as Identifier and the runway
                ' name as Name, with the runway elevation as target and first altitude.
                DepWpt = New FPWpt With {.Tag = Airport, .Position = TPos, .Type = FPWaypointType.Runway, .TargetAltitude = tRwy.Elevation, .OwnerType = FPWptOwnerType.SID, .AltitudeConstraint = AltitudeConstraint.NoRestriction, .FirstAltitude = tRwy.Elevation, .Identifier = Airport.ICAO_Code, .Name = tRwy.Name, .Via = "DIRECT TO"}
            End If
            ' Segments are appended in a fixed order: runway transition, then common route, then
            ' enroute transition, all tagged with the same "SID.Name_RunwayName" label.
            If RunwayTransitionSID IsNot Nothing Then ActiveWaypoints.AddRange(AddFPWaypoints(RunwayTransitionSID.TERP_Legs.ToList, FPWptOwnerType.SID, "SID." & Name & "_" & RunwayName, Airport.MagVar, RunwayTransitionSID))
            If CommonRouteSID IsNot Nothing Then
                Try
                    ' This branch applies only when no runway transition added waypoints and the
                    ' common route is a single leg of type 0.
                    If ActiveWaypoints.Count = 0 AndAlso CommonRouteSID.TERP_Legs.Count = 1 AndAlso CommonRouteSID.TERP_Legs.First.Type = 0 Then
                        If DepWpt IsNot Nothing Then
                            ActiveWaypoints.Add(DepWpt)
                            ' If that single leg lies more than 2 from the runway waypoint, a
                            ' synthetic "#vectors#" point is inserted between them.
                            If CommonRouteSID.TERP_Legs.First.Position IsNot Nothing AndAlso CommonRouteSID.TERP_Legs.First.Position(DepWpt.Position) > 2 Then
                                ' The vectors point is placed 0.5 NM out on the runway heading
                                ' corrected by magnetic variation.
                                Dim nPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(DepWpt.Position, tRwy.Heading + Airport.MagVar, 0.5)
                                ' The altitude is airport elevation plus 500, rounded to the
                                ' nearest hundred: elevation 1234 gives 1734 / 100 = 17.34, which
                                ' rounds to 17 and gives 1700.
                                Dim VecLeg As TERP_Leg = New TERP_Leg With {.Type = 14, .FirstAltitude = CInt(Math.Round(CDbl((Airport.Elevation + 500) / 100), 0) * 100), .AltitudeConstraint = 2, .MagCourse = tRwy.Heading, .SID_Id = CommonRouteSID.Id, .OverFlyWaypoint = False}
                                Dim VecWpt As FPWpt = New FPWpt With {.Position = nPos, .ManualTermination = True, .TargetAltitude = CInt(Math.Round(CDbl((Airport.Elevation + 500) / 100), 0) * 100), .OwnerType = FPWptOwnerType.SID, .Identifier = "#vectors#", .Via = "DIRECT TO", .Tag = VecLeg}
                                ActiveWaypoints.Add(VecWpt)
                            End If
                        End If
                        ActiveWaypoints.AddRange(AddFPWaypoints(CommonRouteSID.TERP_Legs.ToList, FPWptOwnerType.SID, "SID." & Name & "_" & RunwayName, Airport.MagVar, CommonRouteSID))
                        ' A route of one or two waypoints ends with manual termination.
                        If ActiveWaypoints.Count < 3 AndAlso ActiveWaypoints.Count > 0 Then
                            ActiveWaypoints.Last.ManualTermination = True
                        End If
                    Else
                        ActiveWaypoints.AddRange(AddFPWaypoints(CommonRouteSID.TERP_Legs.ToList, FPWptOwnerType.SID, "SID." & Name & "_" & RunwayName, Airport.MagVar, CommonRouteSID))
                    End If
                Catch ex As Exception
                    ' Any exception while adding the common route is swallowed; waypoints added
                    ' before it stay, and the enroute segment is still processed.
                    Dim mstr As String = ex.Message
                End Try
            End If
            If EnrouteTransitionSID IsNot Nothing Then
                ActiveWaypoints.AddRange(AddFPWaypoints(EnrouteTransitionSID.TERP_Legs.ToList, FPWptOwnerType.SID, "SID." & Name & "_" & RunwayName, Airport.MagVar, EnrouteTransitionSID))
                ' The stored transition name follows the chosen segment, which can differ from the
                ' requested name when the segment matched as "ALL", as blank or by its last leg.
                EnrouteTransitionName = EnrouteTransitionSID.TransitionName
            End If
            If ActiveWaypoints.Count > 0 Then
                ' The runway waypoint is prepended when the first waypoint has no position (a
                ' heading leg, placed from the runway by CreateFPRoute) or is more than 0.1 away.
                ' This stops it being added twice, for example after the vectors branch has
                ' already placed it first.
                If tRwy IsNot Nothing AndAlso DepWpt IsNot Nothing AndAlso (ActiveWaypoints.First.Position Is Nothing OrElse ActiveWaypoints.First.Position(DepWpt.Position) > 0.1) Then
                    ActiveWaypoints.Insert(0, DepWpt)
                End If
                ' CreateFPRoute's result replaces ActiveWaypoints, so anything added after this
                ' point must work on the returned list.
                ActiveWaypoints = CreateFPRoute(ActiveWaypoints, Airport, RunwayName, FPWptOwnerType.SID)
            End If
            ' Runs even when no waypoints were built.
            FixSpeeds()
        End If
    End Sub

    Private Sub FixSpeeds()
        ' Walks down to index 1 only, so the first waypoint, normally the runway point, keeps
        ' whatever speed it already had.
        For i As Integer = ActiveWaypoints.Count - 1 To 1 Step -1
            ' A speed constraint for all aircraft fixes the target to FirstSpeed and marks it as
            ' not calculated.
            If ActiveWaypoints(i).SpeedConstraint = SpeedConstraint.AllAircraft Then
                ActiveWaypoints(i).TargetSpeed = ActiveWaypoints(i).FirstSpeed
                ActiveWaypoints(i).TargetSpeedCalculated = False
            ElseIf ActiveWaypoints(i).SecondSpeed IsNot Nothing AndAlso ActiveWaypoints(i).SecondSpeed <> 0 Then
                ActiveWaypoints(i).TargetSpeed = ActiveWaypoints(i).SecondSpeed
                ActiveWaypoints(i).TargetSpeedCalculated = False
            Else
                ' With no usable speed the target is zeroed and flagged as calculated, leaving it
                ' to be derived elsewhere.
                ActiveWaypoints(i).TargetSpeed = 0
                ActiveWaypoints(i).TargetSpeedCalculated = True
            End If
        Next
    End Sub

    Public Sub Deserialize()
        If Airport Is Nothing AndAlso Not String.IsNullOrEmpty(AirportIdentifier) Then
            Airport = FlightData.GetAirport(AirportIdentifier, True, True)
        End If
        ' Saves the deserialized waypoints because InitSID rebuilds and replaces ActiveWaypoints.
        Dim WorkWPts As New List(Of FPWpt)
        WorkWPts.AddRange(ActiveWaypoints)
        ' Segments are resolved again from the stored names and stripped runway name, not from the
        ' serialized segment Ids.
        InitSID(Airport, Name, EnrouteTransitionName, RwyName)
        ' Saved waypoints, when present, take precedence over the freshly built route, while the
        ' rebuilt segment objects are kept.
        If WorkWPts.Count > 0 Then
            ActiveWaypoints.Clear()
            ActiveWaypoints.AddRange(WorkWPts)
        End If
    End Sub

    Public Function Serialized() As SIDPlan

        ' Builds a lightweight copy holding only serializable data; its RunwayName passes through
        ' the setter unchanged because it already carries "RW".
        Dim csr As New SIDPlan With {.Name = Name}
        ' Requires Airport to be set; the identifier is what Deserialize uses to find the airport
        ' again.
        csr.AirportIdentifier = Airport.ICAO_Code
        csr.EnrouteTransitionName = EnrouteTransitionName
        csr.RunwayName = RunwayName
        ' An Id stays 0 when its segment is missing.
        If RunwayTransitionSID IsNot Nothing Then
            csr.RunwayTransitionSIDId = RunwayTransitionSID.Id
        End If
        If CommonRouteSID IsNot Nothing Then
            csr.CommonRouteSIDId = CommonRouteSID.Id
        End If
        If EnrouteTransitionSID IsNot Nothing Then
            csr.EnrouteTransitionSIDId = EnrouteTransitionSID.Id
        End If
        ' Waypoints are exported only when the global flag is set, and the same list object is
        ' assigned rather than a copy.
        If gExportSIDSTARWaypoints Then
            csr.ActiveWaypoints = ActiveWaypoints
        End If
        Return csr

    End Function

End Class
