Partial Public Class FltPlan
    ''' <summary>
    ''' Holds the direction of the most recent GetAirway search, which may not have succeeded.
    ''' </summary>
    Private CurrentDirection As AirwaySegmentDirection

    ''' <summary>
    ''' Returns the ordered chain of segments on Airway from FromNavFix to ToNavFix. It tries the
    ''' stored order first and then the reverse, and returns an empty list if neither reaches
    ''' ToNavFix. It also removes FromNavFix from Route and sets CurrentDirection.
    ''' </summary>
    Public Function GetAirway(FromNavFix As NavFix, ToNavFix As NavFix, Airway As Airway) As List(Of AirwaySegment)
        Dim CurrentWpts As List(Of AirwaySegment)
        'This algorithm we can implement only one-way. So first, we try moving "up" through the list of airway segments
        'If that does not reach the destination fix, we try the other direction.

        If FromNavFix Is Nothing Then Return CurrentWpts
        If ToNavFix Is Nothing Then Return CurrentWpts

        If Airway Is Nothing Then Return CurrentWpts

        '2. find the airway segments for that airway
        Dim ApplicableAirwaySegments As List(Of AirwaySegment)

        'make sure we remove the first waypoint in the sequence, since we are part of that and most probably will make up part of the final sequence

        Dim CurrentLeg As FPWpt = Me.Route.Find(Function(c) c.Identifier = FromNavFix.Identifier)
        If CurrentLeg IsNot Nothing Then
            Dim CurrentPoint As Integer = Me.Route.IndexOf(CurrentLeg)
            If CurrentPoint > -1 Then
                If CurrentPoint + 1 < Me.Route.Count Then
                    Dim NextLeg As FPWpt = Me.Route(CurrentPoint + 1)
                    ' The removed fix's track distance is folded into the following leg, so the
                    ' route's total distance is unchanged. For example, legs of 40 and 25 become one
                    ' leg of 65.
                    NextLeg.TrackDistance = NextLeg.TrackDistance + Route(CurrentPoint).TrackDistance
                End If
                Me.Route.Remove(CurrentLeg)
            End If
        End If

        '3. look for the airway segments that start at this fix

        CurrentWpts = New List(Of AirwaySegment)

        '4. Determine which fix point in the current selection is in fact the "From" fix in the segment
        ApplicableAirwaySegments = (From c In Airway.AirwaySegments
                                    Where c.NavFix1.Identifier = FromNavFix.Identifier
                                    Select c).ToList

        ' AddAirway reads CurrentDirection after this call returns to decide the fix order of each
        ' new waypoint, so it must be set before each search pass.
        CurrentDirection = AirwaySegmentDirection.Forward

        '5. Now we have the list of airway segments, let's choose the best one
        'to progress with. 
        For Each ThisAirwaySegment In ApplicableAirwaySegments
            ' Each candidate starting segment begins a fresh chain, so a failed attempt leaves
            ' nothing behind.
            CurrentWpts.Clear()
            CurrentWpts.Add(ThisAirwaySegment)

            If ThisAirwaySegment.Fix2Identifier = ToNavFix.Identifier Then
            Else
                ' Only the first segment starting at the previous end fix is followed, so a branch
                ' at a fix is never explored. The walk ends when no segment continues or ToNavFix
                ' is reached.
                Dim CurrentIDFrom As AirwaySegment = (From c In Airway.AirwaySegments
                                                      Where c.NavFix1.Identifier = CurrentWpts.Last.Fix2Identifier
                                                      Select c).FirstOrDefault

                While CurrentIDFrom IsNot Nothing
                    If CurrentIDFrom IsNot Nothing Then
                        If CurrentIDFrom.Fix2Identifier = ToNavFix.Identifier Then
                            CurrentWpts.Add(CurrentIDFrom)
                            Exit While
                        Else
                            If CurrentIDFrom IsNot Nothing Then
                                CurrentWpts.Add(CurrentIDFrom)
                                CurrentIDFrom = (From c In Airway.AirwaySegments
                                                 Where c.NavFix1.Identifier = CurrentWpts.Last.Fix2Identifier
                                                 Select c).FirstOrDefault
                            End If
                        End If
                    End If
                End While
            End If

            ' The chain reached ToNavFix, so the remaining candidate segments are not tried.
            If CurrentWpts.Last.Fix2Identifier = ToNavFix.Identifier Then
                Exit For
            End If
        Next

        ' An empty list here means no segment starts at FromNavFix. The Count test keeps Last from
        ' being called on it.
        If CurrentWpts.Count = 0 OrElse CurrentWpts.Last.Fix2Identifier <> ToNavFix.Identifier Then
            'here, we need to clear and re-assess. We will try again, going back down this time vs. up.
            CurrentDirection = AirwaySegmentDirection.Backward
            ApplicableAirwaySegments = (From c In Airway.AirwaySegments
                                        Where c.Fix2Identifier = FromNavFix.Identifier
                                        Select c).ToList

            For Each ThisAirwaySegment In ApplicableAirwaySegments
                CurrentWpts.Clear()
                CurrentWpts.Add(ThisAirwaySegment)

                If ThisAirwaySegment.Fix1Identifier = ToNavFix.Identifier Then
                Else
                    Dim CurrentIDFrom As AirwaySegment = (From c In Airway.AirwaySegments
                                                          Where c.NavFix2.Identifier = CurrentWpts.Last.Fix1Identifier
                                                          Select c).FirstOrDefault

                    While CurrentIDFrom IsNot Nothing
                        If CurrentIDFrom IsNot Nothing Then
                            If CurrentIDFrom.Fix1Identifier = ToNavFix.Identifier Then
                                CurrentWpts.Add(CurrentIDFrom)
                                Exit While
                            End If
                        End If
                        If CurrentIDFrom IsNot Nothing Then
                            CurrentWpts.Add(CurrentIDFrom)
                            CurrentIDFrom = (From c In Airway.AirwaySegments
                                             Where c.NavFix2.Identifier = CurrentWpts.Last.Fix1Identifier
                                             Select c).FirstOrDefault
                        End If
                    End While
                End If

                If CurrentWpts.Last.Fix1Identifier = ToNavFix.Identifier Then
                    Exit For
                End If
            Next

            ' Neither direction reached ToNavFix, so an empty list is returned and
            ' CurrentDirection is left as Backward.
            If CurrentWpts.Count = 0 OrElse CurrentWpts.Last.Fix1Identifier <> ToNavFix.Identifier Then
                CurrentWpts.Clear()
            End If
        End If
        Return CurrentWpts
    End Function

    Public Sub AddAirway(FromNavFix As NavFix, ToNavFix As NavFix, Airway As Airway)

        '2. find the airway segments for that airway
        Dim CurrentAirwaySegments As List(Of AirwaySegment)
        If Airway.AirwaySegments.Any(Function(g) g.NavFix1.Identifier = FromNavFix.Identifier) Then
            CurrentAirwaySegments = GetAirway(FromNavFix, ToNavFix, Airway)
        Else
            If Airway.AirwaySegments.First.Type = AirwayType.Both Then
                CurrentAirwaySegments = GetHiAirway(FromNavFix, ToNavFix, Airway)
            ElseIf Airway.AirwaySegments.First.Type = AirwayType.Low Then
                CurrentAirwaySegments = GetLoAirway(FromNavFix, ToNavFix, Airway)
            Else
                If CruiseAltitude > 0 Then
                    ' Adding 1 makes exactly 18000 ft count as low. 18001 ft and above uses the
                    ' high airway.
                    If CruiseAltitude < 18000 + 1 Then
                        CurrentAirwaySegments = GetLoAirway(FromNavFix, ToNavFix, Airway)
                    Else
                        CurrentAirwaySegments = GetHiAirway(FromNavFix, ToNavFix, Airway)
                    End If
                Else
                    ' With no cruise altitude set, the direction-trying search is used instead of
                    ' choosing by level.
                    CurrentAirwaySegments = GetAirway(FromNavFix, ToNavFix, Airway)
                End If
            End If
        End If
        '4. If we don't find it, try again using the other method of determining
        'which fix is in fact the "from" fix in the segment
        If CurrentAirwaySegments.Count = 0 Then
            If Airway.AirwaySegments.Any(Function(c) c.NavFix1.Identifier = FromNavFix.Identifier) Then
                CurrentAirwaySegments = GetAirway(FromNavFix, ToNavFix, Airway)
            End If
        End If

        '3. insert the airway segments into the Route

        If CurrentAirwaySegments.Count > 0 Then
            Dim NewWaypoints As New List(Of FPWpt)
            ' If CurrentDirection is Explicit and the chain ends match neither orientation,
            ' NewWaypoints stays empty.
            If CurrentDirection = AirwaySegmentDirection.Forward OrElse
                (CurrentDirection = AirwaySegmentDirection.Explicit AndAlso
                    CurrentAirwaySegments.First.NavFix1.Identifier = FromNavFix.Identifier AndAlso
                    CurrentAirwaySegments.Last.NavFix2.Identifier = ToNavFix.Identifier) Then
                NewWaypoints.Add(New FPWpt(CurrentAirwaySegments.First.NavFix1, CurrentAirwaySegments.First.NavFix2, Airway, Me.CurrentDirection))
                For Each segment In CurrentAirwaySegments.Skip(1)
                    NewWaypoints.Add(New FPWpt(segment.NavFix1, segment.NavFix2, Airway, Me.CurrentDirection))
                Next
            ElseIf CurrentDirection = AirwaySegmentDirection.Backward OrElse
               (CurrentDirection = AirwaySegmentDirection.Explicit AndAlso
                   CurrentAirwaySegments.First.NavFix2.Identifier = FromNavFix.Identifier AndAlso
                   CurrentAirwaySegments.Last.NavFix1.Identifier = ToNavFix.Identifier) Then

                ' Backward chains were found by walking against the stored segment order. Swapping
                ' NavFix2 and NavFix1 makes the waypoints run from FromNavFix toward ToNavFix.
                NewWaypoints.Add(New FPWpt(CurrentAirwaySegments.First.NavFix2, CurrentAirwaySegments.First.NavFix1, Airway, Me.CurrentDirection))
                For Each segment In CurrentAirwaySegments.Skip(1)
                    NewWaypoints.Add(New FPWpt(segment.NavFix2, segment.NavFix1, Airway, Me.CurrentDirection))
                Next
            End If

            'insert the route
            Dim insertionpoint As Integer = Me.ActiveRouteWpts.FindIndex(Function(c) c.Identifier = FromNavFix.Identifier) + 1
            ' FindIndex returns -1 when FromNavFix is not in the route, which makes the insertion
            ' point 0, the start of the route.
            Dim InsertedCount As Integer = InsertAirwayWaypoints(NewWaypoints, insertionpoint)
        End If
    End Sub

    ''' <summary>
    ''' Removes the enroute waypoints from the first FromNavFix through the first ToNavFix, then
    ''' rebuilds the route. Does nothing if either fix is Nothing or is not found among the enroute
    ''' waypoints.
    ''' </summary>
    Public Sub RemoveAirway(FromNavFix As NavFix, ToNavFix As NavFix)
        'find the waypoint immediately preceding the one requested for removal
        'then remove everything from there *to* the first waypoint in the route with that name
        'then rebuild the route

        If FromNavFix IsNot Nothing Then
            If ToNavFix IsNot Nothing Then
                '1. Find a match in the current route
                Dim matchingRouteWpt As FPWpt = (From c In Me.ActiveRouteWpts
                                                 Where c.Identifier = FromNavFix.Identifier AndAlso c.Segment = HiLoSegment.Enroute
                                                 Select c).FirstOrDefault
                Dim destmatchingRouteWpt As FPWpt = (From c In Me.ActiveRouteWpts
                                                     Where c.Identifier = ToNavFix.Identifier AndAlso c.Segment = HiLoSegment.Enroute
                                                     Select c).FirstOrDefault

                '2. Check to see if there's something at that point. If not, exit sub.
                If matchingRouteWpt IsNot Nothing AndAlso destmatchingRouteWpt IsNot Nothing Then

                    '3. Remove all the waypoints from the start where we located the fix (if possible - it may not reside in the departure procedure), 
                    '   removing all the way to the next occurence of ToNavFix
                    Dim fromindex As Integer = Me.ActiveRouteWpts.IndexOf(matchingRouteWpt)
                    Dim toindex As Integer = Me.ActiveRouteWpts.IndexOf(destmatchingRouteWpt)
                    ' The range includes both fixes, so fromindex 3 and toindex 6 remove four
                    ' waypoints. ToNavFix must come after FromNavFix, otherwise the count is
                    ' negative and RemoveRange throws.
                    Me.ActiveRouteWpts.RemoveRange(fromindex, toindex - fromindex + 1)

                    'set the last waypoint to a DCT leg
                    destmatchingRouteWpt.Via = ViaType.Direct

                    '4. Now do a complete rebuild of the waypoints following that index it, removing as necessary any airway
                    BuildFPRoute(False)
                End If
            End If
        End If
    End Sub

    Public Sub RemoveApproach(ApprToRemove As FINALApproach)
        'also remove the APch Plan
        Me.ActiveApproachPlan = Nothing

    End Sub

End Class
