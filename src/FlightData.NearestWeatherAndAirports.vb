' Looks up approaches and transitions by id, and finds airports and weather near a position. Most
' lookups filter the shared Airports collection to those within a range in nautical miles, order
' them by distance, then take the first that passes a test: current weather, an altimeter above
' 20, a transition altitude, or a large or land airport. When the two nearest candidates lie
' within 0.5 of each other, the airport finders prefer the one higher than 10. The chosen airport
' gets Init(True) before it is returned.
Partial Public Class FlightData

    Public Shared Function GetApproach(Approachid As Integer) As FINALApproach

        ' FirstOrDefault yields Nothing when no approach has this id.
        Return (From n In DB_Dyno.FINALApproaches Where n.Id = Approachid).FirstOrDefault

    End Function

    Public Shared Function GetApproachTransition(ApproachTransId As Integer) As APPRTransition

        Return (From n In DB_Dyno.APPRTransitions Where n.Id = ApproachTransId).FirstOrDefault

    End Function

    Public Shared Function GetNearestAltimeter(Pos As GeoPoint) As Single
        Dim w As METAR = GetNearestWeatherWithAltimeter(Pos)

        ' With no station or a zero reading, fall back to the aircraft's own setting, else
        ' standard pressure in the current units (29.92 inHg or 1013 hPa).
        If w Is Nothing OrElse w.Altimeter = 0 Then
            If gAcft IsNot Nothing Then
                Return gAcft.AltimeterSetting
            ElseIf gUnitsOfMeasure = InternationalUnitValue.US Then
                Return 29.92
            Else
                Return 1013
            End If

        End If

        ' US units use the Altimeter field and others use QNH, matching the two fallback values
        ' above.
        If gUnitsOfMeasure = InternationalUnitValue.US Then
            Return w.Altimeter
        Else
            Return w.QNH
        End If

    End Function

    Public Shared Function GetNearestWeather(ByVal Pos As GeoPoint, ByVal RangeNM As Integer) As METAR

        ' DistanceTo is computed once here to filter by range and again below to sort.
        Dim NearestAirports = (From n In Airports Where n.Position.DistanceTo(Pos) <= RangeNM Select n).ToList

        Dim ptr = From n In NearestAirports Order By n.Position.DistanceTo(Pos)

        For Each p In ptr
            Dim w = p.CurrentWeather
            ' Airports without a current report are skipped, so a nearer airport without weather
            ' loses to a farther one with it.
            If w IsNot Nothing Then Return w
        Next

        Return Nothing

    End Function

    Public Shared Function GetNearestWeatherWithAltimeter(ByVal Pos As GeoPoint, Optional ByVal RangeNM As Integer = 100) As METAR

        Dim NearestAirports = (From n In Airports Where n.Position.DistanceTo(Pos) <= RangeNM Select n).ToList

        Dim ptr = From n In NearestAirports Order By n.Position.DistanceTo(Pos)

        For Each p In ptr
            ' Requiring more than 20 rejects missing or zero readings; for example 29.92 passes
            ' and 0 fails.
            If p.CurrentAltimeter > 20 Then Return p.CurrentWeather
        Next

        Return Nothing

    End Function

    Public Shared Function GetNearestAirportWithWeather(ByVal Pos As GeoPoint, RangeNM As Integer) As Airport

        ' The station search is left to XPWeather, and the id it returns is resolved to an
        ' Airport.
        Dim id = XPWeather.GetNearestReportingWxStation(Pos, RangeNM)

        Return GetAirport(id, False, True)

    End Function

    Public Shared Function GetNearestTransitionAltitude(Pos As GeoPoint, RangeNM As Single) As Integer

        Dim NearestAirports = (From n In Airports Where n.Position.DistanceTo(Pos) <= RangeNM Select n).ToList

        NearestAirports = (From n In NearestAirports Order By n.Position.DistanceTo(Pos)).ToList

        If NearestAirports.Count > 0 Then
            Return NearestAirports.First.TransitionAltitude
        End If

        ' 18000 ft is returned when no airport lies within RangeNM.
        Return 18000  ' default

    End Function

    Public Shared Function GetNearestLargeAirport(Position As GeoPoint, MaxRangeNM As Integer) As Airport

        Dim pts = (From n In Airports Where n.Position.DistanceTo(Position) <= MaxRangeNM Select n).ToList

        If pts Is Nothing OrElse pts.Count = 0 Then Return Nothing

        Dim ptc = From n In pts Order By n.Position.DistanceTo(Position)

        ' Only International or Major types count, and Take(2) keeps the two nearest for the
        ' duplicate check below.
        Dim lgap = (From n In ptc Where (n.A_Type = LandminarkTypes.International OrElse n.A_Type = LandminarkTypes.Major) Select n).Take(2)

        Dim n1 As Airport = Nothing

        If lgap.Count > 1 Then
            ' If the two sit within 0.5 of each other, the one with Position.Altitude above 10
            ' wins; if neither qualifies, the result is Nothing.
            If lgap(0).Position.DistanceTo(lgap(1).Position) < 0.5 Then
                n1 = (From n In lgap Where n.Position.Altitude > 10 Select n).FirstOrDefault
            Else
                n1 = lgap(0)
            End If
        Else
            n1 = lgap(0)
        End If

        If n1 IsNot Nothing Then
            n1.Init(True)
            Return n1
        End If

        Return Nothing

    End Function

    Public Shared Function GetNearestAirport(Position As GeoPoint, MaxRangeNM As Integer) As Airport

        Try

            Dim pts = (From n In Airports Where n.Position.DistanceTo(Position) <= MaxRangeNM Select n).ToList

            If pts Is Nothing OrElse pts.Count = 0 Then Return Nothing

            Dim ptc = From n In pts Order By n.Position.DistanceTo(Position)

            Dim lgap = ptc.Take(2)

            Dim n1 As Airport = Nothing

            If lgap.Count > 1 Then
                If lgap(0).Position.DistanceTo(lgap(1).Position) < 0.5 Then
                    n1 = (From n In lgap Where n.Position.Altitude > 10 Select n).FirstOrDefault
                Else
                    n1 = lgap(0)
                End If
            Else
                n1 = lgap(0)
            End If

            ' Unlike the large-airport search, if the altitude test removed both, this falls back
            ' to the nearest.
            If n1 Is Nothing Then
                If lgap.Count > 0 Then n1 = lgap(0)
            End If

            If n1 IsNot Nothing Then
                n1.Init(True)
                Return n1
            Else
                Return Nothing
            End If

        Catch ex As Exception

            ' Any failure during the search is reported as no airport found.
            Return Nothing

        End Try

    End Function

    Public Shared Function GetNearestLandAirport(Position As GeoPoint, MaxRangeNM As Integer) As Airport

        ' Return All Airports close to the postion
        Dim pts As List(Of Airport) = (From n In Airports Where n.Position.DistanceTo(Position) <= MaxRangeNM Select n).ToList

        If pts.Count = 0 Then Return Nothing

        ' Get All Airport that has an Elevation > 10
        Dim l = (From n In pts Where n.ElevationFt > 10)

        If l Is Nothing Then Return Nothing

        ' Sort list of Airport by distance
        Dim lgap = (From n In l Order By n.Position.DistanceTo(Position)).Take(2)

        Dim n1 As Airport = Nothing

        ' With zero candidates n1 stays Nothing, and the check below returns Nothing.
        If lgap.Count = 1 Then
            n1 = lgap(0)
        ElseIf lgap.Count = 2 Then
            If lgap(0).Position.DistanceTo(lgap(1).Position) < 0.5 Then
                ' Every entry in l already has ElevationFt above 10, so this picks the nearer of
                ' the two.
                n1 = (From n In lgap Where n.ElevationFt > 10 Select n).FirstOrDefault
            Else
                n1 = lgap(0)
            End If

        End If

        If n1 Is Nothing Then Return Nothing

        ' The airport is initialized only after it is chosen, so Init runs for at most one airport
        ' per call.
        n1.Init(True)

        Return n1

    End Function

End Class
