' Extends the Airport partial class with arrival procedure selection and name formatting.
' getRecommendedSTAR keeps the airport's STARs that pass through the flight plan's preferred
' intersection and drops those whose ceiling is below cruise altitude. It then runs an ordered
' chain of fallbacks (route waypoint, approach transition, alignment with the final course, route
' track, approach proximity, runway proximity, recommended name) and stops at the first that
' yields a STAR. When no STAR passes the intersection filter, it instead scores the runway's STARs
' by total path length. CreateSTARPlan builds a plan only for a STAR listed for the runway. The
' name properties derive display and speech strings from Name and ICAO_Code.
#Region "Imports Statements"

Imports System.Data.Entity
Imports System.Text

#End Region

#Region "Airport Partial Class Definition"

Partial Public Class Airport

    ''' <summary>
    ''' Cache for SpokenName; an empty value means "not yet computed", so an empty result is
    ''' recomputed on every read.
    ''' </summary>
    Private _SpokenName As String

    ''' <summary>
    ''' Returns Nothing when the airport has no STARs or GetPreferredIntx yields no intersection,
    ''' because every selection step sits inside the preferred-intersection branch.
    ''' </summary>
    Public Function getRecommendedSTAR(ByVal RWYName As String, ByVal FP As FltPlan) As STAR
        If Me.STARs Is Nothing OrElse Me.STARs.Count = 0 Then Return Nothing

        Dim retStar As STAR = Nothing
        Dim activeStar As STAR = Nothing

        Dim selSTARNames As List(Of String) =
            (From S As STAR In Me.STARs
             Select S.STARName).Distinct().ToList()

        If selSTARNames.Count = 0 Then Return Nothing

        ' Get Preferred Intersection.
        Dim preferredInt As Intersection = GetPreferredIntx(FP)

        Dim selSTARs As List(Of STAR)

        ' Runway-specific matches are tried first; only when none exist are STARs for any runway
        ' through the intersection accepted.
        If preferredInt IsNot Nothing Then
            ' Determine ALL STARs that that go through or to the Preferred Waypoint.
            selSTARs = (From S As STAR In Me.STARs
                        Where S.RunwayName = RWYName AndAlso
                              S.STARIntersectionNames IsNot Nothing AndAlso
                              S.STARIntersectionNames.Contains(preferredInt.Identifier)
                        Select S).ToList()

            If selSTARs Is Nothing OrElse selSTARs.Count = 0 Then
                selSTARs = (From S As STAR In Me.STARs
                            Where S.STARIntersectionNames IsNot Nothing AndAlso
                                  S.STARIntersectionNames.Contains(preferredInt.Identifier)
                            Select S).ToList()
            End If

            ' Here we filter out those STARS that will not handle the altitude
            If FP.CruiseAltitude > 0 Then
                If selSTARs.Count > 0 Then
                    Dim CruiseAlt As Integer = FP.CruiseAltitude
                    ' A STAR counts as too low only when it declares a HighAltitude (above 0) at
                    ' or below cruise. Example: cruise 12000 with ceilings 10000, 0 and 15000
                    ' marks only the 10000 STAR.
                    Dim badStars As List(Of STAR) = (From S As STAR In selSTARs
                                                     Where S.HighAltitude > 0 AndAlso S.HighAltitude <= CruiseAlt
                                                     Select S).ToList
                    ' Low STARs are removed only if at least one STAR would remain, so when every
                    ' candidate is too low all of them are kept.
                    If badStars.Count > 0 AndAlso selSTARs.Count > badStars.Count Then
                        selSTARs = selSTARs.Except(badStars).ToList
                    End If
                End If
            End If

            ' Next try to find a star that the active approach will work with
            If selSTARs Is Nothing OrElse selSTARs.Count = 0 Then
                ' No STAR reaches the preferred intersection, so candidates come from the runway's
                ' own STAR list and are scored by path length instead.
                Dim newSTs As List(Of STAR) = Nothing
                Dim selrwy As Runway = Me.GetRunway(RWYName)
                Dim selAppr As FlightProcedure = GetPreferredFINALAppr(RWYName, preferredInt)
                Dim rwyStarList As List(Of STAR) = Me.RwySTARs(RWYName, FP.CruiseAltitude)
                If rwyStarList.Count > 0 Then
                    ' When the final approach has TERP legs, the list is narrowed to STARs that
                    ' IsSTARTheNewRunway accepts, but only if that leaves at least one.
                    If selAppr IsNot Nothing AndAlso selAppr.TERP_Legs IsNot Nothing AndAlso selAppr.TERP_Legs.Count > 0 Then
                        newSTs = (From S As STAR In rwyStarList
                                  Where S.IsSTARTheNewRunway(selAppr)
                                  Select S).ToList
                    End If
                End If
                If newSTs IsNot Nothing AndAlso newSTs.Count > 0 Then
                    rwyStarList = newSTs
                End If
                ' choose the star closest to the FWAP
                Dim FWAPDist As Single = Single.MaxValue
                Dim currFWAP As Single
                For i As Integer = 0 To rwyStarList.Count - 1
                    ' Single-waypoint routes are scored only when the STAR belongs to the
                    ' requested runway.
                    If rwyStarList(i).ActiveSTARRoute IsNot Nothing AndAlso
                       (rwyStarList(i).ActiveSTARRoute.Count > 1 OrElse rwyStarList(i).RunwayName = RWYName) Then
                        ' Score = distance from the preferred intersection to the route's first
                        ' waypoint + the STAR's TotalDistance + distance from its last waypoint to
                        ' the approach's first TERP leg, else the first approach route waypoint,
                        ' else the runway. The lowest score wins.
                        currFWAP = preferredInt.Position(rwyStarList(i).ActiveSTARRoute.First.Position) + rwyStarList(i).TotalDistance
                        If selAppr IsNot Nothing Then
                            If selAppr.TERP_Legs IsNot Nothing AndAlso selAppr.TERP_Legs.Count > 0 AndAlso
                               selAppr.TERP_Legs.First.Position IsNot Nothing Then
                                currFWAP += rwyStarList(i).ActiveSTARRoute.Last()(selAppr.TERP_Legs.First.Position)
                            ElseIf selAppr.ActiveApproachRoute IsNot Nothing AndAlso selAppr.ActiveApproachRoute.Count > 0 Then
                                currFWAP += rwyStarList(i).ActiveSTARRoute.Last()(selAppr.ActiveApproachRoute.First.Position)
                            Else
                                currFWAP += rwyStarList(i).ActiveSTARRoute.Last()(selrwy.Position)
                            End If
                        Else
                            currFWAP += rwyStarList(i).ActiveSTARRoute.Last()(selrwy.Position)
                        End If
                        If currFWAP < FWAPDist Then
                            FWAPDist = currFWAP
                            retStar = rwyStarList(i)
                        End If
                    End If
                Next

                ' The winner is not returned directly. Any STAR in the airport whose intersections
                ' include the winner's exit fix is preferred, with the smallest FlybyPosition
                ' first. If retStar stays Nothing, the empty selection makes every later step
                ' yield Nothing.
                If retStar IsNot Nothing Then
                    Dim sels As List(Of STAR) =
                        (From S As STAR In Me.STARs
                         Where S.STARIntersectionNames IsNot Nothing AndAlso
                               S.STARIntersectionNames.Contains(retStar.ExitFIXName)
                         Select S).ToList()
                    If sels.Count > 0 Then
                        Return (From S As STAR In sels
                                Order By S.FlybyPosition
                                Select S).FirstOrDefault
                    Else
                        Return retStar
                    End If
                End If
            End If

            ' Identify active STAR for the active approach if there is one.
            If selSTARs.Count = 1 Then
                ' From here each fallback runs only while activeStar is still Nothing, so the
                ' order of the blocks sets their priority.
                activeStar = selSTARs.First
            ElseIf selSTARs.Count > 1 Then

                If activeStar Is Nothing Then
                    ' First choice: a STAR that contains the identifier of the route's last
                    ' waypoint.
                    If FP.ActiveRouteWpts.Count > 0 Then
                        Dim lastRteWypntId = FP.ActiveRouteWpts.Last.Identifier
                        activeStar = (From S As STAR In selSTARs
                                      Where S.STARIntersectionNames IsNot Nothing AndAlso
                                            S.STARIntersectionNames.Contains(lastRteWypntId)
                                      Select S).FirstOrDefault
                    End If
                End If


                If activeStar Is Nothing AndAlso FP.ActiveApproachPlan IsNot Nothing Then
                    ' Define default STAR from first active waypoint of approach.
                    If FP.ActiveApproachPlan.ActiveWaypoints IsNot Nothing AndAlso
                       (Not (String.IsNullOrEmpty(FP.ActiveApproachPlan.ApproachTransitionName))) AndAlso
                       FP.ActiveApproachPlan.ActiveWaypoints.Count > 0 Then

                        ' Used only when the approach plan has a transition name and waypoints. It
                        ' matches STARs against the identifier of the first approach waypoint.
                        activeStar = (From S As STAR In selSTARs
                                      Where S.IsTransitionIntersectionAInAirlineStarNameB(FP.ActiveApproachPlan.ActiveWaypoints.First.Identifier)
                                      Select S).FirstOrDefault

                    End If

                End If

                ' Define closest star to the final approach course or the runway
                If activeStar Is Nothing Then
                    Dim TargetTrack As Object
                    ' The STAR should line up gradually with the final approach course,
                    Dim TargetPos As GeoPoint
                    ' The target is the last approach waypoint's track and position, or else the
                    ' active arrival runway's heading and position.
                    If FP.ActiveApproachPlan IsNot Nothing AndAlso
                       FP.ActiveApproachPlan.ActiveWaypoints IsNot Nothing AndAlso
                       FP.ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                        TargetTrack = FP.ActiveApproachPlan.ActiveWaypoints.Last.Track
                        TargetPos = FP.ActiveApproachPlan.ActiveWaypoints.Last.Position
                    Else
                        If Me.ActiveArrivalRunway Is Nothing Then
                            ' Stores the looked-up runway on the airport, so later calls reuse it.
                            Me.ActiveArrivalRunway = Me.GetIFRArrivalRunway()
                        End If
                        If Me.ActiveArrivalRunway IsNot Nothing Then
                            TargetTrack = Me.ActiveArrivalRunway.Heading
                            TargetPos = Me.ActiveArrivalRunway.Position
                        Else
                            ' Without a runway the course step below is skipped and the
                            ' route-track, approach-distance and recommended-name fallbacks run.
                            TargetPos = Nothing
                        End If
                    End If
                    Dim foundDelta As Single = Single.MaxValue
                    Dim foundIdx As Integer = -1
                    ' An upper bound of -1 skips the loop entirely when there is no target, so
                    ' TargetTrack is never read unassigned.
                    For i As Integer = 0 To If(TargetPos Is Nothing, -1, selSTARs.Count - 1)
                        If selSTARs(i).ActiveSTARRoute Is Nothing OrElse selSTARs(i).ActiveSTARRoute.Count = 0 Then Continue For
                        Dim fsw As FPWpt = selSTARs(i).ActiveSTARRoute.First
                        Dim lsw As FPWpt = selSTARs(i).ActiveSTARRoute.Last
                        ' A last waypoint that is unnamed or is the airport itself is replaced by
                        ' the one before it, so the angle is measured from the STAR's final fix.
                        If (String.IsNullOrEmpty(lsw.Identifier) OrElse lsw.Identifier = Me.ICAO_Code) AndAlso selSTARs(i).ActiveSTARRoute.Count > 1 Then
                            lsw = selSTARs(i).ActiveSTARRoute(selSTARs(i).ActiveSTARRoute.Count - 2)
                        End If

                        ' Only STARs whose end lies nearer their start than the target does are
                        ' scored, so the target lies beyond the route's end. The turn from the
                        ' course end→target onto the target track is then measured.
                        If fsw(lsw.Position) < fsw(TargetPos) Then
                            Dim crs = Geo.GetMagneticCourseDegrees(lsw.Position, TargetPos, Me.MagVar.Value)
                            Dim delta As Single = Geo.TurnToBearingDegrees(CSng(crs), CSng(TargetTrack))
                            ' foundDelta keeps the exact angle. Example: 12.7 is stored as
                            ' 12.7, so a later STAR at 12.3 replaces it.
                            If Math.Abs(delta) < foundDelta Then
                                foundDelta = Math.Abs(delta)
                                foundIdx = i
                            End If
                        End If
                    Next
                    If foundIdx > -1 Then
                        activeStar = selSTARs(foundIdx)
                    End If
                End If
                ' Identify a default STAR for the last active route waypoint.
                If activeStar Is Nothing Then
                    If FP.ActiveRouteWpts.Count > 0 Then
                        Dim lastRteWyptTrk As Single = FP.ActiveRouteWpts.Last.Track
                        ' Orders by the turn between each STAR's FirstAzimuthAngle and the last
                        ' route waypoint's track. Because selSTARs is non-empty here, this always
                        ' picks a STAR whenever route waypoints exist.
                        activeStar = (From S As STAR In selSTARs
                                      Order By Math.Abs(Geo.GetTurnDeltaDegrees(S.FirstAzimuthAngle, lastRteWyptTrk))
                                      Select S
                                      ).FirstOrDefault()
                    End If
                End If
                ' Identify a default STAR that ends closest to the first waypoint of the active approach
                If activeStar Is Nothing Then
                    If FP.ActiveApproachPlan IsNot Nothing Then
                        If FP.ActiveApproachPlan.ActiveWaypoints IsNot Nothing Then
                            If FP.ActiveApproachPlan.ActiveWaypoints.Count > 0 Then
                                ' Reached only without route waypoints; picks the STAR whose route
                                ' ends nearest the first approach waypoint.
                                activeStar = (From S As STAR In selSTARs
                                              Where S.ActiveSTARRoute IsNot Nothing AndAlso S.ActiveSTARRoute.Count > 0
                                              Select S
                                              Order By S.ActiveSTARRoute.Last()(FP.ActiveApproachPlan.ActiveWaypoints.First.Position)).FirstOrDefault
                            End If

                        End If
                    End If
                End If
            End If

            ' Also reached with a single candidate or none. It picks the STAR whose last TERP leg
            ' lies nearest the runway position.
            If activeStar Is Nothing Then
                Dim rwy As Runway = Me.GetRunway(RWYName)
                Dim flyby As Single = Single.MaxValue
                For Each s As STAR In selSTARs
                    If s.TERP_Legs IsNot Nothing AndAlso s.TERP_Legs.Count > 0 AndAlso s.TERP_Legs.Last.Position IsNot Nothing Then
                        Dim currFlyby As Single = s.TERP_Legs.Last.Position(rwy.Position)
                        If currFlyby < flyby Then
                            flyby = currFlyby
                            activeStar = s
                        End If
                    End If
                Next
            End If

            If activeStar Is Nothing Then
                ' Try to find a recommended STAR among the selected STARs.
                Dim recommSTARNames As List(Of String) = (From S As STAR In selSTARs
                                                          Select S.RecommendedSIDSTARname).ToList()

                If recommSTARNames.Count > 0 Then
                    ' Sorting makes the non-random choice repeatable: the alphabetically last
                    ' name.
                    recommSTARNames.Sort()

                    Dim selNameID As Integer
                    Dim selName As String

                    If recommSTARNames.Count > 1 AndAlso
                       gRandomizeSIDsSTARs Then
                        ' A Static local is created once per Airport instance and reused, so
                        ' repeated calls continue one random sequence instead of reseeding.
                        Static gen As New Random()
                        selNameID = gen.Next(0, recommSTARNames.Count)
                        selName = recommSTARNames(selNameID)
                    Else
                        selName = recommSTARNames.LastOrDefault
                    End If

                    ' The chosen name is compared with STARName; if no STAR has that name, the
                    ' result is Nothing.
                    activeStar = (From S As STAR In selSTARs
                                  Where S.STARName = selName).FirstOrDefault

                End If

            End If
        End If

        Return activeStar
    End Function

    ''' <summary>
    ''' Returns Nothing when either name is empty or the STAR is not among STARNames for that
    ''' runway. The enroute transition name is passed through unchecked.
    ''' </summary>
    Public Function CreateSTARPlan(ByVal RWName As String, ByVal STARName As String, ByVal STAREnrouteTransitionName As String) As STARPlan
        If String.IsNullOrEmpty(RWName) OrElse String.IsNullOrEmpty(STARName) Then Return Nothing

        If Me.STARNames(RWName).Contains(STARName) Then
            Return New STARPlan(Me, RWName, STARName, STAREnrouteTransitionName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Name after ScrubString.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return ScrubString(Me.Name)
        End Get
    End Property

    ''' <summary>
    ''' Spoken form of Name: apostrophes and backticks become spaces, every other non-alphanumeric
    ''' character is dropped, the text is lowercased, and repeated words are removed, keeping the
    ''' first-seen order with no sorting. The result then goes through FixName.
    ''' </summary>
    Public ReadOnly Property SpokenName As String
        Get
            If String.IsNullOrEmpty(_SpokenName) Then
                Try
                    If Not String.IsNullOrWhiteSpace(Me.Name) Then
                        '  There are to specific problems to circumvent. So odd characters 
                        Dim NoSymbolString As String = Me.Name.Replace("'", " ").Replace("`", " ")
                        Dim NameChars As Char() = NoSymbolString.ToCharArray
                        ' Example: "St. John's St John" becomes "st john s st john" after
                        ' filtering and lowercasing, then "st john s" after Distinct.
                        Dim CharResult = NameChars.Where(Function(x) x = " " Or Char.IsLetterOrDigit(x))
                        Dim SB1 As New StringBuilder()
                        SB1.Append(CharResult.ToArray())
                        Dim AirportName As String = SB1.ToString.ToLower
                        Dim words As String() = AirportName.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
                        ' A name made only of symbols leaves no words, so words(0) throws. The
                        ' Catch then stores an empty string.
                        If words.Count > 1 OrElse words(0).Length > 3 Then
                            Dim DistinctSortedWords As List(Of String) =
                               (From w As String In words Select w).Distinct().ToList()
                            AirportName = String.Join(" ", DistinctSortedWords)
                        Else
                            AirportName = words(0)
                        End If

                        ' The cached value stays until it is empty, so a blank FixName result is
                        ' recomputed on the next read.
                        _SpokenName = modP2ADataGlobal.FixName(AirportName)
                    Else
                        _SpokenName = ""
                    End If

                Catch ex As Exception
                    System.Diagnostics.Trace.WriteLine("GetSpokenAirportName error")
                    System.Diagnostics.Trace.WriteLine(ex.ToString)
                    _SpokenName = ""
                End Try
            End If

            Return _SpokenName
        End Get
    End Property

    ''' <summary>
    ''' Phonetic rendering of the ICAO code, built by GeneratePhonetic on every read.
    ''' </summary>
    Public ReadOnly Property SpokenICAOCode As String
        Get
            Return modP2AGlobals.GeneratePhonetic(Me.ICAO_Code)
        End Get
    End Property

    ''' <summary>
    ''' Two-line label: ICAO code, a CR/LF break, then the scrubbed full name.
    ''' </summary>
    Public ReadOnly Property FullNameStacked As String
        Get
            Return Me.ICAO_Code & vbCrLf & Me.FullName
        End Get
    End Property

End Class

#End Region
