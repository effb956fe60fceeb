' Finds the chain of airway segments that links two fixes along one airway, trying the forward
' orientation (Fix1 to Fix2) first and the backward orientation after that. Before searching, each
' method removes the route waypoint that matches the starting fix. Each method records the
' orientation it last tried in CurrentDirection. The high and low versions share the same steps.
' They differ only in whether segments are sorted before the search, which decides the pick when
' more than one segment continues from the same fix.
Option Explicit On
Option Infer Off


Partial Public Class FltPlan
    ''' <summary>
    ''' Returns Nothing if any argument is Nothing. Otherwise it returns a list of segments in
    ''' travel order, or an empty list when neither orientation reaches ToNavFix. The list and
    ''' CurrentDirection are the two results that callers read.
    ''' </summary>
    Public Function GetHiAirway(ByVal FromNavFix As NavFix, ByVal ToNavFix As NavFix, ByVal Airway As Airway) As List(Of AirwaySegment)
        If (FromNavFix Is Nothing OrElse ToNavFix Is Nothing OrElse Airway Is Nothing) Then Return Nothing
        Dim vObjects As List(Of FPWpt) = Me.Route
        Dim vIndex As Integer
        Dim vWpt As FPWpt
        ' Find returns the first route waypoint that compares equal to FromNavFix. For example,
        ' with route A(0), B(40), C(25) and B matching, C's TrackDistance becomes 65 and B is
        ' removed.
        Dim vFoundNavFix As FPWpt = vObjects.Find(Function(Item) Item = FromNavFix)
        If (vFoundNavFix IsNot Nothing) Then
            vIndex = Me.Route.IndexOf(vFoundNavFix)
            If (vIndex > -1) Then
                ' When the removed waypoint has a following waypoint, that waypoint takes over its
                ' track distance.
                If (vIndex < Me.Route.Count - 1) Then
                    vWpt = Me.Route(vIndex + 1)
                    vWpt.TrackDistance += Me.Route(vIndex).TrackDistance ' We add the milage between the remove fix to the point after it so the total milage stays correct
                End If
                ' The route is changed before the airway is searched, so the waypoint stays
                ' removed even when no segment path is found.
                Me.Route.Remove(vFoundNavFix)
            End If
        End If

        Dim vList As New List(Of AirwaySegment)
        ' The segments are sorted by the text of Direction, so among segments that continue from
        ' the same fix, FirstOrDefault below picks the one whose Direction sorts first.
        Dim vSegments As List(Of AirwaySegment) = Airway.AirwaySegments.OrderBy(Function(Item) Item.Direction.ToString).Where(Function(Item) Item IsNot Nothing).Select(Function(Segment) Segment).ToList
        ' Start candidates include segments that have FromNavFix at either end, and they are tried
        ' in list order.
        Dim vStartSegments As List(Of AirwaySegment) = vSegments.Where(Function(Item) Item.Fix1Identifier = FromNavFix.Identifier OrElse Item.Fix2Identifier = FromNavFix.Identifier).Select(Function(Segment) Segment).ToList
        Me.CurrentDirection = AirwaySegmentDirection.Forward
        For Each vObj As AirwaySegment In vStartSegments
            vList.Clear()
            vList.Add(vObj)
            ' We start at the fromNavfix - we know we can go in that direction
            If vObj.Fix2Identifier <> ToNavFix.Identifier Then
                ' The walk never branches or backtracks; it follows only the first segment whose
                ' Fix1 matches the current end. With A→B, B→C, C→D and a trip from A to D, it adds
                ' B→C and then C→D, where Fix2 matches and the walk stops.
                Dim vNext As AirwaySegment = vSegments.Where(Function(Item) Item.Fix1Identifier = vList.Last.Fix2Identifier).Select(Function(Segment) Segment).FirstOrDefault
                While (vNext IsNot Nothing)
                    If (vNext IsNot Nothing) AndAlso (vNext.Fix2Identifier = ToNavFix.Identifier) Then
                        vList.Add(vNext)
                        Exit While
                    End If
                    If (vNext IsNot Nothing) Then
                        vList.Add(vNext)
                        vNext = vSegments.Where(Function(Item) Item.Fix1Identifier = vList.Last.Fix2Identifier).Select(Function(Segment) Segment).FirstOrDefault
                    End If
                End While
            End If
            ' A chain that stops short is thrown away by the Clear at the top of the next pass, so
            ' only the last candidate's chain survives a failed search.
            If (vList.Last.Fix2Identifier = ToNavFix.Identifier) Then Exit For
        Next

        ' We have now added all airways segments from the fromNavFix, moving along the airway, until we reach the toNavFix. IF we have not yet reached the toNavFix, we choose 
        ' the other direction and add all airway segments in that direction
        If (vList.Count = 0 OrElse vList.Last.Fix2Identifier <> ToNavFix.Identifier) Then
            ' The backward pass links each segment's Fix1 to the next segment's Fix2. For a trip
            ' from D to A over A→B, B→C, C→D, the forward pass stalls at C→D, and this pass
            ' returns C→D, B→C, A→B.
            Me.CurrentDirection = AirwaySegmentDirection.Backward
            vStartSegments = vSegments.Where(Function(Item) Item.Fix2Identifier = FromNavFix.Identifier).Select(Function(Segment) Segment).ToList
            For Each vObj As AirwaySegment In vStartSegments
                vList.Clear()
                vList.Add(vObj)
                If (vObj.Fix1Identifier <> ToNavFix.Identifier) Then
                    Dim vNext As AirwaySegment = vSegments.Where(Function(Item) Item.Fix2Identifier = vList.Last.Fix1Identifier).Select(Function(Segment) Segment).FirstOrDefault
                    While (vNext IsNot Nothing)
                        If (vNext IsNot Nothing) AndAlso (vNext.Fix1Identifier = ToNavFix.Identifier) Then
                            vList.Add(vNext)
                            Exit While
                        End If
                        If (vNext IsNot Nothing) Then
                            vList.Add(vNext)
                            vNext = vSegments.Where(Function(Item) Item.Fix2Identifier = vList.Last.Fix1Identifier).Select(Function(Segment) Segment).FirstOrDefault
                        End If
                    End While
                End If
                If (vList.Last.Fix1Identifier = ToNavFix.Identifier) Then Exit For
            Next
            ' A partial backward chain is cleared so that callers get either a complete path or an
            ' empty list, never a path that stops short. CurrentDirection is left as Backward even
            ' in that case.
            If (vList.Count > 0) AndAlso (vList.Last.Fix1Identifier <> ToNavFix.Identifier) Then vList.Clear()
        End If

        ' When the forward pass succeeds, CurrentDirection stays Forward. The Backward value is
        ' set only once the fallback pass starts.
        Return vList
    End Function
    ''' <summary>
    ''' Follows the same steps and return rules as GetHiAirway, including the route change and the
    ''' setting of CurrentDirection. The only difference is that the segment list is not sorted.
    ''' </summary>
    Public Function GetLoAirway(ByVal FromNavFix As NavFix, ByVal ToNavFix As NavFix, ByVal Airway As Airway) As List(Of AirwaySegment)
        If (FromNavFix Is Nothing OrElse ToNavFix Is Nothing OrElse Airway Is Nothing) Then Return Nothing
        Dim vObjects As List(Of FPWpt) = Me.Route
        Dim vIndex As Integer
        Dim vWpt As FPWpt
        Dim vFoundNavFix As FPWpt = vObjects.Find(Function(Item) Item = FromNavFix)
        If (vFoundNavFix IsNot Nothing) Then
            vIndex = Me.Route.IndexOf(vFoundNavFix)
            If (vIndex > -1) Then
                If (vIndex < Me.Route.Count - 1) Then
                    vWpt = Me.Route(vIndex + 1)
                    vWpt.TrackDistance += Me.Route(vIndex).TrackDistance ' We add the milage between the remove fix to the point after it so the total milage stays correct
                End If
                Me.Route.Remove(vFoundNavFix)
            End If
        End If

        Dim vList As New List(Of AirwaySegment)
        ' Without sorting, ties among segments that continue from the same fix go to whichever
        ' comes first in Airway.AirwaySegments.
        Dim vSegments As List(Of AirwaySegment) = Airway.AirwaySegments.Where(Function(Item) Item IsNot Nothing).Select(Function(Segment) Segment).ToList
        ' Start candidates are segments with FromNavFix at either end, tried in their airway
        ' order.
        Dim vStartSegments As List(Of AirwaySegment) = vSegments.Where(Function(Item) Item.Fix1Identifier = FromNavFix.Identifier OrElse Item.Fix2Identifier = FromNavFix.Identifier).Select(Function(Segment) Segment).ToList
        Me.CurrentDirection = AirwaySegmentDirection.Forward
        For Each vObj As AirwaySegment In vStartSegments
            vList.Clear()
            vList.Add(vObj)
            ' We start at the fromNavfix - we know we can go in that direction
            If vObj.Fix2Identifier <> ToNavFix.Identifier Then
                ' As in the high version, the first match by Fix1 is followed and no other branch
                ' is ever tried.
                Dim vNext As AirwaySegment = vSegments.Where(Function(Item) Item.Fix1Identifier = vList.Last.Fix2Identifier).Select(Function(Segment) Segment).FirstOrDefault
                While (vNext IsNot Nothing)
                    If (vNext IsNot Nothing) AndAlso (vNext.Fix2Identifier = ToNavFix.Identifier) Then
                        vList.Add(vNext)
                        Exit While
                    End If
                    If (vNext IsNot Nothing) Then
                        vList.Add(vNext)
                        vNext = vSegments.Where(Function(Item) Item.Fix1Identifier = vList.Last.Fix2Identifier).Select(Function(Segment) Segment).FirstOrDefault
                    End If
                End While
            End If
            If (vList.Last.Fix2Identifier = ToNavFix.Identifier) Then Exit For
        Next

        ' We have now added all airways segments from the fromNavFix, moving along the airway, until we reach the toNavFix. IF we have not yet reached the toNavFix, we choose 
        ' the other direction and add all airway segments in that direction
        If (vList.Count = 0 OrElse vList.Last.Fix2Identifier <> ToNavFix.Identifier) Then
            Me.CurrentDirection = AirwaySegmentDirection.Backward
            ' Only segments that end at FromNavFix can start a backward chain.
            vStartSegments = vSegments.Where(Function(Item) Item.Fix2Identifier = FromNavFix.Identifier).Select(Function(Segment) Segment).ToList
            For Each vObj As AirwaySegment In vStartSegments
                vList.Clear()
                vList.Add(vObj)
                If (vObj.Fix1Identifier <> ToNavFix.Identifier) Then
                    Dim vNext As AirwaySegment = vSegments.Where(Function(Item) Item.Fix2Identifier = vList.Last.Fix1Identifier).Select(Function(Segment) Segment).FirstOrDefault
                    While (vNext IsNot Nothing)
                        If (vNext IsNot Nothing) AndAlso (vNext.Fix1Identifier = ToNavFix.Identifier) Then
                            vList.Add(vNext)
                            Exit While
                        End If
                        If (vNext IsNot Nothing) Then
                            vList.Add(vNext)
                            vNext = vSegments.Where(Function(Item) Item.Fix2Identifier = vList.Last.Fix1Identifier).Select(Function(Segment) Segment).FirstOrDefault
                        End If
                    End While
                End If
                If (vList.Last.Fix1Identifier = ToNavFix.Identifier) Then Exit For
            Next
            ' An empty list, or a chain whose last Fix1 is not ToNavFix, ends as an empty result.
            If (vList.Count = 0) OrElse (vList.Last.Fix1Identifier <> ToNavFix.Identifier) Then vList.Clear()
        End If

        Return vList
    End Function
End Class
