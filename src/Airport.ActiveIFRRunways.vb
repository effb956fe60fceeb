' Chooses the runways used for IFR arrivals and departures at this airport, and lazily caches some
' per-airport values. GetTakeoffRunways narrows the takeoff runways through a chain of fallbacks:
' forced user runway, then length and width, then length alone, then width alone, then any runway
' with a parallel group. When a fallback has to accept runways outside the requirements, it sets
' the global flags gAcftMaxTailwindExceeded, gAcftMaxCrosswindExceeded and gMinRunwayLengthFailed.
' The public arrival and departure queries first call SetActiveRunways so that each runway's
' ActiveRunway flag is current, then read those flags and return the results sorted by Number.
Partial Public Class Airport

    Private _UpperWindRunways As List(Of Runway)
    ''' <summary>
    ''' Aircraft crosswind and tailwind limits recorded at the last arrival query, copied from
    ''' gAcftMaxCrosswind and gAcftMaxTailwind.
    ''' </summary>
    Private _LastAcftMaxCrosswind As Integer
    Private _LastAcftMaxTailwind As Integer
    ''' <summary>
    ''' Cached ILS count; ILSCount recounts only while this is below zero.
    ''' </summary>
    Private _ILSCount As Integer
    Private _LongestRunwaySurfaceType As SurfaceType
    ''' <summary>
    ''' Set on the first read of LongestRunwaySurfaceType so the lookup runs only once.
    ''' </summary>
    Private _LongestRunwaySurfaceTypeRead As Boolean

    Private Function GetTakeoffRunways(rwyRequiredLength As Integer, rwyRequiredWidth As Integer) As List(Of Runway)

        If Me.TakeoffRunways.Count = 0 Then
            Return New List(Of Runway)
        End If

        ' Clears the two exceeded flags so that they reflect only the fallback taken in this call.
        gAcftMaxCrosswindExceeded = False
        gAcftMaxTailwindExceeded = False

        ' Sorts longest runway first and drops null entries, so a later First picks the longest
        ' remaining runway unless it is re-sorted.
        Dim RunwaysCompliant = From r In Me.TakeoffRunways Order By r.Length_m Descending Where r IsNot Nothing
                               Select r

        If RunwaysCompliant.Count = 0 Then
            Return New List(Of Runway)
        End If

        Dim rwOfFirst As List(Of Runway)

        ' A forced user departure runway skips every length and width check and returns that
        ' runway's parallel group.
        If gForceDepRwy AndAlso UserSelectedDepRwy IsNot Nothing Then
            rwOfFirst = Me.GetParallelTakeoffRunways(UserSelectedDepRwy)
            Return rwOfFirst
        End If

        ' Length must exceed the requirement strictly, but width only needs to match it. With 2500
        ' required, a 2500 m runway fails here and is accepted by the length-only query below.
        rwOfFirst = (From r In RunwaysCompliant
                     Where (r.Length_m > rwyRequiredLength) AndAlso (r.RunwayWidth >= rwyRequiredWidth) AndAlso (r IsNot Nothing)
                     Select r Distinct).ToList()

        If rwOfFirst.Count > 0 Then
            Return rwOfFirst
        End If

        Dim ParallelRunwaysOfFirst As List(Of Runway)

        ' Length alone decides here, so runways narrower than required are accepted.
        ParallelRunwaysOfFirst = (From r In RunwaysCompliant Where (r.Length_m >= rwyRequiredLength) Select r Order By r.Number).ToList()

        If ParallelRunwaysOfFirst.Count = 0 Then

            ' The second Order By re-sorts by Number, and since the sort is stable, heading
            ' closeness to the aircraft's magnetic heading (0 with no aircraft) only breaks ties
            ' within a number.
            ParallelRunwaysOfFirst = (From r In RunwaysCompliant Where r.Length_m >= rwyRequiredLength Order By Math.Abs(r.Heading.GetValueOrDefault - If(gAcft Is Nothing, 0, gAcft.MagHeading)) Order By r.Number Distinct).ToList()

        End If

        If ParallelRunwaysOfFirst.Count = 0 Then

            ParallelRunwaysOfFirst = (From r In RunwaysCompliant Where r.Length_m >= rwyRequiredLength Order By Math.Abs(r.Heading.GetValueOrDefault - If(gAcft Is Nothing, 0, gAcft.MagHeading)) Order By r.Number Distinct).ToList()

        End If

        ' other direction on same runway is better than no direction at all. If no direction at all (length of runway too short), try other positions on runway
        If ParallelRunwaysOfFirst.Count > 0 Then
            Dim rwOfFirstDepRunway As Runway = ParallelRunwaysOfFirst.First

            ' Expands the lowest-numbered acceptable runway into its parallel set, with duplicates
            ' removed.
            Return GetParallelRunways(ParallelRunwaysOfFirst, rwOfFirstDepRunway).Distinct().ToList()
        Else
            Dim RunwaysCompliant2 As New List(Of Runway)

            ' No runway is long enough, so width alone decides, closest heading first.
            ParallelRunwaysOfFirst = (From r In RunwaysCompliant Where r.RunwayWidth >= rwyRequiredWidth Order By Math.Abs(r.Heading.GetValueOrDefault - If(gAcft Is Nothing, 0, gAcft.MagHeading))).ToList()

            If ParallelRunwaysOfFirst.Count = 0 Then

                ParallelRunwaysOfFirst = (From r In RunwaysCompliant Where r.RunwayWidth >= rwyRequiredWidth Order By Math.Abs(r.Heading.GetValueOrDefault - If(gAcft Is Nothing, 0, gAcft.MagHeading))).ToList()

            End If

            If ParallelRunwaysOfFirst.Count > 0 Then
                ' Only the single best-aligned runway is returned in this case.
                RunwaysCompliant2.Add(ParallelRunwaysOfFirst.First)
                Return RunwaysCompliant2
            Else
                Dim thisRw As Runway

                ' Ends up ordered by Number, with the longest runway first within each number
                ' because the sort is stable.
                Dim compliantRunways = (From r In RunwaysCompliant
                                        Order By r.Length_m Descending
                                        Order By r.Number
                                        Select r).ToList

                For Each thisRw In compliantRunways

                    ' Returns the first runway whose parallel group has more than one member,
                    ' flagging any limits its members fail.
                    Dim tmp = GetParallelTakeoffRunways(thisRw)

                    If tmp.Count > 1 Then

                        ' Any runway whose heading is neither that of thisRw nor its reciprocal sets
                        ' the tailwind flag, e.g. 090 pairs only with 090 and 270.
                        If tmp.Any(Function(r) r.Heading <> thisRw.Heading AndAlso r.Heading <> (thisRw.Heading + 180) Mod 360) Then
                            gAcftMaxTailwindExceeded = True
                        End If
                        ' A width below the requirement is reported through the crosswind flag.
                        If tmp.Any(Function(r) r.RunwayWidth < rwyRequiredWidth) Then
                            gAcftMaxCrosswindExceeded = True
                        End If
                        If tmp.Any(Function(r) r.Length_m < rwyRequiredLength) Then
                            gMinRunwayLengthFailed = True
                        End If
                        Return tmp
                    End If
                Next

                ' RunwaysCompliant was checked to be non-empty, so First cannot fail. This
                ' runway's group is returned even if it has one member.
                Dim rw = compliantRunways.First
                Dim temp = GetParallelTakeoffRunways(rw)

                If temp.Any(Function(r) r.Heading <> rw.Heading AndAlso r.Heading <> (rw.Heading + 180) Mod 360) Then
                    gAcftMaxTailwindExceeded = True
                End If
                If temp.Any(Function(r) r.RunwayWidth < rwyRequiredWidth) Then
                    gAcftMaxCrosswindExceeded = True
                End If
                If temp.Any(Function(r) r.Length_m < rwyRequiredLength) Then
                    gMinRunwayLengthFailed = True
                End If
                Return temp
            End If

        End If

    End Function

    ''' <summary>
    ''' Get Runway for landing and Takeoff in ground and metar winds
    ''' </summary>
    ''' <param name="WindSpeedKts">Wind speed</param>
    ''' <param name="windDirection">Wind direction</param>
    ''' <returns>List of considered arrival runways</returns>
    Public Function GetActiveIFRArrivalRunways(WindSpeedKts As Integer, windDirection As Integer) As List(Of Runway)

        ' Returns the empty LandingRunways list itself rather than a new list.
        If Me.LandingRunways.Count = 0 Then
            Return LandingRunways
        End If

        If _LastAcftMaxCrosswind <> gAcftMaxCrosswind OrElse _LastAcftMaxTailwind <> gAcftMaxTailwind Then
            _LastAcftMaxCrosswind = gAcftMaxCrosswind
            _LastAcftMaxTailwind = gAcftMaxTailwind
        End If

        ' Updates the ActiveRunway flags for landing. The reads below depend on this call coming
        ' first.
        SetActiveRunways(True)

        Dim retValue As List(Of Runway)

        If mLandingRunways.Count > 0 Then
            ' Each active runway is replaced by its RunwayDivergentOrParallel value.
            retValue = (From r In mLandingRunways Where r.ActiveRunway Select r.RunwayDivergentOrParallel).ToList()

            If retValue.Count > 0 Then
                Return (From r In retValue Order By r.Number).ToList()
            End If
        End If

        ' Fallback used when no mapped runway is active.
        retValue = (From Rw In Me.LandingRunways Where Rw.ActiveRunway Order By Rw.Number).ToList

        Return retValue

    End Function

    ''' <summary>
    ''' Get Runways for takeoff and departure in upper winds
    ''' </summary>
    ''' <param name="WindSpeedKts">Wind speed</param>
    ''' <param name="windDirection">Wind direction</param>
    ''' <returns>List of considered departure runways</returns>
    Public Function GetActiveIFRDepartureRunways(WindSpeedKts As Integer, windDirection As Integer) As List(Of Runway)

        ' The guard checks LandingRunways, not DepartureRunways, and returns that empty list.
        If Me.LandingRunways.Count = 0 Then
            Return LandingRunways
        End If

        ' Updates the ActiveRunway flags for takeoff before mTakeoffRunways is filtered.
        SetActiveRunways(False)

        If Me.DepartureRunways.Count > 0 Then
            Dim list = (From r In mTakeoffRunways Where r.ActiveRunway Select r.RunwayDivergentOrParallel).ToList()

            If list.Count > 0 Then
                Return (From r In list Order By r.Number).ToList()
            Else
                ' When no takeoff runway is active, every departure runway is returned unfiltered.
                Return Me.DepartureRunways
            End If
        Else
            Return New List(Of Runway)
        End If

    End Function

    Public ReadOnly Property ILSCount() As Integer
        Get
            If Me._ILSCount < 0 Then
                ' Counts the ILS entries in FlightData whose ICAOCode equals this airport's code.
                Me._ILSCount = (From ILS In FlightData.ILSs Where ILS.ICAOCode = Me.ICAOCode Select ILS).Count()
            End If
            Return Me._ILSCount
        End Get
    End Property

    Public ReadOnly Property LongestRunwaySurfaceType() As SurfaceType
        Get

            If Not _LongestRunwaySurfaceTypeRead Then
                ' Set before the lookup, so if there is no longest runway the default value stays
                ' cached and is not retried.
                _LongestRunwaySurfaceTypeRead = True
                If Me.LongestRunway IsNot Nothing Then
                    If Not LongestRunway.SurfaceType.HasValue Then
                        ' A longest runway with no recorded surface is treated as Concrete.
                        _LongestRunwaySurfaceType = SurfaceType.Concrete
                    Else
                        _LongestRunwaySurfaceType = Me.LongestRunway.SurfaceType.Value
                    End If
                End If
            End If
            Return Me._LongestRunwaySurfaceType
        End Get
    End Property

End Class
