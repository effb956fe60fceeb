''' <summary>
''' Builds named geographic points around a runway for a rectangular, overhead or straight-in
''' traffic pattern, then guides an aircraft through them. The constructor picks one Define method
''' by PatternType. That method fills PatternPoints, keyed by point name, and for rectangular and
''' overhead patterns also fills ActiveWaypoints in the order of the dictionary. Guidance runs
''' through NextPatternPt and SubsequentPatternPt. SetNextPatternPt first chooses an entry point
''' with GetVFRPatternEntryPoint and on later calls moves along a fixed sequence of names, and the
''' bearing, distance and altitude properties read those two fields. Points are looked up by key and
''' added with Dictionary.Add, so a Define method must run before any lookup, a missing name throws
''' KeyNotFoundException, and running a Define method twice on one instance throws on the duplicate
''' key.
''' </summary>
Public Class TrafficPattern
    ''' <summary>
    ''' Loads the airport again through FlightData.GetAirport using the runway's ICAO code, so
    ''' Airport and Runway.Airport can be different objects. DefinePattern reads MagVar from the
    ''' first, while the other Define methods read Runway.Airport.
    ''' </summary>
    Public Sub New(Rwy As Runway, PatternType As String, PatternDirection As String, Pos As GeoPoint)
        moRunway = Rwy
        moAirport = FlightData.GetAirport(moRunway.Airport.ICAO_Code, True, True)
        Me.PatternDirection = PatternDirection
        Me.PatternType = PatternType

        ' gVFRPatternWidth is a global, so this default of 0.6 also stays in place for every later
        ' caller. A zero width would shrink every rectangular-pattern distance to zero.
        If gVFRPatternWidth = 0 Then
            gVFRPatternWidth = 0.6
        End If

        ' A Nothing position falls back to the runway position, so the Define methods always get a
        ' reference point for their course checks.
        If Pos Is Nothing Then
            Pos = Rwy.Position
        End If

        ' "R" and "P" both build the rectangular pattern, and the size is the width scaled by
        ' gVFRPatternSizeAdjustment as a percent: a width of 0.6 with an adjustment of 100 gives
        ' 0.6 NM for both the downwind and the final distance. Any other type leaves PatternPoints
        ' empty.
        Select Case PatternType
            Case "R", "P"
                Me.DefinePattern(gVFRPatternWidth * gVFRPatternSizeAdjustment / 100, gVFRPatternWidth * gVFRPatternSizeAdjustment / 100,
                                 Me.PatternDirection, Pos, Nothing)
                ' PatternType here is the parameter, which hides the property, so the property
                ' keeps the value set above, including "P".
                PatternType = "R"
            Case "O"
                Me.DefineOverheadPattern(Me.PatternDirection, Pos)
                PatternType = "O"
            Case "S"
                Me.DefineStraightInPattern()
                PatternType = "S"
        End Select
    End Sub

    Public Property PatternDirection As String
    Public Property PatternType As String
    Private Property Approach As FINALApproach
    ''' <summary>
    ''' Places three points on the extended centreline behind the threshold, at 8, 5 and 2 NM along
    ''' the reciprocal heading plus MagVar, then adds the threshold. Each point's minimum altitude
    ''' is the higher of runway elevation plus 2800, 1800 or 800 and terrain plus 1000, 800 or 500.
    ''' This method adds nothing to ActiveWaypoints.
    ''' </summary>
    Public Sub DefineStraightInPattern()
        Dim MagVar As Single? = Me.Runway.Airport.MagVar

        Dim ptLeftBase As PatternGeoPoint = Nothing
        ' These values are nullable, so a missing runway heading or MagVar carries Nothing through
        ' to the radial call. Runway 090 gives 270, and runway 270 gives 450 Mod 360 = 90.
        Dim Heading As Single? = moRunway.Heading + 180
        Dim HeadingNormalized As Single? = Heading Mod 360
        Dim AdjustedHeading As Single? = HeadingNormalized + MagVar
        Dim BasePosition As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(moRunway.Position, AdjustedHeading, 8)
        Dim FacilityElevationFt As Single? = moRunway.Elevation + 2800
        Dim FacilityMinAlt As Integer = System.Math.Max(CInt(FacilityElevationFt), Geo.GetElevationAt(BasePosition) + 1000)
        ' Math.Round rounds halves to even by default: with an elevation of 450, 450 + 2800 =
        ' 3250, and if terrain is lower this gives 32.5, rounded to 32, stored as 3200.
        ptLeftBase = New PatternGeoPoint() With {.GeoPt = BasePosition, .MinAltitude = Math.Round(FacilityMinAlt / 100, 0) * 100, .Name = "PtBase"}
        PatternPoints.Add("PtBase", ptLeftBase)

        BasePosition = Geo.GetLatLonOfRadialDistanceNM(moRunway.Position, AdjustedHeading, 5)
        FacilityElevationFt = moRunway.Elevation + 1800
        FacilityMinAlt = System.Math.Max(CInt(FacilityElevationFt), Geo.GetElevationAt(BasePosition) + 800)
        ptLeftBase = New PatternGeoPoint() With {.GeoPt = BasePosition, .MinAltitude = Math.Round(FacilityMinAlt / 100, 0) * 100, .Name = "PtDME5"}
        PatternPoints.Add("PtDME5", ptLeftBase)

        BasePosition = Geo.GetLatLonOfRadialDistanceNM(moRunway.Position, AdjustedHeading, 2)
        FacilityElevationFt = moRunway.Elevation + 800
        FacilityMinAlt = System.Math.Max(CInt(FacilityElevationFt), Geo.GetElevationAt(BasePosition) + 500)
        ptLeftBase = New PatternGeoPoint() With {.GeoPt = BasePosition, .MinAltitude = Math.Round(FacilityMinAlt / 100, 0) * 100, .Name = "PtPARTurn"}
        PatternPoints.Add("PtPARTurn", ptLeftBase)

        '  Add Runway Threshold Point
        Dim point As New PatternGeoPoint() With {.GeoPt = moRunway.Position, .MinAltitude = moRunway.Elevation, .Name = moRunway.Name}
        PatternPoints.Add("RwyThrsh", point)
    End Sub
    Public ReadOnly Property Runway As Runway
        Get
            Return moRunway
        End Get
    End Property
    Dim moRunway As Runway
    Public ReadOnly Property Airport As Airport
        Get
            Return moAirport
        End Get
    End Property
    Private moAirport As Airport
    ''' <summary>
    ''' Uses the stored heading only when it is positive. A zero or Nothing heading falls back to
    ''' the runway name: one trailing non-digit is removed and the number is multiplied by 10, so
    ''' "27L" gives 270 and "09" gives 90. A name with no leading number fails the implicit
    ''' conversion with InvalidCastException.
    ''' </summary>
    Public Function GetRwyHeading() As Integer
        Dim Heading As Integer
        If moRunway.Heading > 0 Then
            Heading = moRunway.Heading
        Else
            Dim Num As Integer
            If Not IsNumeric(moRunway.Name.Last) Then
                Num = moRunway.Name.Substring(0, moRunway.Name.Length - 1)
            Else
                Num = moRunway.Name
            End If
            Heading = Num * 10
        End If
        Return Heading
    End Function
    Public Function GetRwyAngleDelta(Bearing As Integer) As Integer
        Dim Heading As Integer = GetRwyHeading()
        ' The sign and range of the result come from Geo.GetTurnToCourseDegrees.
        Dim Delta As Integer = Geo.GetTurnToCourseDegrees(Bearing, Heading)
        Return Delta
    End Function
    Public ReadOnly Property PatternPoints As Dictionary(Of String, PatternGeoPoint)
        Get
            Return moPatternPoints
        End Get
    End Property
    Private moPatternPoints As New Dictionary(Of String, PatternGeoPoint)

    Public ReadOnly Property ActiveWaypoints As List(Of FPWpt) = New List(Of FPWpt)
    Public ReadOnly Property PatternLegs As Dictionary(Of String, TERP_Leg) = New Dictionary(Of String, TERP_Leg)
    ''' <summary>
    ''' Checks whether the aircraft is on the pattern side of the runway axis
    ''' (DeterminePatternDirection) and takes a different tree for each case. Both trees read
    ''' PtBase, PtTurntoFinal, PtPerp2Rwy and XwindLine, so only a pattern built by DefinePattern
    ''' can be used here. The chosen point is also stored in PatternEntryPoint.
    ''' </summary>
    Public Function GetVFRPatternEntryPoint(Pos As GeoPoint) As PatternGeoPoint
        Dim AdjDme As Single = Pos(Runway.Position)
        ' RefHdg is Object, so the arithmetic and comparisons below are late-bound.
        Dim RefHdg As Object
        If DeterminePatternDirection(Pos) = PatternDirection Then
            If PatternDirection = "L" Then
                RefHdg = Runway.Heading - 90
                ' Wraps into range for a left pattern: runway heading 030 gives -60, which becomes
                ' 300.
                If RefHdg < 0 Then
                    RefHdg += 360
                End If
            Else
                RefHdg = Runway.Heading + 90
                ' Wraps into range for a right pattern: runway heading 300 gives 390, which
                ' becomes 30. A result of exactly 360 is left as 360.
                If RefHdg > 360 Then
                    RefHdg -= 360
                End If
            End If
            ' Draws a line from the runway midpoint out toward the pattern side, AdjDme + 10 NM
            ' long. The sign of the off-course value from this line splits positions between the
            ' two halves along the runway axis.
            Dim TestPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(Runway.MidPos, RefHdg, AdjDme + 10)
            Dim OnCourse As Double = Geo.GetDistanceOffCourseNM(Runway.MidPos, TestPos, Pos)

            If (OnCourse < 0 AndAlso PatternDirection = "L") _
                   OrElse (OnCourse > 0 AndAlso PatternDirection = "R") Then
                'within right pattern
                Dim BaseOnCourse As Double = Geo.GetDistanceOffCourseNM(PatternPoints("PtBase").GeoPt, PatternPoints("PtTurntoFinal").GeoPt, Pos)
                If (BaseOnCourse > 0 AndAlso PatternDirection = "L") _
                   OrElse (BaseOnCourse < 0 AndAlso PatternDirection = "R") Then
                    'within turn to final
                    Dim Bng As Object = Geo.GetTrueCourseDegrees(Pos, PatternPoints("PtTurntoFinal").GeoPt)
                    ' Compares the turn from the course toward PtTurntoFinal onto the runway
                    ' heading with 55 degrees.
                    If Math.Abs(Geo.TurnToBearingDegrees(CSng(Bng), Runway.Heading)) < 55 Then
                        PatternEntryPoint = PatternPoints("PtTurntoFinal")
                    Else
                        PatternEntryPoint = PatternPoints("PtTurntoFinal")
                    End If
                Else
                    'within base or final
                    PatternEntryPoint = PatternPoints("PtBase")
                End If
            Else
                PatternEntryPoint = PatternPoints("PtPerp2Rwy")
            End If
        Else
            ' The aircraft is on the side away from the pattern, so the perpendicular is drawn
            ' toward the aircraft's own side: "R" uses heading - 90 here and "L" uses heading +
            ' 90.
            If PatternDirection = "R" Then
                RefHdg = Runway.Heading - 90
                If RefHdg < 0 Then
                    RefHdg += 360
                End If
            Else
                RefHdg = Runway.Heading + 90
                If RefHdg > 360 Then
                    RefHdg -= 360
                End If
            End If
            Dim TestPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(Runway.MidPos, RefHdg, AdjDme + 10)
            Dim OnCourse As Double = Geo.GetDistanceOffCourseNM(Runway.MidPos, TestPos, Pos)

            ' Here the sign tests are the reverse of the same-side tree above. Every result except
            ' one joins at XwindLine, the crossing point over the runway midpoint.
            If (OnCourse > 0 AndAlso PatternDirection = "L") _
                   OrElse (OnCourse < 0 AndAlso PatternDirection = "R") Then
                'within right pattern
                Dim BaseOnCourse As Double = Geo.GetDistanceOffCourseNM(PatternPoints("PtBase").GeoPt, PatternPoints("PtTurntoFinal").GeoPt, Pos)
                If (BaseOnCourse > 0 AndAlso PatternDirection = "L") _
                   OrElse (BaseOnCourse < 0 AndAlso PatternDirection = "R") Then
                    'within turn to final
                    Dim Bng As Object = Geo.GetTrueCourseDegrees(Pos, PatternPoints("PtTurntoFinal").GeoPt)
                    ' This tree allows a wider turn of up to 95 degrees before it sends the
                    ' aircraft to XwindLine instead of PtTurntoFinal.
                    If Math.Abs(Geo.TurnToBearingDegrees(CSng(Bng), Runway.Heading)) < 95 Then
                        PatternEntryPoint = PatternPoints("PtTurntoFinal")
                    Else
                        PatternEntryPoint = PatternPoints("XwindLine")
                    End If
                Else
                    'within base or final
                    PatternEntryPoint = PatternPoints("XwindLine")
                End If
            Else
                PatternEntryPoint = PatternPoints("XwindLine")
            End If
        End If
        Return PatternEntryPoint
    End Function
    ''' <summary>
    ''' Draws a line along the runway axis through the midpoint, from a point out along the opposite
    ''' runway's heading to a point out along this runway's heading. A positive off-course value for
    ''' Pos gives "R"; zero or negative gives "L". Both headings are read with .Value and must not
    ''' be Nothing.
    ''' </summary>
    Private Function DeterminePatternDirection(Pos As GeoPoint) As String
        Dim AdjDme As Single = Pos(Runway.Position)
        Dim TestPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(Runway.MidPos, Runway.OppositeRunway.Heading.Value, AdjDme + 10)
        Dim Heading As Single = Runway.Heading.Value
        Dim ActualPos As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(Runway.MidPos, Heading, AdjDme + 10)
        Dim OnCourse As Double = Geo.GetDistanceOffCourseNM(TestPos, ActualPos, Pos)
        Dim Direction As String = "L"
        If OnCourse > 0 Then Direction = "R"
        Return Direction
    End Function
    ''' <summary>
    ''' Only the five named rectangular points can be chosen, ordered by Pt(b.GeoPt). A straight-in
    ''' pattern can only return its PtBase, and an overhead pattern returns Nothing.
    ''' </summary>
    Public Function GetNearestPatternPoint(Pt As GeoPoint) As PatternGeoPoint
        If PatternPoints.Count = 0 Then Return Nothing
        Return PatternPoints.Values.Where(Function(a) {"PtPerp2Rwy", "PtBase", "PtDownwind", "PtDME2", "PtTurntoFinal"}.Contains(a.Name)) _
            .OrderBy(Function(b) Pt(b.GeoPt)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Takes the highest terrain between Pos and the point from Geo.GetMaxElevation. If that
    ''' terrain is above the airport elevation, the minimum is terrain plus gVFRPatternAGL;
    ''' otherwise it is built from the airport elevation with the scaled AGL shown.
    ''' </summary>
    Private Sub SetMinPatternPointAltitude(Pos As GeoPoint, Pt As PatternGeoPoint)
        Dim TerrainElevationFt As Integer = Geo.GetMaxElevation(Pos, Pt.GeoPt, 1, 100, 1)
        If TerrainElevationFt > Airport.ElevationFt Then
            Pt.MinAltitude = CInt(Geo.ConvertAltitudeFt(TerrainElevationFt + gVFRPatternAGL, True))
        Else
            Pt.MinAltitude = CInt(Geo.ConvertAltitude(Airport.Elevation + gVFRPatternAGL / 3.028084, True))
        End If
    End Sub

    Public ReadOnly Property MaxMinimumAltitude As Integer
    ''' <summary>
    ''' Builds the rectangular pattern from the runway midpoint. The downwind point lies
    ''' DownwindDistanceNM out on the perpendicular, base lies DownwindDistance behind it along the
    ''' reciprocal, and the turn-to-final point lies two thirds of the width back toward the
    ''' centreline. PtAbreast is FinalDistanceNM behind the threshold. After altitudes are set, the
    ''' order may be rebuilt to begin with a crossover, and ActiveWaypoints is then built from that
    ''' order.
    ''' </summary>
    Public Sub DefinePattern(DownwindDistanceNM As Single, FinalDistanceNM As Single,
                             PtrnDirection As String, CurPos As GeoPoint, Appr As FINALApproach)
        If Me.Runway Is Nothing Then Exit Sub
        Dim MagVar As Single? = Me.Airport.MagVar

        Dim ptLeftBase As PatternGeoPoint = Nothing

        Dim ptBaseLegPos As GeoPoint = Me.Runway.MidPos
        Dim BaseLegHdg As Single
        Dim DownwindTC As Integer
        Dim BaseTurnTC As Integer

        BaseLegHdg = GetDownwindHeading()
        Dim hdgBase As Single? = BaseLegHdg + MagVar
        ' Wraps a non-positive course: a reciprocal of 0 with MagVar -5 becomes 355.
        If hdgBase <= 0 Then hdgBase += 360
        Dim BaseDistanceNM As Single = DownwindDistanceNM / 3 * 2
        ' With a width and final of 0.6 NM and a 6000 ft runway: Max(0.5, 0.2) + 0.6 + 0.2 = 1.3
        ' NM from downwind to base. BaseDistanceNM is 0.4 NM.
        Dim DownwindDistance As Double = Math.Max(Me.Runway.LengthFt / 6000 / 2, (DownwindDistanceNM / 3)) + FinalDistanceNM + (DownwindDistanceNM / 3)

        If PtrnDirection Is Nothing Then
            PatternDirection = "R"
        Else
            PatternDirection = PtrnDirection
        End If
        ' A non-Nothing Approach makes GetSubsequentPatternPt follow dictionary order instead of
        ' its fixed table of names.
        Approach = Appr
        If PatternDirection.ToUpper() = "R" Then
            BaseLegHdg = GetRightBaseHeading()
            ' For a right pattern the downwind side comes from GetRightBaseHeading: runway 090
            ' with zero MagVar gives a DownwindTC of 0.
            DownwindTC = CInt((BaseLegHdg + MagVar) Mod 360)

            ' PtPerp2Rwy is added only for types "R" and "P", but it is read without a check
            ' further down. DefinePattern therefore needs one of those two types.
            If PatternType = "R" OrElse PatternType = "P" Then
                Dim locDownwind As GeoPoint
                ' Goes 1.5 widths out on the perpendicular, then half a width along the runway
                ' heading. With a width of 0.6 that is 0.9 NM out and 0.3 NM upwind of the
                ' midpoint.
                locDownwind = Geo.GetLatLonOfRadialDistanceNM(ptBaseLegPos, DownwindTC, DownwindDistanceNM * 1.5)
                locDownwind = Geo.GetLatLonOfRadialDistanceNM(locDownwind, Me.Runway.Heading.Value, DownwindDistanceNM * 0.5)
                ptLeftBase = New PatternGeoPoint With {.Name = "PtPerp2Rwy", .GeoPt = locDownwind}
                PatternPoints.Add("PtPerp2Rwy", ptLeftBase)
            End If

            Dim locBase As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(ptBaseLegPos, DownwindTC, DownwindDistanceNM)
            Dim ptDownwind As PatternGeoPoint = New PatternGeoPoint With {.Name = "PtDownwind", .GeoPt = locBase}
            PatternPoints.Add("PtDownwind", ptDownwind)
            locBase = Geo.GetLatLonOfRadialDistanceNM(ptDownwind.GeoPt, hdgBase, DownwindDistance)
            ptLeftBase = New PatternGeoPoint With {.Name = "PtBase", .GeoPt = locBase}
            PatternPoints.Add("PtBase", ptLeftBase)

            BaseLegHdg = GetLeftBaseHeading()
            BaseTurnTC = CInt(BaseLegHdg + MagVar)
            locBase = Geo.GetLatLonOfRadialDistanceNM(ptLeftBase.GeoPt, BaseTurnTC, BaseDistanceNM)
            ptLeftBase = New PatternGeoPoint With {.Name = "PtTurntoFinal", .GeoPt = locBase}
            PatternPoints.Add("PtTurntoFinal", ptLeftBase)
        Else
            BaseLegHdg = GetLeftBaseHeading()
            DownwindTC = CInt((BaseLegHdg + MagVar) Mod 360)
            ' Wraps a zero or negative course: 0 becomes 360.
            If DownwindTC <= 0 Then DownwindTC += 360
            If PatternType = "R" OrElse PatternType = "P" Then
                Dim locDownwind As GeoPoint
                locDownwind = Geo.GetLatLonOfRadialDistanceNM(ptBaseLegPos, DownwindTC, DownwindDistanceNM * 1.5)
                locDownwind = Geo.GetLatLonOfRadialDistanceNM(locDownwind, Me.Runway.Heading.Value, DownwindDistanceNM * 0.5)
                ptLeftBase = New PatternGeoPoint With {.Name = "PtPerp2Rwy", .GeoPt = locDownwind}
                PatternPoints.Add("PtPerp2Rwy", ptLeftBase)
            End If

            Dim locBase As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(ptBaseLegPos, DownwindTC, DownwindDistanceNM)
            Dim ptDownwind As PatternGeoPoint = New PatternGeoPoint With {.Name = "PtDownwind", .GeoPt = locBase}
            PatternPoints.Add("PtDownwind", ptDownwind)

            locBase = Geo.GetLatLonOfRadialDistanceNM(ptDownwind.GeoPt, hdgBase, DownwindDistance)
            ptLeftBase = New PatternGeoPoint With {.Name = "PtBase", .GeoPt = locBase}
            PatternPoints.Add("PtBase", ptLeftBase)

            BaseLegHdg = GetRightBaseHeading()
            BaseTurnTC = CInt(BaseLegHdg + MagVar)
            If BaseTurnTC <= 0 Then BaseTurnTC += 360
            locBase = Geo.GetLatLonOfRadialDistanceNM(ptLeftBase.GeoPt, BaseTurnTC, BaseDistanceNM)
            ptLeftBase = New PatternGeoPoint With {.Name = "PtTurntoFinal", .GeoPt = locBase}
            PatternPoints.Add("PtTurntoFinal", ptLeftBase)
        End If

        '   Add Leg from base to final
        BaseLegHdg = GetDownwindHeading()
        Dim hdgFinal As Single? = BaseLegHdg + MagVar
        Dim locFinal As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(Me.Runway.Position, hdgFinal, FinalDistanceNM)
        Dim ptFinal As PatternGeoPoint = New PatternGeoPoint With {.Name = "PtAbreast", .GeoPt = locFinal}
        PatternPoints.Add("PtAbreast", ptFinal)

        ptFinal = New PatternGeoPoint With {.Name = "RwyThrsh", .GeoPt = Me.Runway.Position}
        PatternPoints.Add("RwyThrsh", ptFinal)

        ' Overwrites the MinAltitude of every point added so far.
        SetMinPatternPointsAltitude(PatternPoints)

        Dim ptUpwind As PatternGeoPoint = PatternPoints("PtPerp2Rwy")
        Dim ptBase As PatternGeoPoint = PatternPoints("PtDownwind")

        ' The crossing point sits over the runway midpoint, 500 ft above PtPerp2Rwy: a pattern
        ' altitude of 1500 gives 2000.
        Dim ptXwind As PatternGeoPoint = New PatternGeoPoint With {.Name = "XwindLine", .GeoPt = Me.Runway.MidPos, .MinAltitude = ptUpwind.MinAltitude + 500}

        Dim ptPerp2runwayGeoPt As GeoPoint = ptUpwind.GeoPt
        Dim ptBaseGeoPt As GeoPoint = ptBase.GeoPt
        Dim BaseTC As Integer = Geo.GetMagneticCourseDegrees(ptPerp2runwayGeoPt, ptBaseGeoPt, Me.Airport.MagVar)

        Dim CurTC As Integer = Geo.GetMagneticCourseDegrees(CurPos, ptPerp2runwayGeoPt, Me.Airport.MagVar)
        ' When CurPos(ptBaseGeoPt) is greater than CurPos at the midpoint, and the course from
        ' CurPos to PtPerp2Rwy differs from the downwind course by more than 100 degrees, the
        ' pattern is rebuilt. The new order starts with XwindLine, then PtPerp2Runway 2.5 widths
        ' out at crossover altitude, then every earlier point in its old order.
        If CurPos(ptBaseGeoPt) > CurPos(ptXwind.GeoPt) Then
            If Math.Abs(Geo.TurnToBearingDegrees(CurTC, BaseTC)) > 100 Then
                Dim D As New Dictionary(Of String, PatternGeoPoint)
                D.Add("XwindLine", ptXwind)
                Dim locDownwind As GeoPoint
                locDownwind = Geo.GetLatLonOfRadialDistanceNM(Me.Runway.MidPos, DownwindTC, DownwindDistanceNM * 2.5)
                ptLeftBase = New PatternGeoPoint With {.Name = "PtPerp2Runway", .GeoPt = locDownwind, .MinAltitude = ptXwind.MinAltitude}
                D.Add("PtPerp2Runway", ptLeftBase)
                For Each pt As PatternGeoPoint In PatternPoints.Values
                    If pt.Name <> "XwindLine" Then D.Add(pt.Name, pt)
                Next
                ' Replaces the backing field, so PatternPoints now returns the rebuilt dictionary,
                ' and its order sets the waypoint sequence below.
                moPatternPoints = D
            End If
        End If

        ' Creates one waypoint per pattern point in dictionary order. Each Track is the magnetic
        ' course from the previous pattern point, and PreviousWaypoint is whatever was added last,
        ' which may be an arc point. MagVar.Value throws if the airport has no MagVar.
        For i As Integer = 0 To PatternPoints.Values.Count - 1
            Dim Pt As PatternGeoPoint = PatternPoints.Values(i)
            Dim FP As New FPWpt(Pt)
            FP.Name = Pt.Name
            FP.Position = Pt.GeoPt
            FP.TargetAltitude = Pt.MinAltitude
            If i > 0 Then
                FP.Track = Geo.GetMagneticCourseDegrees(PatternPoints.Values(i - 1).GeoPt, PatternPoints.Values(i).GeoPt, MagVar.Value)
                FP.PreviousWaypoint = ActiveWaypoints.Last
            End If
            Me.ActiveWaypoints.Add(FP)
            ' After PtPerp2Runway, adds turn-arc waypoints from GetTurnArc. The turn goes the
            ' opposite way to the pattern letter: "L" gives TurnRight.
            If Pt.Name = "PtPerp2Runway" Then
                Dim TurnDir As TurnDirection
                If Me.PatternDirection.ToUpper = "L" Then
                    TurnDir = TurnDirection.TurnRight
                Else
                    TurnDir = TurnDirection.TurnLeft
                End If
                Dim Turn2FinalPoints As List(Of FPWpt) =
                    GetTurnArc(Nothing, DownwindTC, Pt.GeoPt, CInt(Geo.GetTrueCourseDegrees(PatternPoints("PtPerp2Rwy").GeoPt, PatternPoints("PtDownwind").GeoPt)),
                                   TurnDir,
                                   150, MagVar.Value, 3)
                ' The last arc point takes the altitude of the pattern point that follows.
                ' PtPerp2Runway is never the last entry, because the original points come after
                ' it.
                Turn2FinalPoints.Last.TargetAltitude = PatternPoints.Values(i + 1).MinAltitude
                ActiveWaypoints.AddRange(Turn2FinalPoints)
            End If
        Next
        ' Without a rebuild, XwindLine is added only after the waypoints are built, so it is in
        ' PatternPoints but not in ActiveWaypoints.
        If Not PatternPoints.ContainsKey("XwindLine") Then PatternPoints.Add("XwindLine", ptXwind)
    End Sub

    ''' <summary>
    ''' The pattern altitude is the runway's own PatternAltitudeFt when it is nonzero; otherwise it
    ''' is elevation plus gVFRPatternAGL. Either way it is rounded to 100 ft, with halves rounded to
    ''' even. For an elevation of 520 and an AGL of 1000: 15.2 gives 1500. PtAbreast gets elevation
    ''' + 500 rounded (520 gives 1000), and RwyThrsh gets elevation + 30.
    ''' </summary>
    Private Sub SetMinPatternPointsAltitude(ByRef patternpts As Dictionary(Of String, PatternGeoPoint))
        ' Declared without a type, so PatternAltitude is Object and the arithmetic on it is
        ' late-bound.
        Dim PatternAltitude
        If Me.Runway.PatternAltitudeFt = 0 Then
            PatternAltitude = Math.Round((Me.Runway.ElevationFt + gVFRPatternAGL) / 100, 0) * 100
        Else
            PatternAltitude = Math.Round(Me.Runway.PatternAltitudeFt / 100, 0) * 100
        End If
        For Each Pt As PatternGeoPoint In patternpts.Values
            Select Case Pt.Name
                Case "PtAbreast"
                    Pt.MinAltitude = Math.Round((Me.Runway.ElevationFt + 500) / 100, 0) * 100
                Case "RwyThrsh"
                    Pt.MinAltitude = CInt(Me.Runway.ElevationFt + 30)
                Case Else
                    Pt.MinAltitude = CInt(PatternAltitude)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Puts XwindLine 5 NM and PtUpwind 2 NM out from the runway position along the reciprocal plus
    ''' MagVar, and PtAbreast at the midpoint. If reaching XwindLine needs a turn of more than 90
    ''' degrees onto the XwindLine-to-PtUpwind course, PtPerp2Runway is added first, 2 NM to the
    ''' side given by the sign of that turn. Every point gets ConvertedPatternAltitude, and the
    ''' waypoints are plain FPWpt copies with no tracks or links.
    ''' </summary>
    Public Sub DefineOverheadPattern(PtrnDirection As String, CurPos As GeoPoint)
        If Me.Runway Is Nothing Then Exit Sub

        Me.PatternDirection = PtrnDirection
        Dim MagVar As Single? = Me.Runway.Airport.MagVar
        Dim ptXwindLine As PatternGeoPoint = Nothing

        Dim BaseLegHdg As Single = GetDownwindHeading()
        Dim hdgXwindStart As Single? = BaseLegHdg + MagVar
        Dim locUpwindContinuedPoint, locPerp2Runway As GeoPoint
        locUpwindContinuedPoint = Geo.GetLatLonOfRadialDistanceNM(Runway.Position, hdgXwindStart, 5)
        locPerp2Runway = Geo.GetLatLonOfRadialDistanceNM(Runway.Position, hdgXwindStart, 2)
        Dim hdgToXwind As Integer = Geo.GetMagneticCourseDegrees(CurPos, locUpwindContinuedPoint, Airport.MagVar)
        Dim TurnToXwind As Single = Geo.TurnToBearingDegrees(hdgToXwind, Geo.GetMagneticCourseDegrees(locUpwindContinuedPoint, locPerp2Runway, Airport.MagVar))
        ' IIf gives Object: a negative turn is "L", and zero or positive is "R".
        Dim PerpPoint As Object = IIf(TurnToXwind < 0, "L", "R")

        If Math.Abs(TurnToXwind) > 90 Then
            Dim hdgXwindEnd As Integer
            If PerpPoint = "L" Then
                ' Wraps the perpendicular before MagVar is added: runway 060 on the "L" side gives
                ' -30, which becomes 330.
                hdgXwindEnd = CInt(IIf(Runway.Heading - 90 < 0, Runway.Heading - 90 + 360, Runway.Heading - 90) + Airport.MagVar)
            Else
                hdgXwindEnd = CInt(IIf(Runway.Heading + 90 > 360, Runway.Heading + 90 - 360, Runway.Heading + 90) + Airport.MagVar)
            End If
            Dim locXwindEnd As GeoPoint = Geo.GetLatLonOfRadialDistanceNM(locUpwindContinuedPoint, hdgXwindEnd, 2)
            ptXwindLine = New PatternGeoPoint With {.Name = "PtPerp2Runway", .GeoPt = locXwindEnd}
            PatternPoints.Add("PtPerp2Runway", ptXwindLine)
        End If
        Dim pt As New PatternGeoPoint() With {.Name = "XwindLine", .GeoPt = locUpwindContinuedPoint}
        PatternPoints.Add("XwindLine", pt)

        pt = New PatternGeoPoint() With {.Name = "PtUpwind", .GeoPt = locPerp2Runway}
        PatternPoints.Add("PtUpwind", pt)

        pt = New PatternGeoPoint With {.Name = "PtAbreast", .GeoPt = Runway.MidPos}
        PatternPoints.Add("PtAbreast", pt)

        Dim patternalt As Integer = Me.Runway.ConvertedPatternAltitude
        ' Values(i) has no indexer of its own, so each index access enumerates the values again.
        For i As Integer = 0 To PatternPoints.Count - 1
            Me.PatternPoints.Values(i).MinAltitude = patternalt
        Next

        For Each ptrnPt As PatternGeoPoint In PatternPoints.Values
            Dim FPPoint As New FPWpt(ptrnPt)
            ActiveWaypoints.Add(FPPoint)
        Next
    End Sub

    Public Function GetDownwindHeading() As Integer
        ' Returning Nothing from an Integer function gives 0, which callers cannot tell apart from
        ' a heading of 0.
        If Me.Runway Is Nothing Then Return Nothing

        ' Runway 090 gives 270, and runway 270 gives 450 Mod 360 = 90.
        Dim BaseLegHdg As Single = CInt((Runway.Heading + 180) Mod 360)
        Return BaseLegHdg
    End Function
    Public Function GetLeftBaseHeading() As Integer
        If Me.Runway Is Nothing Then Return Nothing

        ' Adding 450 is the same as adding 90 while keeping the value positive before Mod: runway
        ' 090 gives 180, and 300 gives 30.
        Dim BaseLegHdg As Single = CInt((Runway.Heading + 450) Mod 360)
        Return BaseLegHdg
    End Function
    Public Function GetRightBaseHeading() As Integer
        If Me.Runway Is Nothing Then Return Nothing

        ' Adding 270 is the same as subtracting 90 without a negative dividend, since VB's Mod
        ' keeps the dividend's sign: runway 090 gives 0.
        Dim BaseLegHdg As Single = CInt((Runway.Heading + 270) Mod 360)
        Return BaseLegHdg
    End Function
    Public Property NextPatternPt As PatternGeoPoint
    Public Property SubsequentPatternPt As PatternGeoPoint
    Public Property PatternEntryPoint As PatternGeoPoint
    Public ReadOnly Property AltitudeToNextPatternPt(CurPosition As GeoPoint) As Integer
        Get
            ' A Static local in an instance member is kept per instance across calls, and
            ' Int32.MinValue means not yet computed. Once set, it is never computed again, even if
            ' NextPatternPt changes.
            Static PatternEntryPtCrs As Object = Int32.MinValue
            Dim VFRPatternAltitude As Integer
            Dim tmpCrs As Integer
            If NextPatternPt IsNot Nothing Then
                If PatternEntryPtCrs = Int32.MinValue Then
                    If NextPatternPt Is PatternEntryPoint Then
                        tmpCrs = Geo.GetMagneticCourseDegrees(CurPosition, NextPatternPt.GeoPt, Me.Airport.MagVar.Value)
                        Dim Dme As Single = CurPosition(NextPatternPt.GeoPt)
                        ' Highest terrain along the path to the entry point, rounded to 100 ft,
                        ' plus gMinApproachAGL. Terrain of 2340 gives 2300 + the AGL value.
                        PatternEntryPtCrs = Math.Round(Geo.GetMaxElevationAlongPath(CurPosition, tmpCrs, Dme, 1) / 100, 0) * 100 + gMinApproachAGL
                    End If
                End If
                ' Raises the entry point's own MinAltitude, so every later reader of that point
                ' sees the higher value.
                If NextPatternPt Is PatternEntryPoint AndAlso PatternEntryPtCrs > NextPatternPt.MinAltitude Then
                    NextPatternPt.MinAltitude = PatternEntryPtCrs
                End If
                Return NextPatternPt.MinAltitude
            Else
                ' When no next point is set and the Static value is already filled,
                ' VFRPatternAltitude stays 0, and the airport elevation plus AGL normally wins the
                ' Max below.
                If PatternEntryPtCrs = Int32.MinValue Then
                    tmpCrs = Geo.GetMagneticCourseDegrees(CurPosition, Me.Airport.Position, Me.Airport.MagVar.Value)
                    Dim AdjDme As Single = CurPosition(Me.Airport.Position)
                    VFRPatternAltitude = Math.Round(Geo.GetMaxElevationAlongPath(CurPosition, tmpCrs, AdjDme, 1) / 100, 0) * 100
                End If
                ' Airport 500 ft and terrain 2300 with an AGL of 1000 give Max(1500, 3300) = 3300,
                ' which is then passed to GetConvertedAltitude.
                Return GetConvertedAltitude(Math.Max(Me.Airport.ElevationFt + gVFRPatternAGL, VFRPatternAltitude + gVFRPatternAGL))
            End If
        End Get
    End Property
    ''' <summary>
    ''' Sets NextPatternPt on first use, then projects the aircraft forward along its current
    ''' heading for the distance flown during the turn, and returns the magnetic course from that
    ''' projected point. A 90 degree turn at 120 kt takes 30 s, which covers 1 NM.
    ''' </summary>
    Public ReadOnly Property BearingToNextPatternPt(CurPosition As GeoPoint, Heading As Integer, Speed As Integer)
        Get
            If NextPatternPt Is Nothing Then SetNextPatternPt(CurPosition)
            Dim BrgTrue As Integer = Geo.GetMagneticCourseDegrees(CurPosition, NextPatternPt.GeoPt, Me.Airport.MagVar.Value)
            Dim Turn As Single = Geo.TurnToBearingDegrees(Heading, BrgTrue)
            Dim dist As Single = Math.Abs(Turn) / 3 * Speed / 3600 ' 3 degrees per second
            BrgTrue = Geo.GetMagneticCourseDegrees(Geo.GetLatLonOfRadialDistanceNM(CurPosition.Latitude, CurPosition.Longitude, Heading, dist), NextPatternPt.GeoPt, Me.Airport.MagVar.Value)
            Return BrgTrue
        End Get
    End Property

    Public ReadOnly Property BearingNextPatternPtToSubsequent
        '   Returns bearing from PatternNextPoint to the next Pattern Point on the Pattern leg
        Get
            ' Fills SubsequentPatternPt on first use. NextPatternPt must already be set.
            If SubsequentPatternPt Is Nothing Then SetSubsequentPatternPt()
            Dim BrgTrue As Integer = Geo.GetMagneticCourseDegrees(NextPatternPt.GeoPt, SubsequentPatternPt.GeoPt, Me.Airport.MagVar.Value)
            Return BrgTrue
        End Get
    End Property
    Public ReadOnly Property DistanceForNextTurn(Heading As Integer, Speed As Integer) As Single
        Get
            If SubsequentPatternPt IsNot Nothing AndAlso NextPatternPt IsNot Nothing Then
                Dim Brg As Object = Geo.GetMagneticCourseDegrees(NextPatternPt.GeoPt, SubsequentPatternPt.GeoPt, Me.Airport.MagVar.Value)
                ' The turn from the current heading onto the next leg, flown at 3 degrees per
                ' second: 60 degrees at 90 kt is 20 s, or 0.5 NM. The result is 0 when either
                ' point is missing.
                Return Math.Abs(Geo.TurnToBearingDegrees(Heading, CSng(Brg)) / 3 * Speed / 3600) ' 3 degrees per second
            End If
            Return 0
        End Get
    End Property
    Public ReadOnly Property DistanceToNextPatternPt(CurPosition As GeoPoint) As Single
        Get
            If NextPatternPt IsNot Nothing Then Return CurPosition(NextPatternPt.GeoPt)
            ' With no next point this returns Single.MaxValue, so any test of the form "closer
            ' than some distance" stays false.
            Return Single.MaxValue
        End Get
    End Property

    Public Sub SetVFRPatternEntryPoint()
        ' Forces PtPerp2Rwy as the next point and skips the side checks in
        ' GetVFRPatternEntryPoint.
        Me.NextPatternPt = PatternPoints("PtPerp2Rwy")
        SetSubsequentPatternPt()
    End Sub
    ''' <summary>
    ''' Without an Approach, follows a fixed table: PtPerp2Rwy, PtDownwind, PtBase, PtTurntoFinal,
    ''' PtAbreast, RwyThrsh, with PtDME2 joining at PtBase and XwindLine joining at PtDownwind. Any
    ''' other name gives Nothing. With an Approach, it takes the next entry in dictionary order.
    ''' </summary>
    Private Function GetSubsequentPatternPt(PtPtrnPt As PatternGeoPoint) As PatternGeoPoint
        If Me.Approach Is Nothing Then
            Select Case PtPtrnPt.Name
                Case "PtPerp2Rwy"
                    Return PatternPoints("PtDownwind")
                Case "PtDownwind"
                    Return PatternPoints("PtBase")
                Case "PtDME2"
                    Return PatternPoints("PtBase")
                Case "PtAbreast"
                    Return PatternPoints("RwyThrsh")
                Case "PtBase"
                    Return PatternPoints("PtTurntoFinal")
                Case "PtTurntoFinal"
                    Return PatternPoints("PtAbreast")
                Case "XwindLine"
                    Return PatternPoints("PtDownwind")
            End Select
        Else
            Dim PatternPts As List(Of PatternGeoPoint) = PatternPoints.Values.ToList
            ' The last point gives an index past the end and throws ArgumentOutOfRangeException. A
            ' point not in the list gives IndexOf -1, so the first point is returned.
            Return PatternPts(PatternPts.IndexOf(PtPtrnPt) + 1)
        End If
        Return Nothing
    End Function
    Private Sub SetSubsequentPatternPt()
        SubsequentPatternPt = GetSubsequentPatternPt(NextPatternPt)
    End Sub
    ''' <summary>
    ''' The first call chooses the entry point from the position. Later calls move forward by name
    ''' using the same succession as GetSubsequentPatternPt. A name not in the list leaves
    ''' NextPatternPt unchanged, though the subsequent point is still recomputed.
    ''' </summary>
    Public Sub SetNextPatternPt(Pos As GeoPoint)
        If Me.NextPatternPt Is Nothing Then
            Me.NextPatternPt = GetVFRPatternEntryPoint(Pos)
            SetSubsequentPatternPt()
            Exit Sub
        End If
        Select Case Me.NextPatternPt.Name
            Case "PtPerp2Rwy"
                Me.NextPatternPt = Me.PatternPoints("PtDownwind")
            Case "PtDownwind"
                Me.NextPatternPt = Me.PatternPoints("PtBase")
            Case "PtDME2"
                Me.NextPatternPt = Me.PatternPoints("PtBase")
            Case "PtAbreast"
                Me.NextPatternPt = Me.PatternPoints("RwyThrsh")
            Case "PtBase"
                Me.NextPatternPt = Me.PatternPoints("PtTurntoFinal")
            Case "PtTurntoFinal"
                Me.NextPatternPt = Me.PatternPoints("PtAbreast")
            Case "XwindLine"
                ' Copies the crossover altitude onto PtDownwind before moving there, so the
                ' aircraft keeps the higher crossing altitude along the downwind leg.
                PatternPoints("PtDownwind").MinAltitude = Me.NextPatternPt.MinAltitude
                Me.NextPatternPt = Me.PatternPoints("PtDownwind")
        End Select
        SetSubsequentPatternPt()
    End Sub
End Class
