' Builds a visual approach for a runway from one of its traffic patterns. It picks the runway,
' chooses the pattern for the approach type, and turns the pattern's points into flight-plan
' waypoints. For a standard pattern without an ENTRY point, it then picks the joining waypoint
' from where the aircraft is relative to the pattern legs. The Controllers property lazily builds
' this airport's controller list and merges controllers that share a frequency.
Imports GMap.NET
Imports GMap.NET.WindowsForms

Partial Public Class Airport

  ''' <summary>
  ''' Cache behind Controllers, which rebuilds it whenever it is Nothing or empty.
  ''' </summary>
  Friend _Controllers As List(Of ATCController)

  ''' <summary>
  ''' Returns Nothing when no runway can be chosen or the approach type yields no pattern.
  ''' </summary>
  Public Function CreateVFRApproach(CurPos As GeoPoint, Rwy As Runway, ApprType As ApproachType) As FINALApproach
    Dim Pattern As TrafficPattern = Nothing
    Dim ApprPrefix As String = ""
    If Rwy Is Nothing Then
      ' With no runway given, SetVFRArrivalRunway chooses one, and the choice is read back from
      ' VFRArrivalRunway.
      SetVFRArrivalRunway(Nothing, False)
      Rwy = VFRArrivalRunway
      If Rwy Is Nothing Then
        Return Nothing
      End If
    End If
    Select Case ApprType
      Case ApproachType.VisualStraightIn
        Pattern = Rwy.StraightInPattern
        ApprPrefix = ""
      Case ApproachType.VFRPattern
        Pattern = Rwy.VFRPattern(CurPos)
        ApprPrefix = ""
      Case ApproachType.VFROverheadPattern
        ' The overhead pattern depends on the current position, so it is set up before
        ' OverheadPattern is read.
        Rwy.SetOverheadPattern(CurPos)
        Pattern = Rwy.OverheadPattern
        ApprPrefix = ""
    End Select
    If Pattern IsNot Nothing Then
      ' ApprPrefix is empty in every case, so the approach is named after the runway alone.
      Dim Appr As New FINALApproach With {.Airport = Me, .Runway = Rwy, .ApprType = ApprType, .ApprName = ApprPrefix & Rwy.Name}
      Appr.ActiveApproachRoute.Clear()
      If Pattern.PatternDirection IsNot Nothing Then
        Appr.VFRPatternDirection = Pattern.PatternDirection
      End If
      ' Precomputed active waypoints take priority; otherwise waypoints are built from the pattern
      ' points in dictionary order.
      If Pattern.ActiveWaypoints IsNot Nothing AndAlso Pattern.ActiveWaypoints.Count > 0 Then
        Appr.ActiveApproachRoute.AddRange(Pattern.ActiveWaypoints)
      Else
        For Each pp As KeyValuePair(Of String, PatternGeoPoint) In Pattern.PatternPoints
          ' The altitude is the higher of the point's minimum and the pattern altitude, e.g.
          ' minimum 800 and pattern 1000 gives 1000, which is also used as the target.
          Dim Wpt As New FPWpt With {.Name = pp.Value.Name, .Via = "", .AltitudeConstraint = AltitudeConstraint.AtAltitude1, .FirstAltitude = CInt(Math.Max(CSng(pp.Value.MinAltitude), Rwy.PatternAltitudeFt)), .TargetAltitude = .FirstAltitude.Value, .Position = pp.Value.GeoPt, .Identifier = pp.Value.Name, .OwnerType = FPWptOwnerType.APPR}
          ' Each waypoint's track is the magnetic course from the previous waypoint; the first
          ' waypoint gets none.
          If Appr.ActiveApproachRoute.Count > 0 AndAlso Wpt.Track = 0 Then
            Wpt.Track = Geo.GetMagneticCourseDegrees(Appr.ActiveApproachRoute.Last.Position, Wpt.Position, MagVar.Value)
            ' A due-north course is stored as 360 so it is not taken for the unset value 0 tested
            ' above.
            If Wpt.Track = 0 Then
              Wpt.Track = 360
            End If
          End If
          Wpt.Type = FPWaypointType.VFRPatternPoint
          Appr.ActiveApproachRoute.Add(Wpt)
        Next
      End If
      If Appr.ActiveApproachRoute.Count > 0 Then
        If Appr.ActiveApproachRoute.Last.Identifier.StartsWith("") Then
          Appr.ActiveApproachRoute.Last.Type = FPWaypointType.Runway
        End If
        If Appr.ActiveApproachRoute.Count > 0 Then
          ' Both properties now refer to the same list object.
          Appr.FinalApproachRoute = Appr.ActiveApproachRoute
          Appr.InitialFix = Appr.FinalApproachRoute.First
          If ApprType = ApproachType.VFRPattern Then
            ' Only a standard pattern with no ENTRY point picks a join point from the position;
            ' the other cases start at the first waypoint.
            If (From w In Appr.ActiveApproachRoute Where w.Identifier = "ENTRY" Select w).FirstOrDefault Is Nothing Then
              Dim UpwindPt As FPWpt = (From w In Appr.ActiveApproachRoute Where w.Identifier = "PtPerp2Rwy" Select w).FirstOrDefault
              Dim DownwindPt As FPWpt = (From w In Appr.ActiveApproachRoute Where w.Identifier = "PtDownwind" Select w).FirstOrDefault
              Dim FinalPt As FPWpt = (From w In Appr.ActiveApproachRoute Where w.Identifier = "PtTurntoFinal" Select w).FirstOrDefault
              Dim BasePt As FPWpt = (From w In Appr.ActiveApproachRoute Where w.Identifier = "PtBase" Select w).FirstOrDefault
              Dim CrosswindPt As FPWpt = (From w In Appr.ActiveApproachRoute Where w.Identifier = "XwindLine" Select w).FirstOrDefault
              Dim CrsToUpwind As Integer = Geo.GetMagneticCourseDegrees(CurPos, UpwindPt.Position, MagVar.Value)
              Dim CrsToDownwind As Integer = Geo.GetMagneticCourseDegrees(CurPos, DownwindPt.Position, MagVar.Value)
              Dim CrsToBase As Integer = Geo.GetMagneticCourseDegrees(CurPos, BasePt.Position, MagVar.Value)
              ' Crosswind is chosen if the course to it is within 45 degrees of the downwind
              ' track, but the checks below can override this.
              If CrosswindPt IsNot Nothing AndAlso Math.Abs(Geo.TurnToBearingDegrees(Geo.GetMagneticCourseDegrees(CurPos, CrosswindPt.Position, MagVar.Value), DownwindPt.Track)) < 45 Then
                Appr.NextWaypoint = CrosswindPt
              End If
              ' Legs are tried in order: downwind, then base, then upwind. Each is taken when the
              ' course to its point is within 45 degrees of the following leg's direction.
              If Math.Abs(Geo.TurnToBearingDegrees(CrsToDownwind, BasePt.Track)) < 45 Then
                Appr.NextWaypoint = DownwindPt
              ElseIf Math.Abs(Geo.TurnToBearingDegrees(CrsToBase, FinalPt.Track)) < 45 Then
                Appr.NextWaypoint = BasePt
              ElseIf Math.Abs(Geo.TurnToBearingDegrees(CrsToUpwind, Rwy.Heading.Value)) < 45 Then
                Appr.NextWaypoint = UpwindPt
              Else
                ' As a fallback, the off-course distance from the final line (turn-to-final to
                ' runway) is compared with that from the base-to-downwind line. If the aircraft is
                ' farther from the base line, crosswind is chosen; otherwise the nearest pattern
                ' point is used.
                Dim FinalOffset As Double = Math.Abs(Geo.GetDistanceOffCourseNM(FinalPt.Position, Appr.Runway.Position, CurPos))
                If Math.Abs(Geo.GetDistanceOffCourseNM(BasePt.Position, DownwindPt.Position, CurPos)) > FinalOffset Then
                  Appr.NextWaypoint = CrosswindPt
                Else
                  Dim NearestPt As PatternGeoPoint = Pattern.GetNearestPatternPoint(CurPos)
                  ' Pattern points map to waypoints by name, because Identifier was set from Name
                  ' when the waypoints were built.
                  Dim NearestWpt As FPWpt = (From w In Appr.ActiveApproachRoute Where w.Identifier = NearestPt.Name Select w).FirstOrDefault
                  Appr.NextWaypoint = NearestWpt
                End If
              End If
            Else
              Appr.NextWaypoint = Appr.ActiveApproachRoute.First
            End If
          Else
            Appr.NextWaypoint = Appr.ActiveApproachRoute.First
          End If
        End If
      End If
      Return Appr
    Else
      Return Nothing
    End If
  End Function

#Region "Properties"

  Public ReadOnly Property Controllers As List(Of ATCController)
    Get
      If _Controllers Is Nothing OrElse _Controllers.Count = 0 Then
        Dim AddCtlr As ATCController
        ' Built from all known controllers whose airport identifier matches this airport.
        _Controllers = (From c As ATCController In FlightData.ATCControllers Where c.AirportIdent = Identifier Select c).ToList
        ' Groups are materialized by ToList before the loop changes _Controllers. Each frequency
        ' group is replaced by the controller that ReconcileDuplicateCtlrFreqs returns.
        For Each group As IGrouping(Of Single?, ATCController) In (From g In _Controllers.GroupBy(Function(a As ATCController) a.Frequency) Where g.Count > 0 Select g).ToList
          AddCtlr = ReconcileDuplicateCtlrFreqs(group.ToList)
          ' Entries of the frequency group are dropped first, so each frequency group
          ' ends as a single entry.
          _Controllers.RemoveAll(Function(x As ATCController) group.Contains(x))
          _Controllers.Add(AddCtlr)
        Next
      End If
      Return _Controllers
    End Get
  End Property

#End Region


End Class
