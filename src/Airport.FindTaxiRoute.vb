' Finds a taxi route, as a list of taxi paths, from an aircraft's position to a runway or to any
' position on this airport's taxi network. The runway overload drives the search: it first asks
' the position overload for a route to the takeoff position, then tries taxi points near the
' runway centerline, then a search that allows runway paths, and finally the opposite runway. The
' position overload loads the usable paths and points into per-call fields and picks start
' candidates near the aircraft. It calls FindShortestRoute for each candidate and keeps the result
' with the smallest total length. CalculatingTaxiRoutes is set true while that overload runs and
' is reset before each of its Returns.
Imports System.Xml.Serialization

Partial Public Class Airport
    ''' <summary>
    ''' Cleared at the start of each position search.
    ''' </summary>
    Private _TaxiPathList As New List(Of TaxiPoint)
    ''' <summary>
    ''' Distinct points of the paths usable in the current search, rebuilt by each position search.
    ''' </summary>
    Private _allTaxiPoints As List(Of TaxiPoint)
    Private _allTaxiPaths As List(Of TaxiPath)
    ''' <summary>
    ''' Holds the runway-usage flag of the most recent position search.
    ''' </summary>
    Private _allowRunwayUsage As Boolean
    Private _calculatingTaxiRoutes As Boolean

    Public Function FindRoute(Rwy As Runway, CurAcftPosition As GeoPoint, allowRunwayUsage As Boolean) As List(Of TaxiPath)
        If Rwy Is Nothing Then Return Nothing
        If TaxiPoints.Count = 0 Then
            Init(True)
        End If
        ' The first attempt uses the caller's runway-usage setting.
        Dim path = FindRoute(Rwy.TakeoffPosition, CurAcftPosition, allowRunwayUsage)

        ' if there is no route, then try to find a route to the next taxi point
        If (path Is Nothing OrElse path.Count = 0) Then
            Dim candidatePoints As List(Of TaxiPoint)
            Dim idx As Integer
            ' find taxipoint not further than 1nm from center line 
            If (Rwy.DistanceOffCenterlineNM(CurAcftPosition) > 0) Then
                candidatePoints = (From tp In Rwy.Airport.TaxiPoints Where Rwy.IsOnCenterLine(tp.Position, 3897.0) AndAlso Rwy.DistanceOffCenterlineNM(tp.Position) <= 1 Select tp Order By Rwy.TakeoffPosition.DistanceFrom(tp.Position)).ToList()
            Else
                candidatePoints = (From tp In Rwy.Airport.TaxiPoints Where Rwy.IsOnCenterLine(tp.Position, Rwy.Length - 3897.0) AndAlso Rwy.DistanceOffCenterlineNM(tp.Position) <= 1 Select tp Order By Rwy.LandingPosition.DistanceFrom(tp.Position)).ToList()
            End If
            ' increase distance and use any available taxipoint
            If (candidatePoints.Count = 0) Then
                ' This fallback drops the lateral limit and accepts any point on the centerline
                ' over the full runway length.
                candidatePoints = (From tp In Rwy.Airport.TaxiPoints Where Rwy.IsOnCenterLine(tp.Position, Rwy.Length) Select tp Order By Rwy.LandingPosition.DistanceFrom(tp.Position)).ToList()
            End If

            idx = 0
            ' Candidates are tried in order without runway usage, and the loop stops at the first
            ' result that is not Nothing, even an empty list.
            Do While path Is Nothing AndAlso idx < candidatePoints.Count
                path = FindRoute(candidatePoints(idx).Position, CurAcftPosition, False)
                idx += 1
            Loop
        End If
        If (Not path Is Nothing) Then
            ' A path is dropped when its name is a prefix of the runway name, e.g. a path named
            ' "09" for runway "09L".
            path.RemoveAll(Function(p) p.Name IsNot Nothing AndAlso Rwy.Name.StartsWith(p.Name)) ' remove paths representing the runway because we know it already
        End If
        ' OK, no path found. Try including runway usage
        If path Is Nothing OrElse path.Count = 0 OrElse path.Last().Name Is Nothing Then
            Dim runwayRoute = FindRoute(Rwy.TakeoffPosition, CurAcftPosition, True)
            ' A route whose last path is unnamed counts as unfinished. A runway-usage route
            ' replaces it only if that route is non-empty, but an empty or missing route is always
            ' replaced, even by Nothing.
            If (runwayRoute IsNot Nothing AndAlso runwayRoute.Count > 0) OrElse path Is Nothing OrElse path.Count = 0 Then
                path = runwayRoute
            End If
        End If
        ' OK, no path at all found. Just return direct path to next opposite runway
        If (path Is Nothing) Then
            ' As a last resort, the search routes to the opposite runway's takeoff position, then
            ' appends the path named for the opposite runway and the one named for this runway.
            Dim oRwy = Rwy.OppositeRunway

            If (Not oRwy Is Nothing) Then
                path = FindRoute(oRwy.TakeoffPosition, CurAcftPosition, False)
                If (Not path Is Nothing) Then
                    Dim RwyPath = (From p In TaxiPaths Where p.Name IsNot Nothing AndAlso oRwy.Name.StartsWith(p.Name) Select p).FirstOrDefault()
                    If (Not RwyPath Is Nothing) Then
                        path.Add(RwyPath)
                        RwyPath = (From p In TaxiPaths Where p.Name IsNot Nothing AndAlso Rwy.Name.StartsWith(p.Name) Select p).FirstOrDefault()
                        path.Add(RwyPath)
                    End If
                End If
            End If
        End If

        Return path
    End Function

    ''' <summary>
    ''' XmlIgnore keeps this runtime flag out of XML serialization of the airport.
    ''' </summary>
    <XmlIgnore>
    Public Property CalculatingTaxiRoutes() As Boolean
        Get
            Return _calculatingTaxiRoutes
        End Get
        Set(value As Boolean)
            _calculatingTaxiRoutes = value
        End Set
    End Property

    Public Function FindRoute(DestinationPos As GeoPoint, CurAcftPosition As GeoPoint, allowRunwayUsage As Boolean) As List(Of TaxiPath)
        CalculatingTaxiRoutes = True
        _allowRunwayUsage = allowRunwayUsage
        _TaxiPathList.Clear()

        Dim myCurAcftPosition = CurAcftPosition
        Dim myDestinationPos = DestinationPos

        If (_allowRunwayUsage) Then
            ' With runway usage only named paths are kept, so unnamed taxiways drop out. Without
            ' it every path that is not of type Runway is kept.
            _allTaxiPaths = (From tpp In TaxiPaths Where tpp.Name IsNot Nothing Select tpp).ToList()
        Else
            _allTaxiPaths = (From tpp In TaxiPaths Where tpp.Type <> TaxiPathType.Runway Select tpp).ToList()
        End If

        Dim _allp = (From tpp In _allTaxiPaths Select tpp.TaxiPoints).ToList()
        _allTaxiPoints = (From tp In _allTaxiPaths From tpp In tp.TaxiPoints Select tpp Distinct).ToList()

        If _allTaxiPaths.Count = 0 OrElse _allTaxiPoints.Count = 0 Then
            CalculatingTaxiRoutes = False
            Return Nothing
        End If

        ' The target is the network point nearest the destination. The route ends there, and a
        ' connector may be appended later.
        Dim _TaxiPathTarget As TaxiPoint = (From tp In _allTaxiPoints Order By tp.Position.DistanceFrom(myDestinationPos)).FirstOrDefault()

        Dim _DestinationTaxiPath As TaxiPath = (From tp In _allTaxiPaths Where tp.Type = TaxiPathType.Taxi AndAlso tp.Name = Nothing).FirstOrDefault()

        Dim _pathlist = New List(Of List(Of TaxiPath))
        ' _taxiPointFarm only counts widening steps of 0.05 up to 0.5. None of the candidate
        ' queries filter by it.
        Dim _taxiPointFarm As Single = 0.05F

        ' The first candidates are unnamed paths nearest the aircraft, capped at 49.
        Dim _orderedCandidates = (From tp In _allTaxiPaths Order By tp.Position.DistanceFrom(myCurAcftPosition) Where Not tp.Name IsNot Nothing).ToList()
        Dim _candidates As List(Of TaxiPath) = (From tp In _orderedCandidates Take 49).ToList()

        ' we will build a collection of near paths if we find no paths in the region
        ' start with only 5% of area around current aircraft 
        While _candidates.Count = 0 AndAlso _taxiPointFarm < 0.5
            _taxiPointFarm += 0.05
            ' The widened set admits named paths that are not runways, still ordered by distance
            ' from the aircraft.
            _orderedCandidates = (From tp In _allTaxiPaths Order By tp.Position.DistanceFrom(myCurAcftPosition) Where Not tp.Type = TaxiPathType.Runway).ToList()
            _candidates = (From tp In _orderedCandidates Take 49).ToList()
        End While

        If _candidates.Count = 0 Then
            CalculatingTaxiRoutes = False
            Return Nothing
        End If

        ' Candidates never exceed 49 because of Take 49, so this loop runs until a route is found
        ' or the counter reaches 0.5.
        While _pathlist.Count = 0 AndAlso Not (_candidates.Count >= 50 OrElse _taxiPointFarm >= 0.5)

            For Each tp In _candidates
                ' Each candidate starts from its point nearest the aircraft. Only results holding
                ' more than one path are kept.
                Dim start As TaxiPoint = tp.TaxiPoints.OrderBy(Function(x) x.Position.DistanceFrom(myCurAcftPosition)).FirstOrDefault()
                If (Not start Is Nothing) Then
                    Dim sType = start.Type
                    Dim pathNet = FindShortestRoute(start, _TaxiPathTarget)

                    If Not pathNet Is Nothing AndAlso pathNet.Count > 1 Then
                        _pathlist.Add(pathNet)
                    End If
                End If
            Next

            If _pathlist.Count = 0 AndAlso Not (_taxiPointFarm >= 0.5) Then
                _taxiPointFarm += 0.05
                ' Retries order candidates by distance from the destination instead of from the
                ' aircraft.
                _orderedCandidates = (From tp In _allTaxiPaths Order By tp.Position.DistanceFrom(myDestinationPos) Where Not tp.Type = TaxiPathType.Runway).ToList()
                _candidates = (From tp In _orderedCandidates Take 49).ToList()
            End If
        End While

        ' pick the shortest of the routes found
        Dim i As Integer = 0
        Dim s As Single
        If (_pathlist.Count > 0) Then
            Dim tpl As List(Of TaxiPath) = _pathlist(0)
            ' The route with the smallest summed Length wins, and the strict comparison keeps the
            ' earliest on ties. For example, totals 1.2, 0.9, 0.9 select index 1.
            s = tpl.Sum(Function(p) p.Length)
            For tpi = 1 To _pathlist.Count - 1
                Dim t As Double
                tpl = _pathlist(tpi)
                t = tpl.Sum(Function(p) p.Length)
                If (t < s) Then
                    s = t
                    i = tpi
                End If
            Next
            Dim path = _pathlist(i)
            Dim pType = path.First().Type

            ' When no point on the final path has a Type, a connector path is appended. It runs
            ' from that path's point nearest the destination to a new Normal point at the
            ' destination and uses the same surface.
            If (((From tp1 In path.Last().TaxiPoints Where Not tp1.Type Is Nothing Select tp1).FirstOrDefault()) Is Nothing) Then
                Dim finalTp = (From tp1 In path.Last().TaxiPoints Order By tp1.Position.DistanceFrom(myDestinationPos)).FirstOrDefault()
                Dim root = New TaxiPoint() With {
                    .Position = myDestinationPos,
                    .Type = TaxiPointType.Normal
                }
                Dim finalTaxiPath As TaxiPath = New TaxiPath() With {
                    .Type = TaxiPathType.Taxi,
                    .SurfaceType = path.Last().SurfaceType
                }

                finalTaxiPath.TaxiPoints.Add(finalTp)
                finalTaxiPath.TaxiPoints.Add(root)
                ' The connector inherits the last path's name only when that point lies within
                ' 0.05 of the destination.
                If (finalTp.Position.DistanceFrom(myDestinationPos) < 0.05) Then
                    finalTaxiPath.Name = path.Last().Name
                End If
                path.Add(finalTaxiPath)

            End If
            CalculatingTaxiRoutes = False
            Return path
        Else
            CalculatingTaxiRoutes = False
            Return Nothing
        End If
    End Function


End Class
